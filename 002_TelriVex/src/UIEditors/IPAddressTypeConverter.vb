Namespace UIEditors

    ''' <summary>
    ''' Shows an IPv4 address held in an integer (first octet in the high byte) in dotted form
    ''' ("192.168.1.10") and reads dotted text back into the integer.
    ''' </summary>
    Public Class IPAddressTypeConverter
        Inherits TypeConverter

        Public Overrides Function CanConvertFrom(ByVal context As ITypeDescriptorContext, ByVal sourceType As Type) As Boolean
            Return sourceType Is GetType(String) OrElse MyBase.CanConvertFrom(context, sourceType)
        End Function

        Public Overrides Function ConvertFrom(ByVal context As ITypeDescriptorContext, ByVal culture As CultureInfo, ByVal value As Object) As Object
            If TypeOf value Is String Then
                Dim text As String = DirectCast(value, String).Trim()
                ' Exactly four dot-separated parts are needed, and each must parse as a Byte (0 to
                ' 255), or Byte.Parse throws a FormatException or an OverflowException.
                Dim octets As String() = text.Split("."c)
                If octets.Length <> 4 Then Throw New FormatException("'" & text & "' is not a dotted IPv4 address.")
                Dim number As Long = 0
                For Each octet As String In octets
                    number = (number << 8) Or Byte.Parse(octet, CultureInfo.InvariantCulture)
                Next
                ' The number is handed back through HexConverter.ToRowType with the row's context
                ' instead of as a Long.
                Return HexConverter.ToRowType(context, number)
            End If
            Return MyBase.ConvertFrom(context, culture, value)
        End Function

        Public Overrides Function ConvertTo(ByVal context As ITypeDescriptorContext, ByVal culture As CultureInfo, ByVal value As Object, ByVal destinationType As Type) As Object
            If destinationType Is GetType(String) AndAlso value IsNot Nothing AndAlso Not TypeOf value Is String Then
                Dim number As Long = Convert.ToInt64(value)
                Return ((number >> 24) And 255).ToString() & "." & ((number >> 16) And 255).ToString() & "." & ((number >> 8) And 255).ToString() & "." & (number And 255).ToString()
            End If
            Return MyBase.ConvertTo(context, culture, value, destinationType)
        End Function
    End Class

End Namespace
