Namespace TelriVex
Partial Class SettingsForm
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
    Private SettingsPropertyGrid As PropertyGridEx.PropertyGridEx

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SettingsForm))
        Me.SaveButton = New System.Windows.Forms.Button()
        Me.contextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.resetValueToToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SettingsPropertyGrid = New PropertyGridEx.PropertyGridEx()
        Me.contextMenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'SaveButton
        '
        Me.SaveButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SaveButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.SaveButton.Location = New System.Drawing.Point(180, 234)
        Me.SaveButton.Name = "SaveButton"
        Me.SaveButton.Size = New System.Drawing.Size(100, 23)
        Me.SaveButton.TabIndex = 1
        Me.SaveButton.Text = "Save and Close"
        Me.SaveButton.UseVisualStyleBackColor = True
        AddHandler Me.SaveButton.Click, New System.EventHandler(AddressOf Me.SaveButton_Click)
        '
        'contextMenuStrip1
        '
        Me.contextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.resetValueToToolStripMenuItem})
        Me.contextMenuStrip1.Name = "contextMenuStrip1"
        Me.contextMenuStrip1.Size = New System.Drawing.Size(168, 34)
        AddHandler Me.contextMenuStrip1.Opening, New System.ComponentModel.CancelEventHandler(AddressOf Me.contextMenuStrip1_Opening)
        '
        'resetValueToToolStripMenuItem
        '
        Me.resetValueToToolStripMenuItem.Image = Global.TelriVex.Properties.Resources.undo
        Me.resetValueToToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.resetValueToToolStripMenuItem.Name = "resetValueToToolStripMenuItem"
        Me.resetValueToToolStripMenuItem.Size = New System.Drawing.Size(167, 30)
        Me.resetValueToToolStripMenuItem.Text = "Reset Value to ()"
        AddHandler Me.resetValueToToolStripMenuItem.Click, New System.EventHandler(AddressOf Me.resetValueToToolStripMenuItem_Click)
        '
        'SettingsPropertyGrid
        '
        Me.SettingsPropertyGrid.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SettingsPropertyGrid.ContextMenuStrip = Me.contextMenuStrip1
        Me.SettingsPropertyGrid.DocCommentDescription.AutoEllipsis = True
        Me.SettingsPropertyGrid.DocCommentDescription.Cursor = System.Windows.Forms.Cursors.Default
        Me.SettingsPropertyGrid.DocCommentDescription.Location = New System.Drawing.Point(3, 18)
        Me.SettingsPropertyGrid.DocCommentDescription.Name = ""
        Me.SettingsPropertyGrid.DocCommentDescription.Size = New System.Drawing.Size(286, 37)
        Me.SettingsPropertyGrid.DocCommentDescription.TabIndex = 1
        Me.SettingsPropertyGrid.DocCommentImage = Nothing
        Me.SettingsPropertyGrid.DocCommentTitle.Cursor = System.Windows.Forms.Cursors.Default
        Me.SettingsPropertyGrid.DocCommentTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.SettingsPropertyGrid.DocCommentTitle.Location = New System.Drawing.Point(3, 3)
        Me.SettingsPropertyGrid.DocCommentTitle.Name = ""
        Me.SettingsPropertyGrid.DocCommentTitle.Size = New System.Drawing.Size(286, 15)
        Me.SettingsPropertyGrid.DocCommentTitle.TabIndex = 0
        Me.SettingsPropertyGrid.DocCommentTitle.UseMnemonic = False
        Me.SettingsPropertyGrid.Location = New System.Drawing.Point(0, 0)
        Me.SettingsPropertyGrid.Name = "SettingsPropertyGrid"
        Me.SettingsPropertyGrid.PropertySort = System.Windows.Forms.PropertySort.Categorized
        Me.SettingsPropertyGrid.Size = New System.Drawing.Size(292, 228)
        Me.SettingsPropertyGrid.TabIndex = 0
        Me.SettingsPropertyGrid.ToolStrip.AccessibleName = "ToolBar"
        Me.SettingsPropertyGrid.ToolStrip.AccessibleRole = System.Windows.Forms.AccessibleRole.ToolBar
        Me.SettingsPropertyGrid.ToolStrip.AllowMerge = False
        Me.SettingsPropertyGrid.ToolStrip.AutoSize = False
        Me.SettingsPropertyGrid.ToolStrip.CanOverflow = False
        Me.SettingsPropertyGrid.ToolStrip.Dock = System.Windows.Forms.DockStyle.None
        Me.SettingsPropertyGrid.ToolStrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.SettingsPropertyGrid.ToolStrip.Location = New System.Drawing.Point(0, 1)
        Me.SettingsPropertyGrid.ToolStrip.Name = ""
        Me.SettingsPropertyGrid.ToolStrip.Padding = New System.Windows.Forms.Padding(2, 0, 1, 0)
        Me.SettingsPropertyGrid.ToolStrip.Size = New System.Drawing.Size(292, 25)
        Me.SettingsPropertyGrid.ToolStrip.TabIndex = 1
        Me.SettingsPropertyGrid.ToolStrip.TabStop = True
        Me.SettingsPropertyGrid.ToolStrip.Text = "PropertyGridToolBar"
        '
        'SettingsForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(292, 266)
        Me.Controls.Add(Me.SaveButton)
        Me.Controls.Add(Me.SettingsPropertyGrid)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "SettingsForm"
        Me.Text = "Settings"
        Me.contextMenuStrip1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Private SaveButton As System.Windows.Forms.Button
    Private contextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Private resetValueToToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
End Class
End Namespace
