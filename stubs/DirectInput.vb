' Stand-in for Managed DirectX's DirectInput: no device is opened. The game controllers are the lines
' of the plain text file that the environment variable JOYSTICKS names, read again on every
' GetDevices and every Poll. One controller a line: its instance name, then its state as four
' fields, buttons as a row of 0 and 1 by button number, the point-of-view hat (hundredths of a degree,
' -1 centred), the Z axis and the Rz axis:
'   Guitar Hero5 for PlayStation 3  0100000  18000  0  32767
Imports System.IO
Imports System.Security.Cryptography
Imports System.Text

Namespace Global.Microsoft.DirectX.DirectInput

    Public Enum DeviceClass
        GameController
    End Enum

    Public Enum EnumDevicesFlags
        AllDevices
        AttachedOnly
    End Enum

    Public Structure DeviceInstance
        Public InstanceGuid As Guid
        Public InstanceName As String
    End Structure

    ''' <summary>
    ''' A fresh list on each GetDevices, so Reset has no position to rewind.
    ''' </summary>
    Public Class DeviceList
        Inherits List(Of DeviceInstance)

        Public Sub Reset()
        End Sub
    End Class

    Public Class JoystickState
        Private ReadOnly Buttons(127) As Byte
        Private ReadOnly PointOfView() As Integer = {-1, -1, -1, -1}
        Public ReadOnly Z As Integer
        Public ReadOnly Rz As Integer = 32767

        Friend Sub New()
        End Sub

        ''' <summary>
        ''' Reads the four state fields of a controller's line.
        ''' </summary>
        Friend Sub New(ByVal Fields() As String)
            For i = 0 To Fields(0).Length - 1
                If Fields(0)(i) <> "0"c Then Buttons(i) = 128
            Next
            PointOfView(0) = Integer.Parse(Fields(1))
            Z = Integer.Parse(Fields(2))
            Rz = Integer.Parse(Fields(3))
        End Sub

        Public Function GetButtons() As Byte()
            Return CType(Buttons.Clone(), Byte())
        End Function

        Public Function GetPointOfView() As Integer()
            Return CType(PointOfView.Clone(), Integer())
        End Function
    End Class

    Public NotInheritable Class Manager
        Private Sub New()
        End Sub

        Public Shared Function GetDevices(ByVal DeviceClass As DeviceClass, ByVal Flags As EnumDevicesFlags) As DeviceList
            Dim Devices As New DeviceList
            For Each Controller In ReadControllers()
                Devices.Add(Controller.Key)
            Next
            Return Devices
        End Function

        ''' <summary>
        ''' The controllers of the JOYSTICKS file with their states, in file order. The last four
        ''' fields of a line are the state; the rest is the name, whose hash gives the instance
        ''' Guid, so the same name keeps its Guid across reads.
        ''' </summary>
        Friend Shared Function ReadControllers() As List(Of KeyValuePair(Of DeviceInstance, JoystickState))
            Dim Controllers As New List(Of KeyValuePair(Of DeviceInstance, JoystickState))
            Dim FileName = Environment.GetEnvironmentVariable("JOYSTICKS")
            If String.IsNullOrEmpty(FileName) OrElse Not File.Exists(FileName) Then Return Controllers
            For Each Line In File.ReadAllLines(FileName)
                Dim Fields = Line.Split(New Char() {" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
                If Fields.Length < 5 Then Continue For
                Dim Name = String.Join(" ", Fields, 0, Fields.Length - 4)
                Using Hasher = MD5.Create()
                    Dim Instance As New DeviceInstance With {
                        .InstanceName = Name,
                        .InstanceGuid = New Guid(Hasher.ComputeHash(Encoding.UTF8.GetBytes(Name)))}
                    Controllers.Add(New KeyValuePair(Of DeviceInstance, JoystickState)(
                        Instance, New JoystickState(Fields.Skip(Fields.Length - 4).ToArray())))
                End Using
            Next
            Return Controllers
        End Function
    End Class

    Public Class Device
        Private ReadOnly InstanceGuid As Guid
        Private State As JoystickState

        Public Sub New(ByVal InstanceGuid As Guid)
            Me.InstanceGuid = InstanceGuid
            Poll()
        End Sub

        Public Sub Acquire()
        End Sub

        ''' <summary>
        ''' Reads the controller's line again; a controller whose line is gone reads as at rest.
        ''' </summary>
        Public Sub Poll()
            State = New JoystickState
            For Each Controller In Manager.ReadControllers()
                If Controller.Key.InstanceGuid = InstanceGuid Then State = Controller.Value
            Next
        End Sub

        Public ReadOnly Property CurrentJoystickState() As JoystickState
            Get
                Return State
            End Get
        End Property
    End Class

End Namespace
