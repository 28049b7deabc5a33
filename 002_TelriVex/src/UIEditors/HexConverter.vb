Namespace UIEditors

    ''' <summary>
    ''' Shows an integer as 0x-hex ("0x1F") and reads back hex with 0x or plain decimal text.
    ''' </summary>
    Public Class HexConverter
        Inherits TypeConverter

        Public Overrides Function CanConvertFrom(ByVal context As ITypeDescriptorContext, ByVal sourceType As Type) As Boolean
            Return sourceType Is GetType(String) OrElse MyBase.CanConvertFrom(context, sourceType)
        End Function

        Public Overrides Function ConvertFrom(ByVal context As ITypeDescriptorContext, ByVal culture As CultureInfo, ByVal value As Object) As Object
            If TypeOf value Is String Then
                Dim text As String = DirectCast(value, String).Trim()
                Dim result As Long
                If text.StartsWith("0x", StringComparison.OrdinalIgnoreCase) Then
                    result = Convert.ToInt64(text.Substring(2), 16)
                Else
                    result = Long.Parse(text, culture)
                End If
                Return ToRowType(context, result)
            End If
            Return MyBase.ConvertFrom(context, culture, value)
        End Function

        Public Overrides Function ConvertTo(ByVal context As ITypeDescriptorContext, ByVal culture As CultureInfo, ByVal value As Object, ByVal destinationType As Type) As Object
            If destinationType Is GetType(String) AndAlso value IsNot Nothing AndAlso Not TypeOf value Is String Then
                Return "0x" & Convert.ToInt64(value).ToString("X")
            End If
            Return MyBase.ConvertTo(context, culture, value, destinationType)
        End Function

        ''' <summary>
        ''' The parsed number in the row's own numeric type (Long for integer nodes, UInteger for an
        ''' address setting), so the value can be stored as it is.
        ''' </summary>
        Friend Shared Function ToRowType(ByVal context As ITypeDescriptorContext, ByVal number As Long) As Object
            If context IsNot Nothing AndAlso context.PropertyDescriptor IsNot Nothing AndAlso context.PropertyDescriptor.PropertyType IsNot Nothing _
               AndAlso context.PropertyDescriptor.PropertyType.IsPrimitive Then
                Return Convert.ChangeType(number, context.PropertyDescriptor.PropertyType)
            End If
            Return number
        End Function
    End Class

End Namespace
