Namespace TelriVex
Partial Class ELVIMEXTriggerWizardForm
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
        Me.acquisitionControlGroupBox = New System.Windows.Forms.GroupBox()
        Me.toolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.trigButton = New System.Windows.Forms.Button()
        Me.exposureModeLabel = New System.Windows.Forms.Label()
        Me.exposureModeComboBox = New System.Windows.Forms.ComboBox()
        Me.triggerSetupGroupBox = New System.Windows.Forms.GroupBox()
        Me.descriptionRichTextBox = New System.Windows.Forms.RichTextBox()
        Me.pauseSnapButton = New System.Windows.Forms.Button()
        Me.stopAcquisitionButton = New System.Windows.Forms.Button()
        Me.startAcquisitionButton = New System.Windows.Forms.Button()
        Me.acquisitionControlGroupBox.SuspendLayout()
        Me.triggerSetupGroupBox.SuspendLayout()
        Me.SuspendLayout()
        '
        'acquisitionControlGroupBox
        '
        Me.acquisitionControlGroupBox.Controls.Add(Me.pauseSnapButton)
        Me.acquisitionControlGroupBox.Controls.Add(Me.stopAcquisitionButton)
        Me.acquisitionControlGroupBox.Controls.Add(Me.startAcquisitionButton)
        Me.acquisitionControlGroupBox.Location = New System.Drawing.Point(12, 208)
        Me.acquisitionControlGroupBox.Name = "acquisitionControlGroupBox"
        Me.acquisitionControlGroupBox.Size = New System.Drawing.Size(413, 66)
        Me.acquisitionControlGroupBox.TabIndex = 2
        Me.acquisitionControlGroupBox.TabStop = False
        Me.acquisitionControlGroupBox.Text = "Acquisition Control"
        '
        'exposureModeLabel
        '
        Me.exposureModeLabel.AutoSize = True
        Me.exposureModeLabel.Location = New System.Drawing.Point(6, 24)
        Me.exposureModeLabel.Name = "exposureModeLabel"
        Me.exposureModeLabel.Size = New System.Drawing.Size(84, 13)
        Me.exposureModeLabel.TabIndex = 5
        Me.exposureModeLabel.Text = "Exposure Mode:"
        '
        'exposureModeComboBox
        '
        Me.exposureModeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.exposureModeComboBox.Location = New System.Drawing.Point(107, 21)
        Me.exposureModeComboBox.Name = "exposureModeComboBox"
        Me.exposureModeComboBox.Size = New System.Drawing.Size(189, 21)
        Me.exposureModeComboBox.TabIndex = 6
        Me.toolTip1.SetToolTip(Me.exposureModeComboBox, "Set the camera's ExposureMode; Continuous disables the trigger.")
        AddHandler Me.exposureModeComboBox.SelectionChangeCommitted, AddressOf Me.exposureModeComboBox_SelectionChangeCommitted
        '
        'trigButton
        '
        Me.trigButton.Location = New System.Drawing.Point(107, 48)
        Me.trigButton.Name = "trigButton"
        Me.trigButton.Size = New System.Drawing.Size(189, 23)
        Me.trigButton.TabIndex = 4
        Me.trigButton.Text = "Execute Software Trigger"
        Me.toolTip1.SetToolTip(Me.trigButton, "Pulse the SoftwareTrigger0 signal")
        Me.trigButton.UseVisualStyleBackColor = True
        AddHandler Me.trigButton.Click, AddressOf Me.trigButton_Click
        '
        'triggerSetupGroupBox
        '
        Me.triggerSetupGroupBox.Controls.Add(Me.descriptionRichTextBox)
        Me.triggerSetupGroupBox.Controls.Add(Me.exposureModeComboBox)
        Me.triggerSetupGroupBox.Controls.Add(Me.exposureModeLabel)
        Me.triggerSetupGroupBox.Controls.Add(Me.trigButton)
        Me.triggerSetupGroupBox.Location = New System.Drawing.Point(12, 12)
        Me.triggerSetupGroupBox.Name = "triggerSetupGroupBox"
        Me.triggerSetupGroupBox.Size = New System.Drawing.Size(413, 190)
        Me.triggerSetupGroupBox.TabIndex = 5
        Me.triggerSetupGroupBox.TabStop = False
        Me.triggerSetupGroupBox.Text = "Exposure Mode Trigger Setup"
        '
        'descriptionRichTextBox
        '
        Me.descriptionRichTextBox.Location = New System.Drawing.Point(7, 78)
        Me.descriptionRichTextBox.Name = "descriptionRichTextBox"
        Me.descriptionRichTextBox.ReadOnly = True
        Me.descriptionRichTextBox.Size = New System.Drawing.Size(398, 106)
        Me.descriptionRichTextBox.TabIndex = 8
        Me.descriptionRichTextBox.Text = "Unknown exposure mode"
        '
        'pauseSnapButton
        '
        Me.pauseSnapButton.Location = New System.Drawing.Point(141, 19)
        Me.pauseSnapButton.Name = "pauseSnapButton"
        Me.pauseSnapButton.Size = New System.Drawing.Size(129, 35)
        Me.pauseSnapButton.TabIndex = 2
        Me.pauseSnapButton.Text = "Pause/Snap"
        Me.toolTip1.SetToolTip(Me.pauseSnapButton, "Pause or Snap an Image")
        Me.pauseSnapButton.UseVisualStyleBackColor = True
        AddHandler Me.pauseSnapButton.Click, AddressOf Me.pauseSnapButton_Click
        '
        'stopAcquisitionButton
        '
        Me.stopAcquisitionButton.Location = New System.Drawing.Point(276, 19)
        Me.stopAcquisitionButton.Name = "stopAcquisitionButton"
        Me.stopAcquisitionButton.Size = New System.Drawing.Size(129, 35)
        Me.stopAcquisitionButton.TabIndex = 1
        Me.stopAcquisitionButton.Text = "Stop Acquisition"
        Me.toolTip1.SetToolTip(Me.stopAcquisitionButton, "Stop the Image Acquisition")
        Me.stopAcquisitionButton.UseVisualStyleBackColor = True
        AddHandler Me.stopAcquisitionButton.Click, AddressOf Me.stopAcquisitionButton_Click
        '
        'startAcquisitionButton
        '
        Me.startAcquisitionButton.Location = New System.Drawing.Point(6, 19)
        Me.startAcquisitionButton.Name = "startAcquisitionButton"
        Me.startAcquisitionButton.Size = New System.Drawing.Size(129, 35)
        Me.startAcquisitionButton.TabIndex = 0
        Me.startAcquisitionButton.Text = "Start Acquisition"
        Me.toolTip1.SetToolTip(Me.startAcquisitionButton, "Start the Image Acquisition")
        Me.startAcquisitionButton.UseVisualStyleBackColor = True
        AddHandler Me.startAcquisitionButton.Click, AddressOf Me.startAcquisitionButton_Click
        '
        'ELVIMEXTriggerWizardForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(437, 286)
        Me.Controls.Add(Me.triggerSetupGroupBox)
        Me.Controls.Add(Me.acquisitionControlGroupBox)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ELVIMEXTriggerWizardForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Exposure Mode Trigger Setup Wizard"
        Me.acquisitionControlGroupBox.ResumeLayout(False)
        Me.triggerSetupGroupBox.ResumeLayout(False)
        Me.triggerSetupGroupBox.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Private acquisitionControlGroupBox As System.Windows.Forms.GroupBox
    Private startAcquisitionButton As System.Windows.Forms.Button
    Private stopAcquisitionButton As System.Windows.Forms.Button
    Private toolTip1 As System.Windows.Forms.ToolTip
    Private pauseSnapButton As System.Windows.Forms.Button
    Private trigButton As System.Windows.Forms.Button
    Private triggerSetupGroupBox As System.Windows.Forms.GroupBox
    Private exposureModeLabel As System.Windows.Forms.Label
    Private exposureModeComboBox As System.Windows.Forms.ComboBox
    Private descriptionRichTextBox As System.Windows.Forms.RichTextBox
End Class
End Namespace
