' Describes a guitar input source. Buttons, the strum bar and the D-pad each raise press,
' while-pressed and release events. The whammy raises a percentage and also exposes a current
' position. Star power has its own event, and GetButtons returns an array of button values.
Option Explicit On
Option Strict On
Namespace GuitarMap

    Public Interface IGuitar

#Region " Events "

        Event Whammy(ByVal percent As Decimal)
        Event OnButtonPress(ByVal Button As Button_Type)
        Event WhileButtonPressed(ByVal Button As Button_Type)
        Event OnButtonRelease(ByVal Button As Button_Type)

        Event OnStrumPress(ByVal StrumPosition As Strum_Position)
        Event WhileStrumPressed(ByVal StrumPosition As Strum_Position)
        Event OnStrumRelease(ByVal StrumPosition As Strum_Position)

        Event OnDPadPress(ByVal StrumPosition As Strum_Position)
        Event WhileDPadPressed(ByVal StrumPosition As Strum_Position)
        Event OnDPadRelease(ByVal StrumPosition As Strum_Position)

        Event StarPower()
#End Region

#Region "Properties"
        ReadOnly Property WhammyPosition() As Integer

#End Region

#Region " Functions "
        Function GetButtons() As Button_Type()
#End Region
    End Interface
End Namespace
