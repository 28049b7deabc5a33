' Tests of the main window: each job a user starts, driven through the handlers the controls call,
' on TelriVexForm created and shown as Program does, with the simulated cameras of the SDK stand-in.

Public Class MainFormTests
    Implements IDisposable

    ''' <summary>
    ''' The form under test. xUnit builds a new instance of this class for every test method, so
    ''' each test gets its own window and none sees another's selection or grid.
    ''' </summary>
    Private ReadOnly form As TelriVexForm

    Public Sub New()
        ' Each test starts from the state ShowMainWindow leaves: the camera tree is filled and no
        ' camera is selected yet.
        form = ShowMainWindow()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' xUnit calls Dispose after each test even when an assertion threw, so the window is
        ' closed regardless of how the test ended.
        CloseMainWindow(form)
    End Sub

    ''' <summary>
    ''' Looks up a member of the form by its name and casts it with CType. A wrong T throws
    ''' InvalidCastException here, at the lookup, instead of later in the test.
    ''' </summary>
    Private Function Ctl(Of T)(name As String) As T
        Return CType(Member(form, name), T)
    End Function

    Private ReadOnly Property Tree As TreeView
        Get
            ' Read again on every access, like the other properties here, so nothing is cached
            ' between steps of a test that rebuilds the tree.
            Return Ctl(Of TreeView)("CameraTreeView")
        End Get
    End Property

    Private ReadOnly Property Selected As CCamera
        Get
            ' Nothing while no camera is selected. Several tests assert exactly that after a
            ' close, a rescan or a failed open.
            Return CType(Member(form, "SelectedCamera"), CCamera)
        End Get
    End Property

    Private ReadOnly Property Bag As PropertyBag
        Get
            ' CType of Nothing gives Nothing, so this is Nothing when the grid shows no object,
            ' for example after a camera fails to open.
            Return CType(Ctl(Of PropertyGrid)("FeaturePropertyGrid").SelectedObject, PropertyBag)
        End Get
    End Property

    Private Function Descriptor(name As String) As PropertyDescriptor
        ' Matches the feature name exactly and case-sensitively (ignoreCase is False). Find
        ' returns Nothing for an unknown name, so a later SetValue on the result would throw
        ' NullReferenceException.
        Return Bag.GetProperties(Nothing).Find(name, False)
    End Function

    Private Function ErrorTexts() As List(Of String)
        ' Reads the rows the error window itself shows, so the assertions check what the user
        ' would see.
        Dim list = CType(Member(form.myErrorStatusForm, "listView1"), ListView)
        ' Column 4 holds the message text. Warnings below also reads column 3, which holds the
        ' camera name.
        Return list.Items.Cast(Of ListViewItem)().Select(Function(i) i.SubItems(4).Text).ToList()
    End Function

    ' Clicks a tree node with the left button, as the tree raises it.
    Private Sub ClickNode(node As TreeNode)
        ' Bounds are in tree client coordinates. For bounds (20,36,80,16) the point is (24,44),
        ' just inside the left edge of the label and on its vertical middle.
        Dim b = node.Bounds
        Dim e As New MouseEventArgs(MouseButtons.Left, 1, b.X + 4, b.Y + b.Height \ 2, 0)
        ' MouseMove is delivered before MouseClick, with the same arguments, in the order a real
        ' click produces.
        Invoke(form, "CameraTreeView_MouseMove", Tree, e)
        Invoke(form, "CameraTreeView_MouseClick", Tree, e)
    End Sub

    Private Function CameraNode(Optional index As Integer = 0) As TreeNode
        ' Only nodes tagged with a CCamera are counted, so index is among cameras only.
        ' CameraNode(1) is the second camera, and an index past the last camera throws
        ' ArgumentOutOfRangeException.
        Return Tree.Nodes.Cast(Of TreeNode)().Where(Function(n) TypeOf n.Tag Is CCamera).ElementAt(index)
    End Function

    Private Function OpenFirstCamera() As CCamera
        ' Opening happens through the click, not by calling the camera. The return value is
        ' whatever the form then records as selected, which is Nothing if the open failed.
        ClickNode(CameraNode())
        Return Selected
    End Function

    Private Shared Function GridRoot(grid As PropertyGrid) As GridItem
        ' Needs a selected item; if SelectedGridItem were Nothing, reading its Parent would throw.
        ' Below the root come the categories and below those the rows, which is why the callers
        ' use SelectMany over two levels.
        Dim g = grid.SelectedGridItem
        While g.Parent IsNot Nothing
            g = g.Parent
        End While
        Return g
    End Function

    <Fact>
    Public Sub StartFillsTheTreeWithCamerasAndTheirLayersAndWritesDefaultSettings()
        ' Counts only the top nodes that carry cameras. The next assertion keeps the test from
        ' passing when both counts are zero.
        Dim cameras = Tree.Nodes.Cast(Of TreeNode)().Where(Function(n) TypeOf n.Tag Is CCamera).ToList()
        Assert.Equal(form.factory.CameraList.Count, cameras.Count)
        Assert.True(cameras.Count > 0)
        ' Expected chain under each camera, each step being the first child: local device, then
        ' interface layer, then transport layer.
        Dim device = cameras(0).Nodes(0)
        Assert.IsType(Of CLocalDevice)(device.Tag)
        Assert.IsType(Of CInterfaceLayer)(device.Nodes(0).Tag)
        Assert.IsType(Of CTransportLayer)(device.Nodes(0).Nodes(0).Tag)
        Assert.True(File.Exists(Environment.GetEnvironmentVariable("ELVIMEX_SDK_DATA") & "\Settings.xml"))
        ' The default settings written at start do not count as a change.
        ' ExitWithoutChangesAsksNothing depends on this.
        Assert.False(form.mySettings.Changes)
    End Sub

    <Fact>
    Public Sub ASecondStartExitsAndLeavesTheFirstRunning()
        ' A fresh folder for each run, so the two spawned processes share no files with the
        ' in-process window.
        Dim data = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(data)
        ' The assembly path is quoted so a path with spaces stays one argument. UseShellExecute
        ' must be False for the EnvironmentVariables below to reach the child process.
        Dim start As New Diagnostics.ProcessStartInfo("mono", """" & GetType(TelriVexForm).Assembly.Location & """") With {.UseShellExecute = False}
        start.EnvironmentVariables("ELVIMEX_SDK_DATA") = data
        ' The same start info is used for both processes, so they differ only in the order they
        ' start.
        Dim first = Diagnostics.Process.Start(start)
        Try
            ' The first instance writes its settings once its window is built.
            Assert.True(PumpUntil(Function() File.Exists(data & "\Settings.xml"), 120))
            Using second = Diagnostics.Process.Start(start)
                ' Waits up to 60000 ms. A timeout returns False and fails the test instead of
                ' leaving the second process hanging.
                Assert.True(second.WaitForExit(60000))
                ' Exit code 0 shows the second instance quit normally rather than crashing.
                Assert.Equal(0, second.ExitCode)
            End Using
            ' The first instance still running shows that the second instance's exit did not take
            ' it down.
            Assert.False(first.HasExited)
        Finally
            ' Runs even after a failed assertion. WaitForExit comes before the delete so the dead
            ' process no longer holds files in the folder.
            first.Kill()
            first.WaitForExit()
            Directory.Delete(data, True)
        End Try
    End Sub

    <Fact>
    Public Sub RefreshShowsWhatTheCameraHoldsNow()
        Dim camera = OpenFirstCamera()
        ' Value is typed Object, so it goes through Convert.ToInt64 before the arithmetic.
        Dim width = Convert.ToInt64(camera.GetNode("Width").Value)
        ' Written straight to the camera, behind the grid's back, so only the refresh can make the
        ' grid show it. A width of 1280 becomes 1264.
        camera.GetNode("Width").Value = width - 16
        Ctl(Of ToolStripButton)("RefreshToolStripButton").PerformClick()
        Assert.Equal(width - 16, Convert.ToInt64(Descriptor("Width").GetValue(Bag)))
    End Sub

    <Fact>
    Public Sub SearchForCamerasRebuildsTheTreeFromANewFactory()
        ' The rebuild is detected by object identity: the form must hold a different factory
        ' object afterwards.
        Dim oldFactory = form.factory
        OpenFirstCamera()
        Invoke(form, "searchForCamerasToolStripMenuItem_Click", Nothing, EventArgs.Empty)
        ' Polled because the rebuild may finish after the handler returns. Both the new factory
        ' and a filled tree are required.
        Assert.True(PumpUntil(Function() form.factory IsNot oldFactory AndAlso Tree.Nodes.Count > 0))
        Assert.Same(form.factory.CameraList(0), CameraNode().Tag)
        ' The old selection belongs to the old factory, so after the rebuild nothing is selected.
        Assert.Null(Selected)
    End Sub

    <Fact>
    Public Sub SelectingACameraOpensItAndFillsTheGridAndFeatureTree()
        Dim camera = OpenFirstCamera()
        Assert.True(camera.IsOpen)
        Assert.Contains("a) Device Control", Bag.Properties.Cast(Of PropertySpec)().Select(Function(p) p.Category))
        ' The grid row holds the camera's live value, compared as Int64 on both sides.
        Assert.Equal(Convert.ToInt64(camera.GetNode("Width").Value), Convert.ToInt64(Descriptor("Width").GetValue(Bag)))
        Dim featureTree = Ctl(Of TreeView)("FeatureTreeView")
        ' The root of the feature tree stands for the camera, and its children are the feature
        ' categories.
        Assert.Contains("Image Format Control", featureTree.Nodes(0).Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text))

        ' The layers below the camera show their own settings.
        Dim device = CameraNode().Nodes(0)
        ' Clicking the local device replaces the grid content with that device's own settings. The
        ' value is compared as UInt32, the type the device property has.
        ClickNode(device)
        Assert.Equal(CType(device.Tag, CLocalDevice).AcquisitionBufferCount, Convert.ToUInt32(Descriptor("AcquisitionBufferCount").GetValue(Bag)))
        ' Device, then interface, then transport: this clicks the transport layer, whose grid
        ' offers EnableAutomaticForceIP.
        ClickNode(device.Nodes(0).Nodes(0))
        Assert.NotNull(Descriptor("EnableAutomaticForceIP"))
    End Sub

    <Fact>
    Public Sub AFeatureChangedInTheGridIsWrittenAndSnappedToItsIncrement()
        Dim camera = OpenFirstCamera()
        Dim width = camera.GetNode("Width")
        Dim minimum = Convert.ToInt64(width.Min), increment = Convert.ToInt64(width.Inc)
        ' Worked example: Min 64 and Inc 16 give a write of 81. The value is stored as 80, the
        ' nearest step at or below, and a warning is logged rather than the write being refused.
        Descriptor("Width").SetValue(Bag, minimum + increment + 1)
        Assert.Equal(minimum + increment, Convert.ToInt64(width.Value))
        Assert.Contains(ErrorTexts(), Function(t) t.Contains("is not using the correct increment value"))

        ' An enumeration feature is written as its entry name and read back through ToString.
        Descriptor("PixelFormat").SetValue(Bag, "Mono10")
        Assert.Equal("Mono10", camera.GetNode("PixelFormat").Value.ToString())
    End Sub

    <Fact>
    Public Sub ValuesOutsideTheLimitsAreClampedWithAWarning()
        Dim camera = OpenFirstCamera()
        Dim width = camera.GetNode("Width"), exposure = camera.GetNode("ExposureTime")
        ' Max + 100 is stored as Max. A write of 0 is stored as Min. A double exposure of twice
        ' Max is stored as Max. Each clamp adds a warning.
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
    Public Sub AWriteTheCameraRefusesLeavesTheValueAndIsReported()
        Dim camera = OpenFirstCamera()
        ' Value is Object, so Assert.Equal below compares the two values with Equals.
        Dim mac = camera.GetNode("GevMACAddress").Value
        ' The camera refuses this write. The form catches the exception, logs it with a fixed
        ' prefix and leaves the value as it was.
        Descriptor("GevMACAddress").SetValue(Bag, &H1122334455L)
        Assert.Equal(mac, camera.GetNode("GevMACAddress").Value)
        Assert.Contains(ErrorTexts(), Function(t) t.StartsWith("Warning: Exception thrown during write of Value of Node 'GevMACAddress': "))
    End Sub

    <Fact>
    Public Sub ResetFromTheContextMenuRestoresTheValueTheRowWasBuiltWith()
        Dim camera = OpenFirstCamera()
        Dim grid = Ctl(Of PropertyGrid)("FeaturePropertyGrid")
        Dim original = Convert.ToDouble(camera.GetNode("ExposureTime").Value)
        ' Picks 5000 unless the value already is 5000, so the write always changes it. An original
        ' of 5000 becomes 6000.
        Descriptor("ExposureTime").SetValue(Bag, If(original = 5000.0, 6000.0, 5000.0))
        ' Refreshed so the grid items are rebuilt with the new value before the row is searched
        ' for.
        grid.Refresh()
        Dim row = GridRoot(grid).GridItems.Cast(Of GridItem)().SelectMany(Function(c) c.GridItems.Cast(Of GridItem)()).First(Function(g) g.PropertyDescriptor IsNot Nothing AndAlso g.PropertyDescriptor.Name = "ExposureTime")
        ' Reset acts on the selected grid item, so the row is selected before the menu opens.
        grid.SelectedGridItem = row
        Dim opening As New CancelEventArgs()
        ' The handler leaves Cancel False when the selected row can be reset, so the menu is
        ' offered.
        Invoke(form, "ResetValueContextMenuStrip_Opening", Nothing, opening)
        Assert.False(opening.Cancel)
        Invoke(form, "restoreToolStripMenuItem_Click", Nothing, EventArgs.Empty)
        ' Restore goes back to the value the row held when the bag was built, before the SetValue
        ' above.
        Assert.Equal(original, Convert.ToDouble(camera.GetNode("ExposureTime").Value))
    End Sub

    <Fact>
    Public Sub SearchFindsFeaturesByPartOfTheirNameInBothGrids()
        OpenFirstCamera()
        Dim text = Ctl(Of ToolStripTextBox)("FeatureSearchTextBox")
        Dim grid = Ctl(Of PropertyGrid)("FeaturePropertyGrid")
        ' Upper-case GAIN still matches lower-case labels: the match is on part of the name,
        ' ignoring case. Green means at least one feature matches.
        text.Text = "GAIN"
        Assert.Equal(Drawing.Color.LightGreen, text.BackColor)
        Invoke(form, "toolStripSearchButton_Click", Nothing, EventArgs.Empty)
        ' The search button moves the grid's selection to a matching row.
        Assert.Contains("gain", grid.SelectedGridItem.Label.ToLowerInvariant())
        text.Text = "no such feature"
        ' Red with a disabled search button means nothing matches the text.
        Assert.Equal(Drawing.Color.Red, text.BackColor)
        Assert.False(Ctl(Of ToolStripButton)("toolStripSearchButton").Enabled)

        Dim nodeText = Ctl(Of ToolStripTextBox)("NodeFeatureSearchTextBox")
        ' The second search box works the same way on the node side.
        nodeText.Text = "model"
        Assert.Equal(Drawing.Color.LightGreen, nodeText.BackColor)
    End Sub

    <Fact>
    Public Sub VisibilityLevelFiltersTheGridAndReorderPutsTransportLayersOnTop()
        OpenFirstCamera()
        Dim visibility = Ctl(Of ToolStripComboBox)("VisibilityToolStripComboBox")
        ' A lambda, so the categories are read again after the bag is rebuilt for the new
        ' visibility level.
        Dim categories = Function() Bag.Properties.Cast(Of PropertySpec)().Select(Function(p) p.Category).ToList()
        Assert.Contains(categories(), Function(c) c.EndsWith("LUT Control"))
        ' Choosing an item runs the combo's change handler. That stores the level in the settings
        ' and rebuilds the grid without the features above it.
        visibility.SelectedItem = "conf_vis_Beginner"
        Assert.Equal(Elvimex_FactoryWrapper.EConfVisibility.conf_vis_Beginner, form.mySettings.Visibility)
        Assert.DoesNotContain(categories(), Function(c) c.EndsWith("LUT Control"))

        ' The reorder asks for confirmation first; Yes is given as the answer.
        AnswerDialogs(Sub() Invoke(form, "reorderGentlTreeviewToolStripMenuItem_Click", Nothing, EventArgs.Empty), "Yes")
        Assert.True(PumpUntil(Function() Tree.Nodes.Count > 0 AndAlso TypeOf Tree.Nodes(0).Tag Is CTransportLayer))
        ' In the reordered tree a transport layer is the top node and the camera sits two levels
        ' below it.
        Assert.IsType(Of CCamera)(Tree.Nodes(0).Nodes(0).Nodes(0).Tag)
    End Sub

    <Fact>
    Public Sub CloseFromTheContextMenuClosesTheCameraAndEmptiesTheGrid()
        Dim camera = OpenFirstCamera()
        ' Closing the camera also removes its layer nodes and clears the grid.
        Invoke(form, "closeSelectedCameraToolStripMenuItem_Click", Nothing, EventArgs.Empty)
        Assert.False(camera.IsOpen)
        Assert.Null(Ctl(Of PropertyGrid)("FeaturePropertyGrid").SelectedObject)
        Assert.Empty(CameraNode().Nodes)
    End Sub

    <Fact>
    Public Sub SettingsDialogChangesAreApplied()
        OpenFirstCamera()
        ' The first action runs on the open dialog and edits its settings copy. The second action
        ' opens the dialog. Setting DialogResult to OK closes it with the changes accepted.
        WhileShown(Of SettingsForm)(Sub(dialog)
                                        Dim s = CType(Member(dialog, "myCurrentSettingsCopy"), Settings)
                                        s.Visibility = Elvimex_FactoryWrapper.EConfVisibility.conf_vis_Beginner
                                        s.ShowToolTips = Not s.ShowToolTips
                                        dialog.DialogResult = DialogResult.OK
                                    End Sub,
                                    Sub() Invoke(form, "SettingsToolStripButton_Click", Nothing, EventArgs.Empty))
        Assert.Equal(Elvimex_FactoryWrapper.EConfVisibility.conf_vis_Beginner, form.mySettings.Visibility)
        ' The toolbar combo box follows the level chosen in the dialog.
        Assert.Equal("conf_vis_Beginner", Ctl(Of ToolStripComboBox)("VisibilityToolStripComboBox").Text)
        Assert.DoesNotContain(Bag.Properties.Cast(Of PropertySpec)(), Function(p) p.Category.EndsWith("LUT Control"))
        ' Changes is True because the user applied settings, so exit will ask to save them.
        Assert.True(form.mySettings.Changes)
    End Sub

    <Fact>
    Public Sub ErrorWindowShowsTheEntriesOfTheJobsAndTheLogFileHasThem()
        OpenFirstCamera()
        ' Double-clicking the status strip shows the error window.
        Invoke(form, "statusStrip1_DoubleClick", Nothing, EventArgs.Empty)
        Assert.True(form.myErrorStatusForm.Visible)
        Assert.Contains(ErrorTexts(), Function(t) t.StartsWith("Opening "))
        Dim log As String
        ' FileShare.ReadWrite lets this read coexist with the logger, which still holds the file
        ' open for writing.
        Using reader As New StreamReader(New FileStream(Environment.GetEnvironmentVariable("ELVIMEX_SDK_DATA") & "\LogFile01.log", FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
            log = reader.ReadToEnd()
        End Using
        Assert.Contains("Opening ", log)
        ' Clear empties the error list that ErrorTexts reads.
        form.myErrorStatusForm.Clear()
        Assert.Empty(ErrorTexts())
    End Sub

    <Fact>
    Public Sub NodeInfoButtonTogglesItsWindowAndTipsExplainDisabledButtons()
        Dim button = Ctl(Of ToolStripButton)("NodeInfoToolStripButton")
        ' The button toggles the info window.
        button.PerformClick()
        Dim info = CType(Member(form, "myNodeInfoForm"), NodeInfoForm)
        Assert.True(info.Visible)
        ' Closing the window itself must also uncheck the button, so the two stay in step.
        info.Close()
        Assert.False(info.Visible)
        Assert.False(button.Checked)

        Dim start = Ctl(Of ToolStripButton)("StartAcquisitionToolStripButton")
        Dim tip As New Skybound.VisualTips.VisualTip()
        ' Start is disabled because no camera is selected. The popup handler fills in the message
        ' shown for a disabled button.
        Invoke(form, "visualTipProvider1_TipPopup", Nothing, New Skybound.VisualTips.VisualTipEventArgs(start, tip))
        Assert.Equal("Start Acquisition is not available!", tip.DisabledMessage)
    End Sub

    <Fact>
    Public Sub ExitAsksToSaveChangedSettingsAndWritesThem()
        Dim file = Environment.GetEnvironmentVariable("ELVIMEX_SDK_DATA") & "\Settings.xml"
        ' Chooses Guru, or Expert if Guru is already set, so that selecting the level is always a
        ' real change.
        Dim level = If(form.mySettings.Visibility = Elvimex_FactoryWrapper.EConfVisibility.conf_vis_Guru, Elvimex_FactoryWrapper.EConfVisibility.conf_vis_Expert, Elvimex_FactoryWrapper.EConfVisibility.conf_vis_Guru)
        Ctl(Of ToolStripComboBox)("VisibilityToolStripComboBox").SelectedItem = level.ToString()
        ' Closing the form with changed settings asks to save them; Yes writes them to
        ' Settings.xml.
        Dim asked = AnswerDialogs(Sub() form.Close(), "Yes")
        Try
            Assert.Contains(asked, Function(a) a.Contains("The Settings has been changed!"))
            Dim saved As New Settings()
            Settings.LoadSettings(saved, file)
            Assert.Equal(level, saved.Visibility)
        Finally
            ' Deleted so that no later run loads the changed level.
            IO.File.Delete(file)
        End Try
    End Sub

    <Fact>
    Public Sub ExitWithoutChangesAsksNothing()
        ' With no changes, closing the form shows no dialog, so nothing is answered.
        Assert.Empty(AnswerDialogs(Sub() form.Close(), "Yes"))
    End Sub

    <Fact>
    Public Sub ACameraThatCannotBeOpenedIsReportedAndNotSelected()
        Dim camera = CType(CameraNode().Tag, CCamera)
        ' Already open through its own object: both the control and the monitor open are refused.
        camera.Open(Elvimex_FactoryWrapper.EDeviceAccessFlags.Monitor, 0UI)
        ' Invoked directly with the camera, skipping the tree click. The failure is shown to the
        ' user in a message box.
        Dim asked = AnswerDialogs(Sub() Invoke(form, "OpenNewSelectedCamera", camera, False))
        Assert.Contains(asked, Function(a) a.Contains("Access is denied!"))
        Assert.Null(Bag)
        Assert.Null(Selected)
        Dim errors = CType(Member(form.myErrorStatusForm, "listView1"), ListView)
        ' The first error row carries the icon of the Error log type. The enum is converted to
        ' Integer to compare it with ImageIndex.
        Assert.Equal(CInt(Elvimex_FactoryDotNET.ElvimexLog4netAppender.LogType.Error), errors.Items(0).ImageIndex)
        Assert.StartsWith("Access is denied!", errors.Items(0).SubItems(4).Text)
        Assert.StartsWith("Access is denied!", Ctl(Of ToolStripStatusLabel)("StatusLabel").Text)
    End Sub

    <Fact>
    Public Sub AnArrowKeyInTheCameraTreeOpensTheCamera()
        Dim camera = CType(CameraNode().Tag, CCamera)
        ' Selects the camera's first child, the local device, so that Up moves the selection to
        ' the camera node.
        ClickNode(CameraNode().Nodes(0))
        ' The key goes through the tree's own OnKeyDown. The form's handling of the selection
        ' change then opens the camera.
        Invoke(Tree, "OnKeyDown", New KeyEventArgs(Keys.Up))
        Assert.Same(camera, Selected)
        Assert.True(camera.IsOpen)
    End Sub

    <Fact>
    Public Sub ACameraHeldByAnotherConnectionOpensReadOnlyWithItsFeatures()
        ' A second factory, independent of the form, opens the first camera for control, so the
        ' form can only get read-only access.
        Dim other As New CFactory()
        other.Open("")
        other.UpdateCameraList(CFactory.EDriverType.FilterDriver)
        Try
            other.CameraList(0).Open()
            Dim camera = OpenFirstCamera()
            Assert.True(camera.IsReadOnly)
            ' The status label marks the read-only open with the suffix " (ReadOnly)".
            Assert.Equal(camera.DisplayName & " (ReadOnly)", Ctl(Of ToolStripStatusLabel)("StatusLabel").Text)
            Assert.NotNull(Descriptor("Width"))
        Finally
            ' Closing the second factory releases the camera even when an assertion failed.
            other.Close()
        End Try
    End Sub

    <Fact>
    Public Sub AnIntegerRowOfTheDeviceLayerIsSavedWhenEditedInTheGrid()
        Dim device = CameraNode().Nodes(0)
        ClickNode(device)
        Dim grid = Ctl(Of PropertyGrid)("FeaturePropertyGrid")
        ' The row sits two levels below the grid root: the category, then the property.
        Dim row = GridRoot(grid).GridItems.Cast(Of GridItem)().SelectMany(Function(c) c.GridItems.Cast(Of GridItem)()).First(Function(g) g.PropertyDescriptor IsNot Nothing AndAlso g.PropertyDescriptor.Name = "AcquisitionBufferCount")
        ' The grid's own commit of a typed value, which raises PropertyValueChanged.
        Invoke(row, "SetValue", "8", Nothing)
        ' The device's settings are saved to LocalDevices\<device name>.xml under the data folder.
        Dim saved = Path.Combine(Environment.GetEnvironmentVariable("ELVIMEX_SDK_DATA"), "LocalDevices", CType(device.Tag, CLocalDevice).Name & ".xml")
        Assert.Contains("<AcquisitionBufferCount>8</AcquisitionBufferCount>", File.ReadAllText(saved))
    End Sub

    <Fact>
    Public Sub ATransportLayerRowAsksToReloadTheHardwareAndYesReloadsIt()
        ' Device, then interface, then transport: this clicks the transport layer node.
        ClickNode(CameraNode().Nodes(0).Nodes(0).Nodes(0))
        Dim grid = Ctl(Of PropertyGrid)("FeaturePropertyGrid")
        Dim row = GridRoot(grid).GridItems.Cast(Of GridItem)().SelectMany(Function(c) c.GridItems.Cast(Of GridItem)()).First(Function(g) g.PropertyDescriptor IsNot Nothing AndAlso g.PropertyDescriptor.Name = "EnableAutomaticForceIP")
        ' The opposite of the current setting, so the commit is a real change.
        Dim enabled = Not form.mySettings.EnableAutomaticForceIP
        Dim oldFactory = form.factory
        ' The commit asks for confirmation; Yes stores the setting and reloads the hardware.
        Dim shown = AnswerDialogs(Sub() Invoke(row, "SetValue", enabled.ToString(), Nothing), "Yes")
        Assert.Contains(shown, Function(t) t.StartsWith("Setting change warning!"))
        Assert.Equal(enabled, form.mySettings.EnableAutomaticForceIP)
        ' The reload shows up as a new factory object and a filled tree.
        Assert.True(PumpUntil(Function() form.factory IsNot oldFactory AndAlso Tree.Nodes.Count > 0))
    End Sub

    <Fact>
    Public Sub AnOutOfRangeDeviceEditWithNoCameraSelectedIsClampedWithAWarning()
        Dim device = CameraNode().Nodes(0)
        ClickNode(device)
        ' Only the device is selected, no camera, so the clamping does not depend on an open
        ' camera.
        Assert.Null(Selected)
        ' 5000 is above the device's limit and is stored as 1000. The warning quotes the entered
        ' value as '5000'.
        Descriptor("AcquisitionBufferCount").SetValue(Bag, 5000L)
        Assert.Equal(1000L, CType(device.Tag, CLocalDevice).AcquisitionBufferCount)
        Assert.Contains(ErrorTexts(), Function(t) t.Contains("'5000'") AndAlso t.Contains("is above maximum value"))
    End Sub

    <Fact>
    Public Sub ShowingACameraWritesPacketResendToItsDeviceNode()
        ' The second camera, so the test does not depend on the first one being selected.
        Dim camera = CType(CameraNode(1).Tag, CCamera)
        Dim device = camera.m_ParentLocalDevice
        Dim node = CNodeHandler.GetNode(device.ItemHandle, "EnablePacketResend")
        ' The opposite of the node's current value, so the node only matches afterwards if the
        ' form wrote it.
        device.EnablePacketResend = Not CBool(node.Value)
        ' Called directly, as showing a camera does; it copies EnablePacketResend from the device
        ' object to the device node.
        form.UpdateGenicamFeatures(camera)
        Assert.Equal(device.EnablePacketResend, CBool(node.Value))
    End Sub

    <Fact>
    Public Sub TheFeatureTreeShowsTheSelectedModuleNotThePreviousCamera()
        OpenFirstCamera()
        Dim device = CameraNode().Nodes(0)
        ClickNode(device)
        ' After a camera was open, clicking its device switches both the feature tree root and the
        ' node grid to the device object.
        Assert.Same(device.Tag, Ctl(Of TreeView)("FeatureTreeView").Nodes(0).Tag)
        Assert.Same(device.Tag, Ctl(Of PropertyGrid)("NodePropertyGridEx").SelectedObject)
    End Sub

    <Fact>
    Public Sub ThePluginWindowNamesTheSelectedCameraAtOnce()
        Dim camera = OpenFirstCamera()
        Invoke(form, "ShowPluginsToolStripButton_Click", Nothing, EventArgs.Empty)
        ' The label is set as soon as the window is shown, without waiting for another selection.
        Assert.Equal("Camera: " & camera.DisplayName, CType(Member(form.myPluginContainerForm, "cameraLabel"), Label).Text)
    End Sub

    ' ---- status bar, toolbar tips, zoom and info windows, frame-grabber sync ----

    Private Sub Click(handler As String)
        ' Runs a handler by name with no sender and EventArgs.Empty.
        Invoke(form, handler, Nothing, EventArgs.Empty)
    End Sub

    ' The node of the first camera of the given model (cameras are the top nodes).
    Private Function ModelNode(model As String) As TreeNode
        ' First throws InvalidOperationException when no camera of that model is present.
        Return Tree.Nodes.Cast(Of TreeNode)().First(Function(n) TypeOf n.Tag Is CCamera AndAlso CType(n.Tag, CCamera).ModelName = model)
    End Function

    Private Function StartLive(model As String) As CCamera
        ClickNode(ModelNode(model))
        Dim camera = CType(Member(form, "SelectedCamera"), CCamera)
        ' Other tests may have left the simulated camera triggered: it runs free here.
        camera.GetNode("TriggerSelector").Value = "FrameStart"
        camera.GetNode("TriggerMode").Value = "Off"
        Click("StartAcquisitionToolStripButton_Click")
        ' Polled until frames are arriving, so callers start with a running acquisition.
        Assert.True(PumpUntil(Function() camera.FramesPerSecond > 0))
        Return camera
    End Function

    ' The error window's rows as "camera: text".
    Private Function Warnings() As List(Of String)
        Dim list = CType(Member(form.myErrorStatusForm, "listView1"), ListView)
        ' The same "camera: text" form the expected strings below are built in.
        Return list.Items.Cast(Of ListViewItem)().Select(Function(i) i.SubItems(3).Text & ": " & i.SubItems(4).Text).ToList()
    End Function

    Private Function Grabber(camera As CCamera, name As String) As CNode
        ' Frame-grabber nodes are read from the camera's local device, not from the camera.
        Return CNodeHandler.GetNode(camera.m_ParentLocalDevice.ItemHandle, name)
    End Function

    <Fact>
    Public Sub F1OverStartShowsItsLongHelp()
        Dim start = Ctl(Of ToolStripButton)("StartAcquisitionToolStripButton")
        ' Hovering over Start tells the tip provider which item F1 refers to.
        Invoke(Ctl(Of ToolStrip)("toolStrip1"), "OnMouseMove", New MouseEventArgs(MouseButtons.None, 0, start.Bounds.X + 4, start.Bounds.Y + 4, 0))
        ' Message 0x100 is WM_KEYDOWN, with wParam carrying the F1 key code.
        Dim keyDown = Message.Create(IntPtr.Zero, &H100, New IntPtr(CInt(Keys.F1)), IntPtr.Zero)
        ' True means the provider handled the key and opened its help window.
        Assert.True(CType(Member(form, "visualTipProvider1"), IMessageFilter).PreFilterMessage(keyDown))
        ' The help window is the most recently opened TipWindow.
        Dim help = Application.OpenForms.Cast(Of Form)().Last(Function(f) f.GetType().Name = "TipWindow")
        Assert.Contains("when the 'Start Acquisition' button is pressed", CType(Member(help, "m_tip"), Skybound.VisualTips.VisualTip).Text)
        help.Close()
    End Sub

    <Fact>
    Public Sub TipOfADisabledButtonNoLongerAsksForACameraOnceOneIsSelected()
        Dim pause = Ctl(Of ToolStripButton)("PauseSnapStripButton")
        Dim tip As New Skybound.VisualTips.VisualTip()
        Invoke(form, "visualTipProvider1_TipPopup", Nothing, New Skybound.VisualTips.VisualTipEventArgs(pause, tip))
        ' With no camera selected, the disabled tip asks the user to select one.
        Assert.Equal("Please select a camera in the camera tree-view!", tip.DisabledText)
        ClickNode(ModelNode("EVX-GE1300M"))
        Click("closeSelectedCameraToolStripMenuItem_Click")
        ' After the close, Pause is disabled again, but the form still has a camera selected.
        Assert.False(pause.Enabled)
        Invoke(form, "visualTipProvider1_TipPopup", Nothing, New Skybound.VisualTips.VisualTipEventArgs(pause, tip))
        ' So the request to select a camera is no longer shown.
        Assert.Equal("", tip.DisabledText)
    End Sub

    <Fact>
    Public Sub RateAndTimestampLeaveTheStatusBarWhenTheDevicesAreRescanned()
        StartLive("EVX-GE1300M")
        Dim fps = Ctl(Of ToolStripStatusLabel)("FpsToolStripStatusLabel")
        ' A timer tick writes the frame rate to the status bar.
        Click("timer1_Tick")
        Assert.Contains(" fps", fps.Text)
        Dim oldFactory = form.factory
        Click("searchForCamerasToolStripMenuItem_Click")
        Assert.True(PumpUntil(Function() form.factory IsNot oldFactory AndAlso Tree.Nodes.Count > 0))
        Click("timer1_Tick")
        ' After the rescan the old camera is gone, so the next tick clears the rate.
        Assert.Equal("", fps.Text)
    End Sub

    <Fact>
    Public Sub ZoomAndInfoWindowsHiddenForGoodComeBackWhenSwitchedOnAgain()
        form.mySettings.ShowZoomNavigation = True
        form.mySettings.ShowInfoWindow = True
        form.mySettings.EnableMouseCursorDisplay = True
        StartLive("EVX-GE1300M")
        Dim navigation = Ctl(Of Form)("myNavigationForm"), info = Ctl(Of Form)("myInfoForm")
        AnswerDialogs(Sub() navigation.Close(), "Yes")
        AnswerDialogs(Sub() info.Close(), "Yes")
        ' Closing the windows and answering Yes turns off both settings: the windows are hidden
        ' for good.
        Assert.False(form.mySettings.ShowZoomNavigation Or form.mySettings.ShowInfoWindow)
        Click("StopAcquisitionToolStripButton_Click")
        form.mySettings.ShowZoomNavigation = True
        form.mySettings.ShowInfoWindow = True
        ' With the settings switched back on, starting again shows the same window objects.
        Click("StartAcquisitionToolStripButton_Click")
        Assert.True(navigation.Visible AndAlso info.Visible)
    End Sub

    <Fact>
    Public Sub TheStatusBarCanBeDoubleClickedRightAfterStart()
        Assert.Equal("", Ctl(Of ToolStripStatusLabel)("StatusLabel").Text)
        ' At least 22 pixels high, so the strip has an area to double-click right after start.
        Assert.True(Ctl(Of StatusStrip)("statusStrip1").Height >= 22)
    End Sub

    <Fact>
    Public Sub SelectingTheFrameGrabberCameraCopiesItsFormatAndWarnsOfAWidthTheGrabberCannotTake()
        ClickNode(ModelNode("EVX-CX1300M"))
        Dim camera = CType(Member(form, "SelectedCamera"), CCamera)
        For Each name In {"Width", "Height", "PixelFormat"}
            ' On selection, the grabber's Width, Height and PixelFormat nodes, and their Incoming
            ' counterparts, are set from the camera.
            Assert.Equal(camera.GetNode(name).Value.ToString(), Grabber(camera, name).Value.ToString())
            Assert.Equal(camera.GetNode(name).Value.ToString(), Grabber(camera, "Incoming" & name).Value.ToString())
        Next
        Dim width = Convert.ToInt64(camera.GetNode("Width").Value)
        ' 32 below the smallest width the grabber takes. With a grabber Min of 64, the camera
        ' width becomes 32.
        camera.GetNode("Width").Value = Convert.ToInt64(Grabber(camera, "Width").Min) - 32
        ClickNode(ModelNode("EVX-CX1300M"))
        ' Selecting the camera again keeps the grabber's old width and logs a warning under the
        ' camera's name.
        Assert.Equal(width, Convert.ToInt64(Grabber(camera, "Width").Value))
        Assert.Contains(camera.DisplayName & ": Warning: Cannot set framegrabber width to " & camera.GetNode("Width").Value.ToString() & ".", Warnings())
        ' Restored so later tests see the camera's original width.
        camera.GetNode("Width").Value = width
    End Sub

    <Fact>
    Public Sub SelectingTheFrameGrabberWarnsUnderItsCameraOfASizeTheCameraCannotTake()
        Dim cxpNode = ModelNode("EVX-CX1300M")
        ClickNode(cxpNode)
        Dim camera = CType(Member(form, "SelectedCamera"), CCamera)
        ' Another camera is selected, so the grabber's values are read on the next click rather
        ' than copied from its camera.
        ClickNode(ModelNode("EVX-GE1300M"))
        ' Beyond the camera's maxima: 16 more than its Width Max and 8 more than its Height Max.
        Grabber(camera, "Width").Value = Convert.ToInt64(camera.GetNode("Width").Max) + 16
        Grabber(camera, "Height").Value = Convert.ToInt64(camera.GetNode("Height").Max) + 8
        ' Clicks the frame-grabber camera's first child, the local device. The sizes the camera
        ' cannot take are then reported under the camera's name.
        ClickNode(cxpNode.Nodes(0))
        Assert.Contains(camera.DisplayName & ": Warning: Cannot set camera width to " & Grabber(camera, "Width").Value.ToString() & ".", Warnings())
        Assert.Contains(camera.DisplayName & ": Warning: Cannot set camera height to " & Grabber(camera, "Height").Value.ToString() & ".", Warnings())
    End Sub

End Class
