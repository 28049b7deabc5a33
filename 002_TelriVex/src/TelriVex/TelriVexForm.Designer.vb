Namespace TelriVex
Partial Class TelriVexForm

    ''' <summary>
    ''' Required method for Designer support - do not modify
    ''' the contents of this method with the code editor.
    ''' </summary>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim VisualTip1 As Skybound.VisualTips.VisualTip = New Skybound.VisualTips.VisualTip()
        Dim VisualTip2 As Skybound.VisualTips.VisualTip = New Skybound.VisualTips.VisualTip()
        Dim VisualTip3 As Skybound.VisualTips.VisualTip = New Skybound.VisualTips.VisualTip()
        Dim VisualTip4 As Skybound.VisualTips.VisualTip = New Skybound.VisualTips.VisualTip()
        Dim VisualTip5 As Skybound.VisualTips.VisualTip = New Skybound.VisualTips.VisualTip()
        Dim VisualTip6 As Skybound.VisualTips.VisualTip = New Skybound.VisualTips.VisualTip()
        Dim VisualTip7 As Skybound.VisualTips.VisualTip = New Skybound.VisualTips.VisualTip()
        Dim VisualTip8 As Skybound.VisualTips.VisualTip = New Skybound.VisualTips.VisualTip()
        Dim VisualTip9 As Skybound.VisualTips.VisualTip = New Skybound.VisualTips.VisualTip()
        Me.toolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.StartAcquisitionToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.PauseSnapStripButton = New System.Windows.Forms.ToolStripButton()
        Me.StopAcquisitionToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.SnapToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.RefreshToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.toolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.createScriptToolStripSplitButton = New System.Windows.Forms.ToolStripSplitButton()
        Me.recordScriptToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.stopRecordToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.appendScritpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.addScriptDelayToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.runScriptToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.validateScriptToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.saveSettingsMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.sendSettingsMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.recordImagesToolStripSplitButton = New System.Windows.Forms.ToolStripSplitButton()
        Me.stopImageRecordingToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.replayRecordedImagesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.saveRecordeImagesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.saveAsAVIfileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.deleteRecordedImagesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.changeRecordingSettingsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.printToolStripSplitButton = New System.Windows.Forms.ToolStripSplitButton()
        Me.toolStripMenuItemPrint = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolStripMenuItemPrintPreview = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolStripMenuItemPageSetup = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolStripMenuItemSaveFeatureProperties = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolStripMenuItemSendFeatureProperties = New System.Windows.Forms.ToolStripMenuItem()
        Me.printFeatureTreeToolStripSplitButton = New System.Windows.Forms.ToolStripSplitButton()
        Me.printFeatureTreeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.printPreviewFeatureTreeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.pageSetupFeatureTreeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolStripMenuItemSaveFeatureTree = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolStripMenuItemSendFeatureTree = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.visibilityToolStripLabel = New System.Windows.Forms.ToolStripLabel()
        Me.VisibilityToolStripComboBox = New System.Windows.Forms.ToolStripComboBox()
        Me.WiewToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.WizardToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.NodeInfoToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.SettingsToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.ShowPluginsToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.AboutToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.statusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.StatusLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.FpsToolStripStatusLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.scriptLastCommand = New System.Windows.Forms.ToolStripStatusLabel()
        Me.scriptProgressBar = New System.Windows.Forms.ToolStripProgressBar()
        Me.recordingToolStripProgressBar = New System.Windows.Forms.ToolStripProgressBar()
        Me.saveProgressToolStripProgressBar = New System.Windows.Forms.ToolStripProgressBar()
        Me.splitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.CameraTreeView = New System.Windows.Forms.TreeView()
        Me.cameraTreeImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.TreeViewContextMenuStrip = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.OpenSelectedCameraToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.closeSelectedCameraToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.searchForCamerasToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.reorderGentlTreeviewToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.configureCameraLinkDevicesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.sendActionCommandToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.runScriptToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.factorySettingsToolStripSeparator = New System.Windows.Forms.ToolStripSeparator()
        Me.readWriteRegisterToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.unlockToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.saveFactoryToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.saveInAllUserAreasToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.splitContainer2 = New System.Windows.Forms.SplitContainer()
        Me.FeaturePropertyGrid = New PropertyGridEx.PropertyGridEx()
        Me.ResetValueContextMenuStrip = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.restoreToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.featureSearchToolStrip = New System.Windows.Forms.ToolStrip()
        Me.FeatureSearchTextBox = New System.Windows.Forms.ToolStripTextBox()
        Me.toolStripSearchButton = New System.Windows.Forms.ToolStripButton()
        Me.tabControl1 = New System.Windows.Forms.TabControl()
        Me.featureTreeTabPage = New System.Windows.Forms.TabPage()
        Me.splitContainer3 = New System.Windows.Forms.SplitContainer()
        Me.FeatureTreeView = New System.Windows.Forms.TreeView()
        Me.NodePropertyGridEx = New PropertyGridEx.PropertyGridEx()
        Me.nodeSearchToolStrip = New System.Windows.Forms.ToolStrip()
        Me.NodeFeatureSearchTextBox = New System.Windows.Forms.ToolStripTextBox()
        Me.toolStripNodeSearchButton = New System.Windows.Forms.ToolStripButton()
        Me.WhiteBalanceTabPage = New System.Windows.Forms.TabPage()
        Me.redGainLabel = New System.Windows.Forms.Label()
        Me.greenGainLabel = New System.Windows.Forms.Label()
        Me.blueGainLabel = New System.Windows.Forms.Label()
        Me.RedGainNumericUpDown = New System.Windows.Forms.NumericUpDown()
        Me.GreenGainNumericUpDown = New System.Windows.Forms.NumericUpDown()
        Me.BlueGainNumericUpDown = New System.Windows.Forms.NumericUpDown()
        Me.RedGainTrackBar = New System.Windows.Forms.TrackBar()
        Me.GreenGainTrackBar = New System.Windows.Forms.TrackBar()
        Me.BlueGainTrackBar = New System.Windows.Forms.TrackBar()
        Me.awbAreaLabel = New System.Windows.Forms.Label()
        Me.AWBAreaComboBox = New System.Windows.Forms.ComboBox()
        Me.AutoWhiteBalanceButton = New System.Windows.Forms.Button()
        Me.processingTabPage = New System.Windows.Forms.TabPage()
        Me.TransformationGroupBox = New System.Windows.Forms.GroupBox()
        Me.ImageRotationComboBox = New System.Windows.Forms.ComboBox()
        Me.FlipHorizontallyCheckBox = New System.Windows.Forms.CheckBox()
        Me.FlipVerticallyCheckBox = New System.Windows.Forms.CheckBox()
        Me.RotateImageCheckBox = New System.Windows.Forms.CheckBox()
        Me.LUTgroupBox = New System.Windows.Forms.GroupBox()
        Me.EnableLUTcheckBox = New System.Windows.Forms.CheckBox()
        Me.colorIndexComboBox = New System.Windows.Forms.ComboBox()
        Me.ClearLUTButton = New System.Windows.Forms.Button()
        Me.InvertLUTButton = New System.Windows.Forms.Button()
        Me.LinearLUTButton = New System.Windows.Forms.Button()
        Me.KneeLUTButton = New System.Windows.Forms.Button()
        Me.ManualLUTButton = New System.Windows.Forms.Button()
        Me.gammaLabel = New System.Windows.Forms.Label()
        Me.GammaNumericUpDown = New System.Windows.Forms.NumericUpDown()
        Me.SaveLUTButton = New System.Windows.Forms.Button()
        Me.LoadLUTButton = New System.Windows.Forms.Button()
        Me.histogramButton = New System.Windows.Forms.Button()
        Me.maxContrastButton = New System.Windows.Forms.Button()
        Me.RAWhistogramCheckBox = New System.Windows.Forms.CheckBox()
        Me.updateHistogramCheckBox = New System.Windows.Forms.CheckBox()
        Me.zedGraphControl1 = New ZedGraph.ZedGraphControl()
        Me.richTextBoxPrintCtrl1 = New RichTextBoxPrintCtrl.RichTextBoxPrintCtrl()
        Me.StartupTimer = New System.Windows.Forms.Timer(Me.components)
        Me.timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.timer2 = New System.Windows.Forms.Timer(Me.components)
        Me.timer3 = New System.Windows.Forms.Timer(Me.components)
        Me.timer4 = New System.Windows.Forms.Timer(Me.components)
        Me.histogramTimer = New System.Windows.Forms.Timer(Me.components)
        Me.saveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.saveAVIFileDialog = New System.Windows.Forms.SaveFileDialog()
        Me.openLUTFileDialog = New System.Windows.Forms.OpenFileDialog()
        Me.saveLUTFileDialog = New System.Windows.Forms.SaveFileDialog()
        Me.scriptOpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.scriptSaveFileDialog = New System.Windows.Forms.SaveFileDialog()
        Me.saveRTFFileDialog = New System.Windows.Forms.SaveFileDialog()
        Me.printDocument1 = New System.Drawing.Printing.PrintDocument()
        Me.printDocument2 = New System.Drawing.Printing.PrintDocument()
        Me.printDialog1 = New System.Windows.Forms.PrintDialog()
        Me.pageSetupDialog1 = New System.Windows.Forms.PageSetupDialog()
        Me.printPreviewDialog1 = New System.Windows.Forms.PrintPreviewDialog()
        Me.myLUTToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.visualTipProvider1 = New Skybound.VisualTips.VisualTipProvider(Me.components)
        Me.toolStrip1.SuspendLayout()
        Me.statusStrip1.SuspendLayout()
        Me.splitContainer1.Panel1.SuspendLayout()
        Me.splitContainer1.Panel2.SuspendLayout()
        Me.splitContainer1.SuspendLayout()
        Me.TreeViewContextMenuStrip.SuspendLayout()
        Me.splitContainer2.Panel1.SuspendLayout()
        Me.splitContainer2.Panel2.SuspendLayout()
        Me.splitContainer2.SuspendLayout()
        Me.ResetValueContextMenuStrip.SuspendLayout()
        Me.featureSearchToolStrip.SuspendLayout()
        Me.tabControl1.SuspendLayout()
        Me.featureTreeTabPage.SuspendLayout()
        Me.splitContainer3.Panel1.SuspendLayout()
        Me.splitContainer3.Panel2.SuspendLayout()
        Me.splitContainer3.SuspendLayout()
        Me.nodeSearchToolStrip.SuspendLayout()
        Me.WhiteBalanceTabPage.SuspendLayout()
        CType(Me.RedGainNumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GreenGainNumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BlueGainNumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RedGainTrackBar, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GreenGainTrackBar, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BlueGainTrackBar, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.processingTabPage.SuspendLayout()
        Me.TransformationGroupBox.SuspendLayout()
        Me.LUTgroupBox.SuspendLayout()
        CType(Me.GammaNumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'toolStrip1
        '
        Me.toolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StartAcquisitionToolStripButton, Me.PauseSnapStripButton, Me.StopAcquisitionToolStripButton, Me.SnapToolStripButton, Me.RefreshToolStripButton, Me.toolStripSeparator1, Me.createScriptToolStripSplitButton, Me.recordImagesToolStripSplitButton, Me.printToolStripSplitButton, Me.printFeatureTreeToolStripSplitButton, Me.toolStripSeparator3, Me.visibilityToolStripLabel, Me.VisibilityToolStripComboBox, Me.WiewToolStripButton, Me.WizardToolStripButton, Me.NodeInfoToolStripButton, Me.SettingsToolStripButton, Me.ShowPluginsToolStripButton, Me.AboutToolStripButton})
        Me.toolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.toolStrip1.Name = "toolStrip1"
        Me.toolStrip1.ShowItemToolTips = False
        Me.toolStrip1.Size = New System.Drawing.Size(1008, 25)
        Me.toolStrip1.TabIndex = 0
        Me.toolStrip1.Text = "toolStrip1"
        '
        'StartAcquisitionToolStripButton
        '
        Me.StartAcquisitionToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.ImageAndText
        Me.StartAcquisitionToolStripButton.Enabled = False
        Me.StartAcquisitionToolStripButton.Image = Global.TelriVex.Properties.Resources.play
        Me.StartAcquisitionToolStripButton.Name = "StartAcquisitionToolStripButton"
        Me.StartAcquisitionToolStripButton.Tag = "Start Acquisition"
        Me.StartAcquisitionToolStripButton.Text = "Start"
        VisualTip1.AccessKey = System.Windows.Forms.Shortcut.F1
        VisualTip1.Image = Global.TelriVex.Properties.Resources.play
        VisualTip1.Text = "Start the image acquisition and display from the selected camera."
        VisualTip1.Title = "Start Acquisition"
        Me.visualTipProvider1.SetVisualTip(Me.StartAcquisitionToolStripButton, VisualTip1)
        AddHandler Me.StartAcquisitionToolStripButton.Click, New System.EventHandler(AddressOf Me.StartAcquisitionToolStripButton_Click)
        '
        'PauseSnapStripButton
        '
        Me.PauseSnapStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.ImageAndText
        Me.PauseSnapStripButton.Enabled = False
        Me.PauseSnapStripButton.Image = Global.TelriVex.Properties.Resources.pause
        Me.PauseSnapStripButton.Name = "PauseSnapStripButton"
        Me.PauseSnapStripButton.Tag = "Pause/Snap"
        Me.PauseSnapStripButton.Text = "Pause/Snap"
        VisualTip2.AccessKey = System.Windows.Forms.Shortcut.F1
        VisualTip2.Image = Global.TelriVex.Properties.Resources.pause
        VisualTip2.Text = "Pause the acquisition, or acquire a single image."
        VisualTip2.Title = "Pause/Snap"
        Me.visualTipProvider1.SetVisualTip(Me.PauseSnapStripButton, VisualTip2)
        AddHandler Me.PauseSnapStripButton.Click, New System.EventHandler(AddressOf Me.PauseSnapStripButton_Click)
        '
        'StopAcquisitionToolStripButton
        '
        Me.StopAcquisitionToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.ImageAndText
        Me.StopAcquisitionToolStripButton.Enabled = False
        Me.StopAcquisitionToolStripButton.Image = Global.TelriVex.Properties.Resources.play_stop
        Me.StopAcquisitionToolStripButton.Name = "StopAcquisitionToolStripButton"
        Me.StopAcquisitionToolStripButton.Tag = "Stop Acquisition"
        Me.StopAcquisitionToolStripButton.Text = "Stop"
        VisualTip3.AccessKey = System.Windows.Forms.Shortcut.F1
        VisualTip3.Image = Global.TelriVex.Properties.Resources.play_stop
        VisualTip3.Text = "Stop the image acquisition and display from the selected camera."
        VisualTip3.Title = "Stop Acquisition"
        Me.visualTipProvider1.SetVisualTip(Me.StopAcquisitionToolStripButton, VisualTip3)
        AddHandler Me.StopAcquisitionToolStripButton.Click, New System.EventHandler(AddressOf Me.StopAcquisitionToolStripButton_Click)
        '
        'SnapToolStripButton
        '
        Me.SnapToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.ImageAndText
        Me.SnapToolStripButton.Enabled = False
        Me.SnapToolStripButton.Image = Global.TelriVex.Properties.Resources.save
        Me.SnapToolStripButton.Name = "SnapToolStripButton"
        Me.SnapToolStripButton.Tag = "Save Last Image"
        Me.SnapToolStripButton.Text = "Save Image"
        VisualTip4.AccessKey = System.Windows.Forms.Shortcut.F1
        VisualTip4.Image = Global.TelriVex.Properties.Resources.save
        VisualTip4.Text = "Save the last acquired image to disk."
        VisualTip4.Title = "Save Last Image"
        Me.visualTipProvider1.SetVisualTip(Me.SnapToolStripButton, VisualTip4)
        AddHandler Me.SnapToolStripButton.Click, New System.EventHandler(AddressOf Me.SnapToolStripButton_Click)
        '
        'RefreshToolStripButton
        '
        Me.RefreshToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.ImageAndText
        Me.RefreshToolStripButton.Image = Global.TelriVex.Properties.Resources.refresh
        Me.RefreshToolStripButton.Name = "RefreshToolStripButton"
        Me.RefreshToolStripButton.Text = "Refresh"
        Me.RefreshToolStripButton.Visible = False
        AddHandler Me.RefreshToolStripButton.Click, New System.EventHandler(AddressOf Me.RefreshToolStripButton_Click)
        '
        'toolStripSeparator1
        '
        Me.toolStripSeparator1.Name = "toolStripSeparator1"
        '
        'createScriptToolStripSplitButton
        '
        Me.createScriptToolStripSplitButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.ImageAndText
        Me.createScriptToolStripSplitButton.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.recordScriptToolStripMenuItem, Me.stopRecordToolStripMenuItem, Me.appendScritpToolStripMenuItem, Me.addScriptDelayToolStripMenuItem, Me.toolStripSeparator2, Me.runScriptToolStripMenuItem, Me.validateScriptToolStripMenuItem, Me.saveSettingsMenuItem, Me.sendSettingsMenuItem})
        Me.createScriptToolStripSplitButton.Enabled = False
        Me.createScriptToolStripSplitButton.Image = Global.TelriVex.Properties.Resources.scroll
        Me.createScriptToolStripSplitButton.Name = "createScriptToolStripSplitButton"
        Me.createScriptToolStripSplitButton.Text = "Script"
        AddHandler Me.createScriptToolStripSplitButton.ButtonClick, New System.EventHandler(AddressOf Me.createScriptToolStripSplitButton_ButtonClick)
        '
        'recordScriptToolStripMenuItem
        '
        Me.recordScriptToolStripMenuItem.Image = Global.TelriVex.Properties.Resources.red_ball
        Me.recordScriptToolStripMenuItem.Name = "recordScriptToolStripMenuItem"
        Me.recordScriptToolStripMenuItem.Text = "Record Script"
        AddHandler Me.recordScriptToolStripMenuItem.Click, New System.EventHandler(AddressOf Me.recordScriptToolStripMenuItem_Click)
        '
        'stopRecordToolStripMenuItem
        '
        Me.stopRecordToolStripMenuItem.Enabled = False
        Me.stopRecordToolStripMenuItem.Image = Global.TelriVex.Properties.Resources.stop1
        Me.stopRecordToolStripMenuItem.Name = "stopRecordToolStripMenuItem"
        Me.stopRecordToolStripMenuItem.Text = "Stop Recording and Save Script..."
        AddHandler Me.stopRecordToolStripMenuItem.Click, New System.EventHandler(AddressOf Me.stopRecordToolStripMenuItem_Click)
        '
        'appendScritpToolStripMenuItem
        '
        Me.appendScritpToolStripMenuItem.Enabled = False
        Me.appendScritpToolStripMenuItem.Image = Global.TelriVex.Properties.Resources.doc_add
        Me.appendScritpToolStripMenuItem.Name = "appendScritpToolStripMenuItem"
        Me.appendScritpToolStripMenuItem.Text = "Append Script File..."
        AddHandler Me.appendScritpToolStripMenuItem.Click, New System.EventHandler(AddressOf Me.appendScritpToolStripMenuItem_Click)
        '
        'addScriptDelayToolStripMenuItem
        '
        Me.addScriptDelayToolStripMenuItem.Enabled = False
        Me.addScriptDelayToolStripMenuItem.Image = Global.TelriVex.Properties.Resources.timer
        Me.addScriptDelayToolStripMenuItem.Name = "addScriptDelayToolStripMenuItem"
        Me.addScriptDelayToolStripMenuItem.Text = "Add Delay..."
        AddHandler Me.addScriptDelayToolStripMenuItem.Click, New System.EventHandler(AddressOf Me.addScriptDelayToolStripMenuItem_Click)
        '
        'toolStripSeparator2
        '
        Me.toolStripSeparator2.Name = "toolStripSeparator2"
        '
        'runScriptToolStripMenuItem
        '
        Me.runScriptToolStripMenuItem.Image = Global.TelriVex.Properties.Resources.play1
        Me.runScriptToolStripMenuItem.Name = "runScriptToolStripMenuItem"
        Me.runScriptToolStripMenuItem.Text = "Run Script File..."
        AddHandler Me.runScriptToolStripMenuItem.Click, New System.EventHandler(AddressOf Me.runScriptToolStripMenuItem_Click)
        '
        'validateScriptToolStripMenuItem
        '
        Me.validateScriptToolStripMenuItem.Image = Global.TelriVex.Properties.Resources.ok
        Me.validateScriptToolStripMenuItem.Name = "validateScriptToolStripMenuItem"
        Me.validateScriptToolStripMenuItem.Text = "Validate Script File..."
        AddHandler Me.validateScriptToolStripMenuItem.Click, New System.EventHandler(AddressOf Me.validateScriptToolStripMenuItem_Click)
        '
        'saveSettingsMenuItem
        '
        Me.saveSettingsMenuItem.Image = Global.TelriVex.Properties.Resources.save3
        Me.saveSettingsMenuItem.Name = "saveSettingsMenuItem"
        Me.saveSettingsMenuItem.Text = "Save Camera Settings as Script..."
        AddHandler Me.saveSettingsMenuItem.Click, New System.EventHandler(AddressOf Me.saveSettingsMenuItem_Click)
        '
        'sendSettingsMenuItem
        '
        Me.sendSettingsMenuItem.Image = Global.TelriVex.Properties.Resources.email
        Me.sendSettingsMenuItem.Name = "sendSettingsMenuItem"
        Me.sendSettingsMenuItem.Text = "Send Camera Settings Script by E-mail..."
        AddHandler Me.sendSettingsMenuItem.Click, New System.EventHandler(AddressOf Me.sendSettingsMenuItem_Click)
        '
        'recordImagesToolStripSplitButton
        '
        Me.recordImagesToolStripSplitButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.ImageAndText
        Me.recordImagesToolStripSplitButton.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.stopImageRecordingToolStripMenuItem, Me.replayRecordedImagesToolStripMenuItem, Me.saveRecordeImagesToolStripMenuItem, Me.deleteRecordedImagesToolStripMenuItem, Me.changeRecordingSettingsToolStripMenuItem})
        Me.recordImagesToolStripSplitButton.Enabled = False
        Me.recordImagesToolStripSplitButton.Image = Global.TelriVex.Properties.Resources.record_button
        Me.recordImagesToolStripSplitButton.Name = "recordImagesToolStripSplitButton"
        Me.recordImagesToolStripSplitButton.Tag = "Start Image Recording"
        Me.recordImagesToolStripSplitButton.Text = "Start image recording"
        VisualTip5.AccessKey = System.Windows.Forms.Shortcut.F1
        VisualTip5.Image = Global.TelriVex.Properties.Resources.record_button
        VisualTip5.Text = "Toggle the asynchronous image recording to memory on and off."
        VisualTip5.Title = "Start/Stop asynchronous image recording"
        Me.visualTipProvider1.SetVisualTip(Me.recordImagesToolStripSplitButton, VisualTip5)
        AddHandler Me.recordImagesToolStripSplitButton.ButtonClick, New System.EventHandler(AddressOf Me.recordImagesToolStripSplitButton_ButtonClick)
        '
        'stopImageRecordingToolStripMenuItem
        '
        Me.stopImageRecordingToolStripMenuItem.Enabled = False
        Me.stopImageRecordingToolStripMenuItem.Image = Global.TelriVex.Properties.Resources.stop_record_button
        Me.stopImageRecordingToolStripMenuItem.Name = "stopImageRecordingToolStripMenuItem"
        Me.stopImageRecordingToolStripMenuItem.Tag = "Stop Image Recording"
        Me.stopImageRecordingToolStripMenuItem.Text = "Stop Image Recording"
        VisualTip6.Text = "Stop the asynchronous image recording."
        VisualTip6.Title = "Stop Image Recording"
        Me.visualTipProvider1.SetVisualTip(Me.stopImageRecordingToolStripMenuItem, VisualTip6)
        AddHandler Me.stopImageRecordingToolStripMenuItem.Click, New System.EventHandler(AddressOf Me.stopImageRecordingToolStripMenuItem_Click)
        '
        'replayRecordedImagesToolStripMenuItem
        '
        Me.replayRecordedImagesToolStripMenuItem.Enabled = False
        Me.replayRecordedImagesToolStripMenuItem.Image = Global.TelriVex.Properties.Resources.forward
        Me.replayRecordedImagesToolStripMenuItem.Name = "replayRecordedImagesToolStripMenuItem"
        Me.replayRecordedImagesToolStripMenuItem.Tag = "Replay Recorded Images"
        Me.replayRecordedImagesToolStripMenuItem.Text = "Replay Recorded Images"
        VisualTip7.Text = "Replay the recorded images in a new Video Window."
        VisualTip7.Title = "Replay Recorded Images"
        Me.visualTipProvider1.SetVisualTip(Me.replayRecordedImagesToolStripMenuItem, VisualTip7)
        AddHandler Me.replayRecordedImagesToolStripMenuItem.Click, New System.EventHandler(AddressOf Me.replayRecordedImagesToolStripMenuItem_Click)
        '
        'saveRecordeImagesToolStripMenuItem
        '
        Me.saveRecordeImagesToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.saveAsAVIfileToolStripMenuItem})
        Me.saveRecordeImagesToolStripMenuItem.Enabled = False
        Me.saveRecordeImagesToolStripMenuItem.Image = Global.TelriVex.Properties.Resources.save1
        Me.saveRecordeImagesToolStripMenuItem.Name = "saveRecordeImagesToolStripMenuItem"
        Me.saveRecordeImagesToolStripMenuItem.Tag = "Save Recorded Images"
        Me.saveRecordeImagesToolStripMenuItem.Text = "Save Recorded Images"
        VisualTip8.Text = "Save the recorded images to disk."
        VisualTip8.Title = "Save Recorded Images"
        Me.visualTipProvider1.SetVisualTip(Me.saveRecordeImagesToolStripMenuItem, VisualTip8)
        AddHandler Me.saveRecordeImagesToolStripMenuItem.Click, New System.EventHandler(AddressOf Me.saveRecordeImagesToolStripMenuItem_Click)
        '
        'saveAsAVIfileToolStripMenuItem
        '
        Me.saveAsAVIfileToolStripMenuItem.Image = Global.TelriVex.Properties.Resources.media
        Me.saveAsAVIfileToolStripMenuItem.Name = "saveAsAVIfileToolStripMenuItem"
        Me.saveAsAVIfileToolStripMenuItem.Text = "Save as AVI file..."
        AddHandler Me.saveAsAVIfileToolStripMenuItem.Click, New System.EventHandler(AddressOf Me.saveAsAVIfileToolStripMenuItem_Click)
        '
        'deleteRecordedImagesToolStripMenuItem
        '
        Me.deleteRecordedImagesToolStripMenuItem.Enabled = False
        Me.deleteRecordedImagesToolStripMenuItem.Image = Global.TelriVex.Properties.Resources.delete_trash
        Me.deleteRecordedImagesToolStripMenuItem.Name = "deleteRecordedImagesToolStripMenuItem"
        Me.deleteRecordedImagesToolStripMenuItem.Tag = "Delete Recorded Images"
        Me.deleteRecordedImagesToolStripMenuItem.Text = "Delete Recorded Images"
        VisualTip9.Text = "Delete the recorded images from memory."
        VisualTip9.Title = "Delete Recorded Images"
        Me.visualTipProvider1.SetVisualTip(Me.deleteRecordedImagesToolStripMenuItem, VisualTip9)
        AddHandler Me.deleteRecordedImagesToolStripMenuItem.Click, New System.EventHandler(AddressOf Me.deleteRecordedImagesToolStripMenuItem_Click)
        '
        'changeRecordingSettingsToolStripMenuItem
        '
        Me.changeRecordingSettingsToolStripMenuItem.Image = Global.TelriVex.Properties.Resources.options
        Me.changeRecordingSettingsToolStripMenuItem.Name = "changeRecordingSettingsToolStripMenuItem"
        Me.changeRecordingSettingsToolStripMenuItem.Text = "Change Recording Settings..."
        AddHandler Me.changeRecordingSettingsToolStripMenuItem.Click, New System.EventHandler(AddressOf Me.changeRecordingSettingsToolStripMenuItem_Click)
        '
        'printToolStripSplitButton
        '
        Me.printToolStripSplitButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.ImageAndText
        Me.printToolStripSplitButton.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolStripMenuItemPrint, Me.toolStripMenuItemPrintPreview, Me.toolStripMenuItemPageSetup, Me.toolStripMenuItemSaveFeatureProperties, Me.toolStripMenuItemSendFeatureProperties})
        Me.printToolStripSplitButton.Enabled = False
        Me.printToolStripSplitButton.Image = Global.TelriVex.Properties.Resources.printer
        Me.printToolStripSplitButton.Name = "printToolStripSplitButton"
        Me.printToolStripSplitButton.Text = "Print"
        AddHandler Me.printToolStripSplitButton.ButtonClick, New System.EventHandler(AddressOf Me.printToolStripSplitButton_ButtonClick)
        AddHandler Me.printToolStripSplitButton.Click, New System.EventHandler(AddressOf Me.printToolStripSplitButton_Click)
        '
        'toolStripMenuItemPrint
        '
        Me.toolStripMenuItemPrint.Image = Global.TelriVex.Properties.Resources.printer
        Me.toolStripMenuItemPrint.Name = "toolStripMenuItemPrint"
        Me.toolStripMenuItemPrint.Text = "Print..."
        AddHandler Me.toolStripMenuItemPrint.Click, New System.EventHandler(AddressOf Me.toolStripMenuItemPrint_Click)
        '
        'toolStripMenuItemPrintPreview
        '
        Me.toolStripMenuItemPrintPreview.Image = Global.TelriVex.Properties.Resources.print_preview
        Me.toolStripMenuItemPrintPreview.Name = "toolStripMenuItemPrintPreview"
        Me.toolStripMenuItemPrintPreview.Text = "Print Preview..."
        AddHandler Me.toolStripMenuItemPrintPreview.Click, New System.EventHandler(AddressOf Me.toolStripMenuItemPrintPreview_Click)
        '
        'toolStripMenuItemPageSetup
        '
        Me.toolStripMenuItemPageSetup.Name = "toolStripMenuItemPageSetup"
        Me.toolStripMenuItemPageSetup.Text = "Page Setup..."
        AddHandler Me.toolStripMenuItemPageSetup.Click, New System.EventHandler(AddressOf Me.toolStripMenuItemPageSetup_Click)
        '
        'toolStripMenuItemSaveFeatureProperties
        '
        Me.toolStripMenuItemSaveFeatureProperties.Image = Global.TelriVex.Properties.Resources.save2
        Me.toolStripMenuItemSaveFeatureProperties.Name = "toolStripMenuItemSaveFeatureProperties"
        Me.toolStripMenuItemSaveFeatureProperties.Text = "Save to File..."
        AddHandler Me.toolStripMenuItemSaveFeatureProperties.Click, New System.EventHandler(AddressOf Me.toolStripMenuItemSaveFeatureProperties_Click)
        '
        'toolStripMenuItemSendFeatureProperties
        '
        Me.toolStripMenuItemSendFeatureProperties.Image = Global.TelriVex.Properties.Resources.email1
        Me.toolStripMenuItemSendFeatureProperties.Name = "toolStripMenuItemSendFeatureProperties"
        Me.toolStripMenuItemSendFeatureProperties.Text = "Send by E-mail..."
        AddHandler Me.toolStripMenuItemSendFeatureProperties.Click, New System.EventHandler(AddressOf Me.toolStripMenuItemSendFeatureProperties_Click)
        '
        'printFeatureTreeToolStripSplitButton
        '
        Me.printFeatureTreeToolStripSplitButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.ImageAndText
        Me.printFeatureTreeToolStripSplitButton.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.printFeatureTreeToolStripMenuItem, Me.printPreviewFeatureTreeToolStripMenuItem, Me.pageSetupFeatureTreeToolStripMenuItem, Me.toolStripMenuItemSaveFeatureTree, Me.toolStripMenuItemSendFeatureTree})
        Me.printFeatureTreeToolStripSplitButton.Enabled = False
        Me.printFeatureTreeToolStripSplitButton.Image = Global.TelriVex.Properties.Resources.printer1
        Me.printFeatureTreeToolStripSplitButton.Name = "printFeatureTreeToolStripSplitButton"
        Me.printFeatureTreeToolStripSplitButton.Text = "Print Tree"
        AddHandler Me.printFeatureTreeToolStripSplitButton.ButtonClick, New System.EventHandler(AddressOf Me.printFeatureTreeToolStripSplitButton_ButtonClick)
        '
        'printFeatureTreeToolStripMenuItem
        '
        Me.printFeatureTreeToolStripMenuItem.Image = Global.TelriVex.Properties.Resources.printer1
        Me.printFeatureTreeToolStripMenuItem.Name = "printFeatureTreeToolStripMenuItem"
        Me.printFeatureTreeToolStripMenuItem.Text = "Print..."
        AddHandler Me.printFeatureTreeToolStripMenuItem.Click, New System.EventHandler(AddressOf Me.printFeatureTreeToolStripMenuItem_Click)
        '
        'printPreviewFeatureTreeToolStripMenuItem
        '
        Me.printPreviewFeatureTreeToolStripMenuItem.Image = Global.TelriVex.Properties.Resources.print_preview1
        Me.printPreviewFeatureTreeToolStripMenuItem.Name = "printPreviewFeatureTreeToolStripMenuItem"
        Me.printPreviewFeatureTreeToolStripMenuItem.Text = "Print Preview..."
        AddHandler Me.printPreviewFeatureTreeToolStripMenuItem.Click, New System.EventHandler(AddressOf Me.printPreviewFeatureTreeToolStripMenuItem_Click)
        '
        'pageSetupFeatureTreeToolStripMenuItem
        '
        Me.pageSetupFeatureTreeToolStripMenuItem.Name = "pageSetupFeatureTreeToolStripMenuItem"
        Me.pageSetupFeatureTreeToolStripMenuItem.Text = "Page Setup..."
        AddHandler Me.pageSetupFeatureTreeToolStripMenuItem.Click, New System.EventHandler(AddressOf Me.pageSetupFeatureTreeToolStripMenuItem_Click)
        '
        'toolStripMenuItemSaveFeatureTree
        '
        Me.toolStripMenuItemSaveFeatureTree.Image = Global.TelriVex.Properties.Resources.save2
        Me.toolStripMenuItemSaveFeatureTree.Name = "toolStripMenuItemSaveFeatureTree"
        Me.toolStripMenuItemSaveFeatureTree.Text = "Save to File..."
        AddHandler Me.toolStripMenuItemSaveFeatureTree.Click, New System.EventHandler(AddressOf Me.toolStripMenuItemSaveFeatureTree_Click)
        '
        'toolStripMenuItemSendFeatureTree
        '
        Me.toolStripMenuItemSendFeatureTree.Image = Global.TelriVex.Properties.Resources.email1
        Me.toolStripMenuItemSendFeatureTree.Name = "toolStripMenuItemSendFeatureTree"
        Me.toolStripMenuItemSendFeatureTree.Text = "Send by E-mail..."
        AddHandler Me.toolStripMenuItemSendFeatureTree.Click, New System.EventHandler(AddressOf Me.toolStripMenuItemSendFeatureTree_Click)
        '
        'toolStripSeparator3
        '
        Me.toolStripSeparator3.Name = "toolStripSeparator3"
        '
        'visibilityToolStripLabel
        '
        Me.visibilityToolStripLabel.Name = "visibilityToolStripLabel"
        Me.visibilityToolStripLabel.Text = "Visibility:"
        '
        'VisibilityToolStripComboBox
        '
        Me.VisibilityToolStripComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.VisibilityToolStripComboBox.Name = "VisibilityToolStripComboBox"
        Me.VisibilityToolStripComboBox.Size = New System.Drawing.Size(121, 25)
        AddHandler Me.VisibilityToolStripComboBox.SelectedIndexChanged, New System.EventHandler(AddressOf Me.VisibilityToolStripComboBox_SelectedIndexChanged)
        '
        'WiewToolStripButton
        '
        Me.WiewToolStripButton.CheckOnClick = True
        Me.WiewToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.ImageAndText
        Me.WiewToolStripButton.Image = Global.TelriVex.Properties.Resources.media
        Me.WiewToolStripButton.Name = "WiewToolStripButton"
        Me.WiewToolStripButton.Text = "Live Video"
        AddHandler Me.WiewToolStripButton.Click, New System.EventHandler(AddressOf Me.WiewToolStripButton_Click)
        '
        'WizardToolStripButton
        '
        Me.WizardToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.ImageAndText
        Me.WizardToolStripButton.Enabled = False
        Me.WizardToolStripButton.Image = Global.TelriVex.Properties.Resources.tools_wizard
        Me.WizardToolStripButton.Name = "WizardToolStripButton"
        Me.WizardToolStripButton.Text = "Wizard"
        AddHandler Me.WizardToolStripButton.Click, New System.EventHandler(AddressOf Me.WizardToolStripButton_Click)
        '
        'NodeInfoToolStripButton
        '
        Me.NodeInfoToolStripButton.CheckOnClick = True
        Me.NodeInfoToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.ImageAndText
        Me.NodeInfoToolStripButton.Image = Global.TelriVex.Properties.Resources.info
        Me.NodeInfoToolStripButton.Name = "NodeInfoToolStripButton"
        Me.NodeInfoToolStripButton.Text = "Node Info"
        AddHandler Me.NodeInfoToolStripButton.Click, New System.EventHandler(AddressOf Me.NodeInfoToolStripButton_Click)
        '
        'SettingsToolStripButton
        '
        Me.SettingsToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.ImageAndText
        Me.SettingsToolStripButton.Image = Global.TelriVex.Properties.Resources.settingsDialog
        Me.SettingsToolStripButton.Name = "SettingsToolStripButton"
        Me.SettingsToolStripButton.Text = "Settings"
        AddHandler Me.SettingsToolStripButton.Click, New System.EventHandler(AddressOf Me.SettingsToolStripButton_Click)
        '
        'ShowPluginsToolStripButton
        '
        Me.ShowPluginsToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.ImageAndText
        Me.ShowPluginsToolStripButton.Image = Global.TelriVex.Properties.Resources.thunderbolt
        Me.ShowPluginsToolStripButton.Name = "ShowPluginsToolStripButton"
        Me.ShowPluginsToolStripButton.Text = "Plug-ins"
        AddHandler Me.ShowPluginsToolStripButton.Click, New System.EventHandler(AddressOf Me.ShowPluginsToolStripButton_Click)
        '
        'AboutToolStripButton
        '
        Me.AboutToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.ImageAndText
        Me.AboutToolStripButton.Image = Global.TelriVex.Properties.Resources.help
        Me.AboutToolStripButton.Name = "AboutToolStripButton"
        Me.AboutToolStripButton.Text = "About"
        AddHandler Me.AboutToolStripButton.Click, New System.EventHandler(AddressOf Me.AboutToolStripButton_Click)
        '
        'statusStrip1
        '
        Me.statusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StatusLabel, Me.FpsToolStripStatusLabel, Me.scriptLastCommand, Me.scriptProgressBar, Me.recordingToolStripProgressBar, Me.saveProgressToolStripProgressBar})
        Me.statusStrip1.Location = New System.Drawing.Point(0, 708)
        Me.statusStrip1.MinimumSize = New System.Drawing.Size(0, 22)
        Me.statusStrip1.Name = "statusStrip1"
        Me.statusStrip1.Size = New System.Drawing.Size(1008, 22)
        Me.statusStrip1.TabIndex = 2
        Me.statusStrip1.Text = "statusStrip1"
        AddHandler Me.statusStrip1.DoubleClick, New System.EventHandler(AddressOf Me.statusStrip1_DoubleClick)
        '
        'StatusLabel
        '
        Me.StatusLabel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.StatusLabel.Name = "StatusLabel"
        Me.StatusLabel.Spring = True
        Me.StatusLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'FpsToolStripStatusLabel
        '
        Me.FpsToolStripStatusLabel.Name = "FpsToolStripStatusLabel"
        '
        'scriptLastCommand
        '
        Me.scriptLastCommand.Name = "scriptLastCommand"
        Me.scriptLastCommand.Visible = False
        '
        'scriptProgressBar
        '
        Me.scriptProgressBar.Name = "scriptProgressBar"
        Me.scriptProgressBar.Size = New System.Drawing.Size(100, 16)
        Me.scriptProgressBar.Visible = False
        '
        'recordingToolStripProgressBar
        '
        Me.recordingToolStripProgressBar.Name = "recordingToolStripProgressBar"
        Me.recordingToolStripProgressBar.Size = New System.Drawing.Size(100, 16)
        Me.recordingToolStripProgressBar.Visible = False
        '
        'saveProgressToolStripProgressBar
        '
        Me.saveProgressToolStripProgressBar.Name = "saveProgressToolStripProgressBar"
        Me.saveProgressToolStripProgressBar.Size = New System.Drawing.Size(100, 16)
        Me.saveProgressToolStripProgressBar.Visible = False
        AddHandler Me.saveProgressToolStripProgressBar.ProgressBar.Click, New System.EventHandler(AddressOf Me.saveProgressToolStripProgressBar_Click)
        '
        'splitContainer1
        '
        Me.splitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splitContainer1.Location = New System.Drawing.Point(0, 25)
        Me.splitContainer1.Name = "splitContainer1"
        Me.splitContainer1.Panel1.Controls.Add(Me.CameraTreeView)
        Me.splitContainer1.Panel2.Controls.Add(Me.splitContainer2)
        Me.splitContainer1.Size = New System.Drawing.Size(1008, 683)
        Me.splitContainer1.SplitterDistance = 260
        Me.splitContainer1.TabIndex = 1
        '
        'CameraTreeView
        '
        Me.CameraTreeView.ContextMenuStrip = Me.TreeViewContextMenuStrip
        Me.CameraTreeView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CameraTreeView.HideSelection = False
        Me.CameraTreeView.ImageIndex = 0
        Me.CameraTreeView.ImageList = Me.cameraTreeImageList
        Me.CameraTreeView.Location = New System.Drawing.Point(0, 0)
        Me.CameraTreeView.Name = "CameraTreeView"
        Me.CameraTreeView.Size = New System.Drawing.Size(260, 683)
        Me.CameraTreeView.TabIndex = 0
        AddHandler Me.CameraTreeView.AfterSelect, New System.Windows.Forms.TreeViewEventHandler(AddressOf Me.CameraTreeView_AfterSelect)
        AddHandler Me.CameraTreeView.BeforeSelect, New System.Windows.Forms.TreeViewCancelEventHandler(AddressOf Me.CameraTreeView_BeforeSelect)
        AddHandler Me.CameraTreeView.MouseClick, New System.Windows.Forms.MouseEventHandler(AddressOf Me.CameraTreeView_MouseClick)
        AddHandler Me.CameraTreeView.MouseDoubleClick, New System.Windows.Forms.MouseEventHandler(AddressOf Me.CameraTreeView_MouseDoubleClick)
        AddHandler Me.CameraTreeView.MouseMove, New System.Windows.Forms.MouseEventHandler(AddressOf Me.CameraTreeView_MouseMove)
        '
        'cameraTreeImageList
        '
        Me.cameraTreeImageList.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.cameraTreeImageList.ImageSize = New System.Drawing.Size(16, 16)
        Me.cameraTreeImageList.Images.Add(Global.TelriVex.Properties.Resources.home)
        Me.cameraTreeImageList.Images.Add(Global.TelriVex.Properties.Resources.thunderbolt1)
        Me.cameraTreeImageList.Images.Add(Global.TelriVex.Properties.Resources.options1)
        Me.cameraTreeImageList.Images.Add(Global.TelriVex.Properties.Resources.stat)
        Me.cameraTreeImageList.Images.Add(Global.TelriVex.Properties.Resources.ok2)
        Me.cameraTreeImageList.Images.Add(Global.TelriVex.Properties.Resources.play1)
        Me.cameraTreeImageList.Images.Add(Global.TelriVex.Properties.Resources.media)
        '
        'TreeViewContextMenuStrip
        '
        Me.TreeViewContextMenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OpenSelectedCameraToolStripMenuItem, Me.closeSelectedCameraToolStripMenuItem, Me.toolStripSeparator4, Me.searchForCamerasToolStripMenuItem, Me.reorderGentlTreeviewToolStripMenuItem, Me.configureCameraLinkDevicesToolStripMenuItem, Me.sendActionCommandToolStripMenuItem, Me.runScriptToolStripMenuItem1, Me.factorySettingsToolStripSeparator, Me.readWriteRegisterToolStripMenuItem, Me.unlockToolStripMenuItem, Me.saveFactoryToolStripMenuItem, Me.saveInAllUserAreasToolStripMenuItem})
        Me.TreeViewContextMenuStrip.Name = "TreeViewContextMenuStrip"
        AddHandler Me.TreeViewContextMenuStrip.Opening, New System.ComponentModel.CancelEventHandler(AddressOf Me.TreeViewContextMenuStrip_Opening)
        '
        'OpenSelectedCameraToolStripMenuItem
        '
        Me.OpenSelectedCameraToolStripMenuItem.Image = Global.TelriVex.Properties.Resources.ok
        Me.OpenSelectedCameraToolStripMenuItem.Name = "OpenSelectedCameraToolStripMenuItem"
        Me.OpenSelectedCameraToolStripMenuItem.Text = "Open"
        AddHandler Me.OpenSelectedCameraToolStripMenuItem.Click, New System.EventHandler(AddressOf Me.OpenSelectedCameraToolStripMenuItem_Click)
        '
        'closeSelectedCameraToolStripMenuItem
        '
        Me.closeSelectedCameraToolStripMenuItem.Image = Global.TelriVex.Properties.Resources.stop2
        Me.closeSelectedCameraToolStripMenuItem.Name = "closeSelectedCameraToolStripMenuItem"
        Me.closeSelectedCameraToolStripMenuItem.Text = "Close"
        AddHandler Me.closeSelectedCameraToolStripMenuItem.Click, New System.EventHandler(AddressOf Me.closeSelectedCameraToolStripMenuItem_Click)
        '
        'toolStripSeparator4
        '
        Me.toolStripSeparator4.Name = "toolStripSeparator4"
        '
        'searchForCamerasToolStripMenuItem
        '
        Me.searchForCamerasToolStripMenuItem.Image = Global.TelriVex.Properties.Resources.search
        Me.searchForCamerasToolStripMenuItem.Name = "searchForCamerasToolStripMenuItem"
        Me.searchForCamerasToolStripMenuItem.Text = "Search for cameras"
        AddHandler Me.searchForCamerasToolStripMenuItem.Click, New System.EventHandler(AddressOf Me.searchForCamerasToolStripMenuItem_Click)
        '
        'reorderGentlTreeviewToolStripMenuItem
        '
        Me.reorderGentlTreeviewToolStripMenuItem.Name = "reorderGentlTreeviewToolStripMenuItem"
        Me.reorderGentlTreeviewToolStripMenuItem.Text = "Reorder GenTL tree view"
        AddHandler Me.reorderGentlTreeviewToolStripMenuItem.Click, New System.EventHandler(AddressOf Me.reorderGentlTreeviewToolStripMenuItem_Click)
        '
        'configureCameraLinkDevicesToolStripMenuItem
        '
        Me.configureCameraLinkDevicesToolStripMenuItem.Name = "configureCameraLinkDevicesToolStripMenuItem"
        Me.configureCameraLinkDevicesToolStripMenuItem.Text = "Configure Camera Link devices..."
        AddHandler Me.configureCameraLinkDevicesToolStripMenuItem.Click, New System.EventHandler(AddressOf Me.configureCameraLinkDevicesToolStripMenuItem_Click)
        '
        'sendActionCommandToolStripMenuItem
        '
        Me.sendActionCommandToolStripMenuItem.Image = Global.TelriVex.Properties.Resources.thunderbolt1
        Me.sendActionCommandToolStripMenuItem.Name = "sendActionCommandToolStripMenuItem"
        Me.sendActionCommandToolStripMenuItem.Text = "Send Action Command..."
        AddHandler Me.sendActionCommandToolStripMenuItem.Click, New System.EventHandler(AddressOf Me.sendActionCommandToolStripMenuItem_Click)
        '
        'runScriptToolStripMenuItem1
        '
        Me.runScriptToolStripMenuItem1.Image = Global.TelriVex.Properties.Resources.scroll1
        Me.runScriptToolStripMenuItem1.Name = "runScriptToolStripMenuItem1"
        Me.runScriptToolStripMenuItem1.Text = "Run Script File..."
        AddHandler Me.runScriptToolStripMenuItem1.Click, New System.EventHandler(AddressOf Me.runScriptToolStripMenuItem1_Click)
        '
        'factorySettingsToolStripSeparator
        '
        Me.factorySettingsToolStripSeparator.Name = "factorySettingsToolStripSeparator"
        Me.factorySettingsToolStripSeparator.Visible = False
        '
        'readWriteRegisterToolStripMenuItem
        '
        Me.readWriteRegisterToolStripMenuItem.Name = "readWriteRegisterToolStripMenuItem"
        Me.readWriteRegisterToolStripMenuItem.Text = "Read/Write Register..."
        Me.readWriteRegisterToolStripMenuItem.Visible = False
        AddHandler Me.readWriteRegisterToolStripMenuItem.Click, New System.EventHandler(AddressOf Me.readWriteRegisterToolStripMenuItem_Click)
        '
        'unlockToolStripMenuItem
        '
        Me.unlockToolStripMenuItem.Image = Global.TelriVex.Properties.Resources.unlock
        Me.unlockToolStripMenuItem.Name = "unlockToolStripMenuItem"
        Me.unlockToolStripMenuItem.Text = "Unlock"
        Me.unlockToolStripMenuItem.Visible = False
        AddHandler Me.unlockToolStripMenuItem.Click, New System.EventHandler(AddressOf Me.unlockToolStripMenuItem_Click)
        '
        'saveFactoryToolStripMenuItem
        '
        Me.saveFactoryToolStripMenuItem.Image = Global.TelriVex.Properties.Resources.saveFactory
        Me.saveFactoryToolStripMenuItem.Name = "saveFactoryToolStripMenuItem"
        Me.saveFactoryToolStripMenuItem.Text = "Save in Factory Area"
        Me.saveFactoryToolStripMenuItem.Visible = False
        AddHandler Me.saveFactoryToolStripMenuItem.Click, New System.EventHandler(AddressOf Me.saveFactoryToolStripMenuItem_Click)
        '
        'saveInAllUserAreasToolStripMenuItem
        '
        Me.saveInAllUserAreasToolStripMenuItem.Image = Global.TelriVex.Properties.Resources.saveAll
        Me.saveInAllUserAreasToolStripMenuItem.Name = "saveInAllUserAreasToolStripMenuItem"
        Me.saveInAllUserAreasToolStripMenuItem.Text = "Save in All User Areas"
        Me.saveInAllUserAreasToolStripMenuItem.Visible = False
        AddHandler Me.saveInAllUserAreasToolStripMenuItem.Click, New System.EventHandler(AddressOf Me.saveInAllUserAreasToolStripMenuItem_Click)
        '
        'splitContainer2
        '
        Me.splitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splitContainer2.Location = New System.Drawing.Point(0, 0)
        Me.splitContainer2.Name = "splitContainer2"
        Me.splitContainer2.Panel1.Controls.Add(Me.FeaturePropertyGrid)
        Me.splitContainer2.Panel1.Controls.Add(Me.featureSearchToolStrip)
        Me.splitContainer2.Panel2.Controls.Add(Me.tabControl1)
        Me.splitContainer2.Size = New System.Drawing.Size(744, 683)
        Me.splitContainer2.SplitterDistance = 360
        Me.splitContainer2.TabIndex = 0
        '
        'FeaturePropertyGrid
        '
        Me.FeaturePropertyGrid.ContextMenuStrip = Me.ResetValueContextMenuStrip
        Me.FeaturePropertyGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FeaturePropertyGrid.Location = New System.Drawing.Point(0, 25)
        Me.FeaturePropertyGrid.Name = "FeaturePropertyGrid"
        Me.FeaturePropertyGrid.Size = New System.Drawing.Size(360, 658)
        Me.FeaturePropertyGrid.TabIndex = 1
        AddHandler Me.FeaturePropertyGrid.MouseHover, New System.EventHandler(AddressOf Me.FeaturePropertyGrid_MouseHover)
        AddHandler Me.FeaturePropertyGrid.PropertyValueChanged, New System.Windows.Forms.PropertyValueChangedEventHandler(AddressOf Me.FeaturePropertyGrid_PropertyValueChanged)
        AddHandler Me.FeaturePropertyGrid.SelectedGridItemChanged, New System.Windows.Forms.SelectedGridItemChangedEventHandler(AddressOf Me.FeaturePropertyGrid_SelectedGridItemChanged)
        '
        'ResetValueContextMenuStrip
        '
        Me.ResetValueContextMenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.restoreToolStripMenuItem})
        Me.ResetValueContextMenuStrip.Name = "ResetValueContextMenuStrip"
        AddHandler Me.ResetValueContextMenuStrip.Opening, New System.ComponentModel.CancelEventHandler(AddressOf Me.ResetValueContextMenuStrip_Opening)
        '
        'restoreToolStripMenuItem
        '
        Me.restoreToolStripMenuItem.Image = Global.TelriVex.Properties.Resources.undo
        Me.restoreToolStripMenuItem.Name = "restoreToolStripMenuItem"
        Me.restoreToolStripMenuItem.Text = "Reset"
        AddHandler Me.restoreToolStripMenuItem.Click, New System.EventHandler(AddressOf Me.restoreToolStripMenuItem_Click)
        '
        'featureSearchToolStrip
        '
        Me.featureSearchToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FeatureSearchTextBox, Me.toolStripSearchButton})
        Me.featureSearchToolStrip.Location = New System.Drawing.Point(0, 0)
        Me.featureSearchToolStrip.Name = "featureSearchToolStrip"
        Me.featureSearchToolStrip.Size = New System.Drawing.Size(360, 25)
        Me.featureSearchToolStrip.TabIndex = 0
        '
        'FeatureSearchTextBox
        '
        Me.FeatureSearchTextBox.Name = "FeatureSearchTextBox"
        Me.FeatureSearchTextBox.Size = New System.Drawing.Size(200, 25)
        Me.FeatureSearchTextBox.TextBox.MinimumSize = New System.Drawing.Size(200, 0)
        Me.FeatureSearchTextBox.ToolTipText = "Search the features by name"
        AddHandler Me.FeatureSearchTextBox.KeyPress, New System.Windows.Forms.KeyPressEventHandler(AddressOf Me.FeatureSearchTextBox_KeyPress)
        AddHandler Me.FeatureSearchTextBox.TextChanged, New System.EventHandler(AddressOf Me.FeatureSearchTextBox_TextChanged)
        '
        'toolStripSearchButton
        '
        Me.toolStripSearchButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.ImageAndText
        Me.toolStripSearchButton.Enabled = False
        Me.toolStripSearchButton.Image = Global.TelriVex.Properties.Resources.search
        Me.toolStripSearchButton.Name = "toolStripSearchButton"
        Me.toolStripSearchButton.Text = "Find"
        AddHandler Me.toolStripSearchButton.Click, New System.EventHandler(AddressOf Me.toolStripSearchButton_Click)
        '
        'tabControl1
        '
        Me.tabControl1.Controls.Add(Me.featureTreeTabPage)
        Me.tabControl1.Controls.Add(Me.processingTabPage)
        Me.tabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tabControl1.Location = New System.Drawing.Point(0, 0)
        Me.tabControl1.Name = "tabControl1"
        Me.tabControl1.SelectedIndex = 0
        Me.tabControl1.Size = New System.Drawing.Size(380, 683)
        Me.tabControl1.TabIndex = 0
        AddHandler Me.tabControl1.Resize, New System.EventHandler(AddressOf Me.tabControl1_Resize)
        AddHandler Me.tabControl1.Move, New System.EventHandler(AddressOf Me.tabControl1_Move)
        '
        'featureTreeTabPage
        '
        Me.featureTreeTabPage.Controls.Add(Me.splitContainer3)
        Me.featureTreeTabPage.Location = New System.Drawing.Point(4, 22)
        Me.featureTreeTabPage.Name = "featureTreeTabPage"
        Me.featureTreeTabPage.Size = New System.Drawing.Size(372, 657)
        Me.featureTreeTabPage.TabIndex = 0
        Me.featureTreeTabPage.Text = "Feature Tree Information"
        Me.featureTreeTabPage.UseVisualStyleBackColor = True
        '
        'splitContainer3
        '
        Me.splitContainer3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splitContainer3.Location = New System.Drawing.Point(0, 0)
        Me.splitContainer3.Name = "splitContainer3"
        Me.splitContainer3.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.splitContainer3.Panel1.Controls.Add(Me.FeatureTreeView)
        Me.splitContainer3.Panel2.Controls.Add(Me.NodePropertyGridEx)
        Me.splitContainer3.Panel2.Controls.Add(Me.nodeSearchToolStrip)
        Me.splitContainer3.Size = New System.Drawing.Size(372, 657)
        Me.splitContainer3.SplitterDistance = 300
        Me.splitContainer3.TabIndex = 0
        '
        'FeatureTreeView
        '
        Me.FeatureTreeView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FeatureTreeView.HideSelection = False
        Me.FeatureTreeView.Location = New System.Drawing.Point(0, 0)
        Me.FeatureTreeView.Name = "FeatureTreeView"
        Me.FeatureTreeView.Size = New System.Drawing.Size(372, 300)
        Me.FeatureTreeView.TabIndex = 0
        AddHandler Me.FeatureTreeView.AfterSelect, New System.Windows.Forms.TreeViewEventHandler(AddressOf Me.FeatureTreeView_AfterSelect)
        '
        'NodePropertyGridEx
        '
        Me.NodePropertyGridEx.Dock = System.Windows.Forms.DockStyle.Fill
        Me.NodePropertyGridEx.Location = New System.Drawing.Point(0, 25)
        Me.NodePropertyGridEx.Name = "NodePropertyGridEx"
        Me.NodePropertyGridEx.Size = New System.Drawing.Size(372, 328)
        Me.NodePropertyGridEx.TabIndex = 1
        AddHandler Me.NodePropertyGridEx.PropertyValueChanged, New System.Windows.Forms.PropertyValueChangedEventHandler(AddressOf Me.NodePropertyGridEx_PropertyValueChanged)
        '
        'nodeSearchToolStrip
        '
        Me.nodeSearchToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NodeFeatureSearchTextBox, Me.toolStripNodeSearchButton})
        Me.nodeSearchToolStrip.Location = New System.Drawing.Point(0, 0)
        Me.nodeSearchToolStrip.Name = "nodeSearchToolStrip"
        Me.nodeSearchToolStrip.Size = New System.Drawing.Size(372, 25)
        Me.nodeSearchToolStrip.TabIndex = 0
        '
        'NodeFeatureSearchTextBox
        '
        Me.NodeFeatureSearchTextBox.Name = "NodeFeatureSearchTextBox"
        Me.NodeFeatureSearchTextBox.Size = New System.Drawing.Size(200, 25)
        Me.NodeFeatureSearchTextBox.TextBox.MinimumSize = New System.Drawing.Size(200, 0)
        Me.NodeFeatureSearchTextBox.ToolTipText = "Search the node information by name"
        AddHandler Me.NodeFeatureSearchTextBox.KeyPress, New System.Windows.Forms.KeyPressEventHandler(AddressOf Me.NodeFeatureSearchTextBox_KeyPress)
        AddHandler Me.NodeFeatureSearchTextBox.TextChanged, New System.EventHandler(AddressOf Me.NodeFeatureSearchTextBox_TextChanged)
        '
        'toolStripNodeSearchButton
        '
        Me.toolStripNodeSearchButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.ImageAndText
        Me.toolStripNodeSearchButton.Enabled = False
        Me.toolStripNodeSearchButton.Image = Global.TelriVex.Properties.Resources.search1
        Me.toolStripNodeSearchButton.Name = "toolStripNodeSearchButton"
        Me.toolStripNodeSearchButton.Text = "Find"
        AddHandler Me.toolStripNodeSearchButton.Click, New System.EventHandler(AddressOf Me.toolStripNodeSearchButton_Click)
        '
        'WhiteBalanceTabPage
        '
        Me.WhiteBalanceTabPage.Controls.Add(Me.redGainLabel)
        Me.WhiteBalanceTabPage.Controls.Add(Me.RedGainNumericUpDown)
        Me.WhiteBalanceTabPage.Controls.Add(Me.RedGainTrackBar)
        Me.WhiteBalanceTabPage.Controls.Add(Me.greenGainLabel)
        Me.WhiteBalanceTabPage.Controls.Add(Me.GreenGainNumericUpDown)
        Me.WhiteBalanceTabPage.Controls.Add(Me.GreenGainTrackBar)
        Me.WhiteBalanceTabPage.Controls.Add(Me.blueGainLabel)
        Me.WhiteBalanceTabPage.Controls.Add(Me.BlueGainNumericUpDown)
        Me.WhiteBalanceTabPage.Controls.Add(Me.BlueGainTrackBar)
        Me.WhiteBalanceTabPage.Controls.Add(Me.awbAreaLabel)
        Me.WhiteBalanceTabPage.Controls.Add(Me.AWBAreaComboBox)
        Me.WhiteBalanceTabPage.Controls.Add(Me.AutoWhiteBalanceButton)
        Me.WhiteBalanceTabPage.Location = New System.Drawing.Point(4, 22)
        Me.WhiteBalanceTabPage.Name = "WhiteBalanceTabPage"
        Me.WhiteBalanceTabPage.Size = New System.Drawing.Size(372, 657)
        Me.WhiteBalanceTabPage.TabIndex = 1
        Me.WhiteBalanceTabPage.Text = "White Balance"
        Me.WhiteBalanceTabPage.UseVisualStyleBackColor = True
        '
        'redGainLabel
        '
        Me.redGainLabel.AutoSize = True
        Me.redGainLabel.Location = New System.Drawing.Point(8, 14)
        Me.redGainLabel.Name = "redGainLabel"
        Me.redGainLabel.Text = "Red gain:"
        '
        'RedGainNumericUpDown
        '
        Me.RedGainNumericUpDown.DecimalPlaces = 3
        Me.RedGainNumericUpDown.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.RedGainNumericUpDown.Location = New System.Drawing.Point(80, 12)
        Me.RedGainNumericUpDown.Maximum = New Decimal(New Integer() {4, 0, 0, 0})
        Me.RedGainNumericUpDown.Name = "RedGainNumericUpDown"
        Me.RedGainNumericUpDown.Size = New System.Drawing.Size(70, 20)
        Me.RedGainNumericUpDown.TabIndex = 0
        Me.RedGainNumericUpDown.Value = New Decimal(New Integer() {1, 0, 0, 0})
        AddHandler Me.RedGainNumericUpDown.ValueChanged, New System.EventHandler(AddressOf Me.RedGainNumericUpDown_ValueChanged)
        AddHandler Me.RedGainNumericUpDown.KeyUp, New System.Windows.Forms.KeyEventHandler(AddressOf Me.RedGainNumericUpDown_KeyUp)
        '
        'RedGainTrackBar
        '
        Me.RedGainTrackBar.LargeChange = 256
        Me.RedGainTrackBar.Location = New System.Drawing.Point(160, 6)
        Me.RedGainTrackBar.Maximum = 16384
        Me.RedGainTrackBar.Name = "RedGainTrackBar"
        Me.RedGainTrackBar.Size = New System.Drawing.Size(200, 45)
        Me.RedGainTrackBar.SmallChange = 16
        Me.RedGainTrackBar.TabIndex = 1
        Me.RedGainTrackBar.TickFrequency = 1024
        Me.RedGainTrackBar.Value = 4096
        AddHandler Me.RedGainTrackBar.Scroll, New System.EventHandler(AddressOf Me.RedGainTrackBar_Scroll)
        '
        'greenGainLabel
        '
        Me.greenGainLabel.AutoSize = True
        Me.greenGainLabel.Location = New System.Drawing.Point(8, 64)
        Me.greenGainLabel.Name = "greenGainLabel"
        Me.greenGainLabel.Text = "Green gain:"
        '
        'GreenGainNumericUpDown
        '
        Me.GreenGainNumericUpDown.DecimalPlaces = 3
        Me.GreenGainNumericUpDown.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.GreenGainNumericUpDown.Location = New System.Drawing.Point(80, 62)
        Me.GreenGainNumericUpDown.Maximum = New Decimal(New Integer() {4, 0, 0, 0})
        Me.GreenGainNumericUpDown.Name = "GreenGainNumericUpDown"
        Me.GreenGainNumericUpDown.Size = New System.Drawing.Size(70, 20)
        Me.GreenGainNumericUpDown.TabIndex = 2
        Me.GreenGainNumericUpDown.Value = New Decimal(New Integer() {1, 0, 0, 0})
        AddHandler Me.GreenGainNumericUpDown.ValueChanged, New System.EventHandler(AddressOf Me.GreenGainNumericUpDown_ValueChanged)
        AddHandler Me.GreenGainNumericUpDown.KeyUp, New System.Windows.Forms.KeyEventHandler(AddressOf Me.GreenGainNumericUpDown_KeyUp)
        '
        'GreenGainTrackBar
        '
        Me.GreenGainTrackBar.LargeChange = 256
        Me.GreenGainTrackBar.Location = New System.Drawing.Point(160, 56)
        Me.GreenGainTrackBar.Maximum = 16384
        Me.GreenGainTrackBar.Name = "GreenGainTrackBar"
        Me.GreenGainTrackBar.Size = New System.Drawing.Size(200, 45)
        Me.GreenGainTrackBar.SmallChange = 16
        Me.GreenGainTrackBar.TabIndex = 3
        Me.GreenGainTrackBar.TickFrequency = 1024
        Me.GreenGainTrackBar.Value = 4096
        AddHandler Me.GreenGainTrackBar.Scroll, New System.EventHandler(AddressOf Me.GreenGainTrackBar_Scroll)
        '
        'blueGainLabel
        '
        Me.blueGainLabel.AutoSize = True
        Me.blueGainLabel.Location = New System.Drawing.Point(8, 114)
        Me.blueGainLabel.Name = "blueGainLabel"
        Me.blueGainLabel.Text = "Blue gain:"
        '
        'BlueGainNumericUpDown
        '
        Me.BlueGainNumericUpDown.DecimalPlaces = 3
        Me.BlueGainNumericUpDown.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.BlueGainNumericUpDown.Location = New System.Drawing.Point(80, 112)
        Me.BlueGainNumericUpDown.Maximum = New Decimal(New Integer() {4, 0, 0, 0})
        Me.BlueGainNumericUpDown.Name = "BlueGainNumericUpDown"
        Me.BlueGainNumericUpDown.Size = New System.Drawing.Size(70, 20)
        Me.BlueGainNumericUpDown.TabIndex = 4
        Me.BlueGainNumericUpDown.Value = New Decimal(New Integer() {1, 0, 0, 0})
        AddHandler Me.BlueGainNumericUpDown.ValueChanged, New System.EventHandler(AddressOf Me.BlueGainNumericUpDown_ValueChanged)
        AddHandler Me.BlueGainNumericUpDown.KeyUp, New System.Windows.Forms.KeyEventHandler(AddressOf Me.BlueGainNumericUpDown_KeyUp)
        '
        'BlueGainTrackBar
        '
        Me.BlueGainTrackBar.LargeChange = 256
        Me.BlueGainTrackBar.Location = New System.Drawing.Point(160, 106)
        Me.BlueGainTrackBar.Maximum = 16384
        Me.BlueGainTrackBar.Name = "BlueGainTrackBar"
        Me.BlueGainTrackBar.Size = New System.Drawing.Size(200, 45)
        Me.BlueGainTrackBar.SmallChange = 16
        Me.BlueGainTrackBar.TabIndex = 5
        Me.BlueGainTrackBar.TickFrequency = 1024
        Me.BlueGainTrackBar.Value = 4096
        AddHandler Me.BlueGainTrackBar.Scroll, New System.EventHandler(AddressOf Me.BlueGainTrackBar_Scroll)
        '
        'awbAreaLabel
        '
        Me.awbAreaLabel.AutoSize = True
        Me.awbAreaLabel.Location = New System.Drawing.Point(8, 164)
        Me.awbAreaLabel.Name = "awbAreaLabel"
        Me.awbAreaLabel.Text = "Area:"
        '
        'AWBAreaComboBox
        '
        Me.AWBAreaComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.AWBAreaComboBox.Items.AddRange(New Object() {"Whole image", "Top left", "Top center", "Top right", "Middle left", "Center", "Middle right", "Bottom left", "Bottom center", "Bottom right"})
        Me.AWBAreaComboBox.Location = New System.Drawing.Point(80, 160)
        Me.AWBAreaComboBox.Name = "AWBAreaComboBox"
        Me.AWBAreaComboBox.Size = New System.Drawing.Size(120, 21)
        Me.AWBAreaComboBox.TabIndex = 6
        Me.AWBAreaComboBox.SelectedIndex = 0
        '
        'AutoWhiteBalanceButton
        '
        Me.AutoWhiteBalanceButton.Enabled = False
        Me.AutoWhiteBalanceButton.Location = New System.Drawing.Point(210, 158)
        Me.AutoWhiteBalanceButton.Name = "AutoWhiteBalanceButton"
        Me.AutoWhiteBalanceButton.Size = New System.Drawing.Size(150, 24)
        Me.AutoWhiteBalanceButton.TabIndex = 7
        Me.AutoWhiteBalanceButton.Text = "Auto White Balance"
        Me.AutoWhiteBalanceButton.UseVisualStyleBackColor = True
        AddHandler Me.AutoWhiteBalanceButton.Click, New System.EventHandler(AddressOf Me.AutoWhiteBalanceButton_Click)
        '
        'processingTabPage
        '
        Me.processingTabPage.AutoScroll = True
        Me.processingTabPage.Controls.Add(Me.LUTgroupBox)
        Me.processingTabPage.Controls.Add(Me.TransformationGroupBox)
        Me.processingTabPage.Location = New System.Drawing.Point(4, 22)
        Me.processingTabPage.Name = "processingTabPage"
        Me.processingTabPage.Size = New System.Drawing.Size(372, 657)
        Me.processingTabPage.TabIndex = 2
        Me.processingTabPage.Text = "LUT and Histogram"
        Me.processingTabPage.UseVisualStyleBackColor = True
        '
        'TransformationGroupBox
        '
        Me.TransformationGroupBox.Controls.Add(Me.ImageRotationComboBox)
        Me.TransformationGroupBox.Controls.Add(Me.FlipHorizontallyCheckBox)
        Me.TransformationGroupBox.Controls.Add(Me.FlipVerticallyCheckBox)
        Me.TransformationGroupBox.Controls.Add(Me.RotateImageCheckBox)
        Me.TransformationGroupBox.Dock = System.Windows.Forms.DockStyle.Top
        Me.TransformationGroupBox.Enabled = False
        Me.TransformationGroupBox.Location = New System.Drawing.Point(0, 0)
        Me.TransformationGroupBox.Name = "TransformationGroupBox"
        Me.TransformationGroupBox.Size = New System.Drawing.Size(372, 50)
        Me.TransformationGroupBox.TabIndex = 0
        Me.TransformationGroupBox.TabStop = False
        Me.TransformationGroupBox.Text = "Image transformation"
        '
        'ImageRotationComboBox
        '
        Me.ImageRotationComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ImageRotationComboBox.Location = New System.Drawing.Point(8, 19)
        Me.ImageRotationComboBox.Name = "ImageRotationComboBox"
        Me.ImageRotationComboBox.Size = New System.Drawing.Size(130, 21)
        Me.ImageRotationComboBox.TabIndex = 0
        AddHandler Me.ImageRotationComboBox.SelectedIndexChanged, New System.EventHandler(AddressOf Me.ImageRotationComboBox_SelectedIndexChanged)
        '
        'FlipHorizontallyCheckBox
        '
        Me.FlipHorizontallyCheckBox.AutoSize = True
        Me.FlipHorizontallyCheckBox.Location = New System.Drawing.Point(148, 21)
        Me.FlipHorizontallyCheckBox.Name = "FlipHorizontallyCheckBox"
        Me.FlipHorizontallyCheckBox.TabIndex = 1
        Me.FlipHorizontallyCheckBox.Text = "Flip horizontally"
        Me.FlipHorizontallyCheckBox.UseVisualStyleBackColor = True
        AddHandler Me.FlipHorizontallyCheckBox.CheckedChanged, New System.EventHandler(AddressOf Me.FlipHorizontallyCheckBox_CheckedChanged)
        '
        'FlipVerticallyCheckBox
        '
        Me.FlipVerticallyCheckBox.AutoSize = True
        Me.FlipVerticallyCheckBox.Location = New System.Drawing.Point(258, 21)
        Me.FlipVerticallyCheckBox.Name = "FlipVerticallyCheckBox"
        Me.FlipVerticallyCheckBox.TabIndex = 2
        Me.FlipVerticallyCheckBox.Text = "Flip vertically"
        Me.FlipVerticallyCheckBox.UseVisualStyleBackColor = True
        AddHandler Me.FlipVerticallyCheckBox.CheckedChanged, New System.EventHandler(AddressOf Me.FlipVerticallyCheckBox_CheckedChanged)
        '
        'RotateImageCheckBox
        '
        Me.RotateImageCheckBox.Name = "RotateImageCheckBox"
        Me.RotateImageCheckBox.Visible = False
        AddHandler Me.RotateImageCheckBox.CheckedChanged, New System.EventHandler(AddressOf Me.RotateImageCheckBox_CheckedChanged)
        '
        'LUTgroupBox
        '
        Me.LUTgroupBox.Controls.Add(Me.zedGraphControl1)
        Me.LUTgroupBox.Controls.Add(Me.EnableLUTcheckBox)
        Me.LUTgroupBox.Controls.Add(Me.colorIndexComboBox)
        Me.LUTgroupBox.Controls.Add(Me.ClearLUTButton)
        Me.LUTgroupBox.Controls.Add(Me.InvertLUTButton)
        Me.LUTgroupBox.Controls.Add(Me.LinearLUTButton)
        Me.LUTgroupBox.Controls.Add(Me.KneeLUTButton)
        Me.LUTgroupBox.Controls.Add(Me.ManualLUTButton)
        Me.LUTgroupBox.Controls.Add(Me.gammaLabel)
        Me.LUTgroupBox.Controls.Add(Me.GammaNumericUpDown)
        Me.LUTgroupBox.Controls.Add(Me.SaveLUTButton)
        Me.LUTgroupBox.Controls.Add(Me.LoadLUTButton)
        Me.LUTgroupBox.Controls.Add(Me.histogramButton)
        Me.LUTgroupBox.Controls.Add(Me.maxContrastButton)
        Me.LUTgroupBox.Controls.Add(Me.RAWhistogramCheckBox)
        Me.LUTgroupBox.Controls.Add(Me.updateHistogramCheckBox)
        Me.LUTgroupBox.Enabled = False
        Me.LUTgroupBox.Location = New System.Drawing.Point(0, 54)
        Me.LUTgroupBox.Name = "LUTgroupBox"
        Me.LUTgroupBox.Size = New System.Drawing.Size(372, 520)
        Me.LUTgroupBox.TabIndex = 1
        Me.LUTgroupBox.TabStop = False
        Me.LUTgroupBox.Text = "Lookup table and histogram"
        Me.LUTgroupBox.Visible = False
        '
        'EnableLUTcheckBox
        '
        Me.EnableLUTcheckBox.AutoSize = True
        Me.EnableLUTcheckBox.Location = New System.Drawing.Point(8, 20)
        Me.EnableLUTcheckBox.Name = "EnableLUTcheckBox"
        Me.EnableLUTcheckBox.TabIndex = 0
        Me.EnableLUTcheckBox.Text = "Enable LUT"
        Me.EnableLUTcheckBox.UseVisualStyleBackColor = True
        AddHandler Me.EnableLUTcheckBox.CheckedChanged, New System.EventHandler(AddressOf Me.EnableLUTcheckBox_CheckedChanged)
        '
        'colorIndexComboBox
        '
        Me.colorIndexComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.colorIndexComboBox.Items.AddRange(New Object() {"R", "G", "B"})
        Me.colorIndexComboBox.Location = New System.Drawing.Point(100, 18)
        Me.colorIndexComboBox.Name = "colorIndexComboBox"
        Me.colorIndexComboBox.Size = New System.Drawing.Size(50, 21)
        Me.colorIndexComboBox.TabIndex = 1
        Me.colorIndexComboBox.SelectedIndex = 0
        AddHandler Me.colorIndexComboBox.SelectedIndexChanged, New System.EventHandler(AddressOf Me.colorIndexComboBox_SelectedIndexChanged)
        '
        'ClearLUTButton
        '
        Me.ClearLUTButton.Image = Global.TelriVex.Properties.Resources.undo
        Me.ClearLUTButton.Location = New System.Drawing.Point(8, 46)
        Me.ClearLUTButton.Name = "ClearLUTButton"
        Me.ClearLUTButton.Size = New System.Drawing.Size(64, 24)
        Me.ClearLUTButton.TabIndex = 2
        Me.ClearLUTButton.Text = "Clear"
        Me.ClearLUTButton.UseVisualStyleBackColor = True
        AddHandler Me.ClearLUTButton.Click, New System.EventHandler(AddressOf Me.ClearLUTButton_Click)
        '
        'InvertLUTButton
        '
        Me.InvertLUTButton.Image = Global.TelriVex.Properties.Resources.Invert_lut
        Me.InvertLUTButton.Location = New System.Drawing.Point(76, 46)
        Me.InvertLUTButton.Name = "InvertLUTButton"
        Me.InvertLUTButton.Size = New System.Drawing.Size(64, 24)
        Me.InvertLUTButton.TabIndex = 3
        Me.InvertLUTButton.Text = "Invert"
        Me.InvertLUTButton.UseVisualStyleBackColor = True
        AddHandler Me.InvertLUTButton.Click, New System.EventHandler(AddressOf Me.InvertLUTButton_Click)
        '
        'LinearLUTButton
        '
        Me.LinearLUTButton.Image = Global.TelriVex.Properties.Resources.linear_lut
        Me.LinearLUTButton.Location = New System.Drawing.Point(144, 46)
        Me.LinearLUTButton.Name = "LinearLUTButton"
        Me.LinearLUTButton.Size = New System.Drawing.Size(64, 24)
        Me.LinearLUTButton.TabIndex = 4
        Me.LinearLUTButton.Text = "Linear"
        Me.LinearLUTButton.UseVisualStyleBackColor = True
        AddHandler Me.LinearLUTButton.Click, New System.EventHandler(AddressOf Me.LinearLUTButton_Click)
        '
        'KneeLUTButton
        '
        Me.KneeLUTButton.Image = Global.TelriVex.Properties.Resources.Knee_lut
        Me.KneeLUTButton.Location = New System.Drawing.Point(212, 46)
        Me.KneeLUTButton.Name = "KneeLUTButton"
        Me.KneeLUTButton.Size = New System.Drawing.Size(64, 24)
        Me.KneeLUTButton.TabIndex = 5
        Me.KneeLUTButton.Text = "Knee"
        Me.KneeLUTButton.UseVisualStyleBackColor = True
        AddHandler Me.KneeLUTButton.Click, New System.EventHandler(AddressOf Me.KneeLUTButton_Click)
        '
        'ManualLUTButton
        '
        Me.ManualLUTButton.Image = Global.TelriVex.Properties.Resources.LinearPoints_lut
        Me.ManualLUTButton.Location = New System.Drawing.Point(280, 46)
        Me.ManualLUTButton.Name = "ManualLUTButton"
        Me.ManualLUTButton.Size = New System.Drawing.Size(64, 24)
        Me.ManualLUTButton.TabIndex = 6
        Me.ManualLUTButton.Text = "Manual"
        Me.ManualLUTButton.UseVisualStyleBackColor = True
        AddHandler Me.ManualLUTButton.Click, New System.EventHandler(AddressOf Me.ManualLUTButton_Click)
        '
        'gammaLabel
        '
        Me.gammaLabel.AutoSize = True
        Me.gammaLabel.Location = New System.Drawing.Point(8, 80)
        Me.gammaLabel.Name = "gammaLabel"
        Me.gammaLabel.Text = "Gamma:"
        '
        'GammaNumericUpDown
        '
        Me.GammaNumericUpDown.DecimalPlaces = 2
        Me.GammaNumericUpDown.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.GammaNumericUpDown.Location = New System.Drawing.Point(60, 78)
        Me.GammaNumericUpDown.Maximum = New Decimal(New Integer() {5, 0, 0, 0})
        Me.GammaNumericUpDown.Minimum = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.GammaNumericUpDown.Name = "GammaNumericUpDown"
        Me.GammaNumericUpDown.Size = New System.Drawing.Size(60, 20)
        Me.GammaNumericUpDown.TabIndex = 7
        Me.GammaNumericUpDown.Value = New Decimal(New Integer() {1, 0, 0, 0})
        AddHandler Me.GammaNumericUpDown.ValueChanged, New System.EventHandler(AddressOf Me.GammaNumericUpDown_ValueChanged)
        AddHandler Me.GammaNumericUpDown.KeyUp, New System.Windows.Forms.KeyEventHandler(AddressOf Me.GammaNumericUpDown_KeyUp)
        '
        'SaveLUTButton
        '
        Me.SaveLUTButton.Image = Global.TelriVex.Properties.Resources.save2
        Me.SaveLUTButton.Location = New System.Drawing.Point(144, 76)
        Me.SaveLUTButton.Name = "SaveLUTButton"
        Me.SaveLUTButton.Size = New System.Drawing.Size(64, 24)
        Me.SaveLUTButton.TabIndex = 8
        Me.SaveLUTButton.Text = "Save"
        Me.SaveLUTButton.UseVisualStyleBackColor = True
        AddHandler Me.SaveLUTButton.Click, New System.EventHandler(AddressOf Me.SaveLUTButton_Click)
        '
        'LoadLUTButton
        '
        Me.LoadLUTButton.Image = Global.TelriVex.Properties.Resources.folder_open
        Me.LoadLUTButton.Location = New System.Drawing.Point(212, 76)
        Me.LoadLUTButton.Name = "LoadLUTButton"
        Me.LoadLUTButton.Size = New System.Drawing.Size(64, 24)
        Me.LoadLUTButton.TabIndex = 9
        Me.LoadLUTButton.Text = "Load"
        Me.LoadLUTButton.UseVisualStyleBackColor = True
        AddHandler Me.LoadLUTButton.Click, New System.EventHandler(AddressOf Me.LoadLUTButton_Click)
        '
        'histogramButton
        '
        Me.histogramButton.Image = Global.TelriVex.Properties.Resources.histogram
        Me.histogramButton.Location = New System.Drawing.Point(8, 106)
        Me.histogramButton.Name = "histogramButton"
        Me.histogramButton.Size = New System.Drawing.Size(84, 24)
        Me.histogramButton.TabIndex = 10
        Me.histogramButton.Text = "Histogram"
        Me.histogramButton.UseVisualStyleBackColor = True
        AddHandler Me.histogramButton.Click, New System.EventHandler(AddressOf Me.histogramButton_Click)
        '
        'maxContrastButton
        '
        Me.maxContrastButton.Enabled = False
        Me.maxContrastButton.Image = Global.TelriVex.Properties.Resources.max_contrast
        Me.maxContrastButton.Location = New System.Drawing.Point(96, 106)
        Me.maxContrastButton.Name = "maxContrastButton"
        Me.maxContrastButton.Size = New System.Drawing.Size(96, 24)
        Me.maxContrastButton.TabIndex = 11
        Me.maxContrastButton.Text = "Max contrast"
        Me.maxContrastButton.UseVisualStyleBackColor = True
        AddHandler Me.maxContrastButton.Click, New System.EventHandler(AddressOf Me.maxContrastButton_Click)
        '
        'RAWhistogramCheckBox
        '
        Me.RAWhistogramCheckBox.AutoSize = True
        Me.RAWhistogramCheckBox.Enabled = False
        Me.RAWhistogramCheckBox.Location = New System.Drawing.Point(200, 110)
        Me.RAWhistogramCheckBox.Name = "RAWhistogramCheckBox"
        Me.RAWhistogramCheckBox.TabIndex = 12
        Me.RAWhistogramCheckBox.Text = "RAW"
        Me.RAWhistogramCheckBox.UseVisualStyleBackColor = True
        '
        'updateHistogramCheckBox
        '
        Me.updateHistogramCheckBox.AutoSize = True
        Me.updateHistogramCheckBox.Enabled = False
        Me.updateHistogramCheckBox.Location = New System.Drawing.Point(260, 110)
        Me.updateHistogramCheckBox.Name = "updateHistogramCheckBox"
        Me.updateHistogramCheckBox.TabIndex = 13
        Me.updateHistogramCheckBox.Text = "Update"
        Me.updateHistogramCheckBox.UseVisualStyleBackColor = True
        AddHandler Me.updateHistogramCheckBox.CheckedChanged, New System.EventHandler(AddressOf Me.updateHistogramCheckBox_CheckedChanged)
        '
        'zedGraphControl1
        '
        Me.zedGraphControl1.IsShowPointValues = True
        Me.zedGraphControl1.IsEnableVEdit = True
        Me.zedGraphControl1.EditButtons = System.Windows.Forms.MouseButtons.Left
        Me.zedGraphControl1.EditModifierKeys = System.Windows.Forms.Keys.Shift
        Me.zedGraphControl1.Location = New System.Drawing.Point(8, 136)
        Me.zedGraphControl1.Name = "zedGraphControl1"
        Me.zedGraphControl1.Size = New System.Drawing.Size(356, 376)
        Me.zedGraphControl1.TabIndex = 14
        AddHandler Me.zedGraphControl1.PointValueEvent, New ZedGraph.ZedGraphControl.PointValueHandler(AddressOf Me.zedGraphControl1_PointValueEvent)
        AddHandler Me.zedGraphControl1.MouseClick, New System.Windows.Forms.MouseEventHandler(AddressOf Me.zedGraphControl1_MouseClick)
        AddHandler Me.zedGraphControl1.MouseMove, New System.Windows.Forms.MouseEventHandler(AddressOf Me.zedGraphControl1_MouseMove)
        AddHandler Me.zedGraphControl1.PointEditEvent, New ZedGraph.ZedGraphControl.PointEditHandler(AddressOf Me.zedGraphControl1_PointEditEvent)
        '
        'richTextBoxPrintCtrl1
        '
        Me.richTextBoxPrintCtrl1.Location = New System.Drawing.Point(0, 0)
        Me.richTextBoxPrintCtrl1.Name = "richTextBoxPrintCtrl1"
        Me.richTextBoxPrintCtrl1.Size = New System.Drawing.Size(100, 96)
        Me.richTextBoxPrintCtrl1.TabIndex = 3
        Me.richTextBoxPrintCtrl1.Visible = False
        '
        'StartupTimer
        '
        AddHandler Me.StartupTimer.Tick, New System.EventHandler(AddressOf Me.StartupTimer_Tick)
        '
        'timer1
        '
        Me.timer1.Interval = 1000
        AddHandler Me.timer1.Tick, New System.EventHandler(AddressOf Me.timer1_Tick)
        '
        'timer2
        '
        Me.timer2.Interval = 1000
        AddHandler Me.timer2.Tick, New System.EventHandler(AddressOf Me.timer2_Tick)
        '
        'timer3
        '
        Me.timer3.Enabled = True
        Me.timer3.Interval = 500
        AddHandler Me.timer3.Tick, New System.EventHandler(AddressOf Me.timer3_Tick)
        '
        'timer4
        '
        Me.timer4.Interval = 500
        AddHandler Me.timer4.Tick, New System.EventHandler(AddressOf Me.timer4_Tick)
        '
        'histogramTimer
        '
        Me.histogramTimer.Interval = 500
        AddHandler Me.histogramTimer.Tick, New System.EventHandler(AddressOf Me.histogramTimer_Tick)
        '
        'saveFileDialog1
        '
        AddHandler Me.saveFileDialog1.FileOk, New System.ComponentModel.CancelEventHandler(AddressOf Me.saveFileDialog1_FileOk)
        '
        'saveAVIFileDialog
        '
        Me.saveAVIFileDialog.DefaultExt = "avi"
        Me.saveAVIFileDialog.Filter = "AVI files (*.avi)|*.avi|All files (*.*)|*.*"
        '
        'openLUTFileDialog
        '
        Me.openLUTFileDialog.DefaultExt = "lut"
        Me.openLUTFileDialog.Filter = "LUT files (*.lut)|*.lut|All files (*.*)|*.*"
        '
        'saveLUTFileDialog
        '
        Me.saveLUTFileDialog.DefaultExt = "lut"
        Me.saveLUTFileDialog.Filter = "LUT files (*.lut)|*.lut|All files (*.*)|*.*"
        '
        'scriptOpenFileDialog1
        '
        Me.scriptOpenFileDialog1.DefaultExt = "script"
        Me.scriptOpenFileDialog1.Filter = "Script files (*.script)|*.script|All files (*.*)|*.*"
        '
        'scriptSaveFileDialog
        '
        Me.scriptSaveFileDialog.DefaultExt = "script"
        Me.scriptSaveFileDialog.Filter = "Script files (*.script)|*.script|All files (*.*)|*.*"
        '
        'saveRTFFileDialog
        '
        Me.saveRTFFileDialog.DefaultExt = "rtf"
        Me.saveRTFFileDialog.Filter = "Rich Text Format files (*.rtf)|*.rtf|All files (*.*)|*.*"
        '
        'printDocument1
        '
        AddHandler Me.printDocument1.BeginPrint, New System.Drawing.Printing.PrintEventHandler(AddressOf Me.printDocument1_BeginPrint)
        AddHandler Me.printDocument1.EndPrint, New System.Drawing.Printing.PrintEventHandler(AddressOf Me.printDocument1_EndPrint)
        AddHandler Me.printDocument1.PrintPage, New System.Drawing.Printing.PrintPageEventHandler(AddressOf Me.printDocument1_PrintPage)
        '
        'printDocument2
        '
        AddHandler Me.printDocument2.BeginPrint, New System.Drawing.Printing.PrintEventHandler(AddressOf Me.printDocument2_BeginPrint)
        AddHandler Me.printDocument2.EndPrint, New System.Drawing.Printing.PrintEventHandler(AddressOf Me.printDocument2_EndPrint)
        AddHandler Me.printDocument2.PrintPage, New System.Drawing.Printing.PrintPageEventHandler(AddressOf Me.printDocument2_PrintPage)
        '
        'printDialog1
        '
        Me.printDialog1.Document = Me.printDocument1
        Me.printDialog1.UseEXDialog = True
        '
        'pageSetupDialog1
        '
        Me.pageSetupDialog1.Document = Me.printDocument1
        '
        'printPreviewDialog1
        '
        Me.printPreviewDialog1.Document = Me.printDocument1
        Me.printPreviewDialog1.Name = "printPreviewDialog1"
        Me.printPreviewDialog1.Visible = False
        '
        'visualTipProvider1
        '
        AddHandler Me.visualTipProvider1.AccessKeyPressed, AddressOf Me.visualTipProvider1_AccessKeyPressed
        AddHandler Me.visualTipProvider1.TipPopup, AddressOf Me.visualTipProvider1_TipPopup
        '
        'TelriVexForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1008, 730)
        Me.Controls.Add(Me.splitContainer1)
        Me.Controls.Add(Me.richTextBoxPrintCtrl1)
        Me.Controls.Add(Me.statusStrip1)
        Me.Controls.Add(Me.toolStrip1)
        Me.KeyPreview = True
        Me.Name = "TelriVexForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Camvex Camera Control Tool"
        AddHandler Me.Load, New System.EventHandler(AddressOf Me.TelriVexForm_Load)
        AddHandler Me.FormClosing, New System.Windows.Forms.FormClosingEventHandler(AddressOf Me.TelriVexForm_FormClosing)
        AddHandler Me.KeyDown, New System.Windows.Forms.KeyEventHandler(AddressOf Me.TelriVexForm_KeyDown)
        Me.toolStrip1.ResumeLayout(False)
        Me.toolStrip1.PerformLayout()
        Me.statusStrip1.ResumeLayout(False)
        Me.statusStrip1.PerformLayout()
        Me.splitContainer1.Panel1.ResumeLayout(False)
        Me.splitContainer1.Panel2.ResumeLayout(False)
        Me.splitContainer1.ResumeLayout(False)
        Me.TreeViewContextMenuStrip.ResumeLayout(False)
        Me.splitContainer2.Panel1.ResumeLayout(False)
        Me.splitContainer2.Panel1.PerformLayout()
        Me.splitContainer2.Panel2.ResumeLayout(False)
        Me.splitContainer2.ResumeLayout(False)
        Me.ResetValueContextMenuStrip.ResumeLayout(False)
        Me.featureSearchToolStrip.ResumeLayout(False)
        Me.featureSearchToolStrip.PerformLayout()
        Me.tabControl1.ResumeLayout(False)
        Me.featureTreeTabPage.ResumeLayout(False)
        Me.splitContainer3.Panel1.ResumeLayout(False)
        Me.splitContainer3.Panel2.ResumeLayout(False)
        Me.splitContainer3.Panel2.PerformLayout()
        Me.splitContainer3.ResumeLayout(False)
        Me.nodeSearchToolStrip.ResumeLayout(False)
        Me.nodeSearchToolStrip.PerformLayout()
        Me.WhiteBalanceTabPage.ResumeLayout(False)
        Me.WhiteBalanceTabPage.PerformLayout()
        CType(Me.RedGainNumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GreenGainNumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BlueGainNumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RedGainTrackBar, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GreenGainTrackBar, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BlueGainTrackBar, System.ComponentModel.ISupportInitialize).EndInit()
        Me.processingTabPage.ResumeLayout(False)
        Me.TransformationGroupBox.ResumeLayout(False)
        Me.TransformationGroupBox.PerformLayout()
        Me.LUTgroupBox.ResumeLayout(False)
        Me.LUTgroupBox.PerformLayout()
        CType(Me.GammaNumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Private toolStrip1 As System.Windows.Forms.ToolStrip
    Private toolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Private toolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Private toolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Private toolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Private visibilityToolStripLabel As System.Windows.Forms.ToolStripLabel
    Private VisibilityToolStripComboBox As System.Windows.Forms.ToolStripComboBox
    Private WiewToolStripButton As System.Windows.Forms.ToolStripButton
    Private WizardToolStripButton As System.Windows.Forms.ToolStripButton
    Private NodeInfoToolStripButton As System.Windows.Forms.ToolStripButton
    Private SettingsToolStripButton As System.Windows.Forms.ToolStripButton
    Private ShowPluginsToolStripButton As System.Windows.Forms.ToolStripButton
    Private AboutToolStripButton As System.Windows.Forms.ToolStripButton
    Private runScriptToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private validateScriptToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private saveSettingsMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private sendSettingsMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private stopImageRecordingToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private replayRecordedImagesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private saveRecordeImagesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private saveAsAVIfileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private deleteRecordedImagesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private changeRecordingSettingsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private toolStripMenuItemPrint As System.Windows.Forms.ToolStripMenuItem
    Private toolStripMenuItemPrintPreview As System.Windows.Forms.ToolStripMenuItem
    Private toolStripMenuItemPageSetup As System.Windows.Forms.ToolStripMenuItem
    Private toolStripMenuItemSaveFeatureProperties As System.Windows.Forms.ToolStripMenuItem
    Private toolStripMenuItemSendFeatureProperties As System.Windows.Forms.ToolStripMenuItem
    Private printFeatureTreeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private printPreviewFeatureTreeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private pageSetupFeatureTreeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private toolStripMenuItemSaveFeatureTree As System.Windows.Forms.ToolStripMenuItem
    Private toolStripMenuItemSendFeatureTree As System.Windows.Forms.ToolStripMenuItem
    Private statusStrip1 As System.Windows.Forms.StatusStrip
    Private scriptLastCommand As System.Windows.Forms.ToolStripStatusLabel
    Private scriptProgressBar As System.Windows.Forms.ToolStripProgressBar
    Private recordingToolStripProgressBar As System.Windows.Forms.ToolStripProgressBar
    Private splitContainer1 As System.Windows.Forms.SplitContainer
    Private cameraTreeImageList As System.Windows.Forms.ImageList
    Private TreeViewContextMenuStrip As System.Windows.Forms.ContextMenuStrip
    Private OpenSelectedCameraToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private closeSelectedCameraToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private searchForCamerasToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private reorderGentlTreeviewToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private configureCameraLinkDevicesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private sendActionCommandToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private runScriptToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Private factorySettingsToolStripSeparator As System.Windows.Forms.ToolStripSeparator
    Private readWriteRegisterToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private unlockToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private saveFactoryToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private saveInAllUserAreasToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private splitContainer2 As System.Windows.Forms.SplitContainer
    Private ResetValueContextMenuStrip As System.Windows.Forms.ContextMenuStrip
    Private restoreToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private featureSearchToolStrip As System.Windows.Forms.ToolStrip
    Private featureTreeTabPage As System.Windows.Forms.TabPage
    Private splitContainer3 As System.Windows.Forms.SplitContainer
    Private FeatureTreeView As System.Windows.Forms.TreeView
    Private nodeSearchToolStrip As System.Windows.Forms.ToolStrip
    Private WhiteBalanceTabPage As System.Windows.Forms.TabPage
    Private redGainLabel As System.Windows.Forms.Label
    Private greenGainLabel As System.Windows.Forms.Label
    Private blueGainLabel As System.Windows.Forms.Label
    Private RedGainNumericUpDown As System.Windows.Forms.NumericUpDown
    Private GreenGainNumericUpDown As System.Windows.Forms.NumericUpDown
    Private BlueGainNumericUpDown As System.Windows.Forms.NumericUpDown
    Private RedGainTrackBar As System.Windows.Forms.TrackBar
    Private GreenGainTrackBar As System.Windows.Forms.TrackBar
    Private BlueGainTrackBar As System.Windows.Forms.TrackBar
    Private awbAreaLabel As System.Windows.Forms.Label
    Private AutoWhiteBalanceButton As System.Windows.Forms.Button
    Private processingTabPage As System.Windows.Forms.TabPage
    Private TransformationGroupBox As System.Windows.Forms.GroupBox
    Private RotateImageCheckBox As System.Windows.Forms.CheckBox
    Private ClearLUTButton As System.Windows.Forms.Button
    Private InvertLUTButton As System.Windows.Forms.Button
    Private LinearLUTButton As System.Windows.Forms.Button
    Private KneeLUTButton As System.Windows.Forms.Button
    Private ManualLUTButton As System.Windows.Forms.Button
    Private gammaLabel As System.Windows.Forms.Label
    Private SaveLUTButton As System.Windows.Forms.Button
    Private LoadLUTButton As System.Windows.Forms.Button
    Private histogramButton As System.Windows.Forms.Button
    Private timer1 As System.Windows.Forms.Timer
    Private timer2 As System.Windows.Forms.Timer
    Private timer3 As System.Windows.Forms.Timer
    Private scriptOpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Private scriptSaveFileDialog As System.Windows.Forms.SaveFileDialog
    Private visualTipProvider1 As Skybound.VisualTips.VisualTipProvider
End Class
End Namespace
