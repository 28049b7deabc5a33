Namespace TelriVex
Partial Class LUTEditorForm
    ''' <summary>
    ''' Required designer variable.
    ''' </summary>
    Private components As System.ComponentModel.IContainer = Nothing

    ''' <summary>
    ''' Clean up any resources being used.
    ''' </summary>
    ''' <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso (components IsNot Nothing) Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private Sub InitializeComponent()
    Me.components = New System.ComponentModel.Container()
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(LUTEditorForm))
    Me.saveAndCloseButton = New System.Windows.Forms.Button()
    Me.zedGraphControl1 = New ZedGraph.ZedGraphControl()
    Me.listView1 = New System.Windows.Forms.ListView()
    Me.columnHeader1 = New System.Windows.Forms.ColumnHeader()
    Me.columnHeader2 = New System.Windows.Forms.ColumnHeader()
    Me.tabControl1 = New System.Windows.Forms.TabControl()
    Me.tabPage1 = New System.Windows.Forms.TabPage()
    Me.tabPage2 = New System.Windows.Forms.TabPage()
    Me.toolTip1 = New System.Windows.Forms.ToolTip(Me.components)
    Me.cancelButton1 = New System.Windows.Forms.Button()
    Me.linearButton = New System.Windows.Forms.Button()
    Me.resetButton = New System.Windows.Forms.Button()
    Me.saveScriptButton = New System.Windows.Forms.Button()
    Me.scriptSaveFileDialog = New System.Windows.Forms.SaveFileDialog()
    Me.tabControl1.SuspendLayout()
    Me.tabPage1.SuspendLayout()
    Me.tabPage2.SuspendLayout()
    Me.SuspendLayout()
    '
    'saveAndCloseButton
    '
    Me.saveAndCloseButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
    Me.saveAndCloseButton.DialogResult = System.Windows.Forms.DialogResult.OK
    Me.saveAndCloseButton.Location = New System.Drawing.Point(10, 575)
    Me.saveAndCloseButton.Name = "saveAndCloseButton"
    Me.saveAndCloseButton.Size = New System.Drawing.Size(150, 33)
    Me.saveAndCloseButton.TabIndex = 4
    Me.saveAndCloseButton.Text = "Update Camera and Close"
    Me.toolTip1.SetToolTip(Me.saveAndCloseButton, "Save values in the camera and close the editor")
    Me.saveAndCloseButton.UseVisualStyleBackColor = True
    AddHandler Me.saveAndCloseButton.Click, New System.EventHandler(AddressOf Me.saveAndCloseButton_Click)
    '
    'zedGraphControl1
    '
    Me.zedGraphControl1.AutoSize = True
    Me.zedGraphControl1.Dock = System.Windows.Forms.DockStyle.Fill
    Me.zedGraphControl1.EditButtons = System.Windows.Forms.MouseButtons.Left
    Me.zedGraphControl1.EditModifierKeys = System.Windows.Forms.Keys.Shift
    Me.zedGraphControl1.IsEnableVEdit = True
    Me.zedGraphControl1.LinkButtons = System.Windows.Forms.MouseButtons.None
    Me.zedGraphControl1.Location = New System.Drawing.Point(3, 3)
    Me.zedGraphControl1.Name = "zedGraphControl1"
    Me.zedGraphControl1.ScrollGrace = 0R
    Me.zedGraphControl1.ScrollMaxX = 0R
    Me.zedGraphControl1.ScrollMaxY = 0R
    Me.zedGraphControl1.ScrollMaxY2 = 0R
    Me.zedGraphControl1.ScrollMinX = 0R
    Me.zedGraphControl1.ScrollMinY = 0R
    Me.zedGraphControl1.ScrollMinY2 = 0R
    Me.zedGraphControl1.SelectButtons = System.Windows.Forms.MouseButtons.None
    Me.zedGraphControl1.Size = New System.Drawing.Size(728, 529)
    Me.zedGraphControl1.TabIndex = 2
    AddHandler Me.zedGraphControl1.PointValueEvent, New ZedGraph.ZedGraphControl.PointValueHandler(AddressOf Me.zedGraphControl1_PointValueEvent)
    AddHandler Me.zedGraphControl1.MouseClick, New System.Windows.Forms.MouseEventHandler(AddressOf Me.zedGraphControl1_MouseClick)
    AddHandler Me.zedGraphControl1.MouseMove, New System.Windows.Forms.MouseEventHandler(AddressOf Me.zedGraphControl1_MouseMove)
    '
    'listView1
    '
    Me.listView1.AllowColumnReorder = True
    Me.listView1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left)), System.Windows.Forms.AnchorStyles)
    Me.listView1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.columnHeader1, Me.columnHeader2})
    Me.listView1.FullRowSelect = True
    Me.listView1.GridLines = True
    Me.listView1.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
    Me.listView1.HideSelection = False
    Me.listView1.LabelEdit = True
    Me.listView1.Location = New System.Drawing.Point(0, 3)
    Me.listView1.MultiSelect = False
    Me.listView1.Name = "listView1"
    Me.listView1.ShowGroups = False
    Me.listView1.ShowItemToolTips = True
    Me.listView1.Size = New System.Drawing.Size(187, 524)
    Me.listView1.TabIndex = 3
    Me.listView1.UseCompatibleStateImageBehavior = False
    Me.listView1.View = System.Windows.Forms.View.Details
    AddHandler Me.listView1.AfterLabelEdit, New System.Windows.Forms.LabelEditEventHandler(AddressOf Me.listView1_AfterLabelEdit)
    '
    'columnHeader1
    '
    Me.columnHeader1.DisplayIndex = 1
    Me.columnHeader1.Text = "LUT Value"
    Me.columnHeader1.Width = 73
    '
    'columnHeader2
    '
    Me.columnHeader2.DisplayIndex = 0
    Me.columnHeader2.Text = "LUT Index"
    Me.columnHeader2.Width = 77
    '
    'tabControl1
    '
    Me.tabControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.tabControl1.Controls.Add(Me.tabPage1)
    Me.tabControl1.Controls.Add(Me.tabPage2)
    Me.tabControl1.Location = New System.Drawing.Point(10, 10)
    Me.tabControl1.Name = "tabControl1"
    Me.tabControl1.SelectedIndex = 0
    Me.tabControl1.Size = New System.Drawing.Size(742, 561)
    Me.tabControl1.TabIndex = 1
    '
    'tabPage1
    '
    Me.tabPage1.Controls.Add(Me.zedGraphControl1)
    Me.tabPage1.Location = New System.Drawing.Point(4, 22)
    Me.tabPage1.Name = "tabPage1"
    Me.tabPage1.Padding = New System.Windows.Forms.Padding(3)
    Me.tabPage1.Size = New System.Drawing.Size(734, 535)
    Me.tabPage1.TabIndex = 0
    Me.tabPage1.Text = "Graph"
    Me.tabPage1.UseVisualStyleBackColor = True
    '
    'tabPage2
    '
    Me.tabPage2.Controls.Add(Me.listView1)
    Me.tabPage2.Location = New System.Drawing.Point(4, 22)
    Me.tabPage2.Name = "tabPage2"
    Me.tabPage2.Padding = New System.Windows.Forms.Padding(3)
    Me.tabPage2.Size = New System.Drawing.Size(636, 536)
    Me.tabPage2.TabIndex = 1
    Me.tabPage2.Text = "Table"
    Me.tabPage2.UseVisualStyleBackColor = True
    '
    'cancelButton1
    '
    Me.cancelButton1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.cancelButton1.DialogResult = System.Windows.Forms.DialogResult.Cancel
    Me.cancelButton1.Location = New System.Drawing.Point(677, 575)
    Me.cancelButton1.Name = "cancelButton1"
    Me.cancelButton1.Size = New System.Drawing.Size(75, 33)
    Me.cancelButton1.TabIndex = 6
    Me.cancelButton1.Text = "Cancel"
    Me.toolTip1.SetToolTip(Me.cancelButton1, "Cancel the LUT edit without any changes")
    Me.cancelButton1.UseVisualStyleBackColor = True
    '
    'linearButton
    '
    Me.linearButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.linearButton.Enabled = False
    Me.linearButton.Location = New System.Drawing.Point(512, 574)
    Me.linearButton.Name = "linearButton"
    Me.linearButton.Size = New System.Drawing.Size(75, 33)
    Me.linearButton.TabIndex = 7
    Me.linearButton.Text = "Linear"
    Me.toolTip1.SetToolTip(Me.linearButton, "Create Linear LUT")
    Me.linearButton.UseVisualStyleBackColor = True
    Me.linearButton.Visible = False
    AddHandler Me.linearButton.Click, New System.EventHandler(AddressOf Me.linearButton_Click)
    '
    'resetButton
    '
    Me.resetButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
    Me.resetButton.Location = New System.Drawing.Point(322, 575)
    Me.resetButton.Name = "resetButton"
    Me.resetButton.Size = New System.Drawing.Size(75, 33)
    Me.resetButton.TabIndex = 8
    Me.resetButton.Text = "Reset"
    Me.toolTip1.SetToolTip(Me.resetButton, "Reset values to the initial values when the editor was opened" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10))
    Me.resetButton.UseVisualStyleBackColor = True
    AddHandler Me.resetButton.Click, New System.EventHandler(AddressOf Me.resetButton_Click)
    '
    'saveScriptButton
    '
    Me.saveScriptButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
    Me.saveScriptButton.Image = CType(Global.TelriVex.Properties.Resources.scroll, System.Drawing.Image)
    Me.saveScriptButton.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
    Me.saveScriptButton.Location = New System.Drawing.Point(166, 575)
    Me.saveScriptButton.Name = "saveScriptButton"
    Me.saveScriptButton.Size = New System.Drawing.Size(150, 33)
    Me.saveScriptButton.TabIndex = 5
    Me.saveScriptButton.Text = "Save LUT as Script file"
    Me.saveScriptButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
    Me.toolTip1.SetToolTip(Me.saveScriptButton, "Create a feature value script and save it to disk.")
    Me.saveScriptButton.UseVisualStyleBackColor = True
    AddHandler Me.saveScriptButton.Click, New System.EventHandler(AddressOf Me.saveScriptButton_Click)
    '
    'scriptSaveFileDialog
    '
    Me.scriptSaveFileDialog.DefaultExt = "script"
    Me.scriptSaveFileDialog.Filter = "Script files|*.script|All files|*.*"
    Me.scriptSaveFileDialog.Title = "Save LUT as Script file"
    '
    'LUTEditorForm
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.ClientSize = New System.Drawing.Size(762, 617)
    Me.Controls.Add(Me.resetButton)
    Me.Controls.Add(Me.linearButton)
    Me.Controls.Add(Me.saveScriptButton)
    Me.Controls.Add(Me.cancelButton1)
    Me.Controls.Add(Me.tabControl1)
    Me.Controls.Add(Me.saveAndCloseButton)
    Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
    Me.Name = "LUTEditorForm"
    Me.Text = "Graphical LUT Editor"
    AddHandler Me.Load, New System.EventHandler(AddressOf Me.LUTEditorForm_Load)
    Me.tabControl1.ResumeLayout(False)
    Me.tabPage1.ResumeLayout(False)
    Me.tabPage1.PerformLayout()
    Me.tabPage2.ResumeLayout(False)
    Me.ResumeLayout(False)

  End Sub
  Private saveAndCloseButton As System.Windows.Forms.Button
  Private zedGraphControl1 As ZedGraph.ZedGraphControl
  Private listView1 As System.Windows.Forms.ListView
  Private columnHeader1 As System.Windows.Forms.ColumnHeader
  Private columnHeader2 As System.Windows.Forms.ColumnHeader
  Private tabControl1 As System.Windows.Forms.TabControl
  Private tabPage1 As System.Windows.Forms.TabPage
  Private tabPage2 As System.Windows.Forms.TabPage
  Private toolTip1 As System.Windows.Forms.ToolTip
  Private cancelButton1 As System.Windows.Forms.Button
  Private saveScriptButton As System.Windows.Forms.Button
  Private scriptSaveFileDialog As System.Windows.Forms.SaveFileDialog
  Private linearButton As System.Windows.Forms.Button
  Private resetButton As System.Windows.Forms.Button
End Class
End Namespace
