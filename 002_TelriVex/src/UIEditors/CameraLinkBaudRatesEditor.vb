Namespace UIEditors

    ''' <summary>
    ''' Drop-down list of a Camera Link port's supported baud rates; picking one makes it the
    ''' SelectedItem of the CameraLinkBaudRates value.
    ''' </summary>
    Public Class CameraLinkBaudRatesEditor
        Inherits UITypeEditor

        ''' <summary>
        ''' Stored so that List_Click can close the drop-down; it is set again before each drop-down
        ''' opens.
        ''' </summary>
        Private myEditorService As IWindowsFormsEditorService

        Public Overrides Function GetEditStyle(ByVal context As ITypeDescriptorContext) As UITypeEditorEditStyle
            Return UITypeEditorEditStyle.DropDown
        End Function

        Public Overrides Function EditValue(ByVal context As ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object
            Dim rates As TelriVex.CameraLinkBaudRates = TryCast(value, TelriVex.CameraLinkBaudRates)
            ' If the value is not a CameraLinkBaudRates or there is no provider, the value comes
            ' back unchanged and no list is shown.
            If rates Is Nothing OrElse provider Is Nothing Then Return value
            Dim edSvc As IWindowsFormsEditorService = TryCast(provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)
            If edSvc Is Nothing Then Return value

            Dim list As New ListBox()
            list.BorderStyle = BorderStyle.None
            list.Items.AddRange(rates.Values.ToArray())
            list.SelectedItem = rates.SelectedItem
            ' Shows at most 12 rows before scrolling, plus 4 pixels of margin. For example, 5
            ' rates with an item height of 13 give 5 × 13 + 4 = 69 pixels.
            list.Height = Math.Min(list.Items.Count, 12) * list.ItemHeight + 4
            myEditorService = edSvc
            AddHandler list.Click, AddressOf List_Click
            ' Blocks until the drop-down closes, either through a click or because the grid
            ' dismisses it.
            edSvc.DropDownControl(list)
            ' If the previous SelectedItem was not in the list and nothing was clicked, nothing is
            ' written.
            If list.SelectedItem IsNot Nothing Then
                rates.SelectedItem = CStr(list.SelectedItem)
            End If
            list.Dispose()
            ' The same object is returned after being changed in place.
            Return value
        End Function

        Private Sub List_Click(ByVal sender As Object, ByVal e As EventArgs)
            myEditorService.CloseDropDown()
        End Sub
    End Class

End Namespace
