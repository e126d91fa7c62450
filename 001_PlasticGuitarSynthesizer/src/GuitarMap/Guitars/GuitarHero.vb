' Gives Generic the button layout and whammy range used by the GuitarHero class.
Namespace GuitarMap.Guitars
    Public Class GuitarHero
        Inherits Generic

#Region "Constructor"
        Public Sub New(ByVal GuitarController As Microsoft.DirectX.DirectInput.Device)
            MyBase.New(GuitarController)
        End Sub
#End Region

#Region "Button Mapping"
        ''' <summary>
        ''' Built on the first call and reused after that; ToArray hands each caller a fresh copy.
        ''' </summary>
        Private ButtonMapping As List(Of ButtonMap)
        Protected Overrides Function GetButtonMapping() As ButtonMap()
            If ButtonMapping Is Nothing Then
                ButtonMapping = New List(Of ButtonMap)
                ' List order sets the order of button events within one tick and of GetButtons
                ' results; here Yellow is device button 0.
                ButtonMapping.Add(New ButtonMap With {.index = 1, .Button = Button_Type.Green})
                ButtonMapping.Add(New ButtonMap With {.index = 2, .Button = Button_Type.Red})
                ButtonMapping.Add(New ButtonMap With {.index = 0, .Button = Button_Type.Yellow})
                ButtonMapping.Add(New ButtonMap With {.index = 3, .Button = Button_Type.Blue})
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
            ' Midpoint of the 0 to 65535 axis, so whammy values scale from about 0.5 at rest up to
            ' 1.0 at full press.
            Return 32767
        End Function

        Protected Overrides Function GetWhammyMax() As Integer
            Return 65535
        End Function
#End Region

    End Class
End Namespace
