' Tests of the smaller forms the main window opens: about, register access, the exposure-mode and
' inter-packet delay wizards, plug-ins, Camera Link devices and the script delay, each driven
' through its own controls and handlers as the main window's caller uses it.

Public Class FormsTests

    ' Opens the first simulated camera for control; the caller closes it and the factory.
    Private Shared Function OpenCamera(factory As CFactory) As CCamera
        factory.Open("")
        factory.UpdateCameraList(CFactory.EDriverType.FilterDriver)
        Dim camera = factory.CameraList(0)
        camera.Open()
        Return camera
    End Function

    Private Shared Function Find(Of T As Control)(f As Form, name As String) As T
        Return CType(f.Controls.Find(name, True)(0), T)
    End Function

    <Fact>
    Public Sub AboutShowsTheProgramsNameAndVersion()
        Using about As New AboutBox1()
            about.Show()
            Assert.Equal("TelriVex", Find(Of Label)(about, "productNameLabel").Text)
            Assert.Contains(GetType(AboutBox1).Assembly.GetName().Version.ToString(), Find(Of Label)(about, "versionLabel").Text)
        End Using
    End Sub

    <Fact>
    Public Sub RegisterIsWrittenAndReadBackAtAHexAddress()
        Dim factory As New CFactory()
        Dim camera = OpenCamera(factory)
        Try
            Using f As New RegisterAccessForm(Nothing)
                f.Show()
                f.SetCamera(camera)
                Find(Of TextBox)(f, "addressTextBox").Text = "0x0938"
                Find(Of TextBox)(f, "valueTextBox").Text = "0x1F40"
                Find(Of Button)(f, "writeButton").PerformClick()
                Find(Of TextBox)(f, "valueTextBox").Text = "0"
                Find(Of Button)(f, "readButton").PerformClick()
                Assert.Equal("0x00001F40", Find(Of TextBox)(f, "valueTextBox").Text)
            End Using
            ' The register behind GevHeartbeatTimeout.
            Assert.Equal(8000L, Convert.ToInt64(camera.GetNode("GevHeartbeatTimeout").Value))
        Finally
            camera.Close()
            factory.Close()
        End Try
    End Sub

    <Fact>
    Public Sub InterPacketDelayStartsAtGevSCPDWithinItsRangeAndIsWritten()
        Dim factory As New CFactory()
        Dim camera = OpenCamera(factory)
        Try
            Dim node = camera.GetNode("GevSCPD")
            node.Value = 2500L
            Dim start As Decimal, maximum As Decimal
            ' As the wizard button does: the node is written only on OK.
            Using f As New InterPacketDelayForm(camera)
                AddHandler f.Shown, Sub()
                                        Dim box = Find(Of NumericUpDown)(f, "delayNumericUpDown")
                                        start = box.Value
                                        maximum = box.Maximum
                                        box.Value = 4000
                                        Find(Of Button)(f, "okButton").PerformClick()
                                    End Sub
                If f.ShowDialog() = DialogResult.OK Then
                    node.Value = f.InterPacketDelay
                End If
            End Using
            Assert.Equal(2500D, start)
            Assert.Equal(Convert.ToDecimal(node.Max), maximum)
            Assert.Equal(4000L, Convert.ToInt64(node.Value))
        Finally
            camera.Close()
            factory.Close()
        End Try
    End Sub

    <Fact>
    Public Sub ExposureModeWizardSetsTheCamerasExposureMode()
        Dim factory As New CFactory()
        Dim camera = OpenCamera(factory)
        Try
            Using f As New ELVIMEXTriggerWizardForm(Nothing, camera)
                f.Show()
                Dim combo = Find(Of ComboBox)(f, "exposureModeComboBox")
                Dim other = combo.Items.Cast(Of String)().First(Function(entry) entry <> combo.Text)
                combo.SelectedItem = other
                Invoke(f, "exposureModeComboBox_SelectionChangeCommitted", combo, EventArgs.Empty)
                Assert.Equal(other, camera.GetNode("ExposureMode").Value.ToString())
            End Using
        Finally
            camera.Close()
            factory.Close()
        End Try
    End Sub

    <Fact>
    Public Sub PluginsListsTheAssembliesInTheSearchPath()
        Dim folder = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        File.Copy(GetType(FactAttribute).Assembly.Location, Path.Combine(folder, "plugin.dll"))
        File.WriteAllText(Path.Combine(folder, "native.dll"), "not an assembly")
        Try
            Using f As New PluginContainerForm(Nothing, folder)
                Dim list = Find(Of ListView)(f, "pluginListView")
                Assert.Equal(1, list.Items.Count)
                Assert.Equal(GetType(FactAttribute).Assembly.GetName().Name, list.Items(0).Text)
            End Using
        Finally
            Directory.Delete(folder, True)
        End Try
    End Sub

    <Fact>
    Public Sub CameraLinkDialogProbesAndHandsBackThePortChoices()
        ' As configureCameraLinkDevicesToolStripMenuItem_Click does.
        ConfigureCameraLinkDevices.ShowCameraLinkWarningDialog = False
        Dim result As DialogResult
        Dim devices As CamerLinkDevicePropertiesCollection = Nothing
        Using f As New ConfigureCameraLinkDevices(Nothing)
            ConfigureCameraLinkDevices.UseComPorts = False
            ConfigureCameraLinkDevices.UseFramegrabberPorts = True
            AddHandler f.Shown, Sub()
                                    Find(Of CheckBox)(f, "useComPortsCheckBox").Checked = True
                                    Find(Of Button)(f, "probeButton").PerformClick()
                                    devices = CType(Find(Of PropertyGrid)(f, "devicesPropertyGrid").SelectedObject, CameraLinkSettings).CamerLinkDevicePropertiesList
                                    If devices.Count > 0 Then devices(0).CurrentBaudRate = "115200"
                                    Find(Of Button)(f, "okButton").PerformClick()
                                End Sub
            result = f.ShowDialog()
        End Using
        Assert.Equal(DialogResult.OK, result)
        Assert.Equal("EVX-CL2000M", devices.Cast(Of CamerLinkDeviceProperties)().Single().ShortDeviceID)
        ' The device reports the rate its port was set to first.
        Dim rates As New List(Of String)
        Elvimex_FactoryWrapper.J_CL_ProbePort(devices(0).Port, "", "", rates)
        Assert.Equal("115200", rates(0))
        Assert.True(ConfigureCameraLinkDevices.UseComPorts)
        Assert.True(ConfigureCameraLinkDevices.UseFramegrabberPorts)
        Assert.False(ConfigureCameraLinkDevices.IsProbing())
        Assert.False(ConfigureCameraLinkDevices.GetAutoProbeError())
    End Sub

    <Fact>
    Public Sub ActionCommandTriggersOnlyTheCameraWhoseKeysAndMaskMatch()
        Dim factory As New CFactory()
        factory.Open("")
        factory.UpdateCameraList(CFactory.EDriverType.FilterDriver)
        Dim cameras = factory.CameraList.Take(2).ToList()
        Try
            For Each c In cameras
                c.Open()
                c.GetNode("TriggerMode").Value = "On"
                c.GetNode("TriggerSource").Value = "Action1"
                c.GetNode("ActionDeviceKey").Value = &H1234L
                c.GetNode("ActionGroupMask").Value = 2L
                c.StartImageAcquisition(False, 4, 0)
            Next
            cameras(0).GetNode("ActionGroupKey").Value = 7L
            cameras(1).GetNode("ActionGroupKey").Value = 8L
            Using f As New ActionCommandForm(factory)
                f.Show()
                Find(Of TextBox)(f, "deviceKeyTextBox").Text = "0x1234"
                Find(Of TextBox)(f, "groupKeyTextBox").Text = "0x7"
                Find(Of TextBox)(f, "groupMaskTextBox").Text = "0x3"
                Find(Of Button)(f, "sendButton").PerformClick()
            End Using
            Assert.True(PumpUntil(Function() cameras(0).IsLastFrameAvailable, 3))
            PumpUntil(Function() False, 0.5)
            Assert.False(cameras(1).IsLastFrameAvailable)
        Finally
            For Each c In cameras
                c.StopImageAcquisition()
                c.GetNode("TriggerMode").Value = "Off"
                c.GetNode("TriggerSource").Value = "Software"
                c.Close()
            Next
            factory.Close()
        End Try
    End Sub

    <Fact>
    Public Sub ScriptDelayIsAppendedInMilliseconds()
        Dim script As New CCamera.Script()
        ' As addScriptDelayToolStripMenuItem_Click does while a script is recorded.
        Using f As New AddDelayForm()
            AddHandler f.Shown, Sub()
                                    Find(Of NumericUpDown)(f, "delayNumericUpDown").Value = 250
                                    Find(Of Button)(f, "okButton").PerformClick()
                                End Sub
            If f.ShowDialog() = DialogResult.OK Then
                script.AppendDelay(f.DelayMs)
            End If
        End Using
        Assert.Equal("250", script.CommandList.Last().FeatureValue)
    End Sub

End Class
