' Polls a DirectInput joystick every 5 ms and turns its raw state into guitar events. The private
' timer polls the device, then raises the protected GuitarTimerTick; the button, hat and Z-axis
' handlers here, and any subclass handlers, all listen to it. Each handler compares the new
' reading with state kept from the previous tick. Subclasses supply which device button index is
' which guitar button, plus the whammy rest and maximum.
Namespace GuitarMap.Guitars
    Public MustInherit Class Generic
        Implements IGuitar

#Region "Events"
        ''' <summary>
        ''' On* events fire once per change; While* events fire on every tick, and WhileDPadPressed
        ''' and WhileStrumPressed fire even when the direction is Rest.
        ''' </summary>
        Public Event OnButtonPress(ByVal Button As Button_Type) Implements IGuitar.OnButtonPress
        Public Event OnButtonRelease(ByVal Button As Button_Type) Implements IGuitar.OnButtonRelease
        Public Event OnDPadPress(ByVal Direction As Strum_Position) Implements IGuitar.OnDPadPress
        Public Event OnDPadRelease(ByVal Direction As Strum_Position) Implements IGuitar.OnDPadRelease
        Public Event OnStrumPress(ByVal Direction As Strum_Position) Implements IGuitar.OnStrumPress
        Public Event OnStrumRelease(ByVal Direction As Strum_Position) Implements IGuitar.OnStrumRelease

        Public Event WhileDPadPressed(ByVal Direction As Strum_Position) Implements IGuitar.WhileDPadPressed
        Public Event WhileStrumPressed(ByVal Direction As Strum_Position) Implements IGuitar.WhileStrumPressed
        Public Event StarPower() Implements IGuitar.StarPower
        Public Event Whammy(ByVal Position As Decimal) Implements IGuitar.Whammy
        Public Event WhileButtonPressed(ByVal Button As Button_Type) Implements IGuitar.WhileButtonPressed
#End Region

#Region "Protected Events"
        Protected Event GuitarTimerTick()
#End Region

#Region "Private Vars"
        ''' <summary>
        ''' Pressed state from the last tick for each device button index, indexed by
        ''' ButtonMap.index rather than Button_Type.
        ''' </summary>
        Private Buttons() As Boolean
        ''' <summary>
        ''' Starting at Rest means a direction already held at startup raises its press event on the
        ''' first tick.
        ''' </summary>
        Private DPadDirection As Strum_Position = Strum_Position.Rest
        Private StrumDirection As Strum_Position = Strum_Position.Rest

        Private WithEvents GuitarTimer As New Timer With {.Interval = 5}
#End Region

#Region "Protected Vars"
        Protected GuitarController As Microsoft.DirectX.DirectInput.Device
#End Region

#Region "Constructor"
        Public Sub New(ByVal GuitarController As Microsoft.DirectX.DirectInput.Device)
            Me.GuitarController = GuitarController
            Me.GuitarController.Acquire()
            GuitarTimer.Start()

            ' Sized from the device's button count; every mapping index must be below it.
            ReDim Buttons(GuitarController.CurrentJoystickState.GetButtons.Length - 1)
        End Sub
#End Region

#Region "GuitarTimer_Tick"
        Private Sub GuitarTimer_Tick() Handles GuitarTimer.Tick
            If GuitarController Is Nothing Then
                ' ¯\_(ツ)_/¯
            Else
                ' Refreshes the device state that every GuitarTimerTick handler then reads through
                ' CurrentJoystickState.
                GuitarController.Poll()
                RaiseEvent GuitarTimerTick()
            End If
        End Sub
#End Region

#Region "ButtonTimer_Tick"
        ''' <summary>
        ''' A zero byte means the button is up. While a button is held, WhileButtonPressed fires
        ''' every tick and OnButtonPress fires only on the first tick, after it. For example, a
        ''' button held for three ticks gives one press and three whiles, then one release on the
        ''' fourth tick.
        ''' </summary>
        Private Sub ButtonTimer_Tick() Handles Me.GuitarTimerTick
            With Me
                For Each Button In .GetButtonMapping
                    If .GuitarController.CurrentJoystickState.GetButtons()(Button.index) = 0 Then
                        If .Buttons(Button.index) = True Then
                            .Buttons(Button.index) = False
                            RaiseEvent OnButtonRelease(Button.Button)
                        End If
                    Else
                        RaiseEvent WhileButtonPressed(Button.Button)
                        If Not .Buttons(Button.index) Then
                            .Buttons(Button.index) = True
                            RaiseEvent OnButtonPress(Button.Button)
                        End If
                    End If
                Next
            End With
        End Sub
