' Plays a continuous tone through DirectSound. The constructor builds a small looping 16-bit
' stereo PCM buffer and fills it with 40 cycles of a sine or square wave. Pitch and tremolo are
' applied only by changing the buffer's playback rate, and volume by its attenuation, so only a
' change of wave shape rewrites samples. Start rewinds and loops the buffer and, when Duration is
' positive, arms a timer whose Elapsed handler calls Stop. Start, Stop and that handler all lock
' on the instance.
Option Explicit On
Option Strict On
Imports Microsoft.DirectX.DirectSound
Imports DSBUFFERDESC = Microsoft.DirectX.DirectSound.BufferDescription
Imports System.Timers
Imports System.Runtime.CompilerServices

Public Class SoundMaker

    Sub New(ByVal dsDevice As Device)
        Me.dsDevice = dsDevice

        ' The buffer must exist before any property setter runs, because the setters push values
        ' straight into it.
        CreatePlayBuffer()
        SetupBuffer()
    End Sub

#Region "Variables"

    Private dsDevice As Device = Nothing

    Private buffa As SecondaryBuffer = Nothing
    Private BuffFormat As WaveFormat
    Private T As System.Timers.Timer
    ''' <summary>
    ''' One buffer's worth of samples: 640 bytes, or 160 stereo frames of 4 bytes each.
    ''' </summary>
    Private PlaybackData(OutputBufferSize - 1) As Byte

    Private _Playing As Boolean = False
    Private _SquareWave As Boolean = False
    ''' <summary>
    ''' The playback rate is scaled by 1 + _Tremolo, so the default of 1 doubles it.
    ''' </summary>
    Private _Tremolo As Double = 1
    Private _Frequency As Integer = 400
    ''' <summary>
    ''' Milliseconds until the timer stops playback; it is read only when Start runs.
    ''' </summary>
    Private _Duration As Integer = 2000 '0 = Inifinite
    ''' <summary>
    ''' Hundredths of a decibel of attenuation, the unit DirectSound's buffer Volume takes.
    ''' </summary>
    Private _Volume As Integer = -1500 '-10,000 to 0

#End Region

#Region "Properties"

    Public ReadOnly Property Playing() As Boolean
        Get
            Return _Playing
        End Get
    End Property

    Public Property SquareWave() As Boolean
        Get
            Return _SquareWave
        End Get
        Set(ByVal value As Boolean)
            _SquareWave = value
            ' Wave shape lives in the samples, so they must be regenerated; the playback rate is
            ' left as it is.
            SetupBuffer()
        End Set
    End Property

    Public Property Tremolo() As Double
        Get
            Return _Tremolo
        End Get
        Set(ByVal value As Double)
            If value > 1 Then
                value = 1
            ElseIf value < 0 Then
                value = 0
            End If
            _Tremolo = value
            ChangeFrequency()
        End Set
    End Property

    Public Property Frequency() As Integer
        Get
            Return _Frequency
        End Get
        Set(ByVal value As Integer)
            ' With the clamp to 100..32767, the rate sent to the buffer stays between 100 and
            ' 65534 for any tremolo.
            If value < 100 Then
                value = 100
            ElseIf value > 32767 Then
                value = 32767
            End If
            _Frequency = value
            ChangeFrequency()
        End Set
    End Property
    Public Sub SetFrequency(ByVal Note As Byte, ByVal OctaveMultiplier As Integer)
        'formulee: frequencyHZ = 55 x 2exp(F/12) x 2exp(octave)
        Frequency = CInt(55 * (2 ^ (Note / 12)) * (2 ^ OctaveMultiplier))
    End Sub

    Public Property Duration() As Integer
        Get
            Return _Duration
        End Get
        Set(ByVal value As Integer)
            ' Zero means AllocateTimer creates no timer, so playback runs until Stop is called.
            If value < 0 Then value = 0
            _Duration = value
        End Set
    End Property

    Public Property Volume() As Integer
        Get
            Return _Volume
        End Get
        Set(ByVal value As Integer)
            If value < -10000 Then
                value = -10000
            ElseIf value > 0 Then
                value = 0
            End If
            _Volume = value
            ChangeVolume()
        End Set
    End Property

#End Region

