Namespace UIEditors

    ''' <summary>
    ''' The button of a command row: pressing it executes the command node, then hands the row's
    ''' value to the bag so its SetValue handlers see the command (the main form records it in a
    ''' running script and writes nothing).
    ''' </summary>
    Public Class ICommandTypeEditor
        Inherits UITypeEditor

        Public Overrides Function GetEditStyle(ByVal context As ITypeDescriptorContext) As UITypeEditorEditStyle
            If NodeOf(context) Is Nothing Then Return UITypeEditorEditStyle.None
            Return UITypeEditorEditStyle.Modal
        End Function

        Public Overrides Function EditValue(ByVal context As ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object
            Dim node As CNode = NodeOf(context)
            If node Is Nothing Then Return value
            node.ExecuteCommand()
            SetRowValue(context, value)
            Return value
        End Function
    End Class

End Namespace
