Namespace TelriVex
''' <summary>
''' Shows a TransportLayerCollection row with a fixed caption; the row expands into one child row
''' per transport layer.
''' </summary>
Public Class TransportLayerCollectionConverter
    Inherits ExpandableObjectConverter
    Public Overrides Function ConvertTo(ByVal context As ITypeDescriptorContext, ByVal culture As CultureInfo, ByVal value As Object, ByVal destType As Type) As Object
        If destType Is GetType(System.String) AndAlso TypeOf value Is TransportLayerCollection Then
            Return ("Factory Transport Layers")
        End If
        Return MyBase.ConvertTo(context, culture, value, destType)
    End Function
End Class
End Namespace
