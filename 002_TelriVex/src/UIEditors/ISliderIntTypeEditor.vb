Namespace UIEditors

    ''' <summary>
    ''' Drop-down Int64Slider over an integer node's Min..Max, stepping by its Inc. The value the
    ''' slider is left at goes back to the row, whose SetValue handler checks and writes it.
    ''' </summary>
    Public Class ISliderIntTypeEditor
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

            Dim slider As Int64Slider = NewSlider(Convert.ToInt64(node.Min), Convert.ToInt64(node.Max), Convert.ToInt64(node.Inc), Convert.ToInt64(node.Value))
            Dim start As Long = slider.Value
            edSvc.DropDownControl(slider)
            If slider.Value <> start Then value = slider.Value
            slider.Dispose()
            Return value
        End Function

        ''' <summary>
        ''' A slider over min..max at value, moving by inc (and by ten steps with Page keys), with
        ''' a tick and label at every quarter. The range is cut to +-1E15 so the slider's
        ''' arithmetic stays within Int64.
        ''' </summary>
        Friend Shared Function NewSlider(ByVal min As Long, ByVal max As Long, ByVal inc As Long, ByVal value As Long) As Int64Slider
            Dim slider As New Int64Slider()
            slider.Width = 250
            min = Math.Max(min, -1000000000000000L)
            max = Math.Min(max, 1000000000000000L)
            ' Set before the range: a repaint with one label per unit would take forever.
            slider.TickFrequency = Math.Max(1L, (max - min) \ 4)
            slider.SetRange(min, max)
            slider.Value = value
            If inc < 1 Then inc = 1
            slider.SmallChange = inc
            slider.LargeChange = inc * 10
            Return slider
        End Function
    End Class

End Namespace
