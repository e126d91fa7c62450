Imports Program = PlasticGuitarSynthesizer

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The main window: controllers listed, hot-plugged and launched.
''' </summary>
Public Class ProgramTests
    Inherits Driver

    <Fact>
    Public Sub StartListsEachControllerAndLaunchOpensItsWindow()
        ' The application's own loop runs here: the ticker fires inside Run, stops itself first so
        ' it fires once, records what it sees, launches, then closes Main so Run returns and the
        ' asserts follow.
        Controllers(GH & Rest, RB & Rest)
        Dim Seen As String() = Nothing, LaunchEnabled As Boolean, Title As String = Nothing
        Dim Ticker As New Timer With {.Interval = 200}
        AddHandler Ticker.Tick,
            Sub()
                Ticker.Stop()
                Seen = Listed()
                ' Launch must be enabled with the first controller selected; the numbers follow
                ' file order.
                LaunchEnabled = Main.btnLaunch.Enabled And Main.ddlGameControllers.SelectedIndex = 0
                Main.btnLaunch.PerformClick()
                Title = Application.OpenForms.OfType(Of Program.GuitarInterface).Single().Text
                Main.Close()
            End Sub
        Ticker.Start()
        Program.My.MyProject.Application.Run(New String() {})

        Assert.Equal({"Guitar 1 (Guitar Hero for PlayStation 3)", "Guitar 2 (Harmonix Guitar)"}, Seen)
        Assert.True(LaunchEnabled)
        Assert.Equal("Guitar 1 (Guitar Hero for PlayStation 3)", Title)
    End Sub

    <Fact>
    Public Sub NoControllerRetryFindsOneConnectedMeanwhileAndCancelCloses()
        ' An empty file shows the No Controller box at start.
        Controllers()
        ' Retry once a controller is connected, then Cancel the next box: the second start's, or a
        ' second one of the first start should Retry not find the controller.
        Answer("No Controller", Sub(Box) Controllers(RB & Rest), "Retry", "Cancel")
        Main.Show()
        Assert.Equal({"Guitar 1 (Harmonix Guitar)"}, Listed())
        Main.Close()

        Controllers()
        ' Main is captured once because My.Forms hands out a new instance after the old one is
        ' disposed; Cancel is expected to dispose this one.
        Dim Closed = Main
        Closed.Show()
        Assert.True(WaitFor(Function() Closed.IsDisposed))
    End Sub

    <Fact>
    Public Sub HotPluggedControllerGetsTheNextNumberAndADetachedOneIsDropped()
        Controllers("Guitar A" & Rest, "Guitar B" & Rest)
        Main.Show()
        ' A is detached and C attached; half a second of pumping lets the program's timer notice.
        ' B keeps number 2 and C gets 3.
        Controllers("Guitar B" & Rest, "Guitar C" & Rest)
        Pump(0.5)
        Main.btnLaunch.PerformClick()
        Assert.Equal({"Guitar 2 (Guitar B)", "Guitar 3 (Guitar C)"}, Listed())
        Assert.Empty(Application.OpenForms.OfType(Of Program.GuitarInterface))
    End Sub

    <Fact>
    Public Sub LaunchMapsByNameAndListsOnlyControllersWithoutAWindow()
        Controllers(GH5 & Rest, GH & Rest, RB & Rest)
        ' Each Launch opens the controller selected first, so the windows follow file order, each
        ' mapping chosen from the name; only Rock Band shows the solo group.
        Dim Windows = {Launch(), Launch(), Launch()}
        Assert.Equal({"GuitarHero5", "GuitarHero", "RockBand"}, From w In Windows Select Guitar(w).GetType().Name)
        Assert.Equal({False, False, True}, From w In Windows Select w.grbSolo.Visible)
        Assert.Equal({"All controllers in use."}, Listed())
        Assert.False(Main.btnLaunch.Enabled)

        ' Closing the second window brings its controller back to the list under its old number
        ' and enables Launch.
        Windows(1).Close()
        Assert.Equal({"Guitar 2 (Guitar Hero for PlayStation 3)"}, Listed())
        Assert.True(Main.btnLaunch.Enabled)
    End Sub

End Class
