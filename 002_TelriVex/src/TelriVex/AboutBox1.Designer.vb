Namespace TelriVex
Partial Class AboutBox1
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
        Me.productNameLabel = New System.Windows.Forms.Label()
        Me.versionLabel = New System.Windows.Forms.Label()
        Me.copyrightLabel = New System.Windows.Forms.Label()
        Me.okButton = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'productNameLabel
        '
        Me.productNameLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold)
        Me.productNameLabel.Location = New System.Drawing.Point(12, 12)
        Me.productNameLabel.Name = "productNameLabel"
        Me.productNameLabel.Size = New System.Drawing.Size(310, 23)
        Me.productNameLabel.TabIndex = 0
        Me.productNameLabel.Text = "Product Name"
        '
        'versionLabel
        '
        Me.versionLabel.Location = New System.Drawing.Point(12, 44)
        Me.versionLabel.Name = "versionLabel"
        Me.versionLabel.Size = New System.Drawing.Size(310, 17)
        Me.versionLabel.TabIndex = 1
        Me.versionLabel.Text = "Version"
        '
        'copyrightLabel
        '
        Me.copyrightLabel.Location = New System.Drawing.Point(12, 66)
        Me.copyrightLabel.Name = "copyrightLabel"
        Me.copyrightLabel.Size = New System.Drawing.Size(310, 17)
        Me.copyrightLabel.TabIndex = 2
        Me.copyrightLabel.Text = "Copyright"
        '
        'okButton
        '
        Me.okButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.okButton.Location = New System.Drawing.Point(247, 96)
        Me.okButton.Name = "okButton"
        Me.okButton.Size = New System.Drawing.Size(75, 23)
        Me.okButton.TabIndex = 3
        Me.okButton.Text = "OK"
        Me.okButton.UseVisualStyleBackColor = True
        AddHandler Me.okButton.Click, AddressOf Me.okButton_Click
        '
        'AboutBox1
        '
        Me.AcceptButton = Me.okButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.okButton
        Me.ClientSize = New System.Drawing.Size(334, 131)
        Me.Controls.Add(Me.okButton)
        Me.Controls.Add(Me.copyrightLabel)
        Me.Controls.Add(Me.versionLabel)
        Me.Controls.Add(Me.productNameLabel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AboutBox1"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "About"
        Me.ResumeLayout(False)

    End Sub
    Private productNameLabel As System.Windows.Forms.Label
    Private versionLabel As System.Windows.Forms.Label
    Private copyrightLabel As System.Windows.Forms.Label
    Private okButton As System.Windows.Forms.Button
End Class
End Namespace
