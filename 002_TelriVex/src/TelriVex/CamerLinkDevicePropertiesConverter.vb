' Lets a property grid show a CamerLinkDeviceProperties value collapsed to its Port text while it
' still expands into sub-properties; other values and target types go to the base converter.
Imports System.ComponentModel
Imports System.Globalization

Namespace TelriVex
Friend Class CamerLinkDevicePropertiesConverter
    Inherits ExpandableObjectConverter

    Public Overrides Function ConvertTo(ByVal context As ITypeDescriptorContext, ByVal culture As CultureInfo, ByVal value As Object, ByVal destType As Type) As Object
        If destType Is GetType(String) AndAlso TypeOf value Is CamerLinkDeviceProperties Then
            ' Return the port name as the text for the property
            Return CType(value, CamerLinkDeviceProperties).Port
        End If

        Return MyBase.ConvertTo(context, culture, value, destType)
    End Function
End Class
End Namespace
