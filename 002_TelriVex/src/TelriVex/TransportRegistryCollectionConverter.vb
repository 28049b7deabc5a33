' Property-grid converter that shows a TransportRegistry as the fixed caption "Factory Transport
' Layers" when converted to a string, and otherwise defers to ExpandableObjectConverter so its
' properties still expand.
Imports System.ComponentModel
Imports System.Globalization

Namespace TelriVex
<Category("Factory Transport Layers")> _
Class TransportRegistryCollectionConverter
    Inherits ExpandableObjectConverter
    Public Overrides Function ConvertTo(ByVal context As ITypeDescriptorContext, ByVal culture As CultureInfo, ByVal value As Object, ByVal destType As Type) As Object
        If destType Is GetType(System.String) AndAlso TypeOf value Is TransportRegistry Then
            Return ("Factory Transport Layers")
        End If
        Return MyBase.ConvertTo(context, culture, value, destType)
    End Function
End Class
End Namespace
