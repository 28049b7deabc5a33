Namespace ELVIMEX.SliderControls

    ''' <summary>
    ''' Raised by Int64Slider with the new value.
    ''' </summary>
    Public Delegate Sub ValueChangedHandler(ByVal sender As Object, ByVal value As Decimal)

    ''' <summary>
    ''' How the slider labels its values: HexNumber draws hex labels, anything else decimal ones.
    ''' </summary>
    Public Enum SliderRepresentation
        _UndefinedRepresentation
        PureNumber
        HexNumber
    End Enum

    ''' <summary>
    ''' The border drawn around the slider: the first five are plain lines in the border color,
    ''' the others 3D borders.
    ''' </summary>
    Public Enum SliderBorderStyle
        None
        Dashed
        Dotted
        Inset
        Outset
        Solid
        Adjust
        Bump
        Etched
        Flat
        Raised
        RaisedInner
        RaisedOuter
        Sunken
        SunkenInner
        SunkenOuter
    End Enum

End Namespace
