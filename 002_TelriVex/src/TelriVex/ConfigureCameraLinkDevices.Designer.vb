Namespace TelriVex
Partial Class ConfigureCameraLinkDevices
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
        Me.devicesPropertyGrid = New System.Windows.Forms.PropertyGrid()
        Me.useFramegrabberPortsCheckBox = New System.Windows.Forms.CheckBox()
        Me.useComPortsCheckBox = New System.Windows.Forms.CheckBox()
        Me.showWarningCheckBox = New System.Windows.Forms.CheckBox()
        Me.probeButton = New System.Windows.Forms.Button()
        Me.okButton = New System.Windows.Forms.Button()
        Me.cancelButton1 = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'devicesPropertyGrid
        '
        Me.devicesPropertyGrid.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.devicesPropertyGrid.Location = New System.Drawing.Point(12, 12)
        Me.devicesPropertyGrid.Name = "devicesPropertyGrid"
        Me.devicesPropertyGrid.PropertySort = System.Windows.Forms.PropertySort.Categorized
        Me.devicesPropertyGrid.Size = New System.Drawing.Size(410, 260)
        Me.devicesPropertyGrid.TabIndex = 0
        Me.devicesPropertyGrid.ToolbarVisible = False
        '
        'useFramegrabberPortsCheckBox
        '
        Me.useFramegrabberPortsCheckBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.useFramegrabberPortsCheckBox.AutoSize = True
        Me.useFramegrabberPortsCheckBox.Location = New System.Drawing.Point(12, 280)
        Me.useFramegrabberPortsCheckBox.Name = "useFramegrabberPortsCheckBox"
        Me.useFramegrabberPortsCheckBox.Size = New System.Drawing.Size(143, 17)
        Me.useFramegrabberPortsCheckBox.TabIndex = 1
        Me.useFramegrabberPortsCheckBox.Text = "Use frame grabber ports"
        Me.useFramegrabberPortsCheckBox.UseVisualStyleBackColor = True
        '
        'useComPortsCheckBox
        '
        Me.useComPortsCheckBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.useComPortsCheckBox.AutoSize = True
        Me.useComPortsCheckBox.Location = New System.Drawing.Point(12, 303)
        Me.useComPortsCheckBox.Name = "useComPortsCheckBox"
        Me.useComPortsCheckBox.Size = New System.Drawing.Size(144, 17)
        Me.useComPortsCheckBox.TabIndex = 2
        Me.useComPortsCheckBox.Text = "Use physical COM ports"
        Me.useComPortsCheckBox.UseVisualStyleBackColor = True
        '
        'showWarningCheckBox
        '
        Me.showWarningCheckBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.showWarningCheckBox.AutoSize = True
        Me.showWarningCheckBox.Location = New System.Drawing.Point(12, 326)
        Me.showWarningCheckBox.Name = "showWarningCheckBox"
        Me.showWarningCheckBox.Size = New System.Drawing.Size(208, 17)
        Me.showWarningCheckBox.TabIndex = 3
        Me.showWarningCheckBox.Text = "Show Camera Link warning before probing"
        Me.showWarningCheckBox.UseVisualStyleBackColor = True
        AddHandler Me.showWarningCheckBox.CheckedChanged, AddressOf Me.showWarningCheckBox_CheckedChanged
        '
        'probeButton
        '
        Me.probeButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.probeButton.Location = New System.Drawing.Point(322, 278)
        Me.probeButton.Name = "probeButton"
        Me.probeButton.Size = New System.Drawing.Size(100, 23)
        Me.probeButton.TabIndex = 4
        Me.probeButton.Text = "Probe Ports"
        Me.probeButton.UseVisualStyleBackColor = True
        AddHandler Me.probeButton.Click, AddressOf Me.probeButton_Click
        '
        'okButton
        '
        Me.okButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.okButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.okButton.Location = New System.Drawing.Point(266, 349)
        Me.okButton.Name = "okButton"
        Me.okButton.Size = New System.Drawing.Size(75, 23)
        Me.okButton.TabIndex = 5
        Me.okButton.Text = "OK"
        Me.okButton.UseVisualStyleBackColor = True
        AddHandler Me.okButton.Click, AddressOf Me.okButton_Click
        '
        'cancelButton1
        '
        Me.cancelButton1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cancelButton1.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cancelButton1.Location = New System.Drawing.Point(347, 349)
        Me.cancelButton1.Name = "cancelButton1"
        Me.cancelButton1.Size = New System.Drawing.Size(75, 23)
        Me.cancelButton1.TabIndex = 6
        Me.cancelButton1.Text = "Cancel"
        Me.cancelButton1.UseVisualStyleBackColor = True
        '
        'ConfigureCameraLinkDevices
        '
        Me.AcceptButton = Me.okButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cancelButton1
        Me.ClientSize = New System.Drawing.Size(434, 384)
        Me.Controls.Add(Me.cancelButton1)
        Me.Controls.Add(Me.okButton)
        Me.Controls.Add(Me.probeButton)
        Me.Controls.Add(Me.showWarningCheckBox)
        Me.Controls.Add(Me.useComPortsCheckBox)
        Me.Controls.Add(Me.useFramegrabberPortsCheckBox)
        Me.Controls.Add(Me.devicesPropertyGrid)
        Me.MinimizeBox = False
        Me.Name = "ConfigureCameraLinkDevices"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Configure Camera Link Devices"
        AddHandler Me.Load, AddressOf Me.ConfigureCameraLinkDevices_Load
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private devicesPropertyGrid As System.Windows.Forms.PropertyGrid
    Private useFramegrabberPortsCheckBox As System.Windows.Forms.CheckBox
    Private useComPortsCheckBox As System.Windows.Forms.CheckBox
    Private showWarningCheckBox As System.Windows.Forms.CheckBox
    Private probeButton As System.Windows.Forms.Button
    Private okButton As System.Windows.Forms.Button
    Private cancelButton1 As System.Windows.Forms.Button
End Class
End Namespace