#End Region

#Region "DPadTimer_Tick"
        Private Sub DPadTimer_Tick() Handles Me.GuitarTimerTick
            With Me
                Dim JoystickDPad As Strum_Position = Strum_Position.Rest
                Dim JoystickStrum As Strum_Position = Strum_Position.Rest

                ' The hat reading is in hundredths of a degree. Any other value, such as a
                ' diagonal like 4500 or the centred reading, leaves both at Rest, and only up and
                ' down also count as strum.
                Select Case .GuitarController.CurrentJoystickState.GetPointOfView()(0)
                    Case 0
                        JoystickDPad = Strum_Position.Up
                        JoystickStrum = Strum_Position.Up
                    Case 9000
                        JoystickDPad = Strum_Position.Right
                    Case 18000
                        JoystickDPad = Strum_Position.Down
                        JoystickStrum = Strum_Position.Down
                    Case 27000
                        JoystickDPad = Strum_Position.Left
                End Select

                RaiseEvent WhileDPadPressed(JoystickDPad)

                ' A direct change such as Up to Right raises only OnDPadPress(Right), with no
                ' release for Up. A release is raised only when the new reading is Rest, and it
                ' carries the previous direction.
                If JoystickDPad <> .DPadDirection Then
                    If JoystickDPad = Strum_Position.Rest Then
                        RaiseEvent OnDPadRelease(.DPadDirection)
                    Else
                        RaiseEvent OnDPadPress(JoystickDPad)
                    End If
                End If
                RaiseEvent WhileStrumPressed(JoystickStrum)

                If JoystickStrum <> .StrumDirection Then
                    If JoystickStrum = Strum_Position.Rest Then
                        RaiseEvent OnStrumRelease(.StrumDirection)
                    Else
                        RaiseEvent OnStrumPress(JoystickStrum)
                    End If
                End If

                .DPadDirection = JoystickDPad
                .StrumDirection = JoystickStrum
            End With
        End Sub
#End Region

#Region "Whammy"
        ''' <summary>
        ''' Raw Z value from the last tick, not scaled.
        ''' </summary>
        Public ReadOnly Property WhammyPosition() As Integer Implements IGuitar.WhammyPosition
            Get
                Return _Whammy
            End Get
        End Property

        Private _Whammy As Integer = 0

        Private Sub WhammyTimer_Tick() Handles Me.GuitarTimerTick
            With Me
                ._Whammy = .GuitarController.CurrentJoystickState.Z
                Select Case ._Whammy
                    Case 0
                    ' Zero and values outside rest..max raise nothing. The range includes rest, so
                    ' the event fires every tick at rest too: with rest 32767 and max 65535, Z
                    ' 32767 gives about 0.5 and Z 49151 about 0.75.
                    Case Is < .GetWhammyRest, Is > .GetWhammyMax
                    Case Else
                        RaiseEvent Whammy(._Whammy / .GetWhammyMax())
                End Select
            End With
        End Sub
#End Region

#Region "GetButtons"
        ''' <summary>
        ''' Reads the pressed state kept from the last tick without polling, and returns it in
        ''' mapping order.
        ''' </summary>
        Public Function GetButtons() As Button_Type() Implements IGuitar.GetButtons
            Dim ButtonsPressed As New List(Of Button_Type)
            With Me
                For Each Button In .GetButtonMapping
                    If .Buttons(Button.index) Then
                        ButtonsPressed.Add(Button.Button)
                    End If
                Next
            End With
            Return ButtonsPressed.ToArray
        End Function
#End Region

#Region "Class Specific"
        ''' <summary>
        ''' Called on every tick and by GetButtons; each entry pairs a device button index with its
        ''' Button_Type.
        ''' </summary>
        Protected MustOverride Function GetButtonMapping() As ButtonMap()
        Protected MustOverride Function GetWhammyRest() As Integer
        Protected MustOverride Function GetWhammyMax() As Integer
#End Region

    End Class
End Namespace
