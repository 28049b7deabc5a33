Namespace TelriVex
Partial Class ReplayForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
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
        Dim VisualTip10 As Skybound.VisualTips.VisualTip = New Skybound.VisualTips.VisualTip()
        Dim VisualTip11 As Skybound.VisualTips.VisualTip = New Skybound.VisualTips.VisualTip()
        Dim VisualTipOfficeRenderer1 As Skybound.VisualTips.Rendering.VisualTipOfficeRenderer = New Skybound.VisualTips.Rendering.VisualTipOfficeRenderer()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ReplayForm))
        Me.toolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.toolStripFirstButton = New System.Windows.Forms.ToolStripButton()
        Me.toolStripPrevButton = New System.Windows.Forms.ToolStripButton()
        Me.toolStripPlayButton = New System.Windows.Forms.ToolStripButton()
        Me.toolStripPauseButton = New System.Windows.Forms.ToolStripButton()
        Me.toolStripStopButton = New System.Windows.Forms.ToolStripButton()
        Me.toolStripNextButton = New System.Windows.Forms.ToolStripButton()
        Me.toolStripLastButton = New System.Windows.Forms.ToolStripButton()
        Me.toolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.toolStripSaveButton = New System.Windows.Forms.ToolStripButton()
        Me.toolStripSaveAllButton = New System.Windows.Forms.ToolStripButton()
        Me.toolStripSaveAVIButton = New System.Windows.Forms.ToolStripButton()
        Me.toolStripSaveProgressBar = New System.Windows.Forms.ToolStripProgressBar()
        Me.pictureBox1 = New System.Windows.Forms.PictureBox()
        Me.timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.saveAVIFileDialog = New System.Windows.Forms.SaveFileDialog()
        Me.folderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.saveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.timer2 = New System.Windows.Forms.Timer(Me.components)
        Me.visualTipProvider1 = New Skybound.VisualTips.VisualTipProvider(Me.components)
        Me.toolStrip1.SuspendLayout()
        CType(Me.pictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'toolStrip1
        '
        Me.toolStrip1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.toolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolStripFirstButton, Me.toolStripPrevButton, Me.toolStripPlayButton, Me.toolStripPauseButton, Me.toolStripStopButton, Me.toolStripNextButton, Me.toolStripLastButton, Me.toolStripSeparator1, Me.toolStripSaveButton, Me.toolStripSaveAllButton, Me.toolStripSaveAVIButton, Me.toolStripSaveProgressBar})
        Me.toolStrip1.Location = New System.Drawing.Point(0, 316)
        Me.toolStrip1.Name = "toolStrip1"
        Me.toolStrip1.ShowItemToolTips = False
        Me.toolStrip1.Size = New System.Drawing.Size(434, 31)
        Me.toolStrip1.TabIndex = 1
        Me.toolStrip1.Text = "toolStrip1"
        '
        'toolStripFirstButton
        '
        Me.toolStripFirstButton.AutoToolTip = False
        Me.toolStripFirstButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolStripFirstButton.Image = Global.TelriVex.Properties.Resources.skip_back
        Me.toolStripFirstButton.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.toolStripFirstButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolStripFirstButton.Name = "toolStripFirstButton"
        Me.toolStripFirstButton.Size = New System.Drawing.Size(28, 28)
        Me.toolStripFirstButton.Tag = "First"
        Me.toolStripFirstButton.Text = "toolStripButton1"
        VisualTip1.AccessKey = System.Windows.Forms.Shortcut.None
        VisualTip1.DisabledMessage = "Jump to first image is not available!"
        VisualTip1.DisabledText = "Replay has to be stopped/paused before this is possible!"
        VisualTip1.FooterImage = Global.TelriVex.Properties.Resources.info1
        VisualTip1.FooterText = "Keyboard shortcut is the 'Home' button"
        VisualTip1.Image = Global.TelriVex.Properties.Resources.skip_back
        VisualTip1.Text = "Jump to first recorded image"
        VisualTip1.Title = "First Image"
        Me.visualTipProvider1.SetVisualTip(Me.toolStripFirstButton, VisualTip1)
        AddHandler Me.toolStripFirstButton.Click, AddressOf Me.toolStripFirstButton_Click
        '
        'toolStripPrevButton
        '
        Me.toolStripPrevButton.AutoToolTip = False
        Me.toolStripPrevButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolStripPrevButton.Image = Global.TelriVex.Properties.Resources.rewind
        Me.toolStripPrevButton.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.toolStripPrevButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolStripPrevButton.Name = "toolStripPrevButton"
        Me.toolStripPrevButton.Size = New System.Drawing.Size(28, 28)
        Me.toolStripPrevButton.Tag = "Previous"
        Me.toolStripPrevButton.Text = "toolStripButton1"
        VisualTip2.AccessKey = System.Windows.Forms.Shortcut.None
        VisualTip2.DisabledMessage = "Jump to previous image is not available!"
        VisualTip2.DisabledText = "Replay has to be stopped/paused before this is possible!"
        VisualTip2.FooterImage = Global.TelriVex.Properties.Resources.info1
        VisualTip2.FooterText = "Keyboard shortcuts are the 'Left' and 'Down' buttons"
        VisualTip2.Image = Global.TelriVex.Properties.Resources.rewind
        VisualTip2.Text = "Jump to previous image in the buffer"
        VisualTip2.Title = "Previous Image"
        Me.visualTipProvider1.SetVisualTip(Me.toolStripPrevButton, VisualTip2)
        AddHandler Me.toolStripPrevButton.Click, AddressOf Me.toolStripPrevButton_Click
        '
        'toolStripPlayButton
        '
        Me.toolStripPlayButton.AutoToolTip = False
        Me.toolStripPlayButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolStripPlayButton.Image = Global.TelriVex.Properties.Resources.play
        Me.toolStripPlayButton.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.toolStripPlayButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolStripPlayButton.Name = "toolStripPlayButton"
        Me.toolStripPlayButton.Size = New System.Drawing.Size(28, 28)
        Me.toolStripPlayButton.Tag = "Play"
        Me.toolStripPlayButton.Text = "toolStripButton1"
        VisualTip3.AccessKey = System.Windows.Forms.Shortcut.None
        VisualTip3.DisabledMessage = "Play is not available!"
        VisualTip3.DisabledText = "Replay has to be stopped/paused before this is possible!"
        VisualTip3.FooterImage = Global.TelriVex.Properties.Resources.info1
        VisualTip3.FooterText = "Keyboard shortcut is the 'Spacebar' button"
        VisualTip3.Image = Global.TelriVex.Properties.Resources.play
        VisualTip3.Text = "Start replay of all images in the buffer"
        VisualTip3.Title = "Play"
        Me.visualTipProvider1.SetVisualTip(Me.toolStripPlayButton, VisualTip3)
        AddHandler Me.toolStripPlayButton.Click, AddressOf Me.toolStripPlayButton_Click
        '
        'toolStripPauseButton
        '
        Me.toolStripPauseButton.AutoToolTip = False
        Me.toolStripPauseButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolStripPauseButton.Image = Global.TelriVex.Properties.Resources.pause
        Me.toolStripPauseButton.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.toolStripPauseButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolStripPauseButton.Name = "toolStripPauseButton"
        Me.toolStripPauseButton.Size = New System.Drawing.Size(28, 28)
        Me.toolStripPauseButton.Tag = "Pause"
        Me.toolStripPauseButton.Text = "toolStripButton1"
        VisualTip4.AccessKey = System.Windows.Forms.Shortcut.None
        VisualTip4.DisabledMessage = "Pause is not available!"
        VisualTip4.DisabledText = "Replay has to be started before this is possible!"
        VisualTip4.FooterImage = Global.TelriVex.Properties.Resources.info1
        VisualTip4.FooterText = "Keyboard shortcut is the 'Spacebar' button"
        VisualTip4.Image = Global.TelriVex.Properties.Resources.pause
        VisualTip4.Text = "Pause replay of images"
        VisualTip4.Title = "Pause"
        Me.visualTipProvider1.SetVisualTip(Me.toolStripPauseButton, VisualTip4)
        AddHandler Me.toolStripPauseButton.Click, AddressOf Me.toolStripPauseButton_Click
        '
        'toolStripStopButton
        '
        Me.toolStripStopButton.AutoToolTip = False
        Me.toolStripStopButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolStripStopButton.Image = Global.TelriVex.Properties.Resources.play_stop
        Me.toolStripStopButton.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.toolStripStopButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolStripStopButton.Name = "toolStripStopButton"
        Me.toolStripStopButton.Size = New System.Drawing.Size(28, 28)
        Me.toolStripStopButton.Tag = "Stop"
        Me.toolStripStopButton.Text = "toolStripButton1"
        VisualTip5.AccessKey = System.Windows.Forms.Shortcut.None
        VisualTip5.DisabledMessage = "Stop is not available!"
        VisualTip5.DisabledText = "Replay has to be started before this is possible!"
        VisualTip5.FooterImage = Global.TelriVex.Properties.Resources.info1
        VisualTip5.FooterText = "Keyboard shortcut is the 'Spacebar' button"
        VisualTip5.Image = Global.TelriVex.Properties.Resources.play_stop
        VisualTip5.Text = "Stop replay and jump to the first image in the buffer"
        VisualTip5.Title = "Stop"
        Me.visualTipProvider1.SetVisualTip(Me.toolStripStopButton, VisualTip5)
        AddHandler Me.toolStripStopButton.Click, AddressOf Me.toolStripStopButton_Click
        '
        'toolStripNextButton
        '
        Me.toolStripNextButton.AutoToolTip = False
        Me.toolStripNextButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolStripNextButton.Image = Global.TelriVex.Properties.Resources.forward
        Me.toolStripNextButton.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.toolStripNextButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolStripNextButton.Name = "toolStripNextButton"
        Me.toolStripNextButton.Size = New System.Drawing.Size(28, 28)
        Me.toolStripNextButton.Tag = "Next"
        Me.toolStripNextButton.Text = "toolStripButton1"
        VisualTip6.AccessKey = System.Windows.Forms.Shortcut.None
        VisualTip6.DisabledMessage = "Jump to next image is not available!"
        VisualTip6.DisabledText = "Replay has to be stopped/paused before this is possible!"
        VisualTip6.FooterImage = Global.TelriVex.Properties.Resources.info1
        VisualTip6.FooterText = "Keyboard shortcuts are the 'Right' and 'Up' buttons"
        VisualTip6.Image = Global.TelriVex.Properties.Resources.forward
        VisualTip6.Text = "Jump to next image in the buffer"
        VisualTip6.Title = "Next Image"
        Me.visualTipProvider1.SetVisualTip(Me.toolStripNextButton, VisualTip6)
        AddHandler Me.toolStripNextButton.Click, AddressOf Me.toolStripNextButton_Click
        '
        'toolStripLastButton
        '
        Me.toolStripLastButton.AutoToolTip = False
        Me.toolStripLastButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolStripLastButton.Image = Global.TelriVex.Properties.Resources.skip_forward
        Me.toolStripLastButton.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.toolStripLastButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolStripLastButton.Name = "toolStripLastButton"
        Me.toolStripLastButton.Size = New System.Drawing.Size(28, 28)
        Me.toolStripLastButton.Tag = "Last"
        Me.toolStripLastButton.Text = "toolStripButton1"
        VisualTip7.AccessKey = System.Windows.Forms.Shortcut.None
        VisualTip7.DisabledMessage = "Jump to last image is not available!"
        VisualTip7.DisabledText = "Replay has to be stopped/paused before this is possible!"
        VisualTip7.FooterImage = Global.TelriVex.Properties.Resources.info1
        VisualTip7.FooterText = "Keyboard shortcut is the 'End' button"
        VisualTip7.Image = Global.TelriVex.Properties.Resources.skip_forward
        VisualTip7.Text = "Jump to last recorded image"
        VisualTip7.Title = "Last Image"
        Me.visualTipProvider1.SetVisualTip(Me.toolStripLastButton, VisualTip7)
        AddHandler Me.toolStripLastButton.Click, AddressOf Me.toolStripLastButton_Click
        '
        'toolStripSeparator1
        '
        Me.toolStripSeparator1.Name = "toolStripSeparator1"
        Me.toolStripSeparator1.Size = New System.Drawing.Size(6, 31)
        '
        'toolStripSaveButton
        '
        Me.toolStripSaveButton.AutoToolTip = False
        Me.toolStripSaveButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolStripSaveButton.Image = Global.TelriVex.Properties.Resources.save
        Me.toolStripSaveButton.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.toolStripSaveButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolStripSaveButton.Name = "toolStripSaveButton"
        Me.toolStripSaveButton.Size = New System.Drawing.Size(28, 28)
        Me.toolStripSaveButton.Text = "toolStripButton1"
        VisualTip8.AccessKey = System.Windows.Forms.Shortcut.None
        VisualTip8.Image = Global.TelriVex.Properties.Resources.save
        VisualTip8.Text = "Save the selected image. The image save format can be selected in the Save dialog"
        VisualTip8.Title = "Save"
        Me.visualTipProvider1.SetVisualTip(Me.toolStripSaveButton, VisualTip8)
        AddHandler Me.toolStripSaveButton.Click, AddressOf Me.toolStripSaveButton_Click
        '
        'toolStripSaveAllButton
        '
        Me.toolStripSaveAllButton.AutoToolTip = False
        Me.toolStripSaveAllButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolStripSaveAllButton.Image = Global.TelriVex.Properties.Resources.saveAll
        Me.toolStripSaveAllButton.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.toolStripSaveAllButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolStripSaveAllButton.Name = "toolStripSaveAllButton"
        Me.toolStripSaveAllButton.Size = New System.Drawing.Size(28, 28)
        Me.toolStripSaveAllButton.Text = "toolStripButton1"
        VisualTip9.AccessKey = System.Windows.Forms.Shortcut.None
        VisualTip9.Image = Global.TelriVex.Properties.Resources.saveAll
        VisualTip9.Text = "Save all images in the buffer to disk using the image format specified in the Co" & _
            "ntrol Tool Settings menu"
        VisualTip9.Title = "Save all images"
        Me.visualTipProvider1.SetVisualTip(Me.toolStripSaveAllButton, VisualTip9)
        AddHandler Me.toolStripSaveAllButton.Click, AddressOf Me.toolStripSaveAllButton_Click
        '
        'toolStripSaveAVIButton
        '
        Me.toolStripSaveAVIButton.AutoToolTip = False
        Me.toolStripSaveAVIButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolStripSaveAVIButton.Image = Global.TelriVex.Properties.Resources.media
        Me.toolStripSaveAVIButton.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.toolStripSaveAVIButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolStripSaveAVIButton.Name = "toolStripSaveAVIButton"
        Me.toolStripSaveAVIButton.Size = New System.Drawing.Size(28, 28)
        Me.toolStripSaveAVIButton.Text = "toolStripButton1"
        VisualTip10.AccessKey = System.Windows.Forms.Shortcut.None
        VisualTip10.Image = Global.TelriVex.Properties.Resources.media
        VisualTip10.Text = "Save all images in the buffer as an AVI-file. The Codec will be selectable if it " & _
            "has been enabled in the Settings"
        VisualTip10.Title = "Save as AVI-file"
        Me.visualTipProvider1.SetVisualTip(Me.toolStripSaveAVIButton, VisualTip10)
        AddHandler Me.toolStripSaveAVIButton.Click, AddressOf Me.toolStripSaveAVIButton_Click
        '
        'toolStripSaveProgressBar
        '
        Me.toolStripSaveProgressBar.AutoSize = False
        Me.toolStripSaveProgressBar.Name = "toolStripSaveProgressBar"
        Me.toolStripSaveProgressBar.Size = New System.Drawing.Size(100, 20)
        Me.toolStripSaveProgressBar.Visible = False
        VisualTip11.AccessKey = System.Windows.Forms.Shortcut.None
        VisualTip11.Text = "This progressbar shows the current file save progress"
        VisualTip11.Title = "Save progress"
        Me.visualTipProvider1.SetVisualTip(Me.toolStripSaveProgressBar, VisualTip11)
        AddHandler Me.toolStripSaveProgressBar.ProgressBar.Click, AddressOf Me.toolStripSaveProgressBar_Click
        '
        'pictureBox1
        '
        Me.pictureBox1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pictureBox1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pictureBox1.Location = New System.Drawing.Point(1, 1)
        Me.pictureBox1.Name = "pictureBox1"
        Me.pictureBox1.Size = New System.Drawing.Size(432, 315)
        Me.pictureBox1.TabIndex = 0
        Me.pictureBox1.TabStop = False
        '
        'timer1
        '
        Me.timer1.Interval = 20
        AddHandler Me.timer1.Tick, AddressOf Me.timer1_Tick
        '
        'saveAVIFileDialog
        '
        Me.saveAVIFileDialog.FileName = "*.avi"
        Me.saveAVIFileDialog.Filter = "AVI Files (*.avi)|*.avi|All Files (*.*)|*.*||"
        Me.saveAVIFileDialog.Title = "Select AVI file"
        '
        'folderBrowserDialog1
        '
        Me.folderBrowserDialog1.Description = "Select folder to store recorded images"
        '
        'saveFileDialog1
        '
        Me.saveFileDialog1.DefaultExt = "tiff"
        Me.saveFileDialog1.Filter = "Tiff files|*.tiff"
        Me.saveFileDialog1.RestoreDirectory = True
        '
        'timer2
        '
        Me.timer2.Enabled = True
        Me.timer2.Interval = 200
        AddHandler Me.timer2.Tick, AddressOf Me.timer2_Tick
        '
        'ReplayForm
        '
        Me.visualTipProvider1.Renderer = VisualTipOfficeRenderer1
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(434, 347)
        Me.Controls.Add(Me.toolStrip1)
        Me.Controls.Add(Me.pictureBox1)
        Me.DoubleBuffered = True
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "ReplayForm"
        Me.Text = "Replay"
        AddHandler Me.KeyPress, AddressOf Me.ReplayForm_KeyPress
        AddHandler Me.FormClosing, AddressOf Me.ReplayForm_FormClosing
        AddHandler Me.Resize, AddressOf Me.ReplayForm_Resize
        AddHandler Me.KeyDown, AddressOf Me.ReplayForm_KeyDown
        AddHandler Me.ResizeEnd, AddressOf Me.ReplayForm_ResizeEnd
        Me.toolStrip1.ResumeLayout(False)
        Me.toolStrip1.PerformLayout()
        CType(Me.pictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private pictureBox1 As System.Windows.Forms.PictureBox
    Private toolStrip1 As System.Windows.Forms.ToolStrip
    Private toolStripStopButton As System.Windows.Forms.ToolStripButton
    Private toolStripPlayButton As System.Windows.Forms.ToolStripButton
    Private toolStripNextButton As System.Windows.Forms.ToolStripButton
    Private toolStripPrevButton As System.Windows.Forms.ToolStripButton
    Private toolStripFirstButton As System.Windows.Forms.ToolStripButton
    Private toolStripLastButton As System.Windows.Forms.ToolStripButton
    Private toolStripPauseButton As System.Windows.Forms.ToolStripButton
    Private timer1 As System.Windows.Forms.Timer
    Private toolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Private toolStripSaveButton As System.Windows.Forms.ToolStripButton
    Private toolStripSaveAllButton As System.Windows.Forms.ToolStripButton
    Private toolStripSaveAVIButton As System.Windows.Forms.ToolStripButton
    Private saveAVIFileDialog As System.Windows.Forms.SaveFileDialog
    Private folderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Private saveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Private toolStripSaveProgressBar As System.Windows.Forms.ToolStripProgressBar
    Private timer2 As System.Windows.Forms.Timer
    Private visualTipProvider1 As Skybound.VisualTips.VisualTipProvider
End Class
End Namespace
