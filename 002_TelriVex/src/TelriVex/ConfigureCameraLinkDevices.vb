Namespace TelriVex
''' <summary>
''' The Camera Link devices found on the serial ports of the SDK's Camera Link transport layer
''' (frame grabber ports and/or the PC's COM ports), with the baud rate each one uses. The start-up
''' code probes through the Shared members; the dialog shows the devices found in a grid, probes
''' again, and on OK keeps the port choices and hands each device's baud rate to the SDK.
''' </summary>
Public Partial Class ConfigureCameraLinkDevices
    Inherits Form

    Public Shared ShowCameraLinkWarningDialog As Boolean
    Public Shared UseComPorts As Boolean
    Public Shared UseFramegrabberPorts As Boolean
    ''' <summary>Devices found by AutoProbe start with Auto Baud set to this.</summary>
    Public Shared AutomaticallyUseHighestBaudForCameraLink As Boolean

    ' Devices found by the last probe, shared by the start-up probe and the dialog.
    Private Shared myCameraLinkSettings As New CameraLinkSettings()
    Private Shared myProbeThread As System.Threading.Thread
    Private Shared myCancelProbing As Boolean
    Private Shared myAutoProbeError As Boolean

    ' The copy of the devices edited in the grid; OK puts it in place of the shared list.
    Private myEditedSettings As CameraLinkSettings

    Public Sub New(ByVal controlToolForm As Form)
        InitializeComponent()
    End Sub

    ''' <summary>Probes the ports UseComPorts and UseFramegrabberPorts select, in the background.</summary>
    Public Shared Sub AutoProbe()
        StartProbing(UseComPorts, UseFramegrabberPorts)
    End Sub

    Public Shared Function IsProbing() As Boolean
        Return myProbeThread IsNot Nothing AndAlso myProbeThread.IsAlive
    End Function

    ''' <summary>Stops probing after the current port; the devices found so far are kept.</summary>
    Public Shared Sub CancelProbing()
        myCancelProbing = True
    End Sub

    ''' <summary>True when a port of the last probe answered with an error other than a timeout.</summary>
    Public Shared Function GetAutoProbeError() As Boolean
        Return myAutoProbeError
    End Function

    Private Shared Sub StartProbing(ByVal comPorts As Boolean, ByVal framegrabberPorts As Boolean)
        myCancelProbing = False
        myAutoProbeError = False
        myProbeThread = New System.Threading.Thread(AddressOf Probe)
        myProbeThread.IsBackground = True
        myProbeThread.Start(New Boolean() {comPorts, framegrabberPorts})
    End Sub

    ' ports holds the two flags: COM ports, frame grabber ports.
    Private Shared Sub Probe(ByVal ports As Object)
        Dim flags As Boolean() = CType(ports, Boolean())
        Dim found As New CamerLinkDevicePropertiesCollection()
        For Each port As String In Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.J_CL_GetSerialPorts(flags(0), flags(1))
            If myCancelProbing Then Exit For
            Dim deviceID As String = ""
            Dim shortDeviceID As String = ""
            Dim baudRates As New List(Of String)()
            ' A port without a device times out; any other failure is a probe error.
            Dim result As Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.EFactoryError = Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.J_CL_ProbePort(port, deviceID, shortDeviceID, baudRates)
            If result = Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.EFactoryError.Success Then
                Dim device As New CamerLinkDeviceProperties(port, shortDeviceID, AutomaticallyUseHighestBaudForCameraLink, baudRates(0), deviceID, New CameraLinkBaudRates(baudRates))
                found.Add(device)
                Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.J_CL_SetPortBaudRate(port, BaudRateToUse(device))
            ElseIf result <> Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.EFactoryError.Timeout Then
                myAutoProbeError = True
            End If
        Next
        myCameraLinkSettings.CamerLinkDevicePropertiesList = found
    End Sub

    ''' <summary>Auto Baud uses the highest rate the device supports, otherwise the chosen one.</summary>
    Private Shared Function BaudRateToUse(ByVal device As CamerLinkDeviceProperties) As String
        If Not device.AutoBaud Then
            Return device.CurrentBaudRate
        End If
        Dim highest As String = device.CurrentBaudRate
        For Each rate As String In device.SupportedBaudRates.Values
            If CLng(rate) > CLng(highest) Then
                highest = rate
            End If
        Next
        Return highest
    End Function

    Private Sub ConfigureCameraLinkDevices_Load(ByVal sender As Object, ByVal e As EventArgs)
        ' The caller sets the port flags after creating the form, so they are read here.
        useComPortsCheckBox.Checked = UseComPorts
        useFramegrabberPortsCheckBox.Checked = UseFramegrabberPorts
        showWarningCheckBox.Checked = ShowCameraLinkWarningDialog
        ShowDevices()
    End Sub

    ' Fills the grid with copies of the devices, so Cancel leaves the shared list as it was.
    Private Sub ShowDevices()
        myEditedSettings = New CameraLinkSettings()
        For Each device As CamerLinkDeviceProperties In myCameraLinkSettings.CamerLinkDevicePropertiesList
            myEditedSettings.CamerLinkDevicePropertiesList.Add(New CamerLinkDeviceProperties(device))
        Next
        devicesPropertyGrid.SelectedObject = myEditedSettings
        devicesPropertyGrid.ExpandAllGridItems()
    End Sub

    Private Sub probeButton_Click(ByVal sender As Object, ByVal e As EventArgs)
        If ShowCameraLinkWarningDialog Then
            If MessageBox.Show(Me, "Probing sends Camera Link protocol requests on every selected serial port, which can disturb other devices connected to them. Continue?", "Camera Link Warning", MessageBoxButtons.OKCancel, MessageBoxIcon.Warning) <> DialogResult.OK Then
                Return
            End If
        End If
        Cursor.Current = Cursors.WaitCursor
        StartProbing(useComPortsCheckBox.Checked, useFramegrabberPortsCheckBox.Checked)
        While IsProbing()
            Application.DoEvents()
        End While
        Cursor.Current = Cursors.Default
        ShowDevices()
    End Sub

    Private Sub showWarningCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
        ' Kept whether the dialog ends with OK or not.
        ShowCameraLinkWarningDialog = showWarningCheckBox.Checked
    End Sub

    Private Sub okButton_Click(ByVal sender As Object, ByVal e As EventArgs)
        UseComPorts = useComPortsCheckBox.Checked
        UseFramegrabberPorts = useFramegrabberPortsCheckBox.Checked
        myCameraLinkSettings.CamerLinkDevicePropertiesList = myEditedSettings.CamerLinkDevicePropertiesList
        For Each device As CamerLinkDeviceProperties In myCameraLinkSettings.CamerLinkDevicePropertiesList
            Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.J_CL_SetPortBaudRate(device.Port, BaudRateToUse(device))
        Next
    End Sub
End Class
End Namespace
