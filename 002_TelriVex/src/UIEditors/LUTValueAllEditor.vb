Namespace UIEditors

    ''' <summary>
    ''' Opens the LUT value editor form for the bag's camera, which loads the whole LUT from a file
    ''' into the LUTValueAll node or saves it to one. The row gets the node's value as the form
    ''' leaves it.
    ''' </summary>
    Public Class LUTValueAllEditor
        Inherits UITypeEditor

        Public Overrides Function GetEditStyle(ByVal context As ITypeDescriptorContext) As UITypeEditorEditStyle
            Dim bag As PropertyBag = BagOf(context)
            If bag Is Nothing OrElse bag.camera Is Nothing Then Return UITypeEditorEditStyle.None
            Return UITypeEditorEditStyle.Modal
        End Function

        Public Overrides Function EditValue(ByVal context As ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object
            Dim bag As PropertyBag = BagOf(context)
            If bag Is Nothing OrElse bag.camera Is Nothing Then Return value
            Dim form As New TelriVex.LUTValueAllEditorForm(bag.camera)
            form.ShowDialog()
            form.Dispose()
            Return context.PropertyDescriptor.GetValue(context.Instance)
        End Function
    End Class

End Namespace
