Namespace UIEditors

    ''' <summary>
    ''' Shows a 48-bit MAC address held in an integer as six hex bytes, highest first
    ''' ("00-0C-DF-01-02-03"), and reads it back with '-', ':' or no separators.
    ''' MAC_MSB_HexConverter and MAC_LSB_HexConverter do the same for the two high and the four
    ''' low bytes.
    ''' </summary>
    Public Class MAC_HexConverter
        Inherits TypeConverter

        ''' <summary>How many bytes of the address the value holds.</summary>
        Protected Overridable ReadOnly Property ByteCount() As Integer
            Get
                Return 6
            End Get
        End Property

        Public Overrides Function CanConvertFrom(ByVal context As ITypeDescriptorContext, ByVal sourceType As Type) As Boolean
            Return sourceType Is GetType(String) OrElse MyBase.CanConvertFrom(context, sourceType)
        End Function

        Public Overrides Function ConvertFrom(ByVal context As ITypeDescriptorContext, ByVal culture As CultureInfo, ByVal value As Object) As Object
            If TypeOf value Is String Then
                Dim digits As String = DirectCast(value, String).Replace("-", "").Replace(":", "").Trim()
                If digits.Length <> ByteCount * 2 Then
                    Throw New FormatException("'" & DirectCast(value, String) & "' is not " & ByteCount.ToString() & " hex bytes.")
                End If
                Return HexConverter.ToRowType(context, Convert.ToInt64(digits, 16))
            End If
            Return MyBase.ConvertFrom(context, culture, value)
        End Function

        Public Overrides Function ConvertTo(ByVal context As ITypeDescriptorContext, ByVal culture As CultureInfo, ByVal value As Object, ByVal destinationType As Type) As Object
            If destinationType Is GetType(String) AndAlso value IsNot Nothing AndAlso Not TypeOf value Is String Then
                Dim number As Long = Convert.ToInt64(value)
                Dim parts(ByteCount - 1) As String
                For i As Integer = 0 To ByteCount - 1
                    parts(i) = ((number >> (8 * (ByteCount - 1 - i))) And 255).ToString("X2")
                Next
                Return String.Join("-", parts)
            End If
            Return MyBase.ConvertTo(context, culture, value, destinationType)
        End Function
    End Class

    ''' <summary>The two high bytes of a MAC address ("00-0C").</summary>
    Public Class MAC_MSB_HexConverter
        Inherits MAC_HexConverter

        Protected Overrides ReadOnly Property ByteCount() As Integer
            Get
                Return 2
            End Get
        End Property
    End Class

    ''' <summary>The four low bytes of a MAC address ("DF-01-02-03").</summary>
    Public Class MAC_LSB_HexConverter
        Inherits MAC_HexConverter

        Protected Overrides ReadOnly Property ByteCount() As Integer
            Get
                Return 4
            End Get
        End Property
    End Class

End Namespace
