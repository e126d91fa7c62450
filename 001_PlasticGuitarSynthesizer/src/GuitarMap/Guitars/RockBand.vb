' Maps another controller layout onto Generic and adds two inputs of its own. The solo flag
' follows device button 6, with the same press, while and release events as the other buttons. A
' five-position switch is read from the Rz axis each tick, and OnSwitchIndexChanged reports it
' only when its index changes.
Namespace GuitarMap.Guitars
    Public Class RockBand
        Inherits Generic

#Region "Events"
        Public Event OnSoloPress()
        Public Event WhileSoloPressed()
        Public Event OnSoloRelease()

        Public Event OnSwitchIndexChanged(Index As Integer)
#End Region

#Region "Constructor"
        Public Sub New(ByVal GuitarController As Microsoft.DirectX.DirectInput.Device)
            MyBase.New(GuitarController)
        End Sub
#End Region

#Region "Button Mapping"
        Private ButtonMapping As List(Of ButtonMap)
        Protected Overrides Function GetButtonMapping() As ButtonMap()
            If ButtonMapping Is Nothing Then
                ButtonMapping = New List(Of ButtonMap)
                ButtonMapping.Add(New ButtonMap With {.index = 1, .Button = Button_Type.Green})
                ButtonMapping.Add(New ButtonMap With {.index = 2, .Button = Button_Type.Red})
                ' Yellow and Blue sit on device buttons 3 and 0, the reverse of the GuitarHero
                ' class layout.
                ButtonMapping.Add(New ButtonMap With {.index = 3, .Button = Button_Type.Yellow})
                ButtonMapping.Add(New ButtonMap With {.index = 0, .Button = Button_Type.Blue})
                ButtonMapping.Add(New ButtonMap With {.index = 4, .Button = Button_Type.Orange})
                ButtonMapping.Add(New ButtonMap With {.index = 5, .Button = Button_Type.StarPower})
                ButtonMapping.Add(New ButtonMap With {.index = 8, .Button = Button_Type.Select})
                ButtonMapping.Add(New ButtonMap With {.index = 9, .Button = Button_Type.Start})
                ButtonMapping.Add(New ButtonMap With {.index = 12, .Button = Button_Type.PS})
            End If
            Return ButtonMapping.ToArray
        End Function
#End Region

#Region "Whammy Specifics"
        Protected Overrides Function GetWhammyRest() As Integer
            ' This whammy rest differs from the GuitarHero class value of 32767; values between
            ' this and 65535 raise Whammy.
            Return 32511
        End Function

        Protected Overrides Function GetWhammyMax() As Integer
            Return 65535
        End Function
#End Region

#Region "Solo"
        Public ReadOnly Property SoloPressed() As Boolean
            Get
                ' Reading this runs the tick logic, so reading it can raise the solo events
                ' itself; read from within those events, it gives the state as it stands.
                If Not InSoloTick Then SoloTimer_Tick()
                Return _SoloPressed
            End Get
        End Property

        Private _SoloPressed As Boolean
        ''' <summary>
        ''' Set only while SoloTimer_Tick runs, so a handler that reads SoloPressed from a solo
        ''' event does not re-enter the tick.
        ''' </summary>
        Private InSoloTick As Boolean

        Private Sub SoloTimer_Tick() Handles MyBase.GuitarTimerTick
            InSoloTick = True
            If Me.GuitarController.CurrentJoystickState.GetButtons()(6) = 0 Then
                If _SoloPressed = True Then
                    _SoloPressed = False
                    RaiseEvent OnSoloRelease()
                End If
            Else
                RaiseEvent WhileSoloPressed()
                If Not _SoloPressed Then
                    _SoloPressed = True
                    RaiseEvent OnSoloPress()
                End If
            End If
            InSoloTick = False
        End Sub
#End Region

#Region "Switch Timer"
        Public ReadOnly Property SwitchIndex() As Integer
            Get
                Return _SwitchIndex
            End Get
        End Property

        ''' <summary>
        ''' Starts at -1, so the first reading always raises OnSwitchIndexChanged, even one at the
        ''' rest value.
        ''' </summary>
        Private _SwitchIndex As Integer = -1

        Private Sub SwitchTimer_Tick() Handles MyBase.GuitarTimerTick
            ' The index is the number of thresholds the reading exceeds: for example, 0x3000
            ' passes 0x18FF but not 0x4BFF, giving 1. A reading above 0xE595 exceeds all five, so
            ' the loop ends without returning and leaves the index unchanged.
            Dim CurrentSwitchIndex As Byte = 0
            Dim ReadVal As Integer = GuitarController.CurrentJoystickState.Rz
            For Each AnalogValue In {&H18FF, &H4BFF, &H9555, &HB1C6, &HE595}
                If ReadVal <= AnalogValue Then
                    ' 0x7EFF lies between 0x4BFF and 0x9555, so this check is only reached at
                    ' index 2; after the first reading it leaves the current index as it is.
                    If ReadVal = &H7EFF AndAlso _SwitchIndex <> -1 Then
                        'Don't switch when the Slider is Rest (127)!
                        Return
                    ElseIf Not CurrentSwitchIndex = _SwitchIndex Then
                        _SwitchIndex = CurrentSwitchIndex
                        RaiseEvent OnSwitchIndexChanged(CurrentSwitchIndex)
                    End If
                    Return
                Else
                    CurrentSwitchIndex += 1
                End If
            Next
        End Sub
#End Region

    End Class
End Namespace
