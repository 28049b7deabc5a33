' Drives a camera's trigger configuration through named feature nodes, switching between
' free-running ('Continuous') and software-triggered modes, starting and stopping acquisition
' through the parent form, and firing software triggers. The constructor looks up the
' TriggerSelector, TriggerMode, TriggerSource and TriggerSoftware nodes and picks which selector
' entry to use. It then calls EnableControls, which reads the camera state back into the
' checkboxes, buttons and description text. Every read or write first writes the chosen entry to
' TriggerSelector, because mode and source are indexed by it. After each change the parent's
' feature grid is refreshed so both views agree.
Imports Elvimex_FactoryDotNET

Namespace TelriVex
Public Partial Class SFNCTriggerWizardForm
    Inherits Form
    'private members
    Private myControlToolForm As TelriVexForm
    Private myCamera As CCamera
    Private myTriggerSelectorNode As CNode
    Private myTriggerModeNode As CNode
    Private myTriggerSourceNode As CNode
    Private mySoftwareTriggerNode As CNode
    Private myIsContinuousTriggerEnabled As Boolean
    Private myIsSoftwareTriggerEnabled As Boolean
    ''' <summary>
    ''' Holds the TriggerSelector entry that all later node reads and writes are indexed by; it
    ''' stays empty when the camera offers neither supported entry, which the constructor checks
    ''' before going on.
    ''' </summary>
    Private myTriggerSelectorValueString As String = ""

    'Constructor
    Public Sub New(ByVal controlToolForm As TelriVexForm, ByVal camera As CCamera)
        myControlToolForm = controlToolForm
        myCamera = camera
        InitializeComponent()

        myTriggerSelectorNode = myCamera.GetNode("TriggerSelector")
        If Nothing Is myTriggerSelectorNode Then
            MessageBox.Show(Me, "Unable to find the TriggerSelector node", "Trigger Setup Wizard Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' Each failed lookup returns before EnableControls runs, so the later nodes stay
            ' Nothing and the controls keep their designer state.
            Exit Sub
        End If

        ' Let's determine which TriggerSelector value to use.
        For idx As Integer = 0 To myTriggerSelectorNode.EnumValues.Length - 1
            ' FrameStart is preferred. AcquisitionStart is searched only when no entry named
            ' FrameStart exists, so a camera listing both always gets FrameStart.
            If myTriggerSelectorNode.EnumValues(idx).Name.Equals("FrameStart") Then
                myTriggerSelectorValueString = "FrameStart"
                Exit For
            End If
        Next idx

        If myTriggerSelectorValueString.Equals("") Then
            For idx As Integer = 0 To myTriggerSelectorNode.EnumValues.Length - 1
                If myTriggerSelectorNode.EnumValues(idx).Name.Equals("AcquisitionStart") Then
                    myTriggerSelectorValueString = "AcquisitionStart"
                    Exit For
                End If
            Next idx
        End If

        If myTriggerSelectorValueString.Equals("") Then
            MessageBox.Show(Me, "Unable to find the TriggerSelector node", "Trigger Setup Wizard Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        myTriggerModeNode = myCamera.GetNode("TriggerMode")
        If Nothing Is myTriggerModeNode Then
            MessageBox.Show(Me, "Unable to find the TriggerMode node", "Trigger Setup Wizard Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        myTriggerSourceNode = myCamera.GetNode("TriggerSource")
        If Nothing Is myTriggerSourceNode Then
            MessageBox.Show(Me, "Unable to find the TriggerSource node", "Trigger Setup Wizard Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        mySoftwareTriggerNode = myCamera.GetNode("TriggerSoftware")
        If Nothing Is mySoftwareTriggerNode Then
            MessageBox.Show(Me, "Unable to find the TriggerSoftware node", "Trigger Setup Wizard Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        EnableControls()

    End Sub

    ' Enable and disable controls
    Private Sub EnableControls()
        ' Every status refresh below reads live camera state, so this method can be called after
        ' any change to resynchronise the whole form.
        If Not myCamera Is Nothing Then

            ' Acquisition control from GUI buttons
            startAcquisitionButton.Enabled = Not myCamera.IsAcquisitionRunning
            stopAcquisitionButton.Enabled = myCamera.IsAcquisitionRunning

            continuousCheckBox.Enabled = Not myCamera.IsAcquisitionRunning
            softwareTriggerCheckBox.Enabled = Not myCamera.IsAcquisitionRunning

            myIsSoftwareTriggerEnabled = CheckForSoftwareTriggerEnabled()
            myIsContinuousTriggerEnabled = CheckForContinuousTriggerEnabled()

            ' Firing a software trigger needs both a running acquisition and software trigger
            ' mode; otherwise the button stays disabled.
            trigButton.Enabled = myIsSoftwareTriggerEnabled AndAlso myCamera.IsAcquisitionRunning

            continuousCheckBox.Checked = myIsContinuousTriggerEnabled
            softwareTriggerCheckBox.Checked = myIsSoftwareTriggerEnabled

            ' The two modes exclude each other, since one needs TriggerMode "Off" and the other
            ' "On". At most one of these three texts therefore applies, and the neither-mode
            ' message only shows when both checks fail.
            If (Not myIsContinuousTriggerEnabled) AndAlso (Not myIsSoftwareTriggerEnabled) Then
                descriptionRichTextBox.Text = "The trigger mode is neither 'Continuous' nor 'Software Trigger'!"
            End If
            If (myIsContinuousTriggerEnabled) Then
                descriptionRichTextBox.Text = "The current trigger mode is 'Continuous'" + vbLf + vbLf + "This is achieved by setting:" + vbLf + " - TriggerSelector=FrameStart" + vbLf + " - TriggerMode[TriggerSelector]=Off"
            End If
            If (myIsSoftwareTriggerEnabled) Then
                descriptionRichTextBox.Text = "The current trigger mode is 'Software Trigger'" + vbLf + vbLf + "This is achieved by setting:" + vbLf + " - TriggerSelector=FrameStart" + vbLf + " - TriggerMode[TriggerSelector]=On" + vbLf + " - TriggerSource[TriggerSelector]=Software"
            End If
        End If
    End Sub

    Private Function CheckForContinuousTriggerEnabled() As Boolean
        ' Writing the selector has a side effect: the mode read below then belongs to the chosen
        ' trigger rather than whichever one was last selected.
        myTriggerSelectorNode.Value = myTriggerSelectorValueString
        ' Only the exact string "Off" counts as continuous. For example, "On" returns False, as
        ' does any other mode value.
        If (Not myTriggerModeNode.Value.ToString.Equals("Off")) Then
            Return (False)
        End If
        Return (True)
    End Function

    Private Function CheckForSoftwareTriggerEnabled() As Boolean
        myTriggerSelectorNode.Value = myTriggerSelectorValueString
        ' Both conditions must hold: source "Software" with mode "Off" returns False, and so does
        ' mode "On" with any other source.
        If Not (myTriggerSourceNode.Value.ToString.Equals("Software")) Then
            Return (False)
        End If
        If Not (myTriggerModeNode.Value.ToString.Equals("On")) Then
            Return (False)
        End If
        Return (True)
    End Function

    ''' <summary>
    ''' Writes are skipped when the camera is closed. The selector is written before the mode so the
    ''' change lands on the chosen trigger.
    ''' </summary>
    Private Sub continuousButton_Click(ByVal sender As Object, ByVal e As EventArgs)
        If myCamera.IsOpen Then
            myTriggerSelectorNode.Value = myTriggerSelectorValueString
            myTriggerModeNode.Value = "Off"

            If Not myControlToolForm Is Nothing Then
                myControlToolForm.RefreshFeaturePropertyGrid()
            End If
            EnableControls()
        End If
    End Sub

    Private Sub softwareTriggerButton_Click(ByVal sender As Object, ByVal e As EventArgs)
        If myCamera.IsOpen Then
            myTriggerSelectorNode.Value = myTriggerSelectorValueString
            ' The source is set to Software before the mode is turned On.
            myTriggerSourceNode.Value = "Software"
            myTriggerModeNode.Value = "On"

            If Not myControlToolForm Is Nothing Then
                myControlToolForm.RefreshFeaturePropertyGrid()
            End If
            EnableControls()
        End If

    End Sub
    Private Sub startAcquisitionButton_Click(ByVal sender As Object, ByVal e As EventArgs)
        If Not myControlToolForm Is Nothing Then
            ' The parent's toolbar handler is reused directly with empty sender and arguments, and
            ' the controls are refreshed afterwards to reflect the new acquisition state.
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
        'Execute the TriggerSoftware command
        myTriggerSelectorNode.Value = myTriggerSelectorValueString
        ' The command runs for the trigger entry just written to the selector.
        mySoftwareTriggerNode.ExecuteCommand()
    End Sub

    Private Sub continuousCheckBox_Click(ByVal sender As Object, ByVal e As EventArgs)
        If myCamera.IsOpen Then
            ' Node writes happen only when the box reads unchecked here. EnableControls then
            ' resets both checkboxes from the camera, so the displayed state mirrors the device
            ' rather than the click.
            If Not continuousCheckBox.Checked Then
                myTriggerSelectorNode.Value = myTriggerSelectorValueString
                myTriggerModeNode.Value = "Off"
                If Not myControlToolForm Is Nothing Then
                    myControlToolForm.RefreshFeaturePropertyGrid()
                End If
            End If
            EnableControls()
        End If
    End Sub

    Private Sub softwareTriggerCheckBox_Click(ByVal sender As Object, ByVal e As EventArgs)
        If myCamera.IsOpen Then
            If Not softwareTriggerCheckBox.Checked Then
                myTriggerSelectorNode.Value = myTriggerSelectorValueString
                myTriggerSourceNode.Value = "Software"
                myTriggerModeNode.Value = "On"
                If Not myControlToolForm Is Nothing Then
                    myControlToolForm.RefreshFeaturePropertyGrid()
                End If
            End If
            EnableControls()
        End If

    End Sub
End Class
End Namespace
