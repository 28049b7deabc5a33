Namespace TelriVex
Partial Class ActionCommandForm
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
        Me.deviceKeyLabel = New System.Windows.Forms.Label()
        Me.deviceKeyTextBox = New System.Windows.Forms.TextBox()
        Me.groupKeyLabel = New System.Windows.Forms.Label()
        Me.groupKeyTextBox = New System.Windows.Forms.TextBox()
        Me.groupMaskLabel = New System.Windows.Forms.Label()
        Me.groupMaskTextBox = New System.Windows.Forms.TextBox()
        Me.sendButton = New System.Windows.Forms.Button()
        Me.statusLabel = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'deviceKeyLabel
        '
        Me.deviceKeyLabel.AutoSize = True
        Me.deviceKeyLabel.Location = New System.Drawing.Point(12, 15)
        Me.deviceKeyLabel.Name = "deviceKeyLabel"
        Me.deviceKeyLabel.Size = New System.Drawing.Size(88, 13)
        Me.deviceKeyLabel.TabIndex = 0
        Me.deviceKeyLabel.Text = "Device Key (hex):"
        '
        'deviceKeyTextBox
        '
        Me.deviceKeyTextBox.Location = New System.Drawing.Point(120, 12)
        Me.deviceKeyTextBox.Name = "deviceKeyTextBox"
        Me.deviceKeyTextBox.Size = New System.Drawing.Size(100, 20)
        Me.deviceKeyTextBox.TabIndex = 1
        Me.deviceKeyTextBox.Text = "0x00000000"
        '
        'groupKeyLabel
        '
        Me.groupKeyLabel.AutoSize = True
        Me.groupKeyLabel.Location = New System.Drawing.Point(12, 41)
        Me.groupKeyLabel.Name = "groupKeyLabel"
        Me.groupKeyLabel.Size = New System.Drawing.Size(85, 13)
        Me.groupKeyLabel.TabIndex = 2
        Me.groupKeyLabel.Text = "Group Key (hex):"
        '
        'groupKeyTextBox
        '
        Me.groupKeyTextBox.Location = New System.Drawing.Point(120, 38)
        Me.groupKeyTextBox.Name = "groupKeyTextBox"
        Me.groupKeyTextBox.Size = New System.Drawing.Size(100, 20)
        Me.groupKeyTextBox.TabIndex = 3
        Me.groupKeyTextBox.Text = "0x00000000"
        '
        'groupMaskLabel
        '
        Me.groupMaskLabel.AutoSize = True
        Me.groupMaskLabel.Location = New System.Drawing.Point(12, 67)
        Me.groupMaskLabel.Name = "groupMaskLabel"
        Me.groupMaskLabel.Size = New System.Drawing.Size(91, 13)
        Me.groupMaskLabel.TabIndex = 4
        Me.groupMaskLabel.Text = "Group Mask (hex):"
        '
        'groupMaskTextBox
        '
        Me.groupMaskTextBox.Location = New System.Drawing.Point(120, 64)
        Me.groupMaskTextBox.Name = "groupMaskTextBox"
        Me.groupMaskTextBox.Size = New System.Drawing.Size(100, 20)
        Me.groupMaskTextBox.TabIndex = 5
        Me.groupMaskTextBox.Text = "0xFFFFFFFF"
        '
        'sendButton
        '
        Me.sendButton.Location = New System.Drawing.Point(226, 62)
        Me.sendButton.Name = "sendButton"
        Me.sendButton.Size = New System.Drawing.Size(75, 23)
        Me.sendButton.TabIndex = 6
        Me.sendButton.Text = "Send"
        Me.sendButton.UseVisualStyleBackColor = True
        AddHandler Me.sendButton.Click, AddressOf Me.sendButton_Click
        '
        'statusLabel
        '
        Me.statusLabel.Location = New System.Drawing.Point(12, 94)
        Me.statusLabel.Name = "statusLabel"
        Me.statusLabel.Size = New System.Drawing.Size(289, 17)
        Me.statusLabel.TabIndex = 7
        '
        'ActionCommandForm
        '
        Me.AcceptButton = Me.sendButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(313, 120)
        Me.Controls.Add(Me.statusLabel)
        Me.Controls.Add(Me.sendButton)
        Me.Controls.Add(Me.groupMaskTextBox)
        Me.Controls.Add(Me.groupMaskLabel)
        Me.Controls.Add(Me.groupKeyTextBox)
        Me.Controls.Add(Me.groupKeyLabel)
        Me.Controls.Add(Me.deviceKeyTextBox)
        Me.Controls.Add(Me.deviceKeyLabel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "ActionCommandForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Send Action Command"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private deviceKeyLabel As System.Windows.Forms.Label
    Private deviceKeyTextBox As System.Windows.Forms.TextBox
    Private groupKeyLabel As System.Windows.Forms.Label
    Private groupKeyTextBox As System.Windows.Forms.TextBox
    Private groupMaskLabel As System.Windows.Forms.Label
    Private groupMaskTextBox As System.Windows.Forms.TextBox
    Private sendButton As System.Windows.Forms.Button
    Private statusLabel As System.Windows.Forms.Label
End Class
End Namespace
