' Edits a Settings object in a property grid, saves it to an XML file and resets single properties
' to their defaults through a context menu. The constructor makes the passed Settings the grid's
' only selected object and sets up registry-backed form persistence. The menu's opening handler
' decides whether the reset item is offered, and the click handler repeats that check before
' resetting.
Imports System.ComponentModel

Namespace TelriVex
Public Class SettingsForm
    Private formPersistence As UIPersistLib.FormPersistence
    Sub New(ByRef currentSettings As Settings)

        ' This call is required by the designer.
        InitializeComponent()

        ' The registry key joins the product name and form name, so each form keeps its own stored
        ' state.
        formPersistence = New UIPersistLib.FormPersistence(Me, Application.ProductName + "\" + Me.Name, UIPersistLib.FormPersistence.UseSettings.Registry)

        myCurrentSettingsCopy = currentSettings

        Dim tmp As New ArrayList
        ' A one-element array makes the grid edit just this Settings instance.
        tmp.Add(myCurrentSettingsCopy)

        SettingsPropertyGrid.ToolStrip.Items(3).Visible = False
        SettingsPropertyGrid.ToolStrip.Items(4).Visible = False
        If Not SettingsPropertyGrid Is Nothing Then
            SettingsPropertyGrid.SelectedObjects = tmp.ToArray
        End If
    End Sub

    Private myCurrentSettingsCopy As Settings

    Private Sub SaveButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Settings.SaveSettings(myCurrentSettingsCopy, Environment.GetEnvironmentVariable("ELVIMEX_SDK_DATA") + "\Settings.xml")
        ' Clearing Changes marks the object as matching the saved file.
        myCurrentSettingsCopy.Changes = False
    End Sub

    Private Sub contextMenuStrip1_Opening(ByVal sender As Object, ByVal e As CancelEventArgs)
        Dim currentSelectedItem As GridItem = SettingsPropertyGrid.SelectedGridItem
        If currentSelectedItem IsNot Nothing AndAlso currentSelectedItem.PropertyDescriptor IsNot Nothing AndAlso currentSelectedItem.PropertyDescriptor.CanResetValue(SettingsPropertyGrid.SelectedObject) Then
            Dim attr As AttributeCollection = currentSelectedItem.PropertyDescriptor.Attributes

            Dim atty As DefaultValueAttribute = DirectCast(attr(GetType(DefaultValueAttribute)), DefaultValueAttribute)
            ' The menu text shows the default, e.g. "Reset to default value (10)".
            resetValueToToolStripMenuItem.Text = "Reset to default value (" + atty.Value.ToString + ")"
            resetValueToToolStripMenuItem.Enabled = True
        Else
            resetValueToToolStripMenuItem.Enabled = False
            ' Cancelling keeps the menu closed when the property cannot be reset.
            e.Cancel = True
        End If
    End Sub

    Private Sub resetValueToToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim currentSelectedItem As GridItem = SettingsPropertyGrid.SelectedGridItem
        ' The check runs again because the selection may have changed since the menu opened.
        If currentSelectedItem IsNot Nothing AndAlso currentSelectedItem.PropertyDescriptor IsNot Nothing AndAlso currentSelectedItem.PropertyDescriptor.CanResetValue(SettingsPropertyGrid.SelectedObject) Then
            currentSelectedItem.PropertyDescriptor.ResetValue(SettingsPropertyGrid.SelectedObject)
            SettingsPropertyGrid.Refresh()
        End If
    End Sub
End Class
End Namespace
