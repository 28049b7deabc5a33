' Tests of the main window: each job a user starts, driven through the handlers the controls call,
' on TelriVexForm created and shown as Program does, with the simulated cameras of the SDK stand-in.

Public Class MainFormTests
    Implements IDisposable

    Private ReadOnly form As TelriVexForm

    Public Sub New()
        ' SelectedCamera and the tree's first-selection flag are Shared: a form starts without them.
        SetShared("SelectedCamera", Nothing)
        SetShared("SelectedTreeNodeObject", Nothing)
        form = New TelriVexForm()
        AnswerDialogs(Sub()
                          form.Show()
                          PumpUntil(Function() Tree.Nodes.Count > 0 AndAlso CType(Member(form, "timer4"), Timer).Enabled)
                      End Sub, "Yes")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not form.IsDisposed Then AnswerDialogs(Sub() form.Close(), "No")
        form.Dispose()
    End Sub

    Private Shared Sub SetShared(name As String, value As Object)
        GetType(TelriVexForm).GetField(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).SetValue(Nothing, value)
    End Sub

    Private Function Ctl(Of T)(name As String) As T
        Return CType(Member(form, name), T)
    End Function

    Private ReadOnly Property Tree As TreeView
        Get
            Return Ctl(Of TreeView)("CameraTreeView")
        End Get
    End Property

    Private ReadOnly Property Selected As CCamera
        Get
            Return CType(Member(form, "SelectedCamera"), CCamera)
        End Get
    End Property

    Private ReadOnly Property Bag As PropertyBag
        Get
            Return CType(Ctl(Of PropertyGrid)("FeaturePropertyGrid").SelectedObject, PropertyBag)
        End Get
    End Property

    Private Function Descriptor(name As String) As PropertyDescriptor
        Return Bag.GetProperties(Nothing).Find(name, False)
    End Function

    Private Function ErrorTexts() As List(Of String)
        Dim list = CType(Member(form.myErrorStatusForm, "listView1"), ListView)
        Return list.Items.Cast(Of ListViewItem)().Select(Function(i) i.SubItems(4).Text).ToList()
    End Function

    ' Clicks a tree node with the left button, as the tree raises it.
    Private Sub ClickNode(node As TreeNode)
        Dim b = node.Bounds
        Dim e As New MouseEventArgs(MouseButtons.Left, 1, b.X + 4, b.Y + b.Height \ 2, 0)
        Invoke(form, "CameraTreeView_MouseMove", Tree, e)
        Invoke(form, "CameraTreeView_MouseClick", Tree, e)
    End Sub

    Private Function CameraNode(Optional index As Integer = 0) As TreeNode
        Return Tree.Nodes.Cast(Of TreeNode)().Where(Function(n) TypeOf n.Tag Is CCamera).ElementAt(index)
    End Function

    Private Function OpenFirstCamera() As CCamera
        ClickNode(CameraNode())
        Return Selected
    End Function

    Private Shared Function GridRoot(grid As PropertyGrid) As GridItem
        Dim g = grid.SelectedGridItem
        While g.Parent IsNot Nothing
            g = g.Parent
        End While
        Return g
    End Function

    <Fact>
    Public Sub StartFillsTheTreeWithCamerasAndTheirLayersAndWritesDefaultSettings()
        Dim cameras = Tree.Nodes.Cast(Of TreeNode)().Where(Function(n) TypeOf n.Tag Is CCamera).ToList()
        Assert.Equal(form.factory.CameraList.Count, cameras.Count)
        Assert.True(cameras.Count > 0)
        Dim device = cameras(0).Nodes(0)
        Assert.IsType(Of CLocalDevice)(device.Tag)
        Assert.IsType(Of CInterfaceLayer)(device.Nodes(0).Tag)
        Assert.IsType(Of CTransportLayer)(device.Nodes(0).Nodes(0).Tag)
        Assert.True(File.Exists(Environment.GetEnvironmentVariable("ELVIMEX_SDK_DATA") & "\Settings.xml"))
        Assert.False(form.mySettings.Changes)
    End Sub

    <Fact>
    Public Sub ASecondStartExitsAndLeavesTheFirstRunning()
        Dim data = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(data)
        Dim start As New Diagnostics.ProcessStartInfo("mono", """" & GetType(TelriVexForm).Assembly.Location & """") With {.UseShellExecute = False}
        start.EnvironmentVariables("ELVIMEX_SDK_DATA") = data
        Dim first = Diagnostics.Process.Start(start)
        Try
            ' The first instance writes its settings once its window is built.
            Assert.True(PumpUntil(Function() File.Exists(data & "\Settings.xml"), 120))
            Using second = Diagnostics.Process.Start(start)
                Assert.True(second.WaitForExit(60000))
                Assert.Equal(0, second.ExitCode)
            End Using
            Assert.False(first.HasExited)
        Finally
            first.Kill()
            first.WaitForExit()
            Directory.Delete(data, True)
        End Try
    End Sub

    <Fact>
    Public Sub RefreshShowsWhatTheCameraHoldsNow()
        Dim camera = OpenFirstCamera()
        Dim width = Convert.ToInt64(camera.GetNode("Width").Value)
        camera.GetNode("Width").Value = width - 16
        Ctl(Of ToolStripButton)("RefreshToolStripButton").PerformClick()
        Assert.Equal(width - 16, Convert.ToInt64(Descriptor("Width").GetValue(Bag)))
    End Sub

    <Fact>
    Public Sub SearchForCamerasRebuildsTheTreeFromANewFactory()
        Dim oldFactory = form.factory
        OpenFirstCamera()
        Invoke(form, "searchForCamerasToolStripMenuItem_Click", Nothing, EventArgs.Empty)
        Assert.True(PumpUntil(Function() form.factory IsNot oldFactory AndAlso Tree.Nodes.Count > 0))
        Assert.Same(form.factory.CameraList(0), CameraNode().Tag)
        Assert.Null(Selected)
    End Sub

    <Fact>
    Public Sub SelectingACameraOpensItAndFillsTheGridAndFeatureTree()
        Dim camera = OpenFirstCamera()
        Assert.True(camera.IsOpen)
        Assert.Contains("a) Device Control", Bag.Properties.Cast(Of PropertySpec)().Select(Function(p) p.Category))
        Assert.Equal(Convert.ToInt64(camera.GetNode("Width").Value), Convert.ToInt64(Descriptor("Width").GetValue(Bag)))
        Dim featureTree = Ctl(Of TreeView)("FeatureTreeView")
        Assert.Contains("Image Format Control", featureTree.Nodes(0).Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text))

        ' The layers below the camera show their own settings.
        Dim device = CameraNode().Nodes(0)
        ClickNode(device)
        Assert.Equal(CType(device.Tag, CLocalDevice).AcquisitionBufferCount, Convert.ToUInt32(Descriptor("AcquisitionBufferCount").GetValue(Bag)))
        ClickNode(device.Nodes(0).Nodes(0))
        Assert.NotNull(Descriptor("EnableAutomaticForceIP"))
    End Sub

    <Fact>
    Public Sub AFeatureChangedInTheGridIsWrittenAndSnappedToItsIncrement()
        Dim camera = OpenFirstCamera()
        Dim width = camera.GetNode("Width")
        Dim minimum = Convert.ToInt64(width.Min), increment = Convert.ToInt64(width.Inc)
        Descriptor("Width").SetValue(Bag, minimum + increment + 1)
        Assert.Equal(minimum + increment, Convert.ToInt64(width.Value))
        Assert.Contains(ErrorTexts(), Function(t) t.Contains("is not using the correct increment value"))

        Descriptor("PixelFormat").SetValue(Bag, "Mono10")
        Assert.Equal("Mono10", camera.GetNode("PixelFormat").Value.ToString())
    End Sub

    <Fact>
    Public Sub ValuesOutsideTheLimitsAreClampedWithAWarning()
        Dim camera = OpenFirstCamera()
        Dim width = camera.GetNode("Width"), exposure = camera.GetNode("ExposureTime")
        Descriptor("Width").SetValue(Bag, Convert.ToInt64(width.Max) + 100)
        Assert.Equal(Convert.ToInt64(width.Max), Convert.ToInt64(width.Value))
        Descriptor("Width").SetValue(Bag, 0L)
        Assert.Equal(Convert.ToInt64(width.Min), Convert.ToInt64(width.Value))
        Descriptor("ExposureTime").SetValue(Bag, Convert.ToDouble(exposure.Max) * 2)
        Assert.Equal(Convert.ToDouble(exposure.Max), Convert.ToDouble(exposure.Value))
        Assert.Contains(ErrorTexts(), Function(t) t.Contains("is above maximum value"))
        Assert.Contains(ErrorTexts(), Function(t) t.Contains("is below minimum value"))
    End Sub

    <Fact>
    Public Sub ResetFromTheContextMenuRestoresTheValueTheRowWasBuiltWith()
        Dim camera = OpenFirstCamera()
        Dim grid = Ctl(Of PropertyGrid)("FeaturePropertyGrid")
        Dim original = Convert.ToDouble(camera.GetNode("ExposureTime").Value)
        Descriptor("ExposureTime").SetValue(Bag, If(original = 5000.0, 6000.0, 5000.0))
        grid.Refresh()
        Dim row = GridRoot(grid).GridItems.Cast(Of GridItem)().SelectMany(Function(c) c.GridItems.Cast(Of GridItem)()).First(Function(g) g.PropertyDescriptor IsNot Nothing AndAlso g.PropertyDescriptor.Name = "ExposureTime")
        grid.SelectedGridItem = row
        Dim opening As New CancelEventArgs()
        Invoke(form, "ResetValueContextMenuStrip_Opening", Nothing, opening)
        Assert.False(opening.Cancel)
        Invoke(form, "restoreToolStripMenuItem_Click", Nothing, EventArgs.Empty)
        Assert.Equal(original, Convert.ToDouble(camera.GetNode("ExposureTime").Value))
    End Sub

    <Fact>
    Public Sub SearchFindsFeaturesByPartOfTheirNameInBothGrids()
        OpenFirstCamera()
        Dim text = Ctl(Of ToolStripTextBox)("FeatureSearchTextBox")
        Dim grid = Ctl(Of PropertyGrid)("FeaturePropertyGrid")
        text.Text = "GAIN"
        Assert.Equal(Drawing.Color.LightGreen, text.BackColor)
        Invoke(form, "toolStripSearchButton_Click", Nothing, EventArgs.Empty)
        Assert.Contains("gain", grid.SelectedGridItem.Label.ToLowerInvariant())
        text.Text = "no such feature"
        Assert.Equal(Drawing.Color.Red, text.BackColor)
        Assert.False(Ctl(Of ToolStripButton)("toolStripSearchButton").Enabled)

        Dim nodeText = Ctl(Of ToolStripTextBox)("NodeFeatureSearchTextBox")
        nodeText.Text = "model"
        Assert.Equal(Drawing.Color.LightGreen, nodeText.BackColor)
    End Sub

    <Fact>
    Public Sub VisibilityLevelFiltersTheGridAndReorderPutsTransportLayersOnTop()
        OpenFirstCamera()
        Dim visibility = Ctl(Of ToolStripComboBox)("VisibilityToolStripComboBox")
        Dim categories = Function() Bag.Properties.Cast(Of PropertySpec)().Select(Function(p) p.Category).ToList()
        Assert.Contains(categories(), Function(c) c.EndsWith("LUT Control"))
        visibility.SelectedItem = "conf_vis_Beginner"
        Assert.Equal(Elvimex_FactoryWrapper.EConfVisibility.conf_vis_Beginner, form.mySettings.Visibility)
        Assert.DoesNotContain(categories(), Function(c) c.EndsWith("LUT Control"))

        AnswerDialogs(Sub() Invoke(form, "reorderGentlTreeviewToolStripMenuItem_Click", Nothing, EventArgs.Empty), "Yes")
        Assert.True(PumpUntil(Function() Tree.Nodes.Count > 0 AndAlso TypeOf Tree.Nodes(0).Tag Is CTransportLayer))
        Assert.IsType(Of CCamera)(Tree.Nodes(0).Nodes(0).Nodes(0).Tag)
    End Sub

    <Fact>
    Public Sub CloseFromTheContextMenuClosesTheCameraAndEmptiesTheGrid()
        Dim camera = OpenFirstCamera()
        Invoke(form, "closeSelectedCameraToolStripMenuItem_Click", Nothing, EventArgs.Empty)
        Assert.False(camera.IsOpen)
        Assert.Null(Ctl(Of PropertyGrid)("FeaturePropertyGrid").SelectedObject)
        Assert.Empty(CameraNode().Nodes)
    End Sub

    <Fact>
    Public Sub SettingsDialogChangesAreApplied()
        OpenFirstCamera()
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick,
            Sub()
                Dim dialog = Application.OpenForms.OfType(Of SettingsForm)().FirstOrDefault()
                If dialog Is Nothing OrElse Not dialog.Visible Then Return
                timer.Stop()
                Dim s = CType(Member(dialog, "myCurrentSettingsCopy"), Settings)
                s.Visibility = Elvimex_FactoryWrapper.EConfVisibility.conf_vis_Beginner
                s.ShowToolTips = Not s.ShowToolTips
                dialog.DialogResult = DialogResult.OK
            End Sub
        timer.Start()
        Invoke(form, "SettingsToolStripButton_Click", Nothing, EventArgs.Empty)
        timer.Dispose()
        Assert.Equal(Elvimex_FactoryWrapper.EConfVisibility.conf_vis_Beginner, form.mySettings.Visibility)
        Assert.Equal("conf_vis_Beginner", Ctl(Of ToolStripComboBox)("VisibilityToolStripComboBox").Text)
        Assert.DoesNotContain(Bag.Properties.Cast(Of PropertySpec)(), Function(p) p.Category.EndsWith("LUT Control"))
        Assert.True(form.mySettings.Changes)
    End Sub

    <Fact>
    Public Sub ErrorWindowShowsTheEntriesOfTheJobsAndTheLogFileHasThem()
        OpenFirstCamera()
        Invoke(form, "statusStrip1_DoubleClick", Nothing, EventArgs.Empty)
        Assert.True(form.myErrorStatusForm.Visible)
        Assert.Contains(ErrorTexts(), Function(t) t.StartsWith("Opening "))
        Dim log As String
        Using reader As New StreamReader(New FileStream(Environment.GetEnvironmentVariable("ELVIMEX_SDK_DATA") & "\LogFile01.log", FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
            log = reader.ReadToEnd()
        End Using
        Assert.Contains("Opening ", log)
        form.myErrorStatusForm.Clear()
        Assert.Empty(ErrorTexts())
    End Sub

    <Fact>
    Public Sub NodeInfoButtonTogglesItsWindowAndTipsExplainDisabledButtons()
        Dim button = Ctl(Of ToolStripButton)("NodeInfoToolStripButton")
        button.PerformClick()
        Dim info = CType(Member(form, "myNodeInfoForm"), NodeInfoForm)
        Assert.True(info.Visible)
        info.Close()
        Assert.False(info.Visible)
        Assert.False(button.Checked)

        Dim start = Ctl(Of ToolStripButton)("StartAcquisitionToolStripButton")
        Dim tip As New Skybound.VisualTips.VisualTip()
        Invoke(form, "visualTipProvider1_TipPopup", Nothing, New Skybound.VisualTips.VisualTipEventArgs(start, tip))
        Assert.Equal("Start Acquisition is not available!", tip.DisabledMessage)
    End Sub

    <Fact>
    Public Sub ExitAsksToSaveChangedSettingsAndWritesThem()
        Dim file = Environment.GetEnvironmentVariable("ELVIMEX_SDK_DATA") & "\Settings.xml"
        Dim level = If(form.mySettings.Visibility = Elvimex_FactoryWrapper.EConfVisibility.conf_vis_Guru, Elvimex_FactoryWrapper.EConfVisibility.conf_vis_Expert, Elvimex_FactoryWrapper.EConfVisibility.conf_vis_Guru)
        Ctl(Of ToolStripComboBox)("VisibilityToolStripComboBox").SelectedItem = level.ToString()
        Dim asked = AnswerDialogs(Sub() form.Close(), "Yes")
        Try
            Assert.Contains(asked, Function(a) a.Contains("The Settings has been changed!"))
            Dim saved As New Settings()
            Settings.LoadSettings(saved, file)
            Assert.Equal(level, saved.Visibility)
        Finally
            IO.File.Delete(file)
        End Try
    End Sub

    <Fact>
    Public Sub ExitWithoutChangesAsksNothing()
        Assert.Empty(AnswerDialogs(Sub() form.Close(), "Yes"))
    End Sub

    <Fact>
    Public Sub ACameraThatCannotBeOpenedIsReportedAndNotSelected()
        Dim camera = CType(CameraNode().Tag, CCamera)
        ' Already open through its own object: both the control and the monitor open are refused.
        camera.Open(Elvimex_FactoryWrapper.EDeviceAccessFlags.Monitor, 0UI)
        Dim asked = AnswerDialogs(Sub() Invoke(form, "OpenNewSelectedCamera", camera, False))
        Assert.Contains(asked, Function(a) a.Contains("Access is denied!"))
        Assert.Null(Bag)
        Assert.Null(Selected)
        Dim errors = CType(Member(form.myErrorStatusForm, "listView1"), ListView)
        Assert.Equal(CInt(Elvimex_FactoryDotNET.ElvimexLog4netAppender.LogType.Error), errors.Items(0).ImageIndex)
        Assert.StartsWith("Access is denied!", errors.Items(0).SubItems(4).Text)
        Assert.StartsWith("Access is denied!", Ctl(Of ToolStripStatusLabel)("StatusLabel").Text)
    End Sub

    <Fact>
    Public Sub AnArrowKeyInTheCameraTreeOpensTheCamera()
        Dim camera = CType(CameraNode().Tag, CCamera)
        ClickNode(CameraNode().Nodes(0))
        Invoke(Tree, "OnKeyDown", New KeyEventArgs(Keys.Up))
        Assert.Same(camera, Selected)
        Assert.True(camera.IsOpen)
    End Sub

    <Fact>
    Public Sub ACameraHeldByAnotherConnectionOpensReadOnlyWithItsFeatures()
        Dim other As New CFactory()
        other.Open("")
        other.UpdateCameraList(CFactory.EDriverType.FilterDriver)
        Try
            other.CameraList(0).Open()
            Dim camera = OpenFirstCamera()
            Assert.True(camera.IsReadOnly)
            Assert.Equal(camera.DisplayName & " (ReadOnly)", Ctl(Of ToolStripStatusLabel)("StatusLabel").Text)
            Assert.NotNull(Descriptor("Width"))
        Finally
            other.Close()
        End Try
    End Sub

    <Fact>
    Public Sub AnIntegerRowOfTheDeviceLayerIsSavedWhenEditedInTheGrid()
        Dim device = CameraNode().Nodes(0)
        ClickNode(device)
        Dim grid = Ctl(Of PropertyGrid)("FeaturePropertyGrid")
        Dim row = GridRoot(grid).GridItems.Cast(Of GridItem)().SelectMany(Function(c) c.GridItems.Cast(Of GridItem)()).First(Function(g) g.PropertyDescriptor IsNot Nothing AndAlso g.PropertyDescriptor.Name = "AcquisitionBufferCount")
        ' The grid's own commit of a typed value, which raises PropertyValueChanged.
        Invoke(row, "SetValue", "8", Nothing)
        Dim saved = Path.Combine(Environment.GetEnvironmentVariable("ELVIMEX_SDK_DATA"), "LocalDevices", CType(device.Tag, CLocalDevice).Name & ".xml")
        Assert.Contains("<AcquisitionBufferCount>8</AcquisitionBufferCount>", File.ReadAllText(saved))
    End Sub

    <Fact>
    Public Sub AnOutOfRangeDeviceEditWithNoCameraSelectedIsClampedWithAWarning()
        Dim device = CameraNode().Nodes(0)
        ClickNode(device)
        Assert.Null(Selected)
        Descriptor("AcquisitionBufferCount").SetValue(Bag, 5000L)
        Assert.Equal(1000L, CType(device.Tag, CLocalDevice).AcquisitionBufferCount)
        Assert.Contains(ErrorTexts(), Function(t) t.Contains("'5000'") AndAlso t.Contains("is above maximum value"))
    End Sub

    <Fact>
    Public Sub ShowingACameraWritesPacketResendToItsDeviceNode()
        Dim camera = CType(CameraNode(1).Tag, CCamera)
        Dim device = camera.m_ParentLocalDevice
        Dim node = CNodeHandler.GetNode(device.ItemHandle, "EnablePacketResend")
        device.EnablePacketResend = Not CBool(node.Value)
        form.UpdateGenicamFeatures(camera)
        Assert.Equal(device.EnablePacketResend, CBool(node.Value))
    End Sub

    <Fact>
    Public Sub TheFeatureTreeShowsTheSelectedModuleNotThePreviousCamera()
        OpenFirstCamera()
        Dim device = CameraNode().Nodes(0)
        ClickNode(device)
        Assert.Same(device.Tag, Ctl(Of TreeView)("FeatureTreeView").Nodes(0).Tag)
        Assert.Same(device.Tag, Ctl(Of PropertyGrid)("NodePropertyGridEx").SelectedObject)
    End Sub

    <Fact>
    Public Sub ThePluginWindowNamesTheSelectedCameraAtOnce()
        Dim camera = OpenFirstCamera()
        Invoke(form, "ShowPluginsToolStripButton_Click", Nothing, EventArgs.Empty)
        Assert.Equal("Camera: " & camera.DisplayName, CType(Member(form.myPluginContainerForm, "cameraLabel"), Label).Text)
    End Sub

End Class
