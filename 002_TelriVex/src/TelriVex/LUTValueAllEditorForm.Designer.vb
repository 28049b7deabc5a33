Namespace TelriVex
Partial Class LUTValueAllEditorForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(LUTValueAllEditorForm))
        Me.LoadLUTButton = New System.Windows.Forms.Button()
        Me.SaveLUTButton = New System.Windows.Forms.Button()
        Me.openFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.saveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.SuspendLayout()
        '
        'LoadLUTButton
        '
        Me.LoadLUTButton.Location = New System.Drawing.Point(5, 5)
        Me.LoadLUTButton.Name = "LoadLUTButton"
        Me.LoadLUTButton.Size = New System.Drawing.Size(120, 23)
        Me.LoadLUTButton.TabIndex = 0
        Me.LoadLUTButton.Text = "Load LUT from file"
        Me.LoadLUTButton.UseVisualStyleBackColor = True
        AddHandler Me.LoadLUTButton.Click, New System.EventHandler(AddressOf Me.LoadLUTButton_Click)
        '
        'SaveLUTButton
        '
        Me.SaveLUTButton.Location = New System.Drawing.Point(130, 5)
        Me.SaveLUTButton.Name = "SaveLUTButton"
        Me.SaveLUTButton.Size = New System.Drawing.Size(120, 23)
        Me.SaveLUTButton.TabIndex = 1
        Me.SaveLUTButton.Text = "Save LUT to file"
        Me.SaveLUTButton.UseVisualStyleBackColor = True
        AddHandler Me.SaveLUTButton.Click, New System.EventHandler(AddressOf Me.SaveLUTButton_Click)
        '
        'openFileDialog1
        '
        Me.openFileDialog1.DefaultExt = "LUT"
        Me.openFileDialog1.FileName = "LUTValueAll.lut"
        Me.openFileDialog1.Filter = "LUT files (*.lut)|*.lut|All files (*.*)|*.*"
        Me.openFileDialog1.Title = "Load LUT Value All file from disk"
        '
        'saveFileDialog1
        '
        Me.saveFileDialog1.DefaultExt = "LUT"
        Me.saveFileDialog1.FileName = "LUTValueAll.lut"
        Me.saveFileDialog1.Filter = "LUT files (*.lut)|*.lut|All files (*.*)|*.*"
        Me.saveFileDialog1.Title = "Select LUT Value All file"
        '
        'LUTValueAllEditorForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(257, 33)
        Me.Controls.Add(Me.SaveLUTButton)
        Me.Controls.Add(Me.LoadLUTButton)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "LUTValueAllEditorForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "LUT Value All Editor"
        AddHandler Me.Load, New System.EventHandler(AddressOf Me.LUTValueAllEditorForm_Load)
        Me.ResumeLayout(False)

    End Sub
    Private LoadLUTButton As System.Windows.Forms.Button
    Private SaveLUTButton As System.Windows.Forms.Button
    Private openFileDialog1 As System.Windows.Forms.OpenFileDialog
    Private saveFileDialog1 As System.Windows.Forms.SaveFileDialog

End Class
End Namespace
