Imports UIPersistLib

Namespace TelriVex
Public Partial Class InfoForm
    Inherits Form

    Private formPersistence As FormPersistence

    Private myELVIMEXControlForm As TelriVexForm

    Public Sub New(ByVal newELVIMEXControlForm As TelriVexForm)
        InitializeComponent()
        ' Initialize form location and size persistence
        formPersistence = New FormPersistence(Me, Application.ProductName + "\" + Me.Name, FormPersistence.RestoreFlags.ClientSizeAndLocation)
        myELVIMEXControlForm = newELVIMEXControlForm

    End Sub

    Public Sub SetInfoText(ByVal Info As String)
        richTextBox1.Text = Info
    End Sub

    Private Sub InfoForm_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs)
        'Prevent the user press the close button on the form to close down the window
        'The form should be hid automatically when the acquistion is stopped!
        If e.CloseReason = CloseReason.UserClosing AndAlso Not TelriVexForm.ClosingDown Then
            Dim myUserSelect As DialogResult
            myUserSelect = MessageBox.Show(Me, "The Cursor Information Window will automatically be closed when the acquisition is stopped!" + ChrW(10) _
                    + "Do you want to permanently hide the Cursor Information Window so it won't show up every time the acquisition is started?", "Cursor Information Window", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
            If myUserSelect = DialogResult.Yes Then
                ' Yes hides the window and cancels the close, as No does. The setting keeps it
                ' from showing on the next acquisition start.
                Me.Hide()
                myELVIMEXControlForm.mySettings.ShowInfoWindow = False
                e.Cancel = True
            ElseIf myUserSelect = DialogResult.No Then
                ' No hides the window but cancels the close, so the form stays alive for later
                ' use.
                Me.Hide()
                e.Cancel = True
            Else
                e.Cancel = True
            End If
        End If


    End Sub

End Class
End Namespace
