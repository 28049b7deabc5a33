Namespace UIEditors

    ''' <summary>
    ''' Open-file dialog for a transport layer's cti file: PropertyGridEx.UIFilenameEditor with a
    ''' *.cti filter.
    ''' </summary>
    Public Class CtiFilenameEditor
        Inherits PropertyGridEx.UIFilenameEditor

        Public Overrides Function EditValue(ByVal context As ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object
            ' Without a context, provider or instance, no dialog opens and the value is returned
            ' unchanged.
            If context Is Nothing OrElse provider Is Nothing OrElse context.Instance Is Nothing Then
                Return value
            End If
            Dim dialog As New OpenFileDialog()
            dialog.Title = "Select " & context.PropertyDescriptor.DisplayName
            dialog.Filter = "GenTL producer (*.cti)|*.cti|All files (*.*)|*.*"
            ' The current path preselects the dialog's file name.
            dialog.FileName = CType(value, String)
            ' If the dialog is cancelled, the old path is kept.
            If dialog.ShowDialog() = DialogResult.OK Then
                value = dialog.FileName
            End If
            dialog.Dispose()
            Return value
        End Function
    End Class

End Namespace
