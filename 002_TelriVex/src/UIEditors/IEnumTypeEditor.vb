Namespace UIEditors

    ''' <summary>
    ''' Drop-down list of an enumeration node's available entries, by display name. Picking one
    ''' returns that entry, which the bag's SetValue handler writes to the node.
    ''' </summary>
    Public Class IEnumTypeEditor
        Inherits UITypeEditor

        ''' <summary>
        ''' Holds the service of the drop-down being shown, because List_Click closes the drop-down
        ''' through it; EditValue stores it before calling DropDownControl.
        ''' </summary>
        Private myEditorService As IWindowsFormsEditorService
        ''' <summary>
        ''' True only after a click or Enter on the list; EditValue resets it before each drop-down,
        ''' so leaving the list any other way returns the old value unchanged.
        ''' </summary>
        Private myPicked As Boolean

        Public Overrides Function GetEditStyle(ByVal context As ITypeDescriptorContext) As UITypeEditorEditStyle
            If NodeOf(context) Is Nothing OrElse context.PropertyDescriptor.IsReadOnly Then Return UITypeEditorEditStyle.None
            Return UITypeEditorEditStyle.DropDown
        End Function

        Public Overrides Function EditValue(ByVal context As ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object
            Dim node As CNode = NodeOf(context)
            If node Is Nothing OrElse provider Is Nothing Then Return value
            Dim edSvc As IWindowsFormsEditorService = TryCast(provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)
            If edSvc Is Nothing Then Return value

            Dim current As String = Convert.ToString(node.Value)
            ' Filled in step with the list items and skipping unavailable entries, so a list index
            ' maps straight back to its entry.
            Dim entries As New List(Of CNode.IEnumValue)
            Dim list As New ListBox()
            list.BorderStyle = BorderStyle.None
            For Each entry As CNode.IEnumValue In node.EnumValues
                If entry.IsAvailable Then
                    entries.Add(entry)
                    list.Items.Add(entry.DisplayName)
                    ' Preselects the entry whose Name matches the node value as text; with no
                    ' match no row is selected.
                    If entry.Name = current Then list.SelectedIndex = list.Items.Count - 1
                End If
            Next
            ' At most 12 rows are shown before scrolling: 5 entries give 5 * ItemHeight + 4
            ' pixels, and 20 entries give 12 * ItemHeight + 4.
            list.Height = Math.Min(list.Items.Count, 12) * list.ItemHeight + 4
            myEditorService = edSvc
            myPicked = False
            AddHandler list.Click, AddressOf List_Click
            AddHandler list.KeyDown, AddressOf List_KeyDown
            edSvc.DropDownControl(list)
            If myPicked AndAlso list.SelectedIndex >= 0 Then
                ' The IEnumValue itself is returned, not its name or its display name.
                value = entries(list.SelectedIndex)
            End If
            list.Dispose()
            Return value
        End Function

        Private Sub List_Click(ByVal sender As Object, ByVal e As EventArgs)
            myPicked = True
            myEditorService.CloseDropDown()
        End Sub

        Private Sub List_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
            If e.KeyCode = Keys.Enter Then
                List_Click(sender, e)
            End If
        End Sub
    End Class

End Namespace
