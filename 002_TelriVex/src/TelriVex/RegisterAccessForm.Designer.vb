Namespace TelriVex
Partial Class RegisterAccessForm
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
        Me.cameraLabel = New System.Windows.Forms.Label()
        Me.addressLabel = New System.Windows.Forms.Label()
        Me.addressTextBox = New System.Windows.Forms.TextBox()
        Me.valueLabel = New System.Windows.Forms.Label()
        Me.valueTextBox = New System.Windows.Forms.TextBox()
        Me.readButton = New System.Windows.Forms.Button()
        Me.writeButton = New System.Windows.Forms.Button()
        Me.statusLabel = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'cameraLabel
        '
        Me.cameraLabel.Location = New System.Drawing.Point(12, 9)
        Me.cameraLabel.Name = "cameraLabel"
        Me.cameraLabel.Size = New System.Drawing.Size(290, 17)
        Me.cameraLabel.TabIndex = 0
        Me.cameraLabel.Text = "No camera selected"
        '
        'addressLabel
        '
        Me.addressLabel.AutoSize = True
        Me.addressLabel.Location = New System.Drawing.Point(12, 38)
        Me.addressLabel.Name = "addressLabel"
        Me.addressLabel.Size = New System.Drawing.Size(75, 13)
        Me.addressLabel.TabIndex = 1
        Me.addressLabel.Text = "Address (hex):"
        '
        'addressTextBox
        '
        Me.addressTextBox.Location = New System.Drawing.Point(102, 35)
        Me.addressTextBox.Name = "addressTextBox"
        Me.addressTextBox.Size = New System.Drawing.Size(119, 20)
        Me.addressTextBox.TabIndex = 2
        Me.addressTextBox.Text = "0x00000000"
        '
        'valueLabel
        '
        Me.valueLabel.AutoSize = True
        Me.valueLabel.Location = New System.Drawing.Point(12, 64)
        Me.valueLabel.Name = "valueLabel"
        Me.valueLabel.Size = New System.Drawing.Size(64, 13)
        Me.valueLabel.TabIndex = 3
        Me.valueLabel.Text = "Value (hex):"
        '
        'valueTextBox
        '
        Me.valueTextBox.Location = New System.Drawing.Point(102, 61)
        Me.valueTextBox.Name = "valueTextBox"
        Me.valueTextBox.Size = New System.Drawing.Size(119, 20)
        Me.valueTextBox.TabIndex = 4
        Me.valueTextBox.Text = "0x00000000"
        '
        'readButton
        '
        Me.readButton.Location = New System.Drawing.Point(227, 33)
        Me.readButton.Name = "readButton"
        Me.readButton.Size = New System.Drawing.Size(75, 23)
        Me.readButton.TabIndex = 5
        Me.readButton.Text = "Read"
        Me.readButton.UseVisualStyleBackColor = True
        AddHandler Me.readButton.Click, AddressOf Me.readButton_Click
        '
        'writeButton
        '
        Me.writeButton.Location = New System.Drawing.Point(227, 59)
        Me.writeButton.Name = "writeButton"
        Me.writeButton.Size = New System.Drawing.Size(75, 23)
        Me.writeButton.TabIndex = 6
        Me.writeButton.Text = "Write"
        Me.writeButton.UseVisualStyleBackColor = True
        AddHandler Me.writeButton.Click, AddressOf Me.writeButton_Click
        '
        'statusLabel
        '
        Me.statusLabel.Location = New System.Drawing.Point(12, 92)
        Me.statusLabel.Name = "statusLabel"
        Me.statusLabel.Size = New System.Drawing.Size(290, 17)
        Me.statusLabel.TabIndex = 7
        '
        'RegisterAccessForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(314, 118)
        Me.Controls.Add(Me.statusLabel)
        Me.Controls.Add(Me.writeButton)
        Me.Controls.Add(Me.readButton)
        Me.Controls.Add(Me.valueTextBox)
        Me.Controls.Add(Me.valueLabel)
        Me.Controls.Add(Me.addressTextBox)
        Me.Controls.Add(Me.addressLabel)
        Me.Controls.Add(Me.cameraLabel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "RegisterAccessForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Read/Write Register"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private cameraLabel As System.Windows.Forms.Label
    Private addressLabel As System.Windows.Forms.Label
    Private addressTextBox As System.Windows.Forms.TextBox
    Private valueLabel As System.Windows.Forms.Label
    Private valueTextBox As System.Windows.Forms.TextBox
    Private readButton As System.Windows.Forms.Button
    Private writeButton As System.Windows.Forms.Button
    Private statusLabel As System.Windows.Forms.Label
End Class
End Namespace
