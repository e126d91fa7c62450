' Extends the GuitarHero mapping with solo-section events read from the Rz axis on each shared
' tick; any Rz other than 32767 counts as pressed.
Namespace GuitarMap.Guitars
    Public Class GuitarHero5
        Inherits GuitarHero

#Region "Events"
        Public Event OnSoloPress()
        Public Event WhileSoloPressed()
        Public Event OnSoloRelease()
#End Region

#Region "Constructor"
        Public Sub New(ByVal GuitarController As Microsoft.DirectX.DirectInput.Device)
            MyBase.New(GuitarController)
        End Sub
#End Region

#Region "Solo"
        Public ReadOnly Property SoloPosition() As Integer
            Get
                Return _SoloPosition
            End Get
        End Property

        ''' <summary>
        ''' Stays -1 until the first tick stores a reading.
        ''' </summary>
        Private _SoloPosition As Integer = -1

        Public ReadOnly Property SoloPressed() As Boolean
            Get
                Return _SoloPressed
            End Get
        End Property

        Private _SoloPressed As Boolean

        Public Function SoloRest() As Integer
            Return 32767
        End Function

        Private Sub SoloTimer_Tick() Handles MyBase.GuitarTimerTick
            ' Polls again before reading Rz, on top of the base class poll for the same tick.
            Me.GuitarController.Poll()
            _SoloPosition = GuitarController.CurrentJoystickState.Rz
            ' Uses the same edge logic as the buttons. WhileSoloPressed fires on every pressed
            ' tick and OnSoloPress once after it on the first, while OnSoloRelease fires when Rz
            ' returns to 32767.
            If _SoloPosition = SoloRest() Then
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
        End Sub
#End Region

    End Class
End Namespace
