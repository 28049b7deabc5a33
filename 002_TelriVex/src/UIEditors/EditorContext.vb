Namespace UIEditors

    ''' <summary>
    ''' What the editors and converters read from the grid row they serve: the feature node of a
    ''' PropertyBag row and the bag the row belongs to.
    ''' </summary>
    Friend Module EditorContext

        Friend Function NodeOf(ByVal context As ITypeDescriptorContext) As CNode
            If context Is Nothing Then Return Nothing
            Dim pd As PropertyBag.PropertySpecDescriptor = TryCast(context.PropertyDescriptor, PropertyBag.PropertySpecDescriptor)
            If pd Is Nothing Then Return Nothing
            Return pd.item.Node
        End Function

        Friend Function BagOf(ByVal context As ITypeDescriptorContext) As PropertyBag
            If context Is Nothing Then Return Nothing
            Return TryCast(context.Instance, PropertyBag)
        End Function

        ''' <summary>
        ''' Hands the value to the row as if the user had typed it, so the bag's SetValue handlers
        ''' write and record it, even when the value is the one the row already shows.
        ''' </summary>
        Friend Sub SetRowValue(ByVal context As ITypeDescriptorContext, ByVal value As Object)
            context.PropertyDescriptor.SetValue(context.Instance, value)
        End Sub

    End Module

End Namespace
