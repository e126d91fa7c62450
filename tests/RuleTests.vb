Imports GuitarControls
Imports Program = PlasticGuitarSynthesizer

''' <summary>
''' The rules the jobs rest on: tones, sound, the guitar mappings' readings, StateLinkedList.
''' </summary>
Public Class RuleTests
    Inherits Driver

    <Fact>
    Public Sub RockBandSoloButtonShiftsFromTheSoloNotesTone()
        Controllers(RB & Rest)
        Dim Window = Launch()
        ' Solo tone note 2 is B.
        Window.tsSolo.Tone = New Tone With {.Note = 2, .Octave = 3}
        ' A handler of the solo events reads SoloPressed, as the chord handler does.
        Dim Solo = DirectCast(Guitar(Window), Program.GuitarMap.Guitars.RockBand), Held As Boolean
        AddHandler Solo.WhileSoloPressed, Sub() Held = Solo.SoloPressed
        ' Solo (button 6) and Green: B, octave 3, + 1 is C, 523 Hz, 1046 at double rate.
        Controllers(RB & "  0100001000000  -1  0  32767")
        ' Both conditions are awaited together, since Held is set from a handler during a poll.
        Assert.True(WaitFor(Function() Heard().Contains("frequency 1046") AndAlso Held))
        ' Solo let go, Red instead of Green: A, octave 1, + 2 is B, 123 Hz.
        Controllers(RB & "  0010000000000  -1  0  32767")
        ' The very last line printed must be 246, so no frequency of the solo tone may follow it.
        Assert.True(WaitFor(Function() Heard().Last() = "frequency 246"))
    End Sub

    <Fact>
    Public Sub SoundMakerFrequencyTremoloAndDuration()
        Dim Beeper As New Program.SoundMaker(New Microsoft.DirectX.DirectSound.Device)
        Beeper.SetFrequency(7, 3)
        ' Expected: note 7, octave 3 at 659 Hz; note 0, octave 0 raised to 100; any frequency set
        ' above 32767 held at 32767.
        Assert.Equal(659, Beeper.Frequency)
        Beeper.SetFrequency(0, 0)
        Assert.Equal(100, Beeper.Frequency)
        Beeper.Frequency = 40000
        Assert.Equal(32767, Beeper.Frequency)

        Beeper.Frequency = 1000
        Forget()
        ' Tremolo is expected to be held between factors 1 and 2: -1 prints the base 1000 and 3
        ' prints 2000.
        Beeper.Tremolo = -1
        Beeper.Tremolo = 3
        Assert.Equal({"frequency 1000", "frequency 2000"}, Heard())

        Beeper.Duration = 100
        Beeper.Start()
        Assert.True(Beeper.Playing)
        Assert.True(WaitFor(Function() Not Beeper.Playing AndAlso Heard().Last() = "stop"))
    End Sub

    <Fact>
    Public Sub HatUpAndDownStrumWhileLeftAndRightOnlyPressTheDPad()
        Controllers(GH & Rest)
        Dim Mapping = DirectCast(Guitar(Launch()), Program.GuitarMap.IGuitar)
        Dim Strums As New List(Of String), Pads As New List(Of String)
        AddHandler Mapping.OnStrumPress, Sub(Position) Strums.Add(Position.ToString())
        AddHandler Mapping.OnDPadPress, Sub(Position) Pads.Add(Position.ToString())
        ' Hat readings are hundredths of a degree: 0 up, 9000 right, 18000 down, 27000 left; each
        ' is awaited through its DPad press before the next is written.
        For Each Hat In {0, 9000, 18000, 27000}
            Controllers(GH & "  0000000000000  " & Hat & "  0  32767")
            Dim Before = Pads.Count
            Assert.True(WaitFor(Function() Pads.Count > Before))
        Next
        Assert.Equal({"Up", "Right", "Down", "Left"}, Pads)
        ' Only up and down also count as strums.
        Assert.Equal({"Up", "Down"}, Strums)
    End Sub

    <Fact>
    Public Sub WhammyBelowRestRaisesNoEvent()
        Controllers(RB & Rest)
        Dim Mapping = DirectCast(Guitar(Launch()), Program.GuitarMap.IGuitar)
        Dim Raised As New List(Of Decimal)
        AddHandler Mapping.Whammy, Sub(Percent) Raised.Add(Percent)
        ' Z 32510 raises no Whammy event; 32511 is the lowest that does, with 32511 / 65535, about
        ' 0.4961, compared to 6 places.
        Controllers(RB & "  0000000000000  -1  32510  32767")
        Pump(0.1)
        Assert.Empty(Raised)
        Controllers(RB & "  0000000000000  -1  32511  32767")
        Assert.True(WaitFor(Function() Raised.Any()))
        Assert.Equal(32511D / 65535, Raised.Last(), 6)
    End Sub

    <Fact>
    Public Sub RockBandSwitchBandsAndTheRestReadingThatDoesNotSwitch()
        ' 32511 is the rest reading: it sets the switch only while none is known yet.
        Controllers(RB & "  0000000000000  -1  0  32511")
        Dim Switch = DirectCast(Guitar(Launch()), Program.GuitarMap.Guitars.RockBand)
        ' With no switch known yet, the rest reading 32511 gives index 2.
        Assert.Equal(2, Switch.SwitchIndex)
        ' In decimal: 6399 gives 0 and 6400 gives 1, the first band's edge; 32511 is the rest
        ' reading, so the index stays 1; 58773 and 58774 both give 4; 38229 gives 2.
        For Each Band In {New With {.Rz = &H18FF, .Index = 0}, New With {.Rz = &H1900, .Index = 1},
                          New With {.Rz = &H7EFF, .Index = 1}, New With {.Rz = &HE595, .Index = 4},
                          New With {.Rz = &HE596, .Index = 4}, New With {.Rz = &H9555, .Index = 2}}
            Controllers(RB & "  0000000000000  -1  0  " & Band.Rz)
            Pump(0.1)
            Assert.Equal(Band.Index, Switch.SwitchIndex)
        Next
    End Sub

    <Fact>
    Public Sub StateLinkedListStepsThroughItsItemsAndWrapsAtBothEnds()
        ' AddLast leaves Current on the first item; MovePrevious from the first wraps to the last,
        ' and MoveNext from the last wraps to the first.
        Dim States As New Program.StateLinkedList(Of String)
        For Each Item In {"a", "b", "c"}
            States.AddLast(Item)
        Next
        Assert.Equal("a", States.Current.Value)
        States.MovePrevious()
        Assert.Equal("c", States.Current.Value)
        States.MoveNext()
        Assert.Equal("a", States.Current.Value)
        States.MoveNext()
        Assert.Equal("b", States.Current.Value)
        States.MovePrevious()
        Assert.Equal("a", States.Current.Value)
    End Sub

End Class
