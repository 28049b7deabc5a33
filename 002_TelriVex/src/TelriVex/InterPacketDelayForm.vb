Namespace TelriVex
''' <summary>
''' Asks for the inter-packet delay of the camera's stream channel. The entry starts at the value of
''' the camera's GevSCPD node (or PacketDelay where there is no GevSCPD) and is held within that
''' node's Min, Max and Inc.
''' </summary>
Public Partial Class InterPacketDelayForm
    Inherits Form

    Public Sub New(ByVal camera As Elvimex_FactoryDotNET.CCamera)
        InitializeComponent()

        Dim node As Elvimex_FactoryDotNET.CNode = camera.GetNode("GevSCPD")
        If node Is Nothing Then
            node = camera.GetNode("PacketDelay")
        End If
        If node IsNot Nothing Then
            delayNumericUpDown.Minimum = Convert.ToDecimal(node.Min)
            delayNumericUpDown.Maximum = Convert.ToDecimal(node.Max)
            delayNumericUpDown.Increment = Convert.ToDecimal(node.Inc)
            delayNumericUpDown.Value = Convert.ToDecimal(node.Value)
            delayLabel.Text = node.Name & ":"
        End If
    End Sub

    ''' <summary>The delay entered, in the node's own unit (ticks).</summary>
    Public ReadOnly Property InterPacketDelay() As Int64
        Get
            Return CLng(delayNumericUpDown.Value)
        End Get
    End Property
End Class
End Namespace
