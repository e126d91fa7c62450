' Stand-in for Managed DirectX's DirectSound: no sound card is opened. Each call that changes what
' would be heard writes one line to standard output: the samples written (the first bytes), the
' playback frequency, the volume, play (looping or not) and stop.
Namespace Global.Microsoft.DirectX.DirectSound

    Public Enum CooperativeLevel
        Normal = 1
    End Enum

    Public Enum WaveFormatTag As Short
        Pcm = 1
    End Enum

    Public Enum LockFlag
        None = 0
        EntireBuffer = 2
    End Enum

    Public Enum BufferPlayFlags
        [Default] = 0
        Looping = 1
    End Enum

    Public Structure WaveFormat
        Public FormatTag As WaveFormatTag
        Public Channels As Short
        Public SamplesPerSecond As Integer
        Public AverageBytesPerSecond As Integer
        Public BlockAlign As Short
        Public BitsPerSample As Short
    End Structure

    Public Class BufferDescription
        Public Format As WaveFormat
        Public BufferBytes As Integer
        Public ControlFrequency As Boolean
        Public ControlVolume As Boolean
        Public CanGetCurrentPosition As Boolean
    End Class

    Public Class Device
        ''' <summary>
        ''' This stub's SetCooperativeLevel does nothing, whereas DirectSound's ties the device to
        ''' the owner window at the given level.
        ''' </summary>
        Public Sub SetCooperativeLevel(ByVal Owner As System.Windows.Forms.Control, ByVal Level As CooperativeLevel)
        End Sub
    End Class

    Public Class Buffer
        Implements IDisposable

        Private ReadOnly Data() As Byte
        Private _Frequency As Integer
        Private _Volume As Integer
        Private Playing As Boolean

        Public Sub New(ByVal Description As BufferDescription, ByVal Device As Device)
            ReDim Data(Description.BufferBytes - 1)
            _Frequency = Description.Format.SamplesPerSecond
        End Sub

        Private Shared Sub Report(ByVal Line As String)
            Console.WriteLine("DirectSound: " & Line)
        End Sub

        Public Sub Write(ByVal Offset As Integer, ByVal Samples() As Byte, ByVal Flags As LockFlag)
            Dim Count = Math.Min(Samples.Length, Data.Length - Offset)
            Dim Changed = False
            For i = 0 To Count - 1
                Changed = Changed OrElse Data(Offset + i) <> Samples(i)
                Data(Offset + i) = Samples(i)
            Next
            If Changed Then Report("write " & Count & " bytes at " & Offset & ": " & String.Join(" ", Samples.Take(16)) & " ...")
        End Sub

        Public Sub Play(ByVal Priority As Integer, ByVal Flags As BufferPlayFlags)
            Playing = True
            Report(If(Flags = BufferPlayFlags.Looping, "play looping", "play once"))
        End Sub

        Public Sub [Stop]()
            If Playing Then Report("stop")
            Playing = False
        End Sub

        ''' <summary>
        ''' The position is ignored here, whereas DirectSound's SetCurrentPosition moves the
        ''' buffer's play cursor.
        ''' </summary>
        Public Sub SetCurrentPosition(ByVal Position As Integer)
        End Sub

        ''' <summary>
        ''' Playback rate in samples per second.
        ''' </summary>
        Public WriteOnly Property Frequency() As Integer
            Set(ByVal value As Integer)
                If value <> _Frequency Then Report("frequency " & value)
                _Frequency = value
            End Set
        End Property

        ''' <summary>
        ''' Hundredths of a decibel, 0 for full volume.
        ''' </summary>
        Public WriteOnly Property Volume() As Integer
            Set(ByVal value As Integer)
                If value <> _Volume Then Report("volume " & value)
                _Volume = value
            End Set
        End Property

        Public Sub Dispose() Implements IDisposable.Dispose
            [Stop]()
        End Sub
    End Class

    Public Class SecondaryBuffer
        Inherits Buffer

        Public Sub New(ByVal Description As BufferDescription, ByVal Device As Device)
            MyBase.New(Description, Device)
        End Sub
    End Class

End Namespace
