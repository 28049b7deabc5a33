' Wraps the standard collection editor for a given collection type but reports no edit style, so a
' property grid shows no button and never opens the collection dialog for properties that use it.
Namespace TelriVex
    Public Class CamerLinkDevicePropertiesCollectionEditor
        Inherits System.ComponentModel.Design.CollectionEditor
        Public Sub New(ByVal type As Type)
            MyBase.New(type)
        End Sub

        Public Overrides Function GetEditStyle(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle
            Return Drawing.Design.UITypeEditorEditStyle.None
        End Function
    End Class
End Namespace
