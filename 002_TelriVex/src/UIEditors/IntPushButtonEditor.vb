Namespace UIEditors

    ''' <summary>
    ''' The button of an integer trigger row (a SoftwareTrigger feature): pressing it writes 1 to
    ''' the node through the bag's SetValue handlers, which fires the trigger.
    ''' </summary>
    Public Class IntPushButtonEditor
        Inherits UITypeEditor

        Public Overrides Function GetEditStyle(ByVal context As ITypeDescriptorContext) As UITypeEditorEditStyle
            If NodeOf(context) Is Nothing Then Return UITypeEditorEditStyle.None
            Return UITypeEditorEditStyle.Modal
        End Function

        Public Overrides Function EditValue(ByVal context As ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object
            If NodeOf(context) Is Nothing Then Return value
            SetRowValue(context, 1L)
            Return context.PropertyDescriptor.GetValue(context.Instance)
        End Function
    End Class

End Namespace
