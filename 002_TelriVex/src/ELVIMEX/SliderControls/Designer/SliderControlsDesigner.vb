Namespace ELVIMEX.SliderControls.Designer

    ''' <summary>
    ''' Design-time support for the slider controls.
    ''' </summary>
    Public Class SliderControlsDesigner
        Inherits System.Windows.Forms.Design.ControlDesigner
    End Class

End Namespace
