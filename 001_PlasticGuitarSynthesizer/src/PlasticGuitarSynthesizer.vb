' Lists the attached DirectInput game controllers as InputDevice records, each with a sequence
' number, and offers those without an open GuitarInterface window in a drop-down. A timer polls
' the attached controllers, adding newly seen ones with the next unused number and removing ones
' that have gone. Launching opens a GuitarInterface for the chosen controller and stores it on
' that record, and closing that window clears it again. Both paths rebuild the drop-down. Because
' InputDevice is a structure, each update copies the element out, changes it and writes it back
' into the list.
Imports Microsoft.DirectX.DirectInput
Imports GuitarControls

Partial Public Class PlasticGuitarSynthesizer

    Private WithEvents DeviceCheck As New Timer
    Private WithEvents InputDevices As New List(Of InputDevice)
    Private tbSelect As StateLinkedList(Of TrackBar)
    Public SoundDevice As New Microsoft.DirectX.DirectSound.Device
    Private Sub PlasticGuitarSynthesizer_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        DeviceCheck.Stop()
    End Sub

    Private Sub PlasticGuitarSynthesizer_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            SoundDevice.SetCooperativeLevel(Me, Microsoft.DirectX.DirectSound.CooperativeLevel.Normal)
        Catch ex As Exception
            Throw New Exception("Error creating sound device")
        End Try

        Dim objDevices As DeviceList = _
            Manager.GetDevices(DeviceClass.GameController, EnumDevicesFlags.AllDevices)

        objDevices.Reset()
        Dim n As Integer = 0
        For Each objDevice As DeviceInstance In objDevices

            ' Numbers start at 1 and follow enumeration order.
            n += 1
            InputDevices.Add(New InputDevice With {.Instance = objDevice, .Number = n})

        Next
        DeviceCheck.Start()
        RefreshControllers()

    End Sub
    Private Sub DeviceCheck_Tick() Handles DeviceCheck.Tick
        Dim objDevices As DeviceList = _
            Manager.GetDevices(DeviceClass.GameController, EnumDevicesFlags.AttachedOnly)
        objDevices.Reset()
        Dim deviceNow As New List(Of Guid)
        For Each objDevice As DeviceInstance In objDevices
            deviceNow.Add(objDevice.InstanceGuid)

            ' New devices are detected by InstanceGuid, so a controller already listed keeps its
            ' number.
            If Not (From i In InputDevices Select i.Instance.InstanceGuid).Contains(objDevice.InstanceGuid) Then
                ' Max + 1 gives a number no listed device has, e.g. numbers 1 and 3 give 4; with none
                ' listed, 1.
                Dim newNumber As Integer = (From i In InputDevices Select i.Number).DefaultIfEmpty.Max + 1

                InputDevices.Add(New InputDevice With {.Instance = objDevice, .Number = newNumber})

            End If
        Next
        ' ToList takes a snapshot of the devices to drop first, so the list is not changed while
        ' the query over it is still being enumerated.
        For Each i As InputDevice In (From id As InputDevice In InputDevices Where Not deviceNow.Contains(id.Instance.InstanceGuid)).ToList
            InputDevices.Remove(i)

        Next
    End Sub
    Private Sub RefreshControllers()
        btnLaunch.Enabled = True

        ddlGameControllers.Items.Clear()
        ' Only controllers without an open window are offered.
        For Each i As InputDevice In From id As InputDevice In InputDevices Where id.GuitarInterface Is Nothing
            ddlGameControllers.Items.Add(GuitarCommonName(i))

        Next
        ' Retry calls this method again and repeats the check; Cancel closes the form.
        If InputDevices.Count = 0 Then
            Select Case MessageBox.Show("Please connect a controller", "No Controller", MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation)
                Case Windows.Forms.DialogResult.Retry
                    RefreshControllers()

                Case Windows.Forms.DialogResult.Cancel
                    Me.Close()
            End Select
        ElseIf ddlGameControllers.Items.Count = 0 Then
            ' Every controller already has a window, so launching is disabled and a placeholder
            ' line is shown.
            btnLaunch.Enabled = False
            ddlGameControllers.Items.Add("All controllers in use.")
            ddlGameControllers.SelectedIndex = 0
        Else
            ddlGameControllers.SelectedIndex = 0

        End If
    End Sub
    Private Sub btnLaunch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnLaunch.Click
        For i = 0 To (InputDevices.Count - 1)
            ' The record is found by comparing its display name with the selected text, so the two
            ' must be built by the same function.
            If GuitarCommonName(InputDevices(i)) = ddlGameControllers.SelectedItem Then
                Dim id = InputDevices(i)
                id.GuitarInterface = New GuitarInterface(InputDevices(i))
                id.GuitarInterface.Show()
                AddHandler id.GuitarInterface.FormClosing, AddressOf GuitarInterface_FormClosing
                ' id is a copy of the structure, so the change only counts once it is stored back.
                InputDevices(i) = id
                Exit For

            End If
        Next
        RefreshControllers()

    End Sub
    Private Sub GuitarInterface_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs)
        For i = 0 To (InputDevices.Count - 1)
            ' The record is matched by reference to the form that is closing.
            If InputDevices(i).GuitarInterface Is sender Then
                Dim id = InputDevices(i)
                id.GuitarInterface = Nothing
                InputDevices(i) = id
                Exit For

            End If
        Next
        RefreshControllers()
    End Sub
    Public Function GuitarCommonName(ByVal InputDevice As InputDevice) As String
        ' For example, number 2 with instance name "Pad" gives "Guitar 2 (Pad)".
        Return "Guitar " & InputDevice.Number & " (" & InputDevice.Instance.InstanceName & ")"
    End Function

    Public Structure InputDevice
        Public Instance As DeviceInstance
        Public Number As Integer
        Public GuitarInterface As GuitarInterface

    End Structure

End Class
