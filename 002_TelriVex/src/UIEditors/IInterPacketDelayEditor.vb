Namespace UIEditors

    ''' <summary>
    ''' Opens the inter-packet delay form for the bag's camera; the delay entered there goes back
    ''' to the row (GevSCPD or PacketDelay), whose SetValue handler writes it to the node.
    ''' </summary>
    Public Class IInterPacketDelayEditor
        Inherits UITypeEditor

        Public Overrides Function GetEditStyle(ByVal context As ITypeDescriptorContext) As UITypeEditorEditStyle
            Dim bag As PropertyBag = BagOf(context)
            If bag Is Nothing OrElse bag.camera Is Nothing Then Return UITypeEditorEditStyle.None
            Return UITypeEditorEditStyle.Modal
        End Function

        Public Overrides Function EditValue(ByVal context As ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object
            Dim bag As PropertyBag = BagOf(context)
            If bag Is Nothing OrElse bag.camera Is Nothing Then Return value
            Dim form As New TelriVex.InterPacketDelayForm(bag.camera)
            If form.ShowDialog() = DialogResult.OK Then
                value = form.InterPacketDelay
            End If
            form.Dispose()
            Return value
        End Function
    End Class

End Namespace
