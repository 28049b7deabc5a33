' A small tool window of arrow, centre and zoom buttons, each of whose clicks is forwarded to one
' navigation or zoom method of the TelriVexForm given to the constructor. The form keeps no view
' state of its own. Its window settings are saved and restored through FormPersistence under a key
' made from the product name and the form's Name. When the closing handler runs for a user close,
' it turns the close into a hide so the same instance can be shown again. One answer also clears
' the owner's ShowZoomNavigation setting.
Imports System.Windows.Forms


Namespace TelriVex
''' <summary>
''' Implements zoom navigation arrows
''' </summary>
Public Class NavigationForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Every button forwards to the given TelriVexForm without a check, so it must not be Nothing.
    ''' </summary>
    Public Sub New(ByVal newELVIMEXControlForm As TelriVexForm)
        'This call is required by the designer
        InitializeComponent()

        ' The key is the product name, a backslash, and the form name. For example, ProductName
        ' "TelriVex" and Name "NavigationForm" give "TelriVex\NavigationForm".
        Me.formPersistence = New UIPersistLib.FormPersistence(Me, Application.ProductName & "\" & Me.Name, UIPersistLib.FormPersistence.PersistType.All)

        ' Set once here and never replaced, so every button acts on the same owner for this form's
        ' lifetime.
        Me.myELVIMEXControlForm = newELVIMEXControlForm
    End Sub

    Private Sub LeftUpButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LeftUpButton.Click
        Me.myELVIMEXControlForm.NavigateLeftUp()
    End Sub

    Private Sub UpButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UpButton.Click
        Me.myELVIMEXControlForm.NavigateUp()
    End Sub

    Private Sub RightUpButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RightUpButton.Click
        Me.myELVIMEXControlForm.NavigateRightUp()
    End Sub

    Private Sub LeftButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LeftButton.Click
        Me.myELVIMEXControlForm.NavigateLeft()
    End Sub

    Private Sub CenterButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CenterButton.Click
        ' Centre sits between the eight arrows and is forwarded like them, without any zoom
        ' change.
        Me.myELVIMEXControlForm.NavigateCenter()
    End Sub

    Private Sub RightButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RightButton.Click
        Me.myELVIMEXControlForm.NavigateRight()
    End Sub

    Private Sub LeftDownButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LeftDownButton.Click
        Me.myELVIMEXControlForm.NavigateLeftDown()
    End Sub

    Private Sub DownButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DownButton.Click
        Me.myELVIMEXControlForm.NavigateDown()
    End Sub

    Private Sub RightDownButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RightDownButton.Click
        Me.myELVIMEXControlForm.NavigateRightDown()
    End Sub

    Private Sub ZoomInButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ZoomInButton.Click
        Me.myELVIMEXControlForm.ZoomIn()
    End Sub

    Private Sub ResetZoomButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ResetZoomButton.Click
        Me.myELVIMEXControlForm.ZoomReset()
    End Sub


    ''' <summary>
    ''' Zoom in, reset and out map one to one onto the owner's zoom methods, and this form keeps no
    ''' zoom level of its own.
    ''' </summary>
    Private Sub ZoomOutButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ZoomOutButton.Click
        Me.myELVIMEXControlForm.ZoomOut()
    End Sub

    ''' <summary>
    ''' Only user-initiated closes are intercepted. Closes for any other CloseReason go through
    ''' unchanged.
    ''' </summary>
    Private Sub NavigationForm_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs)
        If e.CloseReason = CloseReason.UserClosing Then
            ' TelriVexForm.ClosingDown is a shared flag. While it is set the application is
            ' terminating, so the close goes ahead without a prompt.
            If Not TelriVex.TelriVexForm.ClosingDown Then ' If not application termination, suggest to hide Zoom Navigation Form permanently
                Dim myResult As DialogResult = MessageBox.Show(Me, "The Zoom Navigation Window will automatically be closed when the acquisition is stopped!" & vbLf & _
                    "Do you want to permanently hide the Zoom Navigation Window so it won't show up every time the acquisition is started?", _
                    "Zoom Navigation Window", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
                ' Every answer cancels the close, so this instance stays alive to be shown again.
                If myResult = Windows.Forms.DialogResult.Yes Then  ' Hide permanently
                    Me.Hide()
                    ' Cleared on the owner's settings object so the window is not shown again when
                    ' acquisition next starts, as the prompt text says.
                    Me.myELVIMEXControlForm.mySettings.ShowZoomNavigation = False
                    e.Cancel = True
                ElseIf myResult = Windows.Forms.DialogResult.No Then ' Close temporarily
                    ' Hiding rather than closing keeps the handle and state, so the owner can show
                    ' this instance again later.
                    Me.Hide() ' Simulate close
                    e.Cancel = True
                Else   ' Cancel
                    e.Cancel = True
                End If
            End If
        End If
    End Sub

End Class
End Namespace
