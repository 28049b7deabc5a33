Namespace TelriVex
Partial Class AddDelayForm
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
        Me.delayLabel = New System.Windows.Forms.Label()
        Me.delayNumericUpDown = New System.Windows.Forms.NumericUpDown()
        Me.okButton = New System.Windows.Forms.Button()
        Me.cancelButton1 = New System.Windows.Forms.Button()
        CType(Me.delayNumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'delayLabel
        '
        Me.delayLabel.AutoSize = True
        Me.delayLabel.Location = New System.Drawing.Point(12, 16)
        Me.delayLabel.Name = "delayLabel"
        Me.delayLabel.Size = New System.Drawing.Size(59, 13)
        Me.delayLabel.TabIndex = 0
        Me.delayLabel.Text = "Delay (ms):"
        '
        'delayNumericUpDown
        '
        Me.delayNumericUpDown.Location = New System.Drawing.Point(92, 14)
        Me.delayNumericUpDown.Maximum = New Decimal(New Integer() {3600000, 0, 0, 0})
        Me.delayNumericUpDown.Name = "delayNumericUpDown"
        Me.delayNumericUpDown.Size = New System.Drawing.Size(120, 20)
        Me.delayNumericUpDown.TabIndex = 1
        Me.delayNumericUpDown.ThousandsSeparator = True
        Me.delayNumericUpDown.Value = New Decimal(New Integer() {1000, 0, 0, 0})
        '
        'okButton
        '
        Me.okButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.okButton.Location = New System.Drawing.Point(56, 48)
        Me.okButton.Name = "okButton"
        Me.okButton.Size = New System.Drawing.Size(75, 23)
        Me.okButton.TabIndex = 2
        Me.okButton.Text = "OK"
        Me.okButton.UseVisualStyleBackColor = True
        '
        'cancelButton1
        '
        Me.cancelButton1.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cancelButton1.Location = New System.Drawing.Point(137, 48)
        Me.cancelButton1.Name = "cancelButton1"
        Me.cancelButton1.Size = New System.Drawing.Size(75, 23)
        Me.cancelButton1.TabIndex = 3
        Me.cancelButton1.Text = "Cancel"
        Me.cancelButton1.UseVisualStyleBackColor = True
        '
        'AddDelayForm
        '
        Me.AcceptButton = Me.okButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cancelButton1
        Me.ClientSize = New System.Drawing.Size(226, 83)
        Me.Controls.Add(Me.cancelButton1)
        Me.Controls.Add(Me.okButton)
        Me.Controls.Add(Me.delayNumericUpDown)
        Me.Controls.Add(Me.delayLabel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AddDelayForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Add Script Delay"
        CType(Me.delayNumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private delayLabel As System.Windows.Forms.Label
    Private delayNumericUpDown As System.Windows.Forms.NumericUpDown
    Private okButton As System.Windows.Forms.Button
    Private cancelButton1 As System.Windows.Forms.Button
End Class
End Namespace
