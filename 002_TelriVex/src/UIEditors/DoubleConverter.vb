Namespace UIEditors

    ''' <summary>
    ''' Shows a float node's value in the node's display notation and precision, which the main
    ''' form fills from the settings when the node defines none: Fixed and Scientific show exactly
    ''' that many decimals, Automatic at most that many significant digits. Typed text is parsed as
    ''' a plain Double.
    ''' </summary>
    Public Class DoubleConverter
        Inherits System.ComponentModel.DoubleConverter

        Public Overrides Function ConvertTo(ByVal context As ITypeDescriptorContext, ByVal culture As CultureInfo, ByVal value As Object, ByVal destinationType As Type) As Object
            Dim node As CNode = NodeOf(context)
            If destinationType Is GetType(String) AndAlso node IsNot Nothing AndAlso value IsNot Nothing AndAlso Not TypeOf value Is String Then
                Dim number As Double = Convert.ToDouble(value)
                Dim precision As String = node.DisplayPrecision.ToString()
                If node.DisplayNotation = Elvimex_FactoryWrapper.EDisplayNotation.Fixed Then
                    Return number.ToString("F" & precision, culture)
                ElseIf node.DisplayNotation = Elvimex_FactoryWrapper.EDisplayNotation.Scientific Then
                    Return number.ToString("E" & precision, culture)
                Else
                    Return number.ToString("G" & precision, culture)
                End If
            End If
            Return MyBase.ConvertTo(context, culture, value, destinationType)
        End Function
    End Class

End Namespace
