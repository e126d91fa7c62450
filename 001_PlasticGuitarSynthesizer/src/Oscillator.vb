' Builds one tone, sine or square, as 8-bit samples scaled by volume and nMod, and plays it on a
' looping DirectSound buffer. The buffer holds close to 4096 bytes of whole cycles. DS and DSBD
' must exist before SinBuffer runs.
Imports Microsoft.DirectX.DirectSound

Public Class Oscillator

    Private Const nSamples As Integer = 44100
    Private Const nBasicBufferSize As Integer = 4096
    Private Const pi As Double = Math.PI

    Private DS As Device
    Private DSB As Buffer
    Private PCM As WaveFormat
    Private DSBD As BufferDescription

    Private nFreq As Long
    Private nMod As Single
    Private nModDir As Integer

    Private Sub SinBuffer(ByVal nFrequency As Long, ByVal nVolume As Single, Optional ByVal bSquare As Boolean = False)

        Dim nSamplesPerCycle As Single
        Dim nBufferSize As Long
        Dim nDSValue As Byte()
        Dim nSample As Long

        nSamplesPerCycle = nSamples / nFrequency

        ' At 440 Hz, a cycle is 100.227 samples, 4096 \ 100 = 40 cycles, and 40 × 100.227 gives
        ' 4009 bytes.
        nBufferSize = CLng((nBasicBufferSize \ CLng(nSamplesPerCycle)) * nSamplesPerCycle)
        ' A cycle longer than 4096 samples gives zero, so one cycle is used instead.
        If nBufferSize = 0 Then nBufferSize = nSamplesPerCycle

        ReDim nDSValue(nBufferSize - 1)

        For nSample = 0 To nBufferSize - 1

            ' Reuses the variable to hold the sample in the range -1 to 1.
            nSamplesPerCycle = Math.Sin(nSample * 2 * pi / nSamples * nFrequency)

            If bSquare Then

                nSamplesPerCycle = Math.Sign(nSamplesPerCycle)
                If nSamplesPerCycle = 0 Then nSamplesPerCycle = 1

            End If

            ' Maps -1..1 to 0..255, and CByte throws if the scaled value leaves that range.
            nDSValue(nSample) = CByte(((nSamplesPerCycle * nMod * nVolume) + 1) * 127.5)

        Next

        ' The buffer is only recreated when its size changes, the old one stopped and released.
        If DSBD.BufferBytes <> nBufferSize Then

            If DSB IsNot Nothing Then
                DSB.Stop()
                DSB.Dispose()
            End If
            DSBD.BufferBytes = nBufferSize
            DSB = New Buffer(DSBD, DS)

        End If

        DSB.Write(0, nDSValue, LockFlag.EntireBuffer)
        DSB.Play(0, BufferPlayFlags.Looping)

    End Sub

End Class
