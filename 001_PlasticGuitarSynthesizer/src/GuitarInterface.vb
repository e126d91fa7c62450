Imports PlasticGuitarSynthesizer.GuitarMap

Imports Microsoft.DirectX.DirectInput
Imports Microsoft.DirectX.DirectSound

Imports System.Formats.Nrbf
Imports System.IO
Imports System.Linq.Enumerable
Imports System.Runtime.Serialization.Formatters.Binary

Public Class GuitarInterface

    Private WithEvents Guitar As GuitarMap.IGuitar
    ''' <summary>
    ''' Built when the form is created, on the sound device of the main synthesizer form, so every
    ''' note this window plays goes through that shared device.
    ''' </summary>
    Private Beeper As New SoundMaker(My.Forms.PlasticGuitarSynthesizer.SoundDevice)

#Region "Timer crap"
    ''' <summary>
    ''' Runs for 50 ms after the last fret is let go; its Elapsed handler silences the tone, so a
    ''' quick change of frets does not cut the note.
    ''' </summary>
    Private WithEvents TransitionTimer As New System.Timers.Timer(50)
#End Region

#Region "Constructor"

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Picks the guitar driver from the device's instance name and sets the starting pitch from the
    ''' guitar tone control before any button event can come in.
    ''' </summary>
    Public Sub New(ByVal InputDevice As PlasticGuitarSynthesizer.InputDevice)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Beeper.SetFrequency(tsGuitar.Note, tsGuitar.Octave)

        ' A name with "Guitar Hero5" also contains "Guitar Hero", so it must be tested inside this
        ' branch. Any name without "Guitar Hero" gets the RockBand driver.
        If InputDevice.Instance.InstanceName.Contains("Guitar Hero") Then
            If InputDevice.Instance.InstanceName.Contains("Guitar Hero5") Then
                Guitar = New GuitarMap.Guitars.GuitarHero5(New Microsoft.DirectX.DirectInput.Device(InputDevice.Instance.InstanceGuid))
            Else
                Guitar = New GuitarMap.Guitars.GuitarHero(New Microsoft.DirectX.DirectInput.Device(InputDevice.Instance.InstanceGuid))
            End If
            ' Only the RockBand driver reports a solo button, so the solo tone box is hidden and
            ' the form shrinks by its height.
            grbSolo.Visible = False
            Me.Height = Me.Height - grbSolo.Height
        Else
            Guitar = New GuitarMap.Guitars.RockBand(New Microsoft.DirectX.DirectInput.Device(InputDevice.Instance.InstanceGuid))
            With CType(Guitar, GuitarMap.Guitars.RockBand)
                ' The Guitar field is typed as IGuitar, so Handles cannot reach this RockBand-only
                ' event. It must be wired here by hand.
                AddHandler .OnSwitchIndexChanged, AddressOf Guitar_OnSwitchIndexChanged
            End With
        End If

        Text = My.Forms.PlasticGuitarSynthesizer.GuitarCommonName(InputDevice)

    End Sub

#End Region

#Region "Component Stuff"

    Private Sub GuitarInterface_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Guitar IsNot Nothing Then Guitar = Nothing
    End Sub

#End Region

#Region "Stuff For Handling Guitar And Stuff"

    Private Sub TransitionTimer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles TransitionTimer.Elapsed
        ' Stopped first so the timer fires once per start, not every 50 ms.
        TransitionTimer.Stop()
        Beeper.Stop()
    End Sub

#End Region

