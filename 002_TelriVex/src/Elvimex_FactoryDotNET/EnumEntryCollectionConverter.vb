Namespace Elvimex_FactoryDotNET

    ''' <summary>
    ''' Shows an EnumEntryCollection row as the number of its entries; the row expands into one
    ''' child row per entry.
    ''' </summary>
    Public Class EnumEntryCollectionConverter
        Inherits ExpandableObjectConverter

        Public Overrides Function ConvertTo(ByVal context As ITypeDescriptorContext, ByVal culture As CultureInfo, ByVal value As Object, ByVal destType As Type) As Object
            If destType Is GetType(String) AndAlso TypeOf value Is EnumEntryCollection Then
                Return DirectCast(value, EnumEntryCollection).Count.ToString() & " entries"
            End If
            Return MyBase.ConvertTo(context, culture, value, destType)
        End Function
    End Class

End Namespace
