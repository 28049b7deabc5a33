' Tests of the main window's script, report, wizard and factory jobs and of the smaller windows it
' opens, each started through the handler its control calls, on TelriVexForm created and shown as
' Program does.

Public Class ScriptReportTests
    Implements IDisposable

    ''' <summary>
    ''' The window every helper reads controls from. The constructor shows it through ShowMainWindow
    ''' and Dispose closes it through CloseMainWindow. xUnit builds a new test class instance for
    ''' each Fact, so each test gets its own window and a freshly emptied scratch folder.
    ''' </summary>
    Private ReadOnly form As TelriVexForm
    ''' <summary>
    ''' The scratch folder for scripts, reports and plugin files. It is emptied in the constructor,
    ''' so lookups such as GetFiles(dir, "*_Settings.script").Single() see only what the current
    ''' test wrote.
    ''' </summary>
    Private ReadOnly dir As String = Path.Combine(Path.GetTempPath(), "ScriptReportTests")
    ''' <summary>
    ''' The folder named by ELVIMEX_SDK_DATA. The mail test reads the Outbox folder under it.
    ''' Path.Combine throws ArgumentNullException if the variable is unset.
    ''' </summary>
    Private ReadOnly data As String = Environment.GetEnvironmentVariable("ELVIMEX_SDK_DATA")

    Public Sub New()
        ' The delete is recursive because a test can leave subfolders behind, such as the
        ' "plugins" folder.
        If Directory.Exists(dir) Then Directory.Delete(dir, True)
        Directory.CreateDirectory(dir)
        form = ShowMainWindow()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        CloseMainWindow(form)
    End Sub

    ''' <summary>
    ''' Looks up a member of the window by name through Member and casts it. CType throws
    ''' InvalidCastException if the member has another type.
    ''' </summary>
    Private Function Ctl(Of T)(name As String) As T
        Return CType(Member(form, name), T)
    End Function

    Private ReadOnly Property Tree As TreeView
        Get
            Return Ctl(Of TreeView)("CameraTreeView")
        End Get
    End Property

    ' Opens the index-th camera as a left click on its tree node does.
    Private Function OpenCamera(Optional index As Integer = 0) As CCamera
        ' Only top-level nodes whose Tag is a CCamera are counted, so index skips other nodes.
        ' OpenCamera(2) needs at least three cameras, or ElementAt throws.
        Dim node = Tree.Nodes.Cast(Of TreeNode)().Where(Function(n) TypeOf n.Tag Is CCamera).ElementAt(index)
        ' The point lies 4 pixels inside the node's bounds, so it falls on the node itself: one
        ' click, wheel delta 0.
        Dim e As New MouseEventArgs(MouseButtons.Left, 1, node.Bounds.X + 4, node.Bounds.Y + 4, 0)
        ' MouseMove is sent before MouseClick with the same point, the order a real pointer
        ' produces.
        Invoke(form, "CameraTreeView_MouseMove", Tree, e)
        Invoke(form, "CameraTreeView_MouseClick", Tree, e)
        ' The result is read back from the form's SelectedCamera, so the test checks the camera
        ' the form actually selected.
        Return CType(Member(form, "SelectedCamera"), CCamera)
    End Function

    ' Calls the handler as its control does while each modal dialog is answered: prepare runs
    ' first, then the first of the buttons the dialog has is clicked (else it is closed).
    ' Returns each dialog's title and message.
    Private Function Click(handler As String, buttons As String(), Optional prepare As Action(Of Form) = Nothing) As List(Of String)
        ' The handler gets Nothing as sender and EventArgs.Empty. Each entry has the form "title:
        ' message". A file dialog titled Open gives "Open: ", and an empty buttons array closes
        ' every dialog.
        Return AnswerDialogs(Sub() Invoke(form, handler, Nothing, EventArgs.Empty), buttons, prepare)
    End Function

    ' The row of the main grid that shows the feature, found at any depth.
    Private Function Row(name As String) As GridItem
        Dim grid = Ctl(Of PropertyGrid)("FeaturePropertyGrid")
        ' Items are expanded first so that rows inside collapsed categories are part of the
        ' search.
        grid.ExpandAllGridItems()
        Dim g = grid.SelectedGridItem
        ' Climbs Parent links from the selected item to the root, where the search starts.
        While g.Parent IsNot Nothing
            g = g.Parent
        End While
        ' A depth-first search in which the first row whose descriptor name matches wins. Category
        ' rows have no descriptor, so they are skipped but still searched. Returns Nothing when no
        ' row has the name.
        Dim find As Func(Of GridItem, GridItem) =
            Function(p)
                For Each c As GridItem In p.GridItems
                    If c.PropertyDescriptor IsNot Nothing AndAlso c.PropertyDescriptor.Name = name Then Return c
                    Dim found = find(c)
                    If found IsNot Nothing Then Return found
                Next
                Return Nothing
            End Function
        Return find(g)
    End Function

    ' Marks the row and clicks the wizard button while the test drives the dialog it opens.
    Private Sub Wizard(feature As String, drive As Action(Of Form))
        ' The row is selected before the click, so the handler sees it.
        Ctl(Of PropertyGrid)("FeaturePropertyGrid").SelectedGridItem = Row(feature)
        ' Setting DialogResult on a modal form closes it. After drive has run, the wizard
        ' therefore ends as if accepted with OK.
        Click("WizardToolStripButton_Click", {}, Sub(f)
                                                      drive(f)
                                                      f.DialogResult = DialogResult.OK
                                                  End Sub)
    End Sub

    Private Function NewFile(name As String, ParamArray lines As String()) As String
        Dim file = Path.Combine(dir, name)
        ' Without lines only the path is returned. Save tests let the dialog create the file, and
        ' the plugin test uses the path as a folder.
        If lines.Length > 0 Then IO.File.WriteAllLines(file, lines)
        Return file
    End Function

    Private Function Commands(file As String) As List(Of String)
        ' Parses the file with LoadScript and turns each command back into text, so assertions
        ' compare lines such as "Gain=3" or "#DELAY=250".
        Return CCamera.Script.LoadScript(file).CommandList.Select(Function(c) c.ToString()).ToList()
    End Function

    ' The PDF printer (CUPS with cups-pdf, see README) writes each job into ~/PDF of the user.
    Private ReadOnly pdfs As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "PDF")

    Private Shared Function Run(program As String, arguments As String) As String
        ' Output can only be redirected when UseShellExecute is False.
        Using p = Diagnostics.Process.Start(New Diagnostics.ProcessStartInfo(program, arguments) With {.UseShellExecute = False, .RedirectStandardOutput = True})
            ' The output is read to the end before WaitForExit, so a full pipe cannot block the
            ' child process while the test waits on it.
            Dim output = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Return output
        End Using
    End Function

    ' Calls the print handler with its print dialog answered OK, waits until the printer has
    ' written the job's PDF and its queue is empty, and returns what pdfinfo and pdftotext read in it.
    Private Function Printed(handler As String) As (Info As String, Text As String)
        ' Creating the folder first keeps GetFiles from throwing before the printer has written
        ' anything. The snapshot makes only a new file count as this job's output.
        Directory.CreateDirectory(pdfs)
        Dim before = Directory.GetFiles(pdfs)
        ' Exactly one dialog, the print dialog, may appear.
        Assert.Single(Click(handler, {"OK"}))
        Dim file As String = Nothing
        ' A file counts as done only once lpstat -o prints nothing, meaning no job is left in the
        ' CUPS queue and the PDF is complete. The limit passed is 60.
        Assert.True(PumpUntil(Function()
                                  file = Directory.GetFiles(pdfs).Except(before).FirstOrDefault()
                                  Return file IsNot Nothing AndAlso Run("lpstat", "-o") = ""
                              End Function, 60), "no PDF from the printer")
        ' Paths are quoted in case they contain spaces. With -layout, pdftotext keeps column
        ' spacing, and "-" sends the text to standard output. pdfinfo gives the page size used by
        ' the landscape test.
        Dim pdf = (Run("pdfinfo", """" & file & """"), Run("pdftotext", "-layout """ & file & """ -"))
        ' The PDF is removed so later runs start from a smaller folder.
        IO.File.Delete(file)
        Return pdf
    End Function

    ' ---- scripts ----

    <Fact>
    Public Sub RecordingKeepsGridEditsSelectorFirstAndAcquisitionAndStopSavesIt()
        Dim camera = OpenCamera()
        Invoke(form, "recordScriptToolStripMenuItem_Click", Nothing, EventArgs.Empty)
        Dim mode = Row("TriggerMode")
        ' The value is set through the row's descriptor on its parent object, the path a grid edit
        ' takes.
        mode.PropertyDescriptor.SetValue(mode.Parent.Value, "On")
        form.StartAcquisitionToolStripButton_Click(Nothing, Nothing)
        form.StopAcquisitionToolStripButton_Click(Nothing, Nothing)
        Dim file = NewFile("recorded.script")
        ' The file name is set in advance, so answering the save dialog with "Save" writes to this
        ' path.
        Ctl(Of SaveFileDialog)("scriptSaveFileDialog").FileName = file
        Click("stopRecordToolStripMenuItem_Click", {"Save"})
        ' TriggerSelector=FrameStart comes before TriggerMode=On, although only TriggerMode was
        ' edited. The start line carries True and the camera's AcquisitionBufferCount, for example
        ' "#START_IMAGE_ACQUISITION=True,5" for 5 buffers, and the stop line has an empty value.
        Assert.Equal({"TriggerSelector=FrameStart", "TriggerMode=On", "#START_IMAGE_ACQUISITION=True," & camera.AcquisitionBufferCount, "#STOP_IMAGE_ACQUISITION="}, Commands(file))
        ' After stopping, recording can be started again.
        Assert.True(Ctl(Of ToolStripMenuItem)("recordScriptToolStripMenuItem").Enabled)
    End Sub

    <Fact>
    Public Sub AnEmptyRecordingIsNotSaved()
        OpenCamera()
        Invoke(form, "recordScriptToolStripMenuItem_Click", Nothing, EventArgs.Empty)
        ' "OK" closes the warning. Because only the warning is returned, no save dialog was
        ' opened.
        Dim shown = Click("stopRecordToolStripMenuItem_Click", {"Save", "OK"})
        Assert.Equal({"Script recording warning!: No commands has been recorded in the Script!" & vbLf & "No Script file will be saved."}, shown)
    End Sub

    <Fact>
    Public Sub ADelayAndAnAppendedScriptFileGoIntoTheRecording()
        OpenCamera()
        Invoke(form, "recordScriptToolStripMenuItem_Click", Nothing, EventArgs.Empty)
        ' The delay dialog's value of 250 becomes the command "#DELAY=250".
        Click("addScriptDelayToolStripMenuItem_Click", {"OK"}, Sub(f) CType(Member(f, "delayNumericUpDown"), NumericUpDown).Value = 250)
        Ctl(Of OpenFileDialog)("scriptOpenFileDialog1").FileName = NewFile("append.script", "Gain=3")
        ' The appended file's commands follow the delay in the order they were added.
        Click("appendScritpToolStripMenuItem_Click", {"Open"})
        Dim file = NewFile("recorded.script")
        Ctl(Of SaveFileDialog)("scriptSaveFileDialog").FileName = file
        Click("stopRecordToolStripMenuItem_Click", {"Save"})
        Assert.Equal({"#DELAY=250", "Gain=3"}, Commands(file))
    End Sub

    <Fact>
    Public Sub RunningAScriptSetsTheCameraAndShowsItsProgress()
        Dim camera = OpenCamera()
        Ctl(Of OpenFileDialog)("scriptOpenFileDialog1").FileName = NewFile("run.script", "ExposureTime=2500", "#DELAY=1500", "Gain=2")
        Dim bar = Ctl(Of ToolStripProgressBar)("scriptProgressBar")
        Dim seen As Boolean
        ' Visibility is sampled on each timer4 tick, because the bar can be hidden again once the
        ' script ends. The 1500 delay keeps the script running across several ticks.
        AddHandler Ctl(Of Timer)("timer4").Tick, Sub() seen = seen OrElse bar.Visible
        ' The only dialog is the open dialog, so no error box appeared.
        Assert.Equal({"Open: "}, Click("runScriptToolStripMenuItem_Click", {"Open"}))
        Assert.Equal(2500.0, Convert.ToDouble(camera.GetNode("ExposureTime").Value))
        Assert.Equal(2.0, Convert.ToDouble(camera.GetNode("Gain").Value))
        Assert.True(seen)
    End Sub

    <Fact>
    Public Sub AFailingScriptLineIsShownInTheErrorBox()
        OpenCamera()
        Ctl(Of OpenFileDialog)("scriptOpenFileDialog1").FileName = NewFile("bad.script", "Gain=1", "NoSuchFeature=1")
        Dim shown = Click("runScriptToolStripMenuItem1_Click", {"Open", "OK"})
        Assert.Equal("Run Script error detected!: Line 2: unknown feature 'NoSuchFeature'.", shown.Last())
    End Sub

    <Fact>
    Public Sub AValidatedScriptRunsWhenTheUserSaysYes()
        Dim camera = OpenCamera()
        Ctl(Of OpenFileDialog)("scriptOpenFileDialog1").FileName = NewFile("valid.script", "Gain=6")
        ' "Yes" answers the question that follows validation. Gain changing to 6 shows that the
        ' script then ran.
        Dim shown = Click("validateScriptToolStripMenuItem_Click", {"Open", "Yes"})
        Assert.StartsWith("Script validation: The Script is valid", shown.Last())
        Assert.Equal(6.0, Convert.ToDouble(camera.GetNode("Gain").Value))
    End Sub

    <Fact>
    Public Sub TheCurrentSettingsAreSavedAsAScript()
        Dim camera = OpenCamera()
        camera.GetNode("Gain").Value = 4.0
        ' Only the folder is set, so the handler's own file name, ending in _Settings.script, is
        ' used and lands in dir.
        Ctl(Of SaveFileDialog)("scriptSaveFileDialog").InitialDirectory = dir
        Click("saveSettingsMenuItem_Click", {"Save"})
        Dim file = Directory.GetFiles(dir, "*_Settings.script").Single()
        Assert.Contains("Gain=4", Commands(file))
    End Sub

    ' ---- reports ----

    <Fact>
    Public Sub TheSettingsReportIsPreviewedPageByPage()
        OpenCamera()
        Dim text = Ctl(Of RichTextBox)("richTextBoxPrintCtrl1")
        ' The layout is complete once the text is not empty and the form's checkPrint has reached
        ' its length.
        Dim laidOut = Function() text.TextLength > 0 AndAlso CInt(Member(form, "checkPrint")) = text.TextLength
        ' Pumping inside prepare keeps the preview open until the layout is complete; only then is
        ' it closed.
        Click("toolStripMenuItemPrintPreview_Click", {"Close"}, Sub(f) PumpUntil(laidOut))
        Assert.True(laidOut())
        ' The report needs more than two pages.
        Assert.True(CInt(Member(form, "myPageCounter")) > 2)
    End Sub

    <Fact>
    Public Sub TheSettingsReportIsPrintedWithTheCameraValues()
        Dim camera = OpenCamera()
        camera.GetNode("Gain").Value = 7.5
        Dim pdf = Printed("toolStripMenuItemPrint_Click")
        Assert.StartsWith("Properties for " & camera.ModelName, pdf.Text.Trim())
        ' " +" absorbs the column spacing that -layout keeps, as in " - Gain      7.5". The
        ' unescaped dot also matches the decimal point.
        Assert.Matches(" - Gain +7.5" & vbLf, pdf.Text)
    End Sub

    <Fact>
    Public Sub TheFeatureTreeReportOfTheSelectedFeatureIsPrintedAsThePageSetupChose()
        Dim camera = OpenCamera()
        camera.GetNode("Gain").Value = 7.5
        Dim features = Ctl(Of TreeView)("FeatureTreeView")
        ' Gain is looked for two levels below the first root node: among the children of its
        ' children.
        features.SelectedNode = features.Nodes(0).Nodes.Cast(Of TreeNode)().SelectMany(Function(c) c.Nodes.Cast(Of TreeNode)()).First(Function(n) n.Text = "Gain")
        ' Checking the landscape option and answering OK stores the page setup for the next print.
        Click("pageSetupFeatureTreeToolStripMenuItem_Click", {"OK"}, Sub(f) CType(f.Controls.Find("radio_landscape", True).Single(), RadioButton).Checked = True)
        Dim pdf = Printed("printFeatureTreeToolStripMenuItem_Click")
        Assert.StartsWith("Feature Tree Info for " & camera.ModelName, pdf.Text.Trim())
        Assert.Matches(" - Value +7.5" & vbLf, pdf.Text)
        ' pdfinfo prints a line such as "Page size: 842 x 595 pts". Width 842 is greater than
        ' height 595, so the page is landscape.
        Dim size = Text.RegularExpressions.Regex.Match(pdf.Info, "Page size: +([\d.]+) x ([\d.]+)").Groups
        Assert.True(CDbl(size(1).Value) > CDbl(size(2).Value), "landscape page")
    End Sub

    <Fact>
    Public Sub BothReportsAreSavedAsRichText()
        OpenCamera()
        ' Turned off so that saving does not start the default viewer for the file.
        form.mySettings.OpenDefaultApplicationAfterSavingCameraSettings = False
        Ctl(Of SaveFileDialog)("saveRTFFileDialog").InitialDirectory = dir
        Click("toolStripMenuItemSaveFeatureProperties_Click", {"Save"})
        Click("toolStripMenuItemSaveFeatureTree_Click", {"Save"})
        ' Every RTF document begins with "{\rtf". The suffixes come from the default names the
        ' handlers choose.
        Assert.StartsWith("{\rtf", IO.File.ReadAllText(Directory.GetFiles(dir, "*_CurrentSettings.rtf").Single()))
        Assert.StartsWith("{\rtf", IO.File.ReadAllText(Directory.GetFiles(dir, "*_CurrentFeatureTreeInfo.rtf").Single()))
    End Sub

    <Fact>
    Public Sub BothReportsAndTheSettingsScriptAreMailedToSupport()
        Dim outbox = Path.Combine(data, "Outbox")
        ' The outbox is deleted first, so the count of three covers only this test's mails.
        If Directory.Exists(outbox) Then Directory.Delete(outbox, True)
        OpenCamera()
        Click("toolStripMenuItemSendFeatureProperties_Click", {})
        Click("toolStripMenuItemSendFeatureTree_Click", {})
        Click("sendSettingsMenuItem_Click", {})
        Dim mails = Directory.GetFiles(outbox, "*.eml").Select(Function(f) IO.File.ReadAllText(f)).ToList()
        Assert.Equal(3, mails.Count)
        Assert.All(mails, Sub(m) Assert.Contains("To: " & form.mySettings.DefaultSupportEmailAddress, m))
        ' The trailing quote matches the end of a quoted attachment name in the mail text.
        Assert.Contains(mails, Function(m) m.Contains("_CurrentSettings.rtf"""))
        Assert.Contains(mails, Function(m) m.Contains("_CurrentFeatureTreeInfo.rtf"""))
        Assert.Contains(mails, Function(m) m.Contains("_CameraSettings.script"""))
    End Sub

    ' ---- wizards ----

    <Fact>
    Public Sub TheTriggerWizardSetsSoftwareTriggerAndRunsAcquisition()
        Dim camera = OpenCamera()
        Dim running As Boolean
        Wizard("TriggerMode", Sub(f)
                                  ' The checkbox handler is invoked directly, as a click on the
                                  ' checkbox would call it.
                                  Invoke(f, "softwareTriggerCheckBox_Click", Nothing, EventArgs.Empty)
                                  CType(Member(f, "startAcquisitionButton"), Button).PerformClick()
                                  ' Sampled between start and stop, because acquisition is stopped
                                  ' again before the wizard closes.
                                  running = camera.IsAcquisitionRunning
                                  CType(Member(f, "trigButton"), Button).PerformClick()
                                  CType(Member(f, "stopAcquisitionButton"), Button).PerformClick()
                              End Sub)
        Assert.True(running)
        Assert.False(camera.IsAcquisitionRunning)
        Assert.Equal("On", camera.GetNode("TriggerMode").Value.ToString())
        Assert.Equal("Software", camera.GetNode("TriggerSource").Value.ToString())
    End Sub

    <Fact>
    Public Sub TheExposureModeWizardSetsTheMode()
        ' The main window offers this wizard on the camera whose first ExposureMode entry is not "Timed".
        Dim camera = OpenCamera(2)
        Wizard("ExposureMode", Sub(f)
                                   ' Setting SelectedItem from code does not raise
                                   ' SelectionChangeCommitted, so that event handler is invoked by
                                   ' hand.
                                   CType(Member(f, "exposureModeComboBox"), ComboBox).SelectedItem = "EdgeTriggered"
                                   Invoke(f, "exposureModeComboBox_SelectionChangeCommitted", Nothing, EventArgs.Empty)
                               End Sub)
        Assert.Equal("EdgeTriggered", camera.GetNode("ExposureMode").Value.ToString())
    End Sub

    <Fact>
    Public Sub TheInterPacketDelayFormWritesGevSCPD()
        Dim camera = OpenCamera()
        ' The visibility level is raised before Wizard looks up the GevSCPD row, so that the row
        ' is in the grid.
        Ctl(Of ToolStripComboBox)("VisibilityToolStripComboBox").SelectedItem = "conf_vis_Guru"
        Wizard("GevSCPD", Sub(f) CType(Member(f, "delayNumericUpDown"), NumericUpDown).Value = 1234)
        Assert.Equal(1234L, Convert.ToInt64(camera.GetNode("GevSCPD").Value))
    End Sub

    ' ---- factory mode ----

    Private Sub Press(ParamArray keys As Keys())
        For Each k In keys
            ' Each key goes to the window's KeyDown handler with the window as sender. Combined
            ' values carry their modifiers in KeyData.
            Invoke(form, "TelriVexForm_KeyDown", form, New KeyEventArgs(k))
        Next
    End Sub

    <Fact>
    Public Sub TheKeySequenceSwitchesFactoryModeAndItIsStored()
        OpenCamera()
        ' Ctrl+Shift+F12, then J, A and I.
        Dim sequence = {Keys.F12 Or Keys.Control Or Keys.Shift, Keys.J, Keys.A, Keys.I}
        Try
            ' The stored mode is per user: one left on elsewhere is left first by the same sequence.
            If CBool(Member(form, "bFactorySettings")) Then Press(sequence)
            Press(sequence)
            Assert.True(CBool(Member(form, "bFactorySettings")))
            ' The stored setting, read back through GetFactorySettingsEnable, agrees with the
            ' in-memory flag.
            Assert.True(CBool(Invoke(form, "GetFactorySettingsEnable")))
            Assert.Contains("Factory Settings Mode Enabled!", form.Text)
            ' The context menu is rebuilt before checking the item. Available reports whether the
            ' item is meant to show, even while the menu is closed.
            Invoke(form, "UpdateTreeViewContextMenu")
            Assert.True(Ctl(Of ToolStripMenuItem)("unlockToolStripMenuItem").Available)
        Finally
            ' The stored mode is always switched off afterwards, so later runs start outside
            ' factory mode.
            Invoke(form, "SetFactorySettingsEnable", False)
        End Try
    End Sub

    <Fact>
    Public Sub AWrongKeyRestartsTheSequence()
        Dim before = CBool(Member(form, "bFactorySettings"))
        Press(Keys.F12 Or Keys.Control Or Keys.Shift, Keys.J, Keys.X, Keys.A, Keys.I)
        Assert.Equal(before, CBool(Member(form, "bFactorySettings")))
        ' The form is no longer waiting for the rest of a code.
        Assert.False(CBool(Member(form, "bWaitingForCode")))
    End Sub

    <Fact>
    Public Sub UnlockThenSaveIntoTheFactoryAndAllUserAreas()
        Dim camera = OpenCamera()
        ' Unlocking this camera shows no dialog at all.
        Assert.Empty(Click("unlockToolStripMenuItem_Click", {"OK"}))
        Assert.Equal("Unlocked", camera.GetNode("FUnlock").Value.ToString())
        Assert.Equal({"Save Status: Settings sucessfully saved in Factory Area!"}, Click("saveFactoryToolStripMenuItem_Click", {"OK"}))
        Assert.Equal({"Save Status: Settings sucessfully saved in All Areas!"}, Click("saveInAllUserAreasToolStripMenuItem_Click", {"OK"}))
        ' An older camera without FUnlock is unlocked through its register.
        OpenCamera(2)
        Assert.Equal({"Save Status: Camera sucessfully unlocked!"}, Click("unlockToolStripMenuItem_Click", {"OK"}))
    End Sub

    <Fact>
    Public Sub AMissingUserSetSaveNodeIsReported()
        Dim camera = OpenCamera()
        ' UserSetSave is removed from the camera's node dictionary, so the save cannot find it.
        Dim map = Member(camera, "map")
        CType(Member(map, "Nodes"), IDictionary).Remove("UserSetSave")
        Dim shown = Click("saveInAllUserAreasToolStripMenuItem_Click", {"OK"})
        Assert.Contains("Save Status: Error occurred when the settings were saved in All Areas! Unable to find GenICam node with the name 'UserSetSave'", shown)
        ' No success message may follow the error.
        Assert.DoesNotContain(shown, Function(s) s.Contains("sucessfully"))
    End Sub

    ' ---- the smaller windows ----

    <Fact>
    Public Sub TheRegisterWindowWritesAndReadsTheSelectedCameraAtAHexAddress()
        Dim camera = OpenCamera()
        Invoke(form, "readWriteRegisterToolStripMenuItem_Click", Nothing, EventArgs.Empty)
        ' The register window is modeless and stays open, so it is read from the window's member.
        Dim registers = Ctl(Of RegisterAccessForm)("myRegisterAccessForm")
        Assert.True(registers.Visible)
        Assert.Equal(camera.DisplayName, CType(Member(registers, "cameraLabel"), Label).Text)
        Dim value = CType(Member(registers, "valueTextBox"), TextBox)
        CType(Member(registers, "addressTextBox"), TextBox).Text = "0x0938"
        value.Text = "0x1F40"
        CType(Member(registers, "writeButton"), Button).PerformClick()
        value.Text = "0"
        CType(Member(registers, "readButton"), Button).PerformClick()
        ' The value written as 0x1F40 reads back as eight hex digits with a 0x prefix:
        ' "0x00001F40".
        Assert.Equal("0x00001F40", value.Text)
    End Sub

    <Fact>
    Public Sub AboutShowsTheProgramsNameAndVersion()
        Click("AboutToolStripButton_Click", {})
        ' The About box stays open after Click returns, so Using disposes it at the end.
        Using about = Application.OpenForms.OfType(Of AboutBox1)().Single()
            Assert.Equal("TelriVex", CType(Member(about, "productNameLabel"), Label).Text)
            Assert.Contains(GetType(AboutBox1).Assembly.GetName().Version.ToString(), CType(Member(about, "versionLabel"), Label).Text)
        End Using
    End Sub

    <Fact>
    Public Sub PluginsListsTheAssembliesInTheSearchPath()
        Dim folder = NewFile("plugins")
        Directory.CreateDirectory(folder)
        ' The test assembly that defines FactAttribute is copied as plugin.dll, next to a text
        ' file named native.dll that is not an assembly.
        File.Copy(GetType(FactAttribute).Assembly.Location, Path.Combine(folder, "plugin.dll"))
        File.WriteAllText(Path.Combine(folder, "native.dll"), "not an assembly")
        form.mySettings.PluginSearchPath = folder
        Click("ShowPluginsToolStripButton_Click", {})
        Dim list = CType(Member(Ctl(Of PluginContainerForm)("myPluginContainerForm"), "pluginListView"), ListView)
        ' Only the real assembly is listed, under its assembly name rather than the file name
        ' "plugin.dll".
        Assert.Equal(1, list.Items.Count)
        Assert.Equal(GetType(FactAttribute).Assembly.GetName().Name, list.Items(0).Text)
    End Sub

    <Fact>
    Public Sub TheCameraLinkDialogProbesAndKeepsThePortChoices()
        ' With the warning turned off, the Camera Link dialog is the first dialog. The test starts
        ' with COM ports off and frame grabber ports on.
        form.mySettings.ShowCameraLinkWarningDialog = False
        form.mySettings.UseComPorts = False
        form.mySettings.UseFramegrabberPorts = True
        Dim devices As CamerLinkDevicePropertiesCollection = Nothing
        Click("configureCameraLinkDevicesToolStripMenuItem_Click", {"OK"},
              Sub(f)
                  ' The checkbox turns COM ports on before the probe, and the settings keep that
                  ' choice once the dialog is answered OK.
                  CType(Member(f, "useComPortsCheckBox"), CheckBox).Checked = True
                  CType(Member(f, "probeButton"), Button).PerformClick()
                  devices = CType(CType(Member(f, "devicesPropertyGrid"), PropertyGrid).SelectedObject, CameraLinkSettings).CamerLinkDevicePropertiesList
              End Sub)
        Assert.Equal("EVX-CL2000M", devices.Cast(Of CamerLinkDeviceProperties)().Single().ShortDeviceID)
        Assert.True(form.mySettings.UseComPorts)
        Assert.True(form.mySettings.UseFramegrabberPorts)
        ' The tree is filled again after the dialog closes, so the test waits for it.
        Assert.True(PumpUntil(Function() Tree.Nodes.Count > 0))
    End Sub

    <Fact>
    Public Sub AnActionCommandTriggersOnlyTheCameraWhoseKeysAndMaskMatch()
        ' Take(2) yields fewer entries if fewer cameras exist.
        Dim cameras = form.factory.CameraList.Take(2).ToList()
        Try
            For Each c In cameras
                c.Open()
                ' Both cameras wait for Action1 with the same device key 0x1234 and group mask 2.
                ' Only their group keys differ: 7 and 8.
                c.GetNode("TriggerMode").Value = "On"
                c.GetNode("TriggerSource").Value = "Action1"
                c.GetNode("ActionDeviceKey").Value = &H1234L
                c.GetNode("ActionGroupMask").Value = 2L
                c.StartImageAcquisition(False, 4, 0)
            Next
            cameras(0).GetNode("ActionGroupKey").Value = 7L
            cameras(1).GetNode("ActionGroupKey").Value = 8L
            Click("sendActionCommandToolStripMenuItem_Click", {})
            Dim action = Ctl(Of ActionCommandForm)("myActionCommandForm")
            CType(Member(action, "deviceKeyTextBox"), TextBox).Text = "0x1234"
            CType(Member(action, "groupKeyTextBox"), TextBox).Text = "0x7"
            ' Mask 0x3 AND 2 is nonzero for both cameras, and device key 0x1234 matches both, so
            ' group key 0x7 alone decides. It selects only camera 0.
            CType(Member(action, "groupMaskTextBox"), TextBox).Text = "0x3"
            CType(Member(action, "sendButton"), Button).PerformClick()
            Assert.True(PumpUntil(Function() cameras(0).IsLastFrameAvailable, 3))
            ' The condition is never true, so this just waits 0.5 to give camera 1 time to receive
            ' a frame it should not get.
            PumpUntil(Function() False, 0.5)
            Assert.False(cameras(1).IsLastFrameAvailable)
        Finally
            ' Trigger settings are restored and both cameras closed even when an assertion fails.
            For Each c In cameras
                c.StopImageAcquisition()
                c.GetNode("TriggerMode").Value = "Off"
                c.GetNode("TriggerSource").Value = "Software"
                c.Close()
            Next
        End Try
    End Sub

End Class
