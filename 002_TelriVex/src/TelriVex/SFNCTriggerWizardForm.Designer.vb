Namespace TelriVex
Partial Class SFNCTriggerWizardForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SFNCTriggerWizardForm))
        Me.acquisitionControlGroupBox = New System.Windows.Forms.GroupBox()
        Me.toolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.trigButton = New System.Windows.Forms.Button()
        Me.continuousCheckBox = New System.Windows.Forms.CheckBox()
        Me.softwareTriggerCheckBox = New System.Windows.Forms.CheckBox()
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
        'trigButton
        '
        Me.trigButton.Location = New System.Drawing.Point(107, 48)
        Me.trigButton.Name = "trigButton"
        Me.trigButton.Size = New System.Drawing.Size(189, 23)
        Me.trigButton.TabIndex = 4
        Me.trigButton.Text = "Execute Software Trigger Command"
        Me.toolTip1.SetToolTip(Me.trigButton, "Execute the TriggerSoftware command")
        Me.trigButton.UseVisualStyleBackColor = True
        AddHandler Me.trigButton.Click, AddressOf Me.trigButton_Click
        '
        'continuousCheckBox
        '
        Me.continuousCheckBox.Appearance = System.Windows.Forms.Appearance.Button
        Me.continuousCheckBox.AutoCheck = False
        Me.continuousCheckBox.AutoSize = True
        Me.continuousCheckBox.Location = New System.Drawing.Point(6, 19)
        Me.continuousCheckBox.Name = "continuousCheckBox"
        Me.continuousCheckBox.Size = New System.Drawing.Size(70, 23)
        Me.continuousCheckBox.TabIndex = 6
        Me.continuousCheckBox.Text = "Continuous"
        Me.toolTip1.SetToolTip(Me.continuousCheckBox, "Switch camera into Continuous capture mode by disabling the trigger.")
        Me.continuousCheckBox.UseVisualStyleBackColor = True
        AddHandler Me.continuousCheckBox.Click, AddressOf Me.continuousCheckBox_Click
        '
        'softwareTriggerCheckBox
        '
        Me.softwareTriggerCheckBox.Appearance = System.Windows.Forms.Appearance.Button
        Me.softwareTriggerCheckBox.AutoCheck = False
        Me.softwareTriggerCheckBox.AutoSize = True
        Me.softwareTriggerCheckBox.Location = New System.Drawing.Point(6, 48)
        Me.softwareTriggerCheckBox.Name = "softwareTriggerCheckBox"
        Me.softwareTriggerCheckBox.Size = New System.Drawing.Size(95, 23)
        Me.softwareTriggerCheckBox.TabIndex = 7
        Me.softwareTriggerCheckBox.Text = "Software Trigger"
        Me.toolTip1.SetToolTip(Me.softwareTriggerCheckBox, "Switch camera into Software Trigger mode by enabling the trigger and selecting Tr" & _
                "iggerSource=Software")
        Me.softwareTriggerCheckBox.UseVisualStyleBackColor = True
        AddHandler Me.softwareTriggerCheckBox.Click, AddressOf Me.softwareTriggerCheckBox_Click
        '
        'triggerSetupGroupBox
        '
        Me.triggerSetupGroupBox.Controls.Add(Me.descriptionRichTextBox)
        Me.triggerSetupGroupBox.Controls.Add(Me.softwareTriggerCheckBox)
        Me.triggerSetupGroupBox.Controls.Add(Me.trigButton)
        Me.triggerSetupGroupBox.Controls.Add(Me.continuousCheckBox)
        Me.triggerSetupGroupBox.Location = New System.Drawing.Point(12, 12)
        Me.triggerSetupGroupBox.Name = "triggerSetupGroupBox"
        Me.triggerSetupGroupBox.Size = New System.Drawing.Size(413, 190)
        Me.triggerSetupGroupBox.TabIndex = 5
        Me.triggerSetupGroupBox.TabStop = False
        Me.triggerSetupGroupBox.Text = "Standard Trigger Setup"
        '
        'descriptionRichTextBox
        '
        Me.descriptionRichTextBox.Location = New System.Drawing.Point(7, 78)
        Me.descriptionRichTextBox.Name = "descriptionRichTextBox"
        Me.descriptionRichTextBox.ReadOnly = True
        Me.descriptionRichTextBox.Size = New System.Drawing.Size(398, 106)
        Me.descriptionRichTextBox.TabIndex = 8
        Me.descriptionRichTextBox.Text = "Unknown trigger mode"
        '
        'pauseSnapButton
        '
        Me.pauseSnapButton.Image = Global.TelriVex.Properties.Resources.pause
        Me.pauseSnapButton.Location = New System.Drawing.Point(141, 19)
        Me.pauseSnapButton.Name = "pauseSnapButton"
        Me.pauseSnapButton.Size = New System.Drawing.Size(129, 35)
        Me.pauseSnapButton.TabIndex = 2
        Me.pauseSnapButton.Text = "Pause/Snap"
        Me.pauseSnapButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.toolTip1.SetToolTip(Me.pauseSnapButton, "Pause or Snap an Image")
        Me.pauseSnapButton.UseVisualStyleBackColor = True
        AddHandler Me.pauseSnapButton.Click, AddressOf Me.pauseSnapButton_Click
        '
        'stopAcquisitionButton
        '
        Me.stopAcquisitionButton.Image = Global.TelriVex.Properties.Resources.play_stop
        Me.stopAcquisitionButton.Location = New System.Drawing.Point(276, 19)
        Me.stopAcquisitionButton.Name = "stopAcquisitionButton"
        Me.stopAcquisitionButton.Size = New System.Drawing.Size(129, 35)
        Me.stopAcquisitionButton.TabIndex = 1
        Me.stopAcquisitionButton.Text = "Stop Acquisition"
        Me.stopAcquisitionButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.toolTip1.SetToolTip(Me.stopAcquisitionButton, "Stop the Image Acquisition")
        Me.stopAcquisitionButton.UseVisualStyleBackColor = True
        AddHandler Me.stopAcquisitionButton.Click, AddressOf Me.stopAcquisitionButton_Click
        '
        'startAcquisitionButton
        '
        Me.startAcquisitionButton.Image = Global.TelriVex.Properties.Resources.play
        Me.startAcquisitionButton.Location = New System.Drawing.Point(6, 19)
        Me.startAcquisitionButton.Name = "startAcquisitionButton"
        Me.startAcquisitionButton.Size = New System.Drawing.Size(129, 35)
        Me.startAcquisitionButton.TabIndex = 0
        Me.startAcquisitionButton.Text = "Start Acquisition"
        Me.startAcquisitionButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.toolTip1.SetToolTip(Me.startAcquisitionButton, "Start the Image Acquisition")
        Me.startAcquisitionButton.UseVisualStyleBackColor = True
        AddHandler Me.startAcquisitionButton.Click, AddressOf Me.startAcquisitionButton_Click
        '
        'SFNCTriggerWizardForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(437, 286)
        Me.Controls.Add(Me.triggerSetupGroupBox)
        Me.Controls.Add(Me.acquisitionControlGroupBox)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SFNCTriggerWizardForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "GenICam SFNC Standard Trigger Setup Wizard"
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
    Private continuousCheckBox As System.Windows.Forms.CheckBox
    Private softwareTriggerCheckBox As System.Windows.Forms.CheckBox
    Private descriptionRichTextBox As System.Windows.Forms.RichTextBox
End Class
End Namespace