#Region "Playback Buffer Manipulation"

    ''' <summary>
    ''' 640 bytes at 4 bytes per frame is 20 ms at the nominal 8000 frames per second.
    ''' </summary>
    Const OutputBufferSize As Integer = 640
    Const NotifySize As Integer = 640
    Const NumberRecordNotifications As Integer = 1
    Const SquareWaveThreshold As Double = 0.5

    Const SamplesPerSecond As Integer = 8000


    ''' <summary>
    ''' Disposes any earlier buffer and enables frequency and volume control, so that
    ''' ChangeFrequency and ChangeVolume may set them. It then loads the current rate, volume and
    ''' samples into the new buffer.
    ''' </summary>
    Private Sub CreatePlayBuffer()
        Dim BuffDesc As New DSBUFFERDESC

        'Init Buffer for playback
        If buffa IsNot Nothing Then
            buffa.Stop()
            buffa.Dispose()
            buffa = Nothing
        End If

        ' BlockAlign 4 is 2 channels × 2 bytes, and 32000 is 8000 frames × 4 bytes per second.
        BuffFormat.BlockAlign = 4
        BuffFormat.AverageBytesPerSecond = 32000
        BuffFormat.FormatTag = WaveFormatTag.Pcm
        BuffFormat.Channels = 2
        BuffFormat.BitsPerSample = 16
        BuffFormat.SamplesPerSecond = SamplesPerSecond

        BuffDesc.Format = BuffFormat
        BuffDesc.BufferBytes = OutputBufferSize

        BuffDesc.ControlFrequency = True
        BuffDesc.ControlVolume = True
        BuffDesc.CanGetCurrentPosition = True

        buffa = New SecondaryBuffer(BuffDesc, dsDevice)
        If buffa Is Nothing Then
            Throw New NullReferenceException
        End If

        ChangeFrequency()
        ChangeVolume()

        SetupBuffer()
    End Sub

    ''' <summary>
    ''' Writes 640 zero bytes and plays them once from offset 0, without looping.
    ''' </summary>
    Private Sub ClearBuffer()
        For Index As Integer = 0 To PlaybackData.Length - 1
            PlaybackData(Index) = 0
        Next
        buffa.Write(0, PlaybackData, LockFlag.None)
        buffa.Play(0, BufferPlayFlags.Default)
    End Sub

    Private Sub SetupBuffer()
        ' Phase restarts at 0 on every call, so the buffer always begins at a zero crossing, and
        ' the single pass covers the whole buffer.
        Dim phase As Double = 0

        For Cycle As Integer = 0 To 0

            'Fill Output Buffer with square/sine wave
            phase = FillPlaybackData(phase)

            buffa.Write(OutputBufferSize * Cycle, PlaybackData, LockFlag.None)

        Next
    End Sub

    ''' <summary>
    ''' Each 4-byte frame gets the same little-endian 16-bit sample on left and right. Phase steps
    ''' π/2 per frame, so one wave cycle is 4 frames and the audible pitch is the playback rate
    ''' divided by 4. For example, 800 samples per second gives 200 Hz.
    ''' </summary>
    Private Function FillPlaybackData(ByVal phase As Double) As Double
        Dim sourceValue As Integer
        For index As Integer = 0 To PlaybackData.Length - 1 Step 4
            If Not SquareWave Then
                sourceValue = CInt(Math.Sin(phase) * 32767)
            Else
                ' The phases 0, π/2, π and 3π/2 give sines of 0, 1, about 0 and −1. Only the π/2
                ' sample reaches the 0.5 threshold, so the wave is high for one frame in four.
                If Math.Sin(phase) >= SquareWaveThreshold Then
                    sourceValue = &H7FFF
                Else
                    ' &H8000 is the Integer 32768, whose low two bytes 00 80 read back as −32768.
                    sourceValue = &H8000
                End If
            End If
            phase += Math.PI / 2
            If phase > Math.PI * 2 Then phase -= Math.PI * 2

            ' Masking and shifting store negatives in two's complement; for example, −32767
            ' becomes the bytes 01 80.
            PlaybackData(index) = CByte(sourceValue And &HFF)
            PlaybackData(index + 1) = CByte((sourceValue >> 8) And &HFF)
            PlaybackData(index + 2) = CByte(sourceValue And &HFF)
            PlaybackData(index + 3) = CByte((sourceValue >> 8) And &HFF)
        Next
        Return phase
    End Function

    Private Sub ChangeFrequency()
        ' Sets the buffer's playback sample rate; the defaults give 400 × (1 + 1) = 800. CInt
        ' rounds to nearest, with halves going to even.
        buffa.Frequency = CInt(_Frequency * (1 + _Tremolo))
    End Sub

    Private Sub ChangeVolume()
        buffa.Volume = _Volume
    End Sub

#End Region

#Region "Playback Control"

    <MethodImpl(MethodImplOptions.Synchronized)>
    Public Sub Start()
        _Playing = True
        ' Replacing the timer gives each restart a fresh Duration countdown, and an older timer's
        ' Elapsed event no longer matches T.
        AllocateTimer()

        ' Rewinding makes every Start begin at the buffer's first sample.
        buffa.SetCurrentPosition(0)
        buffa.Play(0, BufferPlayFlags.Looping)
        If T IsNot Nothing Then T.Start()
    End Sub

    <MethodImpl(MethodImplOptions.Synchronized)>
    Public Sub [Stop]()
        ' Later calls do nothing once stopped. Releasing the timer first means a still-pending
        ' Elapsed event from it fails the sender check.
        If Playing Then
            DeallocateTimer()
            _Playing = False
            buffa.Stop()
        End If
    End Sub

    Private Sub AllocateTimer()
        ' Duration is read on each Start; with a Duration of 0 no timer exists and the tone loops
        ' until Stop.
        DeallocateTimer()
        If Duration > 0 Then
            T = New System.Timers.Timer(Duration)
            AddHandler T.Elapsed, AddressOf Timer_Elapsed
        End If
    End Sub

    Private Sub DeallocateTimer()
        If T IsNot Nothing Then
            T.Stop()
            T.Dispose()
            T = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Raised on a thread-pool thread, because no SynchronizingObject is set, so it takes turns
    ''' with Start and Stop; a timer that a new Start has replaced stops nothing.
    ''' </summary>
    <MethodImpl(MethodImplOptions.Synchronized)>
    Private Sub Timer_Elapsed(ByVal sender As Object, ByVal e As ElapsedEventArgs)
        If sender Is T Then [Stop]()
    End Sub

#End Region

End Class
