Namespace TelriVex
Partial Class NavigationForm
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
    Private WithEvents LeftUpButton As TelriVex.RepeatButton
    Private WithEvents UpButton As TelriVex.RepeatButton
    Private WithEvents RightUpButton As TelriVex.RepeatButton
    Private WithEvents LeftButton As TelriVex.RepeatButton
    Private WithEvents CenterButton As System.Windows.Forms.Button
    Private WithEvents RightButton As TelriVex.RepeatButton
    Private WithEvents LeftDownButton As TelriVex.RepeatButton
    Private WithEvents DownButton As TelriVex.RepeatButton
    Private WithEvents RightDownButton As TelriVex.RepeatButton
    Private WithEvents ZoomInButton As TelriVex.RepeatButton
    Private WithEvents ZoomOutButton As TelriVex.RepeatButton
    Private WithEvents ResetZoomButton As System.Windows.Forms.Button
    Private toolTip1 As System.Windows.Forms.ToolTip
    Private formPersistence As UIPersistLib.FormPersistence
    Private myELVIMEXControlForm As TelriVexForm

    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim myResources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(NavigationForm))
        Me.ResetZoomButton = New System.Windows.Forms.Button
        Me.ZoomOutButton = New TelriVex.RepeatButton
        Me.ZoomInButton = New TelriVex.RepeatButton
        Me.RightDownButton = New TelriVex.RepeatButton
        Me.DownButton = New TelriVex.RepeatButton
        Me.LeftDownButton = New TelriVex.RepeatButton
        Me.RightButton = New TelriVex.RepeatButton
        Me.CenterButton = New System.Windows.Forms.Button
        Me.LeftButton = New TelriVex.RepeatButton
        Me.RightUpButton = New TelriVex.RepeatButton
        Me.UpButton = New TelriVex.RepeatButton
        Me.LeftUpButton = New TelriVex.RepeatButton
        Me.toolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        '
        'ResetZoomButton
        '
        Me.ResetZoomButton.AutoSize = True
        Me.ResetZoomButton.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ResetZoomButton.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.ResetZoomButton.Image = Global.TelriVex.Properties.Resources.search1
        Me.ResetZoomButton.Location = New System.Drawing.Point(38, 114)
        Me.ResetZoomButton.Name = "ResetZoomButton"
        Me.ResetZoomButton.Size = New System.Drawing.Size(38, 38)
        Me.ResetZoomButton.TabIndex = 11
        Me.toolTip1.SetToolTip(Me.ResetZoomButton, "Reset zoom")
        Me.ResetZoomButton.UseVisualStyleBackColor = True
        '
        'ZoomOutButton
        '
        Me.ZoomOutButton.AutoSize = True
        Me.ZoomOutButton.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ZoomOutButton.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.ZoomOutButton.Image = Global.TelriVex.Properties.Resources.zoom_out
        Me.ZoomOutButton.InitialDelay = 800
        Me.ZoomOutButton.Location = New System.Drawing.Point(76, 114)
        Me.ZoomOutButton.Name = "ZoomOutButton"
        Me.ZoomOutButton.RepeatDelay = 100
        Me.ZoomOutButton.Size = New System.Drawing.Size(38, 38)
        Me.ZoomOutButton.TabIndex = 10
        Me.toolTip1.SetToolTip(Me.ZoomOutButton, "Zoom out. Press and hold SHIFT to speed up!")
        Me.ZoomOutButton.UseVisualStyleBackColor = True
        '
        'ZoomInButton
        '
        Me.ZoomInButton.AutoSize = True
        Me.ZoomInButton.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ZoomInButton.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.ZoomInButton.Image = Global.TelriVex.Properties.Resources.zoom_in
        Me.ZoomInButton.InitialDelay = 800
        Me.ZoomInButton.Location = New System.Drawing.Point(0, 114)
        Me.ZoomInButton.Name = "ZoomInButton"
        Me.ZoomInButton.RepeatDelay = 100
        Me.ZoomInButton.Size = New System.Drawing.Size(38, 38)
        Me.ZoomInButton.TabIndex = 9
        Me.toolTip1.SetToolTip(Me.ZoomInButton, "Zoom in. Press and hold SHIFT to speed up!")
        Me.ZoomInButton.UseVisualStyleBackColor = True
        '
        'RightDownButton
        '
        Me.RightDownButton.AutoSize = True
        Me.RightDownButton.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.RightDownButton.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.RightDownButton.Image = Global.TelriVex.Properties.Resources.right_down
        Me.RightDownButton.InitialDelay = 800
        Me.RightDownButton.Location = New System.Drawing.Point(76, 76)
        Me.RightDownButton.Name = "RightDownButton"
        Me.RightDownButton.RepeatDelay = 100
        Me.RightDownButton.Size = New System.Drawing.Size(38, 38)
        Me.RightDownButton.TabIndex = 8
        Me.toolTip1.SetToolTip(Me.RightDownButton, "Right and down. Press and hold SHIFT to speed up!")
        Me.RightDownButton.UseVisualStyleBackColor = True
        '
        'DownButton
        '
        Me.DownButton.AutoSize = True
        Me.DownButton.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.DownButton.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.DownButton.Image = Global.TelriVex.Properties.Resources.down
        Me.DownButton.InitialDelay = 800
        Me.DownButton.Location = New System.Drawing.Point(38, 76)
        Me.DownButton.Name = "DownButton"
        Me.DownButton.RepeatDelay = 100
        Me.DownButton.Size = New System.Drawing.Size(38, 38)
        Me.DownButton.TabIndex = 7
        Me.toolTip1.SetToolTip(Me.DownButton, "Down. Press and hold SHIFT to speed up!")
        Me.DownButton.UseVisualStyleBackColor = True
        '
        'LeftDownButton
        '
        Me.LeftDownButton.AutoSize = True
        Me.LeftDownButton.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.LeftDownButton.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LeftDownButton.Image = Global.TelriVex.Properties.Resources.left_down
        Me.LeftDownButton.InitialDelay = 800
        Me.LeftDownButton.Location = New System.Drawing.Point(0, 76)
        Me.LeftDownButton.Name = "LeftDownButton"
        Me.LeftDownButton.RepeatDelay = 100
        Me.LeftDownButton.Size = New System.Drawing.Size(38, 38)
        Me.LeftDownButton.TabIndex = 6
        Me.toolTip1.SetToolTip(Me.LeftDownButton, "Left and down. Press and hold SHIFT to speed up!")
        Me.LeftDownButton.UseVisualStyleBackColor = True
        '
        'RightButton
        '
        Me.RightButton.AutoSize = True
        Me.RightButton.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.RightButton.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.RightButton.Image = Global.TelriVex.Properties.Resources.right
        Me.RightButton.InitialDelay = 800
        Me.RightButton.Location = New System.Drawing.Point(76, 38)
        Me.RightButton.Name = "RightButton"
        Me.RightButton.RepeatDelay = 100
        Me.RightButton.Size = New System.Drawing.Size(38, 38)
        Me.RightButton.TabIndex = 5
        Me.toolTip1.SetToolTip(Me.RightButton, "Right. Press and hold SHIFT to speed up!")
        Me.RightButton.UseVisualStyleBackColor = True
        '
        'CenterButton
        '
        Me.CenterButton.AutoSize = True
        Me.CenterButton.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.CenterButton.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.CenterButton.Image = Global.TelriVex.Properties.Resources.home
        Me.CenterButton.Location = New System.Drawing.Point(38, 38)
        Me.CenterButton.Name = "CenterButton"
        Me.CenterButton.Size = New System.Drawing.Size(38, 38)
        Me.CenterButton.TabIndex = 4
        Me.toolTip1.SetToolTip(Me.CenterButton, "Center")
        Me.CenterButton.UseVisualStyleBackColor = True
        '
        'LeftButton
        '
        Me.LeftButton.AutoSize = True
        Me.LeftButton.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.LeftButton.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LeftButton.Image = Global.TelriVex.Properties.Resources.left
        Me.LeftButton.InitialDelay = 800
        Me.LeftButton.Location = New System.Drawing.Point(0, 38)
        Me.LeftButton.Name = "LeftButton"
        Me.LeftButton.RepeatDelay = 100
        Me.LeftButton.Size = New System.Drawing.Size(38, 38)
        Me.LeftButton.TabIndex = 3
        Me.toolTip1.SetToolTip(Me.LeftButton, "Left. Press and hold SHIFT to speed up!")
        Me.LeftButton.UseVisualStyleBackColor = True
        '
        'RightUpButton
        '
        Me.RightUpButton.AutoSize = True
        Me.RightUpButton.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.RightUpButton.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.RightUpButton.Image = Global.TelriVex.Properties.Resources.right_up
        Me.RightUpButton.InitialDelay = 800
        Me.RightUpButton.Location = New System.Drawing.Point(76, 0)
        Me.RightUpButton.Name = "RightUpButton"
        Me.RightUpButton.RepeatDelay = 100
        Me.RightUpButton.Size = New System.Drawing.Size(38, 38)
        Me.RightUpButton.TabIndex = 2
        Me.toolTip1.SetToolTip(Me.RightUpButton, "Right and up. Press and hold SHIFT to speed up!")
        Me.RightUpButton.UseVisualStyleBackColor = True
        '
        'UpButton
        '
        Me.UpButton.AutoSize = True
        Me.UpButton.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.UpButton.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.UpButton.Image = Global.TelriVex.Properties.Resources.up
        Me.UpButton.InitialDelay = 800
        Me.UpButton.Location = New System.Drawing.Point(38, 0)
        Me.UpButton.Name = "UpButton"
        Me.UpButton.RepeatDelay = 100
        Me.UpButton.Size = New System.Drawing.Size(38, 38)
        Me.UpButton.TabIndex = 1
        Me.toolTip1.SetToolTip(Me.UpButton, "Up. Press and hold SHIFT to speed up!")
        Me.UpButton.UseVisualStyleBackColor = True
        '
        'LeftUpButton
        '
        Me.LeftUpButton.AutoSize = True
        Me.LeftUpButton.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.LeftUpButton.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LeftUpButton.Image = Global.TelriVex.Properties.Resources.left_up1
        Me.LeftUpButton.InitialDelay = 800
        Me.LeftUpButton.Location = New System.Drawing.Point(0, 0)
        Me.LeftUpButton.Name = "LeftUpButton"
        Me.LeftUpButton.RepeatDelay = 100
        Me.LeftUpButton.Size = New System.Drawing.Size(38, 38)
        Me.LeftUpButton.TabIndex = 0
        Me.toolTip1.SetToolTip(Me.LeftUpButton, "Left and up. Press and hold SHIFT to speed up!")
        Me.LeftUpButton.UseVisualStyleBackColor = True
        '
        'NavigationForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(114, 152)
        Me.Controls.Add(Me.ResetZoomButton)
        Me.Controls.Add(Me.ZoomOutButton)
        Me.Controls.Add(Me.ZoomInButton)
        Me.Controls.Add(Me.RightDownButton)
        Me.Controls.Add(Me.DownButton)
        Me.Controls.Add(Me.LeftDownButton)
        Me.Controls.Add(Me.RightButton)
        Me.Controls.Add(Me.CenterButton)
        Me.Controls.Add(Me.LeftButton)
        Me.Controls.Add(Me.RightUpButton)
        Me.Controls.Add(Me.UpButton)
        Me.Controls.Add(Me.LeftUpButton)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(myResources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "NavigationForm"
        Me.Text = "Zoom Navigation"
        Me.TopMost = True
        AddHandler Me.FormClosing, New System.Windows.Forms.FormClosingEventHandler(AddressOf NavigationForm_FormClosing)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
End Namespace