#Region "Guitar Component Control"

    Private Sub chkSquareWave_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkSquareWave.CheckedChanged
        Beeper.SquareWave = chkSquareWave.Checked
    End Sub

    Private Sub tbDuration_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbDuration.ValueChanged
        Beeper.Duration = tbDuration.Value
    End Sub

    ''' <summary>
    ''' Runs on both press and release, so the pitch follows whatever frets are still held. The
    ''' pitch offset is the sum of the numeric values of the held fret buttons from Green to Orange,
    ''' added to the note of the chosen tone.
    ''' </summary>
    Private Sub Guitar_OnButtonUpDown(ByVal Button As Button_Type) Handles Guitar.OnButtonPress, Guitar.OnButtonRelease
        Select Case Button
            Case Button_Type.Green To Button_Type.Orange 'One of Guitar Hero's chord buttons
                Dim ChordOffset As Integer = _
                Sum( _
                    From B As Button_Type In Guitar.GetButtons.Where( _
                        Function(B As Button_Type) (B >= Button_Type.Green And B <= Button_Type.Orange) _
                        )
                    Select CInt(B) _
                )

                ' The check matches the exact RockBand type. AndAlso keeps the cast from running
                ' on other drivers.
                If Guitar.GetType Is GetType(GuitarMap.Guitars.RockBand) AndAlso CType(Guitar, GuitarMap.Guitars.RockBand).SoloPressed Then       'RockBand Solo Button
                    Beeper.SetFrequency(tsSolo.Note + ChordOffset, tsSolo.Octave)
                Else
                    Beeper.SetFrequency(tsGuitar.Note + ChordOffset, tsGuitar.Octave)
                End If

                ' With no frets left, the timer stops the sound later. Otherwise, with auto play
                ' on and a note sounding, the new pitch restarts at once and any pending stop is
                ' cancelled.
                If Guitar.GetButtons.Length = 0 Then
                    'Releasing the last button
                    TransitionTimer.Start()
                ElseIf chkAutoPlay.Checked AndAlso Beeper.Playing Then
                    'just shifting notes
                    TransitionTimer.Stop()
                    Beeper.Start()
                End If
            Case Else : Exit Sub
        End Select

    End Sub

    ''' <summary>
    ''' Also runs on each press, next to Guitar_OnButtonUpDown, so Blue and Orange both change the
    ''' pitch and toggle an option.
    ''' </summary>
    Private Sub Guitar_OnButtonDown(ByVal Button As Button_Type) Handles Guitar.OnButtonPress
        Select Case Button
            Case Button_Type.Blue
                chkSquareWave.Checked = Not chkSquareWave.Checked
            Case Button_Type.StarPower, Button_Type.Orange
                chkAutoPlay.Checked = Not chkAutoPlay.Checked
        End Select
    End Sub

    Private Sub Guitar_Whammy(ByVal percent As Decimal) Handles Guitar.Whammy
        Beeper.Tremolo = percent
        ' Restarts a sounding note so the new tremolo is heard while auto play is on.
        If chkAutoPlay.Checked AndAlso Beeper.Playing Then Beeper.Start()
    End Sub

    Private Sub Guitar_OnStrumPress(ByVal position As Strum_Position) Handles Guitar.OnStrumPress
        ' A return to rest is ignored, so only an up or down strum starts a note.
        If position <> Strum_Position.Rest Then
            Beeper.Start()
        End If
    End Sub

    Private Sub Guitar_OnSwitchIndexChanged(ByVal Index As Integer)
        lblSwitch.Text = CStr(Index)
    End Sub

#End Region

#Region "Stuff For Saving And Loading and life"

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Dim SaveFile As New SaveFileDialog
        SaveFile.AddExtension = True
        SaveFile.DefaultExt = "syn"

        If SaveFile.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim Save As New Settings
            Save.Guitar = tsGuitar.Tone
            Save.Solo = tsSolo.Tone

            ' The file holds one Settings object with the guitar tone and the solo tone.
            ' btnLoad_Click reads it back by these field names.
            Using FileStream As New FileStream(SaveFile.FileName, IO.FileMode.OpenOrCreate, FileAccess.Write)
                Dim Formatter As New BinaryFormatter

                Formatter.Serialize(FileStream, Save)
            End Using
        End If
    End Sub

    Private Sub btnLoad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLoad.Click
        Dim LoadFile As New OpenFileDialog
        LoadFile.Multiselect = False
        LoadFile.AddExtension = True
        LoadFile.DefaultExt = "syn"

        If LoadFile.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim Load As New Settings
            Using FileStream As New FileStream(LoadFile.FileName, IO.FileMode.Open, FileAccess.Read)
                ' Reads the records that the BinaryFormatter wrote, making none of the objects a
                ' file may name: only the two tones' bytes are taken.
                Dim Record As ClassRecord = NrbfDecoder.DecodeClassRecord(FileStream)
                Load.Guitar = ReadTone(Record.GetClassRecord("Guitar"))
                Load.Solo = ReadTone(Record.GetClassRecord("Solo"))
            End Using
            ' Both tones are assigned only after both records are read. If the file cannot be
            ' read, neither control changes.
            tsGuitar.Tone = Load.Guitar
            tsSolo.Tone = Load.Solo

        End If
    End Sub

    ''' <summary>
    ''' Builds a tone from the Note and Octave byte fields of a saved tone record.
    ''' </summary>
    Private Function ReadTone(ByVal Record As ClassRecord) As GuitarControls.Tone
        Return New GuitarControls.Tone With {.Note = Record.GetByte("Note"), .Octave = Record.GetByte("Octave")}
    End Function

#End Region

End Class
