' Shows a TransportLayer in a property grid as its TLPrefex text while keeping it expandable.
Imports Elvimex_FactoryDotNET
Namespace TelriVex
Friend Class TransportLayerConverter
	Inherits System.ComponentModel.ExpandableObjectConverter
	Public Overrides Function ConvertTo(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object, ByVal destType As System.Type) As Object
		' Any other target type or value falls back to the base expandable conversion.
		If destType Is GetType(String) AndAlso TypeOf value Is TransportLayer Then
			Return DirectCast(value, TransportLayer).TLPrefex
		End If
		Return MyBase.ConvertTo(context, culture, value, destType)
	End Function
End Class
End Namespace
