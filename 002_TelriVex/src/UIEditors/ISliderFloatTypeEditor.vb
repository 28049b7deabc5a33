Namespace UIEditors

    ''' <summary>
    ''' Drop-down Int64Slider for a float node: Min..Max are scaled by 10^precision so the slider
    ''' moves in steps of the last shown digit. The precision is the node's display precision, or
    ''' the one in the settings when they override it for track bars.
    ''' </summary>
    Public Class ISliderFloatTypeEditor
        Inherits UITypeEditor

        Public Overrides Function GetEditStyle(ByVal context As ITypeDescriptorContext) As UITypeEditorEditStyle
            If NodeOf(context) Is Nothing OrElse context.PropertyDescriptor.IsReadOnly Then Return UITypeEditorEditStyle.None
            Return UITypeEditorEditStyle.DropDown
        End Function

        Public Overrides Function EditValue(ByVal context As ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object
            Dim node As CNode = NodeOf(context)
            If node Is Nothing OrElse provider Is Nothing Then Return value
            Dim edSvc As IWindowsFormsEditorService = TryCast(provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)
            If edSvc Is Nothing Then Return value

            Dim min As Double = Convert.ToDouble(node.Min)
            Dim max As Double = Convert.ToDouble(node.Max)
            Dim precision As Long = node.DisplayPrecision
            If TelriVex.Settings.gOverrideDisplayPrecision Then precision = TelriVex.Settings.myDisplayPrecision
            ' The scaled range must stay within Int64: fewer digits for very wide ranges.
            Do While precision > 0 AndAlso Math.Max(Math.Abs(min), Math.Abs(max)) * Math.Pow(10, precision) > 1.0E+15
                precision -= 1
            Loop
            Dim scale As Double = Math.Pow(10, precision)
            Dim limit As Double = 1.0E+15
            Dim slider As Int64Slider = ISliderIntTypeEditor.NewSlider(CLng(Math.Max(min * scale, -limit)), CLng(Math.Min(max * scale, limit)), _
                                                                        CLng(Convert.ToDouble(node.Inc) * scale), CLng(Convert.ToDouble(node.Value) * scale))
            Dim start As Long = slider.Value
            edSvc.DropDownControl(slider)
            If slider.Value <> start Then value = slider.Value / scale
            slider.Dispose()
            Return value
        End Function
    End Class

End Namespace
