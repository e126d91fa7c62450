Imports System.Runtime.Serialization.Formatters.Binary
Imports GuitarControls
Imports Program = PlasticGuitarSynthesizer

''' <summary>
''' A guitar window opened by Launch, played through the controllers file and heard through the
''' sound stand-in.
''' </summary>
Public Class GuitarWindowTests
    Inherits Driver

    <Fact>
    Public Sub StrumPlaysForTheDurationAndLettingGoOfTheLastFretStops()
        ' Each test writes a controller at rest before Launch, so the window starts from a known
        ' state; Launch also forgets the sound lines printed while it opened.
        Controllers(GH & Rest)
        Dim Window = Launch()
        ' A hat at 0 hundredths of a degree is the up strum: with the default duration the tone
        ' plays looping and stops by itself, with no fret held.
        Controllers(GH & "  0000000000000  0  0  32767")
        Assert.True(WaitFor(Function() Heard().Contains("stop")))
        Assert.Equal({"play looping", "stop"}, Heard())

        ' With duration 0, the rest of this test expects the tone to last until the last fret is
        ' let go, not to stop after a time.
        Window.tbDuration.Value = 0
        Controllers(GH & Rest)
        ' Pumping lets the rest reading be polled before Forget drops its output, so only the
        ' strum that follows is heard.
        Pump(0.1)
        Forget()
        ' Green (button 1) with the hat at 18000, the down strum, starts the tone; centring the
        ' hat afterwards must not stop it while Green stays held.
        Controllers(GH & "  0100000000000  18000  0  32767")
        Pump(0.4)
        Controllers(GH & "  0100000000000  -1  0  32767")
        Pump(0.1)
        Assert.Equal({"frequency 234", "play looping"}, Heard())
        ' Letting go of Green, the last fret, is expected to bring the frequency back to the base
        ' 220 before the stop.
        Controllers(GH & Rest)
        Assert.True(WaitFor(Function() Heard().Contains("stop")))
        Assert.Equal({"frequency 234", "play looping", "frequency 220", "stop"}, Heard())
    End Sub

    <Fact>
    Public Sub FretsShiftTheGuitarNotesToneByTheSumOfTheirValues()
        Controllers(GH & Rest)
        Dim Window = Launch()
        ' Note 3 is C in the selector's list, which starts at A.
        Window.tsGuitar.Tone = New Tone With {.Note = 3, .Octave = 2}
        ' Yellow (button 0), Green and Red: 4 + 1 + 2 semitones above C, octave 2, is G, 392 Hz.
        Controllers(GH & "  1110000000000  18000  0  32767")
        Assert.True(WaitFor(Function() Heard().Contains("play looping")))
        ' Only the last frequency line counts; 784 is twice the 392 Hz of G, the doubling that
        ' RuleTests calls double rate.
        Assert.Equal("frequency 784", Heard().Last(Function(l) l.StartsWith("frequency")))
    End Sub

    <Fact>
    Public Sub WhammySetsTheTremoloAndRestartsAToneWithAutoPlay()
        Controllers(GH & Rest)
        Dim Window = Launch()
        Window.tbDuration.Value = 0
        Window.chkAutoPlay.Checked = True
        ' With duration 0 and AutoPlay on, the down strum alone plays a tone, with no fret held.
        Controllers(GH & "  0000000000000  18000  0  32767")
        Assert.True(WaitFor(Function() Heard().Contains("play looping")))
        ' Z moving from 0 to 32767 sets the tremolo; the wait is for at least two further play
        ' looping lines after the strum's, the restarts AutoPlay makes.
        Controllers(GH & "  0000000000000  18000  32767  32767")
        Assert.True(WaitFor(Function() Heard().Count(Function(l) l = "play looping") > 2))
        ' 110 Hz at 1 + 32767 / 65535.
        Assert.Contains("frequency 165", Heard())
        ' The bar pressed down to 65535 doubles it.
        Forget()
        Controllers(GH & "  0000000000000  18000  65535  32767")
        Assert.True(WaitFor(Function() Heard().Contains("frequency 220")))
    End Sub

    <Fact>
    Public Sub BoxesAndButtonsSwitchSquareWaveAndAutoPlay()
        Controllers(GH & Rest)
        Dim Window = Launch()
        Window.chkSquareWave.Checked = True
        Assert.Equal({"write 640 bytes at 0: 0 128 0 128 255 127 255 127 0 128 0 128 0 128 0 128 ..."}, Heard())
        ' Button 3 unticks Square Wave and the buffer is written back with the other wave; button
        ' 5 then ticks AutoPlay and button 4 unticks it.
        Controllers(GH & "  0001000000000  -1  0  32767")
        Assert.True(WaitFor(Function() Not Window.chkSquareWave.Checked))
        Assert.Contains("write 640 bytes at 0: 0 0 0 0 255 127 255 127 0 0 0 0 1 128 1 128 ...", Heard())
        Controllers(GH & "  0000010000000  -1  0  32767")
        Assert.True(WaitFor(Function() Window.chkAutoPlay.Checked))
        Controllers(GH & "  0000100000000  -1  0  32767")
        Assert.True(WaitFor(Function() Not Window.chkAutoPlay.Checked))

        ' With AutoPlay, a fret pressed while a tone plays restarts it.
        Window.chkAutoPlay.Checked = True
        ' Duration 0, then a rest reading pumped for 0.2 s, so no earlier tone is still sounding
        ' when the strum comes.
        Window.tbDuration.Value = 0
        Controllers(GH & Rest)
        Pump(0.2)
        Controllers(GH & "  0000000000000  18000  0  32767")
        Assert.True(WaitFor(Function() Heard().Contains("play looping")))
        Forget()
        ' Green pressed while the tone plays: a new frequency and a new play looping are expected,
        ' with no stop between them.
        Controllers(GH & "  0100000000000  18000  0  32767")
        Assert.True(WaitFor(Function() Heard().Contains("play looping")))
        Assert.Equal({"frequency 234", "play looping"}, Heard())
    End Sub

    <Fact>
    Public Sub RockBandRzAxisShowsThePickupSwitchPosition()
        ' Rz 0 shows switch 0 and Rz 40000 shows 3; RuleTests checks the band edges on SwitchIndex
        ' itself.
        Controllers(RB & "  0000000000000  -1  0  0")
        Dim Window = Launch()
        Assert.True(WaitFor(Function() Window.lblSwitch.Text = "0"))
        Controllers(RB & "  0000000000000  -1  0  40000")
        Assert.True(WaitFor(Function() Window.lblSwitch.Text = "3"))
    End Sub

    <Fact>
    Public Sub GuitarHero5RzAxisAwayFromRestHoldsTheSoloFrets()
        Controllers(GH5 & Rest)
        ' Guitar reads the window's private _Guitar field by reflection; the GH5 mapping is
        ' expected from the controller's name.
        Dim Solo = DirectCast(Guitar(Launch()), Program.GuitarMap.Guitars.GuitarHero5)
        Dim Events As New List(Of String)
        AddHandler Solo.OnSoloPress, Sub() Events.Add("press")
        ' Repeated WhileSoloPressed calls collapse into one entry, so the expected list shows the
        ' order in which the events first occur.
        AddHandler Solo.WhileSoloPressed, Sub() If Events.Last() <> "while" Then Events.Add("while")
        AddHandler Solo.OnSoloRelease, Sub() Events.Add("release")
        Events.Add("rest")
        ' Rz 1000, away from the rest value 32767, holds the solo frets, and SoloPosition is
        ' expected to report that raw axis value.
        Controllers(GH5 & "  0000000000000  -1  0  1000")
        Assert.True(WaitFor(Function() Solo.SoloPressed))
        Assert.Equal(1000, Solo.SoloPosition)
        ' Pumping lets several polls pass while the frets are held; the collapsing handler turns
        ' them into one while.
        Pump(0.1)
        Controllers(GH5 & Rest)
        Assert.True(WaitFor(Function() Not Solo.SoloPressed))
        Assert.Equal({"rest", "while", "press", "while", "release"}, Events)
    End Sub

    <Fact>
    Public Sub SaveWritesBothTonesToTheChosenFile()
        Controllers(RB & Rest)
        Dim Window = Launch()
        Window.tsGuitar.Tone = New Tone With {.Note = 5, .Octave = 3}
        Window.tsSolo.Tone = New Tone With {.Note = 11, .Octave = 0}
        ' A fresh Guid name keeps the file from clashing with anything else in the temp folder.
        Dim Saved = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".syn")
        ' Answer must start its timer before the click: the Save As dialog is modal, so
        ' PerformClick returns only once it closes, and the timer ticks inside the dialog's
        ' message loop.
        Answer("Save As", Typing(Saved), "Save")
        Window.btnSave.PerformClick()

        Using Stream = File.OpenRead(Saved)
            ' The saved file is expected to hold one Program.Settings object in BinaryFormatter
            ' form, with both tones.
            Dim Settings = DirectCast(New BinaryFormatter().Deserialize(Stream), Program.Settings)
            Assert.Equal(Window.tsGuitar.Tone, Settings.Guitar)
            Assert.Equal(Window.tsSolo.Tone, Settings.Solo)
        End Using
        File.Delete(Saved)
    End Sub

    <Fact>
    Public Sub LoadSetsBothToneSelectorsFromTheChosenFile()
        Dim Loaded = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".syn")
        Using Stream = File.Create(Loaded)
            ' The file is written before Launch in the same form that Save is expected to produce
            ' in the test above.
            Call New BinaryFormatter().Serialize(Stream, New Program.Settings With {
                .Guitar = New Tone With {.Note = 7, .Octave = 4}, .Solo = New Tone With {.Note = 2, .Octave = 5}})
        End Using
        Controllers(RB & Rest)
        Dim Window = Launch()
        Answer("Open", Typing(Loaded), "Open")
        Window.btnLoad.PerformClick()

        Assert.Equal(New Tone With {.Note = 7, .Octave = 4}, Window.tsGuitar.Tone)
        Assert.Equal(New Tone With {.Note = 2, .Octave = 5}, Window.tsSolo.Tone)
        File.Delete(Loaded)
    End Sub

    <Fact>
    Public Sub ToneSelectorPicksANoteFromAToGSharpAndAnOctaveFromZeroToFive()
        Controllers(GH & Rest)
        Dim Selector = Launch().tsGuitar
        Dim Notes = Selector.Controls.OfType(Of ComboBox).Single()
        Dim Octave = Selector.Controls.OfType(Of NumericUpDown).Single()
        ' Index 3 is C, as the other tests use it, and index 11 is the last note.
        Assert.Equal({"A", "A♯/B♭", "B", "C", "C♯/D♭", "D", "D♯/E♭", "E", "F", "F♯/G♭", "G", "G#/A♭"}, Notes.Items.Cast(Of String))
        ' NumericUpDown bounds are Decimal, hence the D literals.
        Assert.Equal({0D, 5D}, {Octave.Minimum, Octave.Maximum})

        Notes.SelectedIndex = 11
        Octave.Value = 5
        Assert.Equal(New Tone With {.Note = 11, .Octave = 5}, Selector.Tone)
        ' Setting Tone moves both controls back, so the selector works in both directions.
        Selector.Tone = New Tone With {.Note = 3, .Octave = 0}
        Assert.Equal({"C", "0"}, {Notes.Text, Octave.Text})
    End Sub

End Class
