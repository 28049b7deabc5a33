Namespace TelriVex
''' <summary>
''' Asks for the length of a delay to insert into the script being recorded.
''' </summary>
Public Partial Class AddDelayForm
    Inherits Form

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>The delay entered, in milliseconds.</summary>
    Public ReadOnly Property DelayMs() As Integer
        Get
            Return CInt(delayNumericUpDown.Value)
        End Get
    End Property
End Class
End Namespace
