Namespace TelriVex
''' <summary>
''' Trigger set-up for cameras whose trigger is chosen by their own ExposureMode feature rather than
''' by the SFNC trigger features (see SFNCTriggerWizardForm): picks the ExposureMode entry, fires the
''' software trigger (the SoftwareTrigger0 integer, pulsed 1 then 0) and starts/stops acquisition
''' through the main form.
''' </summary>
Public Partial Class ELVIMEXTriggerWizardForm
    Inherits Form
    'private members
    Private myControlToolForm As TelriVexForm
    Private myCamera As Elvimex_FactoryDotNET.CCamera
    Private myExposureModeNode As Elvimex_FactoryDotNET.CNode
    Private mySoftwareTriggerNode As Elvimex_FactoryDotNET.CNode

    'Constructor
    Public Sub New(ByVal controlToolForm As TelriVexForm, ByVal camera As Elvimex_FactoryDotNET.CCamera)
        myControlToolForm = controlToolForm
        myCamera = camera
        InitializeComponent()

        myExposureModeNode = myCamera.GetNode("ExposureMode")
        If Nothing Is myExposureModeNode Then
            MessageBox.Show(Me, "Unable to find the ExposureMode node", "Trigger Setup Wizard Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If
        For Each entry As Elvimex_FactoryDotNET.CNode.IEnumValue In myExposureModeNode.EnumValues
            exposureModeComboBox.Items.Add(entry.Name)
        Next

        ' Without a software trigger the trigger button stays disabled.
        mySoftwareTriggerNode = myCamera.GetNode("SoftwareTrigger0")

        EnableControls()
    End Sub

    ' Enable and disable controls
    Private Sub EnableControls()
        ' As in the SFNC wizard, the mode can only be changed while acquisition is stopped and the
        ' software trigger can only be fired while it is running.
        startAcquisitionButton.Enabled = Not myCamera.IsAcquisitionRunning
        stopAcquisitionButton.Enabled = myCamera.IsAcquisitionRunning
        exposureModeComboBox.Enabled = Not myCamera.IsAcquisitionRunning
        trigButton.Enabled = (mySoftwareTriggerNode IsNot Nothing) AndAlso myCamera.IsAcquisitionRunning

        Dim current As String = myExposureModeNode.Value.ToString()
        exposureModeComboBox.SelectedItem = current
        descriptionRichTextBox.Text = "The current exposure mode is '" & current & "'"
        For Each entry As Elvimex_FactoryDotNET.CNode.IEnumValue In myExposureModeNode.EnumValues
            If entry.Name.Equals(current) AndAlso Not String.IsNullOrEmpty(entry.Description) Then
                descriptionRichTextBox.Text &= vbLf & vbLf & entry.Description
            End If
        Next
    End Sub

    Private Sub exposureModeComboBox_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs)
        If myCamera.IsOpen Then
            myExposureModeNode.Value = exposureModeComboBox.SelectedItem.ToString()

            If Not myControlToolForm Is Nothing Then
                myControlToolForm.RefreshFeaturePropertyGrid()
            End If
        End If
        EnableControls()
    End Sub

    Private Sub startAcquisitionButton_Click(ByVal sender As Object, ByVal e As EventArgs)
        If Not myControlToolForm Is Nothing Then
            myControlToolForm.StartAcquisitionToolStripButton_Click(Nothing, Nothing)
        End If
        EnableControls()
    End Sub

    Private Sub stopAcquisitionButton_Click(ByVal sender As Object, ByVal e As EventArgs)
        If Not myControlToolForm Is Nothing Then
            myControlToolForm.StopAcquisitionToolStripButton_Click(Nothing, Nothing)
        End If
        EnableControls()
    End Sub

    Private Sub pauseSnapButton_Click(ByVal sender As Object, ByVal e As EventArgs)
        If Not myControlToolForm Is Nothing Then
            myControlToolForm.PauseSnapStripButton_Click(Nothing, Nothing)
        End If
        EnableControls()
    End Sub

    Private Sub trigButton_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' The software trigger fires on the rising edge, so it is set and cleared again.
        mySoftwareTriggerNode.Value = 1
        mySoftwareTriggerNode.Value = 0
    End Sub
End Class
End Namespace
