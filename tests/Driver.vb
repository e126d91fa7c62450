Imports Program = PlasticGuitarSynthesizer

''' <summary>
''' Drives the program as its user does: the DirectInput stand-in's controllers file, the
''' program's own forms, and the lines the DirectSound stand-in prints.
''' </summary>
Public MustInherit Class Driver
    Implements IDisposable

    ''' <summary>
    ''' A controller's state at rest: no button, hat centred, Z 0, Rz 32767.
    ''' </summary>
    Protected Const Rest As String = "  0000000000000  -1  0  32767"
    Protected Const GH As String = "Guitar Hero for PlayStation 3"
    Protected Const GH5 As String = "Guitar Hero5 for PlayStation 3"
    Protected Const RB As String = "Harmonix Guitar"

    Private ReadOnly Joysticks As String = Path.GetTempFileName()
    Private ReadOnly Output As TextWriter = Console.Out
    Private ReadOnly Sound As New StringWriter
    Private ReadOnly SoundOut As TextWriter = TextWriter.Synchronized(Sound)

    Protected Sub New()
        Environment.SetEnvironmentVariable("JOYSTICKS", Joysticks)
        Console.SetOut(SoundOut)
    End Sub

    ''' <summary>
    ''' Writes the controllers file aside and renames it over, so that no poll reads it half
    ''' written.
    ''' </summary>
    Protected Sub Controllers(ParamArray Lines() As String)
        File.WriteAllLines(Joysticks & ".new", Lines)
        File.Replace(Joysticks & ".new", Joysticks, Nothing)
    End Sub

    ''' <summary>
    ''' The program's main form, as My.Forms holds it.
    ''' </summary>
    Protected Shared ReadOnly Property Main() As Program.PlasticGuitarSynthesizer
        Get
            Return Program.My.MyProject.Forms.PlasticGuitarSynthesizer
        End Get
    End Property

    Protected Shared Function Listed() As String()
        Return Main.ddlGameControllers.Items.Cast(Of String).ToArray()
    End Function

    ''' <summary>
    ''' Pumps the window messages, so the program's timers tick, until Condition holds.
    ''' </summary>
    Protected Shared Function WaitFor(ByVal Condition As Func(Of Boolean), Optional ByVal Seconds As Double = 5) As Boolean
        Dim Deadline = Date.Now.AddSeconds(Seconds)
        Do Until Condition() OrElse Date.Now > Deadline
            Application.DoEvents()
            Threading.Thread.Sleep(2)
        Loop
        Return Condition()
    End Function

    Protected Shared Sub Pump(ByVal Seconds As Double)
        WaitFor(Function() False, Seconds)
    End Sub

    ''' <summary>
    ''' Shows the main form, presses Launch and gives the guitar window it opened.
    ''' </summary>
    Protected Function Launch() As Program.GuitarInterface
        Main.Show()
        Main.btnLaunch.PerformClick()
        Pump(0.1)
        Forget()
        Return Application.OpenForms.OfType(Of Program.GuitarInterface).Last()
    End Function

    ''' <summary>
    ''' The guitar mapping that a guitar window made for its controller.
    ''' </summary>
    Protected Shared Function Guitar(ByVal Window As Program.GuitarInterface) As Object
        Return GetType(Program.GuitarInterface).GetField("_Guitar", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(Window)
    End Function

    ''' <summary>
    ''' Answers the boxes titled Title, each time one shows, with the next of Buttons; the first
    ''' box gets First done to it before.
    ''' </summary>
    Protected Shared Sub Answer(ByVal Title As String, ByVal First As Action(Of Form), ParamArray Buttons() As String)
        Dim Ticker As New Timer With {.Interval = 300}
        Dim Pressed = 0
        AddHandler Ticker.Tick,
            Sub()
                Dim Box = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(f) f.Text = Title)
                If Box Is Nothing Then Return
                If First IsNot Nothing Then
                    First(Box)
                    First = Nothing
                    Return
                End If
                Pressed += 1
                If Pressed = Buttons.Length Then Ticker.Stop()
                Box.Controls.OfType(Of Button).First(Function(b) b.Text = Buttons(Pressed - 1)).PerformClick()
            End Sub
        Ticker.Start()
    End Sub

    ''' <summary>
    ''' Types FileName into a file dialog's name box.
    ''' </summary>
    Protected Shared Function Typing(ByVal FileName As String) As Action(Of Form)
        Return Sub(Box) Box.Controls.OfType(Of ComboBox).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = FileName
    End Function

    ''' <summary>
    ''' The lines the sound stand-in printed since the last Forget, without its "DirectSound: ".
    ''' </summary>
    Protected Function Heard() As String()
        SyncLock SoundOut
            Return Sound.ToString().Replace("DirectSound: ", "").Split(New Char() {ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries)
        End SyncLock
    End Function

    Protected Sub Forget()
        SyncLock SoundOut
            Sound.GetStringBuilder().Clear()
        End SyncLock
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each Open In Application.OpenForms.Cast(Of Form).Reverse().ToList()
            Open.Close()
        Next
        ' Lets a tone still playing stop here rather than in the next test's hearing.
        Pump(0.3)
        Console.SetOut(Output)
        File.Delete(Joysticks)
    End Sub

End Class
