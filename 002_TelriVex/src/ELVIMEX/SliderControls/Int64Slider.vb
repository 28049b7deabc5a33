' Implements a Windows Forms slider control over a 64-bit integer range: it draws a track line, a
' round tracker, optional tick rows and label rows, and a border, and it changes its value from
' the keyboard or mouse. Property setters store settings in private fields. Setters that affect
' layout refit the control through FitSize when auto-size is on, and then call Refresh, which
' leads to OnPaint. OnPaint stacks the rows across the slider axis and stores the tracker's bounds
' in _trackerRect. The mouse handlers hit-test against _trackerRect, so dragging needs at least
' one earlier paint. Value changes pass through the Value setter, Increment, Decrement or the
' mouse handlers, and each of these raises ValueChanged through OnValueChanged.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Security.Permissions
Imports System.Text
Imports System.Windows.Forms.Design
Imports System.Runtime.InteropServices

Namespace ELVIMEX.SliderControls

''' <summary>
''' Int64Slider is an advanced Slider Control that can replace the standard .NET TrackBar. 
''' </summary>
<System.ComponentModel.Designer(GetType(ELVIMEX.SliderControls.Designer.SliderControlsDesigner)), DefaultProperty("Maximum"), _
DefaultEvent("ValueChanged"), _
Description("Int64Slider is an advanced Slider Control that can replace the standard .NET TrackBar.")> _
Public Class Int64Slider
    Inherits System.Windows.Forms.Control

    '*------------------------------------------------*\
    ' Events
    '*------------------------------------------------*/

    ''' <summary>
    ''' Occurs when the Value property has changed
    ''' </summary>
    Public Event ValueChanged As ValueChangedHandler

    ''' <summary>
    ''' Raised when the control is scrolled, either by clicking in or dragging the control
    ''' </summary>
    Public Event Scroll As EventHandler

    '*------------------------------------------------*\
    ' Properties
    '*------------------------------------------------*/

    Private _value As Int64
    ''' <summary>
    ''' The Minimum, Maximum and Value setters and SetRange each clamp so that minimum &lt;= value
    ''' &lt;= maximum after they run. These initial values give a range of 0 to 10.
    ''' </summary>
    Private _minimum As Int64
    Private _maximum As Int64 = 10L
    ''' <summary>
    ''' LargeChange and SmallChange are the steps that ProcessCmdKey passes to Increment and
    ''' Decrement. Their setters keep both at 1 or more.
    ''' </summary>
    Private _largeChange As Int64 = 2L
    Private _smallChange As Int64 = 1L
    ''' <summary>
    ''' Label drawing only checks for HexNumber. Any other representation, this initial one
    ''' included, produces decimal labels.
    ''' </summary>
    Private _representation As SliderRepresentation = SliderRepresentation._UndefinedRepresentation
    ''' <summary>
    ''' Orientation.Horizontal is the enum's zero value, so a new control lays out horizontally
    ''' until this is changed.
    ''' </summary>
    Private _orientation As Orientation
    Private _borderStyle As SliderBorderStyle


    ''' <summary>
    ''' Gets or sets a value indicating the Border Color of the control. 
    ''' </summary>
    <Description("Gets or sets the border color of the control."), Category("Appearance")> _
    Public Property BorderColor() As Color
        Get
            Return Me._borderColor
        End Get
        Set(ByVal value As Color)
            ' The control repaints only when the colour actually changes.
            If value <> Me._borderColor Then
                Me._borderColor = value
                Me.Refresh()
            End If
        End Set
    End Property
    Private _borderColor As Color = SystemColors.ActiveBorder


    ''' <summary>
    ''' Gets or sets whether the control sizes itself to fit its content
    ''' </summary>
    <DefaultValue(True), Category("Behavior"), Description("Gets or sets the height of track line.")> _
    Public Overloads Overrides Property AutoSize() As Boolean
        Get
            Return _autoSize
        End Get
        Set(ByVal value As Boolean)
            ' Only turning auto-size on resizes the control; turning it off keeps the current
            ' size. While it is on, OnSizeChanged keeps forcing the cross-axis dimension back to
            ' FitSize.
            If _autoSize <> value Then
                _autoSize = value
                If _autoSize Then
                    Me.Size = Me.FitSize
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Several setters, OnSizeChanged and ResetAppearance refit the control only while this flag is
    ''' true.
    ''' </summary>
    Private _autoSize As Boolean = True


    ''' <summary>
    ''' Gets or sets a value to be added to or subtracted from the Value property when the slider is moved a large distance.
    ''' Must be >= 1.
    ''' </summary>
    <DefaultValue(2), Description("Gets or sets a value to be added to or subtracted from the Value property when the slider is moved a large distance."), Category("Behavior")> _
    Public Property LargeChange() As Int64
        Get
            Return _largeChange
        End Get
        Set(ByVal Value As Int64)
            ' Zero or negative input is stored as 1, so a key press always moves the value. No
            ' repaint is needed because the step does not affect drawing.
            _largeChange = Value
            If _largeChange < 1 Then
                _largeChange = 1
            End If
        End Set
    End Property


    ''' <summary>
    ''' Gets or sets a value to be added to or subtracted from the Value property when the slider is moved a small distance.
    ''' Must be >= 1.
    ''' </summary>
    <Description("Gets or sets a value to be added to or subtracted from the Value property when the slider is moved a small distance."), Category("Behavior"), DefaultValue(1)> _
    Public Property SmallChange() As Int64
        Get
            Return _smallChange
        End Get
        Set(ByVal Value As Int64)
            ' Zero or negative input becomes 1, for the same reason as LargeChange.
            _smallChange = Value
            If _smallChange < 1 Then
                _smallChange = 1
            End If
        End Set
    End Property


    ''' <summary>
    ''' Gets or sets the height of track line. Must be > 0.
    ''' </summary>
    <Description("Gets or sets the height of track line."), DefaultValue(4), Category("Appearance")> _
    Public Property TrackLineHeight() As Integer
        Get
            Return _trackLineHeight
        End Get
        Set(ByVal Value As Integer)
            ' The result is clamped to the range 1 to the tracker's height. For example, with a
            ' 16-pixel tracker, a request of 40 is stored as 16, so the track line is never
            ' thicker than the tracker.
            If _trackLineHeight <> Value Then
                _trackLineHeight = Value
                If _trackLineHeight < 1 Then
                    _trackLineHeight = 1
                End If
                If _trackLineHeight > _trackerSize.Height Then
                    _trackLineHeight = _trackerSize.Height
                End If
                Me.Refresh()
            End If
        End Set
    End Property
    Private _trackLineHeight As Integer = 3


    ''' <summary>
    ''' Gets or sets the tick's color the control.
    ''' </summary>
    <Description("Gets or sets the tick's color of the control."), Category("Appearance")> _
    Public Property TickColor() As Color
        Get
            Return _tickColor
        End Get
        Set(ByVal value As Color)
            If _tickColor <> value Then
                _tickColor = value
                Me.Refresh()
            End If
        End Set
    End Property
    Private _tickColor As Color = Color.Black

    ''' <summary>
    ''' Gets or sets a value that specifies the delta between ticks drawn on the control.
    ''' </summary>
    <Description("Gets or sets a value that specifies the delta between ticks drawn on the control."), Category("Appearance"), DefaultValue(1)> _
     Public Property TickFrequency() As Int64
        Get
            Return _tickFrequency
        End Get
        Set(ByVal value As Int64)
            ' Values below 1 are stored as 1. This matters because DrawTickTextLine and
            ' DrawTickLine take the range Mod this value, and RoundOf divides by it.
            If _tickFrequency <> value Then
                _tickFrequency = value
                If _tickFrequency < 1 Then
                    _tickFrequency = 1
                End If
                Me.Refresh()
            End If
        End Set
    End Property
    Private _tickFrequency As Int64 = 1L

    ''' <summary>
    ''' Gets or sets the height of tick.
    ''' </summary>
    <Description("Gets or sets the height of tick."), Category("Appearance"), DefaultValue(6)> _
    Public Property TickHeight() As Integer
        Get
            Return _tickHeight
        End Get
        Set(ByVal value As Integer)
            ' A tick row adds this height plus a 1-pixel gap to FitSize, so the control refits
            ' before it repaints.
            If _tickHeight <> value Then
                _tickHeight = value
                If _tickHeight < 1 Then
                    _tickHeight = 1
                End If
                If _autoSize Then
                    Me.Size = Me.FitSize
                End If
                Me.Refresh()
            End If
        End Set
    End Property
    Private _tickHeight As Integer = 2

    ''' <summary>
    ''' Gets or sets the indent height of the tracker control
    ''' </summary>
    <Description("Gets or sets the height of indent."), DefaultValue(2), Category("Appearance")> _
    Public Property IndentHeight() As Integer
        Get
            Return _indentHeight
        End Get
        Set(ByVal value As Integer)
            If _indentHeight <> value Then
                _indentHeight = value
                ' Indents are margins around the drawing area, applied with Rectangle.Inflate in
                ' OnPaint, so a negative indent is stored as 0.
                If _indentHeight < 0 Then
                    _indentHeight = 0
                End If
                If _autoSize Then
                    Me.Size = Me.FitSize
                End If
                Me.Refresh()
            End If
        End Set
    End Property
    Private _indentHeight As Integer = 6


    ''' <summary>
    ''' Gets or sets the indent width of the tracker control
    ''' </summary>
    <Description("Gets or sets the width of indent."), Category("Appearance"), DefaultValue(6)> _
    Public Property IndentWidth() As Integer
        Get
            Return _indentWidth
        End Get
        Set(ByVal value As Integer)
            If _indentWidth <> value Then
                _indentWidth = value
                If _indentWidth < 0 Then
                    _indentWidth = 0
                End If
                If _autoSize Then
                    Me.Size = Me.FitSize
                End If
                Me.Refresh()
            End If
        End Set
    End Property
    Private _indentWidth As Integer = 6


    ''' <summary>
    ''' Gets or sets the tracker's size
    ''' </summary>
    <Description("Gets or sets the tracker's size."), Category("Appearance")> _
    Public Property TrackerSize() As Size
        Get
            Return _trackerSize
        End Get
        Set(ByVal value As Size)
            If _trackerSize <> value Then
                _trackerSize = value
                ' The height is raised to at least the width. For example, a request of (20, 10)
                ' is stored as (20, 20).
                If _trackerSize.Width > _trackerSize.Height Then
                    _trackerSize.Height = _trackerSize.Width
                End If

                If Me._autoSize Then
                    Me.Size = Me.FitSize
                End If
                Me.Refresh()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Width is the tracker's extent along the slider axis and Height its extent across it, in both
    ''' orientations. OnPaint swaps them when it builds the vertical tracker. The constructor
    ''' replaces this initial value.
    ''' </summary>
    Private _trackerSize As New Size(10, 20)


    ''' <summary>
    ''' Gets or sets the text tick style of the slider controls.
    ''' </summary>
    <Description("Gets or sets the text tick style."), DefaultValue(TickStyle.BottomRight), Category("Appearance")> _
    Public Property TextTickStyle() As TickStyle
        Get
            Return Me._textTickStyle
        End Get
        Set(ByVal value As TickStyle)
            'setting the property value to an existing value is benign, but may have an implication for code around it
            If Me._textTickStyle <> value Then
                ' Label rows add the measured text height (or width, when vertical) to FitSize, so
                ' the control is refitted.
                Me._textTickStyle = value
                If Me._autoSize Then
                    Me.Size = Me.FitSize
                End If
                Me.Refresh()
            End If
        End Set
    End Property
    Private _textTickStyle As TickStyle = TickStyle.BottomRight

    ''' <summary>
    ''' Gets or sets the tick style of the slider controls
    ''' </summary>
    <Description("Gets or sets the tick style."), DefaultValue(TickStyle.BottomRight), Category("Appearance")> _
    Public Property TickStyle() As TickStyle
        Get
            Return _tickStyle
        End Get
        Set(ByVal value As TickStyle)
            'setting the property value to an existing value is benign, but may have an implication for code around it
            If _tickStyle <> value Then
                ' Tick rows change the cross-axis size, so auto-size refits the control before it
                ' repaints.
                _tickStyle = value
                If _autoSize Then
                    Me.Size = Me.FitSize
                End If
                Me.Refresh()
            End If
        End Set
    End Property
    Private _tickStyle As TickStyle = TickStyle.BottomRight


    ''' <summary>
    ''' Gets or sets the tracker's color
    ''' </summary>
    <Description("Gets or set tracker's color."), Category("Appearance")> _
    Public Property TrackerColor() As Color
        Get
            Return _trackerColor
        End Get
        Set(ByVal value As Color)

            If _trackerColor <> value Then
                _trackerColor = value
                Me.Refresh()
            End If
        End Set
    End Property
    Private _trackerColor As Color = SystemColors.Control


    ''' <summary>
    ''' The value associated with this Int64Slider
    ''' Must be within the range [minValue, maxValue], setting this
    ''' outside this range will result in value being set to maxValue
    ''' or minValue as applicable, setting the same value that already
    ''' exists is benign and will not have any side-effects
    ''' </summary>
    <Description("The current value for the Int64Slider, in the range specified by the Minimum and Maximum properties."), Category("Behavior")> _
    Public Property Value() As Int64
        Get
            Return _value
        End Get
        Set(ByVal Value As Int64)
            ' The comparison uses the raw input. A request outside the range therefore still goes
            ' through clamping and raises ValueChanged, even when the clamped result equals the
            ' current value.
            If (Not _value = Value) Then

                ' Example: with Minimum 0 and Maximum 10, setting 15 stores 10, and setting -3
                ' stores 0.
                If (Value < Me.Minimum) Then
                    _value = Me.Minimum
                ElseIf (Value > Me.Maximum) Then
                    _value = Me.Maximum
                Else
                    _value = Value
                End If

                ' The event is raised before the repaint, and handlers receive the clamped value.
                Me.OnValueChanged(Me.Value)

                Me.Refresh()

            End If
        End Set
    End Property

    ''' <summary>
    ''' The smaller of the two numbers defining the valid range of this Int64Slider
    ''' </summary>
    <Description("The lower bound of the range this Int64Slider is working with."), Category("Behavior")> _
    Public Property Minimum() As Int64
        Get
            Return _minimum
        End Get
        Set(ByVal Value As Int64)
            ' The range is widened rather than rejected. If the new minimum is above the maximum,
            ' the maximum follows it, and a value below the new minimum is raised to it. No
            ' ValueChanged is raised for that raise.
            _minimum = Value

            If (Me._minimum > Me._maximum) Then
                Me._maximum = Me._minimum
            End If

            If (Me._minimum > Me._value) Then
                Me._value = Me._minimum
            End If
            ' FitSize measures the maximum's text, which this setter may have changed, so the
            ' control refits.
            If Me._autoSize Then Me.Size = Me.FitSize
            Me.Refresh()
        End Set
    End Property

    ''' <summary>
    ''' The larger of the two numbers defining the valid range of this Int64Slider
    ''' </summary>
    <Description("The uppper bound of the range this Int64Slider is working with."), Category("Behavior")> _
    Public Property Maximum() As Int64
        Get
            Return _maximum
        End Get
        Set(ByVal Value As Int64)
            ' The value is pulled down and the minimum follows the maximum when it drops below
            ' them. As with Minimum, a value changed here raises no ValueChanged.
            _maximum = Value

            If (_maximum < _value) Then
                _value = _maximum
            End If

            If (_maximum < _minimum) Then
                _minimum = _maximum
            End If
            ' The maximum's text width sets the label column width in vertical layout, so the size
            ' is refitted.
            If Me._autoSize Then Me.Size = Me.FitSize
            Me.Refresh()
        End Set
    End Property


    ''' <summary>
    ''' Gets or sets a value indicating the horizontal or vertical orientation of the slider control
    ''' </summary>
    <DefaultValue(Orientation.Horizontal), Category("Behavior"), Description("Gets or sets a value indicating the horizontal or vertical orientation of the track bar.")> _
    Public Property Orientation() As Orientation
        Get
            Return _orientation
        End Get
        Set(ByVal value As Orientation)
            'setting the property value to an existing value is benign, but may have an implication for code around it
            If value <> _orientation Then
                ' Width and height are swapped so that the long side follows the new orientation.
                ' For example, a 200x45 control switched to Vertical becomes 45 wide and 200 tall.
                ' With auto-size on, each assignment raises OnSizeChanged, which resets the
                ' cross-axis dimension from FitSize using the new orientation.
                _orientation = value
                If _orientation = Orientation.Horizontal Then
                    If Me.Width < Me.Height Then
                        Dim temp As Integer = Me.Width
                        Me.Width = Me.Height
                        Me.Height = temp
                    End If
                Else
                    If Me.Width > Me.Height Then
                        Dim temp As Integer = Me.Width
                        Me.Width = Me.Height
                        Me.Height = temp
                    End If
                End If
                Me.Refresh()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Border type of the trackbar control.
    ''' </summary>
    <DefaultValue(GetType(SliderBorderStyle), "None"), _
    DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Visible), _
    Description("Gets or sets the border type of the trackbar control."), _
    Category("Appearance")> _
    Public Property BorderStyle() As SliderBorderStyle
        Get
            Return _borderStyle
        End Get
        Set(ByVal value As SliderBorderStyle)
            ' DrawBorder reads this style on every paint, so a refresh is enough to apply it.
            If _borderStyle <> value Then
                _borderStyle = value
                Me.Refresh()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the representation of slider controls
    ''' </summary>
    <DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden), _
    Description("Gets or sets the representation of the trackbar control."), _
    Category("Appearance"), _
    DefaultValue(GetType(ELVIMEX.SliderControls.SliderRepresentation), "PureNumber")> _
    Public Property Representation() As SliderRepresentation
        Get
            Return _representation
        End Get
        Set(ByVal value As SliderRepresentation)
            'setting the property value to an existing value is benign, but may have an implication for code around it
            If _representation <> value Then
                ' A change here only affects label text, so no refit is done, only a repaint.
                _representation = value
                Me.Refresh()
            End If
        End Set
    End Property

    Private _trackLineColor As Color = SystemColors.Control
    <Category("Appearance"), Description("Gets or sets the color of the track line.")> _
    Public Property TrackLineColor() As Color
        Get
            Return _trackLineColor
        End Get
        Set(ByVal value As Color)
            If (value <> Me._trackLineColor) Then
                Me._trackLineColor = value
                Me.Refresh()
            End If
        End Set
    End Property

    '*------------------------------------------------*\
    ' Custom properties
    '*------------------------------------------------*/
    <Browsable(False), Description("Gets the Size of area need for drawing.")> _
    Private ReadOnly Property FitSize() As Size
        Get
            ' FitSize sums the cross-axis extents that OnPaint lays out: indent, top labels, top
            ' ticks plus a 1-pixel gap, the tracker, bottom ticks plus a 1-pixel gap, bottom
            ' labels, and indent. The along-axis size is kept from ClientRectangle. The Graphics
            ' object is created only to measure text and is disposed before returning.
            Dim rObjGraphics As Graphics = Me.CreateGraphics()
            Dim rBoundedRectangle As Rectangle = Rectangle.Inflate(ClientRectangle, -_indentWidth, -_indentHeight)
            Dim result As New Size()
            Dim trackerTextHeight As Single
            Dim heightSum As Single = 0
            If _orientation = Orientation.Horizontal Then
                heightSum = _indentHeight
                ' The maximum's text is the reference label size. Its height sets the label row
                ' height here, and in vertical layout its width sets the label column width.
                Dim sizeText As SizeF = rObjGraphics.MeasureString(_maximum.ToString(), Font)
                trackerTextHeight = sizeText.Height
                If _textTickStyle = TickStyle.TopLeft OrElse _textTickStyle = TickStyle.Both Then heightSum += trackerTextHeight
                If _tickStyle = TickStyle.TopLeft OrElse _tickStyle = TickStyle.Both Then heightSum += _tickHeight + 1
                heightSum += _trackerSize.Height
                If _tickStyle = TickStyle.BottomRight OrElse _tickStyle = TickStyle.Both Then
                    heightSum += 1
                    heightSum += _tickHeight
                End If
                If _textTickStyle = TickStyle.BottomRight OrElse _textTickStyle = TickStyle.Both Then heightSum += trackerTextHeight
                heightSum += _indentHeight
                ' Example with the constructor's defaults (indent 6, tracker 16, tick height 4,
                ' both styles BottomRight) and a font measuring 13 pixels: 6 + 16 + 1 + 4 + 13 + 6
                ' = 46. Fix drops any fraction.
                result = New Size(ClientRectangle.Width, CInt(Fix(heightSum)))
            Else
                heightSum = _indentWidth
                trackerTextHeight = rObjGraphics.MeasureString(_maximum.ToString(), Font).Width
                If _textTickStyle = TickStyle.TopLeft OrElse _textTickStyle = TickStyle.Both Then heightSum += trackerTextHeight
                If _tickStyle = TickStyle.TopLeft OrElse _tickStyle = TickStyle.Both Then heightSum += _tickHeight + 1
                heightSum += _trackerSize.Height
                If _tickStyle = TickStyle.BottomRight OrElse _tickStyle = TickStyle.Both Then
                    heightSum += 1
                    heightSum += _tickHeight
                End If
                If _textTickStyle = TickStyle.BottomRight OrElse _textTickStyle = TickStyle.Both Then heightSum += trackerTextHeight
                heightSum += _indentWidth
                result = New Size(CInt(Fix(heightSum)), ClientRectangle.Height)
            End If
            rObjGraphics.Dispose()
            Return result
        End Get
    End Property

    <Description("Gets the rectangle containing the tracker.")> _
    Private ReadOnly Property TrackerRect() As RectangleF
        Get
            ' TrackerRect repeats OnPaint's tracker placement and also shrinks the rectangle by 1
            ' pixel across the axis.
            Dim rObjGraphics As Graphics = Me.CreateGraphics()
            Dim rBoundedRectangle As Rectangle = Rectangle.Inflate(ClientRectangle, -_indentWidth, -_indentHeight)

            Dim rect As New RectangleF()
            Dim trackerTextHeight As Single
            Dim heightSum As Single = 0
            Dim deltaY As Single
            Dim deltaX As Single
            If _orientation = Orientation.Horizontal Then
                heightSum = _indentHeight
                Dim sizeText As SizeF = rObjGraphics.MeasureString(_maximum.ToString(), Font)
                trackerTextHeight = sizeText.Height
                If _textTickStyle = TickStyle.TopLeft OrElse _textTickStyle = TickStyle.Both Then heightSum += trackerTextHeight
                If _tickStyle = TickStyle.TopLeft OrElse _tickStyle = TickStyle.Both Then heightSum += _tickHeight + 1
                If _maximum = _minimum Then
                    deltaX = rBoundedRectangle.Left
                Else
                    ' The multiplication is done before the integer division, so only the final
                    ' remainder is lost. Example: a 188-pixel bounded width, a 16-pixel tracker,
                    ' range 0 to 10 and value 5 give 172 * 5 \ 10 = 86, plus a left edge of 6,
                    ' which is 92.
                    deltaX = (rBoundedRectangle.Width - _trackerSize.Width) * (_value - _minimum) \ (_maximum - _minimum) + rBoundedRectangle.Left
                End If
                rect = New RectangleF(deltaX, heightSum, _trackerSize.Width, _trackerSize.Height)
                rect.Inflate(0, -1)
            Else
                heightSum = _indentWidth
                trackerTextHeight = rObjGraphics.MeasureString(_maximum.ToString(), Font).Width
                If _textTickStyle = TickStyle.TopLeft OrElse _textTickStyle = TickStyle.Both Then heightSum += trackerTextHeight
                If _tickStyle = TickStyle.TopLeft OrElse _tickStyle = TickStyle.Both Then heightSum += _tickHeight + 1
                If _maximum = _minimum Then
                    deltaY = rBoundedRectangle.Top
                Else
                    ' The offset is measured upward from the bottom, so Maximum sits at the top.
                    ' With a 188-pixel bounded height and value 5 of 10, deltaY is 86, and the
                    ' tracker's top is 194 - 86 - 16 = 92.
                    deltaY = (rBoundedRectangle.Height - _trackerSize.Width) * (_value - Me._minimum) \ (Me._maximum - _minimum)
                End If
                rect = New RectangleF(heightSum, rBoundedRectangle.Bottom - deltaY - _trackerSize.Width, _trackerSize.Height, _trackerSize.Width)
                rect.Inflate(-1, 0)
            End If
            rObjGraphics.Dispose()
            Return rect
        End Get
    End Property

    ''' <summary>
    ''' The value is converted with CDec before ValueChanged is raised. A derived class that
    ''' overrides this method must call the base method to keep the event.
    ''' </summary>
    Public Overridable Sub OnValueChanged(ByVal value As Int64)
        RaiseEvent ValueChanged(Me, CDec(value))
    End Sub
    ''' <summary>
    ''' OnScroll is called only from the mouse handlers. Any exception thrown by a Scroll handler or
    ''' by the repaint is caught and shown in a message box, so it does not propagate into mouse
    ''' event handling.
    ''' </summary>
    Public Overridable Sub OnScroll()
        Try
            RaiseEvent Scroll(Me, New EventArgs())
            Me.Refresh()
        Catch ex As Exception
            MessageBox.Show("OnScroll Exception: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The step is added, and the result is capped at Maximum. For example, value 9 with Maximum 10
    ''' and step 2 becomes 11 and then 10. ValueChanged is raised even when the value was already at
    ''' Maximum.
    ''' </summary>
    Public Sub Increment(ByVal value As Int64)
        If _value < _maximum Then
            _value += value
            If _value > _maximum Then _value = _maximum
        Else
            _value = _maximum
        End If
        Me.OnValueChanged(Me.Value)
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Decrement mirrors Increment: it subtracts the step and floors the result at Minimum.
    ''' ValueChanged is raised unconditionally.
    ''' </summary>
    Public Sub Decrement(ByVal value As Int64)
        If _value > _minimum Then
            _value -= value
            If _value < _minimum Then _value = _minimum
        Else
            _value = _minimum
        End If
        Me.OnValueChanged(Me.Value)
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Sets the minimum and maximum values
    ''' </summary>
    ''' <param name="minValue">The minimum value</param>
    ''' <param name="maxValue">The maximum value</param>
    Public Sub SetRange(ByVal minValue As Int64, ByVal maxValue As Int64)
        ' The order matters when the new range is inverted. Example: SetRange(5, 3) with value 0
        ' sets the minimum to 5, raises the value to 5, sets the maximum to 3, lowers the value to
        ' 3 and then lowers the minimum to 3, leaving the range 3 to 3. Unlike the Minimum and
        ' Maximum setters, this method neither refits the size nor raises ValueChanged.
        _minimum = minValue

        If _minimum > _value Then
            _value = _minimum
        End If

        _maximum = maxValue

        If _maximum < _value Then _value = _maximum
        If _maximum < _minimum Then _minimum = _maximum

        Me.Refresh()
    End Sub

    Public Sub ResetAppearance()
        ' ResetAppearance restores the same appearance as the constructor. It writes the fields
        ' directly, which bypasses each setter's clamping and separate repaint, and then refits
        ' and repaints once.
        Me.Font = New Font("Verdana", CSng(8.25), FontStyle.Bold, GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = Color.FromArgb(CType(123, Byte), CType(125, Byte), CType(123, Byte))
        Me.BackColor = Color.Transparent
        Me._tickColor = Color.FromArgb(CType(148, Byte), CType(146, Byte), CType(148, Byte))
        Me._tickHeight = 4
        Me._trackerColor = Color.FromArgb(CType(24, Byte), CType(130, Byte), CType(198, Byte))
        Me._trackerSize = New Size(16, 16)
        Me._indentWidth = 6
        Me._indentHeight = 6
        Me._trackLineColor = Color.FromArgb(CType(90, Byte), CType(93, Byte), CType(90, Byte))
        Me._trackLineHeight = 3
        Me._borderStyle = SliderBorderStyle.None
        Me._borderColor = SystemColors.ActiveBorder
        If Me._autoSize Then
            Me.Size = Me.FitSize
        End If
        Me.Refresh()
    End Sub

    '*------------------------------------------------*\
    ' Overrides
    '*------------------------------------------------*/

    Protected Overrides Sub OnSizeChanged(ByVal e As EventArgs)
        ' Only the cross-axis dimension is forced. Assigning it raises this method again, but the
        ' second pass assigns the same value, so the recursion stops.
        MyBase.OnSizeChanged(e)

        If _autoSize Then
            If _orientation = Orientation.Horizontal Then
                Me.Height = Me.FitSize.Height
            Else
                Me.Width = Me.FitSize.Width
            End If
        End If
    End Sub

    Protected Overrides Sub OnCreateControl()
    End Sub

    Protected Overrides Sub OnLostFocus(ByVal e As EventArgs)
        ' OnPaint draws the focus rectangle only while the control is focused, so a focus change
        ' needs a repaint.
        Me.Refresh()
        MyBase.OnLostFocus(e)
    End Sub

    Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)
        ' Repainting here makes the focus rectangle appear as soon as focus arrives.
        Me.Refresh()
        MyBase.OnGotFocus(e)
    End Sub

    Protected Overrides Sub OnClick(ByVal e As EventArgs)
        ' Taking focus on a click lets ProcessCmdKey receive the arrow and paging keys afterwards.
        Me.Focus()
        Me.Refresh()
        MyBase.OnClick(e)
    End Sub

    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, _
        ByVal keyData As System.Windows.Forms.Keys) As Boolean

        ' Returning True marks the key as handled, so handled keys are not passed to the base
        ' method. For example, an arrow key then moves the slider instead of moving focus.
        Dim retVal As Boolean = True

        ' 256 = WM_KEYDOWN, 260 = WM_SYSKEYDOWN
        If msg.Msg = 256 OrElse msg.Msg = 260 Then

            ' keyData includes modifier keys, so a combination such as Shift+Left matches no case
            ' and goes to the base method.
            Select Case keyData

                ' Left and Down both lower the value, and Up and Right raise it. Because vertical
                ' layout puts Maximum at the top, Up moves the tracker upward.
                Case Keys.Left, Keys.Down
                    Me.Decrement(Me._smallChange)

                Case Keys.Up, Keys.Right
                    Me.Increment(Me._smallChange)

                Case Keys.PageUp
                    Me.Increment(Me._largeChange)

                Case Keys.PageDown
                    Me.Decrement(Me._largeChange)

                ' Home and End go through the Value setter, which clamps the value and raises
                ' ValueChanged only when it differs.
                Case Keys.Home
                    Me.Value = Me._maximum

                Case Keys.End
                    Me.Value = Me._minimum

                Case Else
                    retVal = MyBase.ProcessCmdKey(msg, keyData)

            End Select

        End If

        Return (retVal)

    End Function

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        ' Horizontal positions come from the client area shrunk by the indents on every side. Rows
        ' are stacked across the axis from y, starting at the indent, in the same order that
        ' FitSize adds them.
        Dim rBounded As Rectangle = Rectangle.Inflate(ClientRectangle, -_indentWidth, -_indentHeight)
        Dim y As Single = 0
        ' The whole client area is filled with BackColor first, because with UserPaint and
        ' AllPaintingInWmPaint, OnPaint is responsible for the background.
        Dim textBrush As Brush = New SolidBrush(Me.BackColor)
        Dim delta As RectangleF = ClientRectangle
        e.Graphics.FillRectangle(textBrush, delta)
        textBrush.Dispose()

        ' DrawTickTextLine records which intermediate tick indices received a label, and
        ' DrawTickLine draws only those ticks. Each label row is drawn before the tick row on its
        ' side, so the list is filled first. With no label row, the list stays empty and only the
        ' bold end ticks appear.
        Dim tickIndexList As New List(Of Integer)
        If _orientation = Orientation.Horizontal Then
            y = _indentHeight
            Dim tickTextHeight As Single = e.Graphics.MeasureString(_maximum.ToString(), Font).Height
            tickIndexList.Clear()
            If _textTickStyle = TickStyle.TopLeft OrElse _textTickStyle = TickStyle.Both Then
                delta = New RectangleF(rBounded.Left, y, rBounded.Width, tickTextHeight)
                ' Each side is inset by half the tracker width. This makes the first and last
                ' labels line up with the tracker's centre at Minimum and at Maximum, where the
                ' centre sits at Left + w/2 and Right - w/2.
                delta.Inflate(-_trackerSize.Width \ 2, 0)
                y += tickTextHeight
                Me.DrawTickTextLine(e.Graphics, delta, _tickFrequency, _minimum, _maximum, Me.ForeColor, Me.Font, _orientation, tickIndexList)
            End If

            If _tickStyle = TickStyle.TopLeft OrElse _tickStyle = TickStyle.Both Then
                delta = New RectangleF(rBounded.Left, y, rBounded.Width, _tickHeight)
                delta.Inflate(-_trackerSize.Width \ 2, 0)
                ' The extra pixel is the gap between the tick row and the tracker that FitSize
                ' also counts.
                y += _tickHeight + 1
                Me.DrawTickLine(e.Graphics, delta, _tickFrequency, _minimum, _maximum, Me._tickColor, _orientation, tickIndexList)
            End If

            Dim deltaX As Single
            If _maximum = _minimum Then
                deltaX = rBounded.Left
            Else
                deltaX = (rBounded.Width - _trackerSize.Width) * (_value - _minimum) \ (_maximum - _minimum) + rBounded.Left
            End If
            ' The stored rectangle is what OnMouseDownSlider hit-tests to decide between starting
            ' a drag and jumping to the click point.
            _trackerRect = New RectangleF(deltaX, y, _trackerSize.Width, _trackerSize.Height)

            ' The track line is centred across the tracker and spans the full bounded width. With
            ' a 16-pixel tracker and a 3-pixel line, it starts 16\2 - 3\2 = 7 pixels into the
            ' tracker row.
            delta = New RectangleF(rBounded.Left, y + _trackerSize.Height \ 2 - _trackLineHeight \ 2, rBounded.Width, _trackLineHeight)
            Me.DrawTrackLine(e.Graphics, delta)

            y += _trackerSize.Height
            If _textTickStyle = TickStyle.BottomRight OrElse _textTickStyle = TickStyle.Both Then
                ' y is advanced past the space for a bottom tick row before the labels are drawn,
                ' and then moved back by the tick height. The tick row below therefore lands at
                ' tracker bottom + 1, with the labels beneath it.
                y += 1 + _tickHeight
                delta = New RectangleF(rBounded.Left, y, rBounded.Width, tickTextHeight)
                delta.Inflate(-_trackerSize.Width \ 2, 0)
                Me.DrawTickTextLine(e.Graphics, delta, _tickFrequency, _minimum, _maximum, Me.ForeColor, Me.Font, _orientation, tickIndexList)
                y -= _tickHeight
            End If

            If _tickStyle = TickStyle.BottomRight OrElse _tickStyle = TickStyle.Both Then
                delta = New RectangleF(rBounded.Left, y, rBounded.Width, _tickHeight)
                delta.Inflate(-_trackerSize.Width \ 2, 0)
                y += _tickHeight
                Me.DrawTickLine(e.Graphics, delta, _tickFrequency, _minimum, _maximum, Me._tickColor, _orientation, tickIndexList)
            End If

        Else

            ' In vertical layout, y is an x coordinate and the rows become columns from left to
            ' right. The label column is as wide as the maximum's measured text.
            y = _indentWidth
            Dim tickTextWidth As Single = e.Graphics.MeasureString(_maximum.ToString(), Font).Width
            tickIndexList.Clear()
            If _textTickStyle = TickStyle.TopLeft OrElse _textTickStyle = TickStyle.Both Then
                delta = New RectangleF(y, rBounded.Top, tickTextWidth, rBounded.Height)
                ' The inset runs along the vertical axis by half the tracker's along-axis extent,
                ' which is its Width.
                delta.Inflate(0, -_trackerSize.Width \ 2)
                y += tickTextWidth
                Me.DrawTickTextLine(e.Graphics, delta, _tickFrequency, _minimum, _maximum, Me.ForeColor, Me.Font, _orientation, tickIndexList)
            End If
            If _tickStyle = TickStyle.TopLeft OrElse _tickStyle = TickStyle.Both Then
                delta = New RectangleF(y, rBounded.Top, _tickHeight, rBounded.Height)
                delta.Inflate(0, -_trackerSize.Width \ 2)
                y += _tickHeight + 1
                Me.DrawTickLine(e.Graphics, delta, _tickFrequency, _minimum, _maximum, Me._tickColor, _orientation, tickIndexList)
            End If

            Dim deltaY As Single
            If _maximum = _minimum Then
                deltaY = rBounded.Top
            Else
                ' Same mapping as the horizontal case, but the offset counts up from the bottom
                ' edge.
                deltaY = (rBounded.Height - _trackerSize.Width) * (_value - _minimum) \ (_maximum - _minimum)
            End If
            ' Height and Width are swapped here, so the tracker's Width stays its along-axis
            ' extent.
            _trackerRect = New RectangleF(y, rBounded.Bottom - deltaY - _trackerSize.Width, _trackerSize.Height, _trackerSize.Width)
            Dim rect As RectangleF = _trackerRect
            ' The track line is centred across the tracker column and spans the full bounded
            ' height.
            delta = New RectangleF(y + _trackerSize.Height \ 2 - _trackLineHeight \ 2, rBounded.Top, _trackLineHeight, rBounded.Height)
            Me.DrawTrackLine(e.Graphics, delta)
            y += _trackerSize.Height

            If _textTickStyle = TickStyle.BottomRight OrElse _textTickStyle = TickStyle.Both Then
                y += 1 + _tickHeight
                delta = New RectangleF(y, rBounded.Top, tickTextWidth, rBounded.Height)
                delta.Inflate(0, -_trackerSize.Width \ 2)
                Me.DrawTickTextLine(e.Graphics, delta, _tickFrequency, _minimum, _maximum, Me.ForeColor, Me.Font, _orientation, tickIndexList)
                y -= _tickHeight
            End If

            If _tickStyle = TickStyle.BottomRight OrElse _tickStyle = TickStyle.Both Then
                delta = New RectangleF(y, rBounded.Top, _tickHeight, rBounded.Height)
                delta.Inflate(0, -_trackerSize.Width \ 2)
                y += _tickHeight
                Me.DrawTickLine(e.Graphics, delta, _tickFrequency, _minimum, _maximum, Me._tickColor, _orientation, tickIndexList)
            End If

        End If

        ' With an empty range, no tracker or focus rectangle is drawn. The tick and label drawers
        ' have already returned early for the same reason.
        If _maximum = _minimum Then
            Me.DrawBorder(e.Graphics)
            Exit Sub
        End If

        ' The tracker is drawn after the track line and ticks, so it sits on top of them.
        Me.DrawTracker(e.Graphics, Me._trackerRect)

        Me.DrawBorder(e.Graphics)
        If (Me.Focused) Then
            ' The focus rectangle is inset 2 pixels, inside any border drawn just before it.
            ControlPaint.DrawFocusRectangle(e.Graphics, Rectangle.Inflate(ClientRectangle, -2, -2))
        End If
    End Sub

    '*------------------------------------------------*\
    ' Private functions
    '*------------------------------------------------*/
    Private Sub DrawTrackLine(ByVal g As Graphics, ByVal drawRect As RectangleF)
        ' The track line is drawn as an outer 45-degree gradient with a 1-pixel-inset fill over
        ' it. The inner gradient runs across the line's thickness (90 degrees when horizontal, 0
        ' when vertical), which gives a bevelled look.
        Dim brush As New LinearGradientBrush(drawRect, Color.DarkGray, Color.LightGray, 45, True)
        g.FillRectangle(brush, drawRect)
        Dim innerBrush As LinearGradientBrush
        If (_orientation = Orientation.Horizontal) Then
            innerBrush = New LinearGradientBrush(RectangleF.Inflate(drawRect, -1.0F, -1.0F), Color.LightGray, Color.DarkGray, 90, True)
        Else
            innerBrush = New LinearGradientBrush(RectangleF.Inflate(drawRect, -1.0F, -1.0F), Color.LightGray, Color.DarkGray, 0, True)
        End If
        g.FillRectangle(innerBrush, RectangleF.Inflate(drawRect, -1.0F, -1.0F))
        brush.Dispose()
        innerBrush.Dispose()
    End Sub

    Private Sub DrawTracker(ByVal g As Graphics, ByVal trackerRect As RectangleF)
        ' High-quality smoothing antialiases the ellipses. It is reset to Default afterwards, so
        ' the drawing that follows on the same Graphics (the border and focus rectangle) is not
        ' affected.
        g.SmoothingMode = SmoothingMode.HighQuality
        Dim brush As LinearGradientBrush = New LinearGradientBrush(trackerRect, Color.White, Color.Black, 45, True)
        g.FillEllipse(brush, trackerRect)
        ' The inner ellipse is inset 1.5 pixels, so a ring of the outer gradient shows around it.
        Dim innerBrush As LinearGradientBrush = New LinearGradientBrush(RectangleF.Inflate(trackerRect, -1.5F, -1.5F), Color.White, _
            Color.DarkGray, 0, True)
        g.FillEllipse(innerBrush, RectangleF.Inflate(trackerRect, -1.5F, -1.5F))
        brush.Dispose()
        innerBrush.Dispose()
        g.SmoothingMode = SmoothingMode.Default
    End Sub

    Private Sub DrawTickTextLine(ByVal g As Graphics, ByVal drawRect As RectangleF, ByVal tickFrequency As Int64, ByVal minimum As Int64, _
        ByVal maximum As Int64, ByVal foreColor As Color, ByVal font As Font, ByVal orientation As Orientation, ByRef tickList As List(Of Integer))

        ' This early return also prevents a division by zero in delta and Num when the range is
        ' empty.
        If maximum = minimum Then Exit Sub

        Dim Num As Integer
        ' Num counts the intermediate ticks, excluding both ends. Example: range 0 to 10 with
        ' frequency 2 gives 10 \ 2 - 1 = 4 ticks (2, 4, 6, 8). With frequency 3, the remainder is
        ' 1, giving 3 ticks (3, 6, 9).
        If (maximum - minimum) Mod tickFrequency = 0 Then
            Num = CInt((maximum - minimum) \ tickFrequency - 1)
        Else
            Num = CInt((maximum - minimum) \ tickFrequency)
        End If

        ' Centring on both axes lets each DrawString call position a label by its centre point,
        ' which is the tick's position.
        Dim Strformat As New StringFormat
        Strformat.FormatFlags = StringFormatFlags.NoWrap
        Strformat.LineAlignment = StringAlignment.Center
        Strformat.Alignment = StringAlignment.Center
        Strformat.Trimming = StringTrimming.EllipsisCharacter
        Strformat.HotkeyPrefix = System.Drawing.Text.HotkeyPrefix.Show
        Dim textBrush As Brush = New SolidBrush(foreColor)
        Dim tickText As String
        Dim delta As Single
        Dim tickTextSize As New SizeF
        Dim rectCurrent As New RectangleF
        Dim rectLast As New RectangleF
        Dim rectFirst As New RectangleF
        Dim rectLastLast As New RectangleF
        Dim Value As Int64 = 0
        ' The label text is built from the _minimum, _maximum and _representation fields. OnPaint
        ' passes the same minimum and maximum as the parameters used for spacing.
        If _orientation = Orientation.Horizontal Then
            ' delta is the number of pixels per tick step. For example, a 172-pixel row, frequency
            ' 2 and a range of 10 give 34.4.
            delta = drawRect.Width * tickFrequency / (maximum - minimum)
            If Me._representation = SliderRepresentation.HexNumber Then
                ' Convert.ToString with base 16 produces lowercase hex digits, and for a negative
                ' value it produces the 64-bit two's-complement form.
                tickText = "0x" & System.Convert.ToString(Me._maximum, 16)
            Else
                tickText = System.Convert.ToString(Me._maximum, 10)
            End If
            tickTextSize = g.MeasureString(tickText, font)
            Dim m_Shift As Single = 0 ' shift the last visible tick to stay inside the box
            ' The maximum's label is centred on the right end and then shifted left by however far
            ' it would pass the client's right edge. For example, a 30-pixel label centred at 190
            ' reaches 205, so with a right edge of 200 it moves 5 pixels left.
            rectLastLast = New RectangleF(New PointF(drawRect.Right - tickTextSize.Width / 2, drawRect.Top), tickTextSize)

            If rectLastLast.Right > ClientRectangle.Right Then m_Shift = rectLastLast.Right - ClientRectangle.Right

            rectLastLast.Location = New PointF(rectLastLast.Location.X - m_Shift, rectLastLast.Location.Y)

            ' rectLast starts as the maximum label's box. Because the loop below runs from the
            ' highest index down, rectLast is always the nearest label already drawn to the right.
            rectLast = rectLastLast
            g.DrawString(tickText, font, textBrush, drawRect.Right - m_Shift, drawRect.Top + drawRect.Height / 2, Strformat)
            If Me._representation = SliderRepresentation.HexNumber Then
                tickText = "0x" & System.Convert.ToString(Me._minimum, 16)
            Else
                tickText = System.Convert.ToString(Me._minimum, 10)
            End If
            tickTextSize = g.MeasureString(tickText, font)
            rectCurrent = New RectangleF(New PointF(drawRect.Left - tickTextSize.Width / 2, drawRect.Top), tickTextSize)
            m_Shift = 0
            ' The minimum's label is shifted right when its centred box would start left of the
            ' client area.
            If rectCurrent.Left < ClientRectangle.Left Then m_Shift = ClientRectangle.Left - rectCurrent.Left

            rectCurrent.Location = New PointF(rectCurrent.Location.X + m_Shift, rectCurrent.Location.Y)

            rectFirst = rectCurrent

            g.DrawString(tickText, font, textBrush, drawRect.Left + m_Shift, drawRect.Top + drawRect.Height / 2, Strformat)
            Dim intIndex As Integer
            ' Intermediate labels are placed greedily from right to left. A label whose box
            ' overlaps the last drawn label or the minimum label is skipped, and its index is not
            ' added to tickList, so no tick mark is drawn for it either.
            For intIndex = Num To 1 Step -1
                If Me._representation = SliderRepresentation.HexNumber Then
                    Value = _minimum + tickFrequency * intIndex
                    tickText = "0x" & System.Convert.ToString(Value, 16)
                Else
                    ' Decimal labels pass through RoundOf, but hex labels do not. The label is
                    ' still drawn at the exact tick position.
                    Value = RoundOf(_minimum + tickFrequency * intIndex)
                    tickText = System.Convert.ToString(Value, 10)
                End If
                tickTextSize = g.MeasureString(tickText, font)
                rectCurrent = New RectangleF(New PointF(drawRect.Left + delta * intIndex - tickTextSize.Width / 2, drawRect.Top), tickTextSize)

                If (Not rectLast.IntersectsWith(rectCurrent)) AndAlso (Not rectFirst.IntersectsWith(rectCurrent)) Then
                    tickList.Add(intIndex)
                    g.DrawString(tickText, font, textBrush, drawRect.Left + delta * intIndex, drawRect.Top + drawRect.Height / 2, Strformat)
                    rectLast = rectCurrent
                End If

            Next
        Else
            ' In vertical layout, the maximum's label sits at the top and the minimum's at the
            ' bottom, centred in the column and without edge shifting.
            delta = drawRect.Height * tickFrequency / (maximum - minimum)
            If Me._representation = SliderRepresentation.HexNumber Then
                tickText = "0x" & System.Convert.ToString(Me._maximum, 16)
            Else
                tickText = System.Convert.ToString(Me._maximum, 10)
            End If
            tickTextSize = g.MeasureString(tickText, font)
            g.DrawString(tickText, font, textBrush, drawRect.Left + drawRect.Width / 2, drawRect.Top, Strformat)
            rectCurrent = New RectangleF(New PointF(drawRect.Left, drawRect.Top - tickTextSize.Height / 2), tickTextSize)
            rectFirst = rectCurrent
            If Me._representation = SliderRepresentation.HexNumber Then
                tickText = "0x" & System.Convert.ToString(Me._minimum, 16)
            Else
                tickText = System.Convert.ToString(Me._minimum, 10)
            End If
            tickTextSize = g.MeasureString(tickText, font)
            rectCurrent = New RectangleF(New PointF(drawRect.Left, drawRect.Bottom - tickTextSize.Height / 2), tickTextSize)
            ' rectLast starts as the minimum's box and rectFirst as the maximum's, because this
            ' loop runs upward from the bottom.
            rectLast = rectCurrent
            g.DrawString(tickText, font, textBrush, drawRect.Left + drawRect.Width / 2, drawRect.Bottom, Strformat)
            Dim intIndex As Integer
            For intIndex = 1 To Num
                If Me._representation = SliderRepresentation.HexNumber Then
                    Value = _minimum + tickFrequency * intIndex
                    tickText = "0x" & System.Convert.ToString(Value, 16)
                Else
                    Value = RoundOf(_minimum + tickFrequency * intIndex)
                    tickText = System.Convert.ToString(Value, 10)
                End If
                tickTextSize = g.MeasureString(tickText, font)
                rectCurrent = New RectangleF(New PointF(drawRect.Left, drawRect.Bottom - delta * intIndex - tickTextSize.Height / 2), tickTextSize)

                ' The overlap test is the same as the horizontal one, so crowded labels are
                ' dropped, and their tick indices with them.
                If (Not rectLast.IntersectsWith(rectCurrent)) AndAlso (Not rectFirst.IntersectsWith(rectCurrent)) Then
                    tickList.Add(intIndex)
                    g.DrawString(tickText, font, textBrush, drawRect.Left + drawRect.Width / 2, drawRect.Bottom - delta * intIndex, Strformat)
                    rectLast = rectCurrent
                End If
            Next
        End If
        textBrush.Dispose()
        Strformat.Dispose()
    End Sub
    ' this method will round of to next multiple of 10, 100, 1000.. based on max N digits..
    Private Function RoundOf(ByVal p As Long) As Long
        ' Candidate steps of multiten / 2 are tried from 5,000,000 down to 5. The first multiple
        ' of a step that is nonzero and lies within a tenth of a tick step of p is returned; if
        ' there is none, p is returned unchanged.
        Dim val, rounded As Long
        RoundOf = p
        Dim multiten As Long = 10000000
        While multiten > 1
            ' val is p divided by half of multiten and rounded to the nearest integer, so rounded
            ' is the multiple of multiten / 2 nearest to p. Example: with Minimum 3 and
            ' TickFrequency 100, p = 103 first gives a nonzero val at multiten 100: val = 256 \
            ' 100 = 2, rounded = 100, and 3 / 100 <= 0.1. The label therefore reads 100.
            val = (p * 2 + multiten \ 2) \ multiten
            rounded = val * multiten \ 2
            ' A zero candidate is skipped, so values near zero are not labelled 0. With a tick
            ' frequency of 1, only an exact match passes the tolerance, so labels stay unrounded.
            If val <> 0 AndAlso Math.Abs(CDbl(rounded) - CDbl(p)) / _tickFrequency <= 0.1 Then
                RoundOf = rounded
                Exit While
            End If
            multiten \= 10
        End While
    End Function
    Private Sub DrawTickLine(ByVal g As Graphics, ByVal drawRect As RectangleF, ByVal tickFrequency As Int64, ByVal minimum As Int64, _
        ByVal maximum As Int64, ByVal tickColor As Color, ByVal orientation As Orientation, ByVal tickList As List(Of Integer))

        ' The same guard as in DrawTickTextLine: both methods divide by the range.
        If maximum = minimum Then Exit Sub

        Dim drawPen As New Pen(tickColor, 1)
        Dim drawBoldPen As New Pen(tickColor, 2)
        Dim num As Integer
        ' Num is computed exactly as in DrawTickTextLine, so the indices stored in tickList line
        ' up with these positions.
        If (maximum - minimum) Mod tickFrequency = 0 Then
            num = CInt((maximum - minimum) \ tickFrequency - 1)
        Else
            num = CInt((maximum - minimum) \ tickFrequency)
        End If

        If _orientation = Orientation.Horizontal Then

            Dim delta As Single = drawRect.Width * tickFrequency / (maximum - minimum)
            ' A 2-pixel tick is always drawn at both ends. Intermediate 1-pixel ticks are drawn
            ' only for indices that DrawTickTextLine labelled, and are shortened by 1 pixel at
            ' each end.
            g.DrawLine(drawBoldPen, drawRect.Left, drawRect.Top, drawRect.Left, drawRect.Bottom)

            For intIndex As Integer = 1 To num
                If tickList.Contains(intIndex) OrElse intIndex = 0 Then
                    g.DrawLine(drawPen, drawRect.Left + delta * intIndex, drawRect.Top + 1.0F, drawRect.Left + delta * intIndex, drawRect.Bottom - 1.0F)
                End If

            Next
            g.DrawLine(drawBoldPen, drawRect.Right, drawRect.Top, drawRect.Right, drawRect.Bottom)

        Else

            Dim delta As Single = drawRect.Height * tickFrequency / (maximum - minimum)
            ' In vertical layout, the ticks are horizontal lines counted up from the bottom,
            ' matching the labels' bottom-to-top order.
            g.DrawLine(drawBoldPen, drawRect.Left, drawRect.Bottom, drawRect.Right, drawRect.Bottom)

            For intIndex As Integer = 1 To num
                If tickList.Contains(intIndex) OrElse intIndex = 0 Then
                    g.DrawLine(drawPen, drawRect.Left, drawRect.Bottom - delta * intIndex, drawRect.Right, drawRect.Bottom - delta * intIndex)
                End If
            Next
            g.DrawLine(drawBoldPen, drawRect.Left, drawRect.Top, drawRect.Right, drawRect.Top)
        End If
        drawPen.Dispose()
        drawBoldPen.Dispose()
    End Sub

    Private Sub DrawBorder(ByVal g As Graphics)
        ' The flat styles are drawn in _borderColor. The 3D styles use ControlPaint's system
        ' colours and ignore _borderColor. SliderBorderStyle.None matches no case, so nothing is
        ' drawn.
        Select Case _borderStyle
            Case SliderBorderStyle.Dashed
                ControlPaint.DrawBorder(g, ClientRectangle, _borderColor, ButtonBorderStyle.Dashed)
            Case SliderBorderStyle.Dotted
                ControlPaint.DrawBorder(g, ClientRectangle, _borderColor, ButtonBorderStyle.Dotted)
            Case SliderBorderStyle.Inset
                ControlPaint.DrawBorder(g, ClientRectangle, _borderColor, ButtonBorderStyle.Inset)
            Case SliderBorderStyle.Outset
                ControlPaint.DrawBorder(g, ClientRectangle, _borderColor, ButtonBorderStyle.Outset)
            Case SliderBorderStyle.Solid
                ControlPaint.DrawBorder(g, ClientRectangle, _borderColor, ButtonBorderStyle.Solid)

            Case SliderBorderStyle.Adjust
                ControlPaint.DrawBorder3D(g, ClientRectangle, Border3DStyle.Adjust)
            Case SliderBorderStyle.Bump
                ControlPaint.DrawBorder3D(g, ClientRectangle, Border3DStyle.Bump)
            Case SliderBorderStyle.Etched
                ControlPaint.DrawBorder3D(g, ClientRectangle, Border3DStyle.Etched)
            Case SliderBorderStyle.Flat
                ControlPaint.DrawBorder3D(g, ClientRectangle, Border3DStyle.Flat)
            Case SliderBorderStyle.Raised
                ControlPaint.DrawBorder3D(g, ClientRectangle, Border3DStyle.Raised)
            Case SliderBorderStyle.RaisedInner
                ControlPaint.DrawBorder3D(g, ClientRectangle, Border3DStyle.RaisedInner)
            Case SliderBorderStyle.RaisedOuter
                ControlPaint.DrawBorder3D(g, ClientRectangle, Border3DStyle.RaisedOuter)
            Case SliderBorderStyle.Sunken
                ControlPaint.DrawBorder3D(g, ClientRectangle, Border3DStyle.Sunken)
            Case SliderBorderStyle.SunkenInner
                ControlPaint.DrawBorder3D(g, ClientRectangle, Border3DStyle.SunkenInner)
            Case SliderBorderStyle.SunkenOuter
                ControlPaint.DrawBorder3D(g, ClientRectangle, Border3DStyle.SunkenOuter)
        End Select
    End Sub

    Private Sub OnMouseDownSlider(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Me.MouseDown
        Dim newValue As Int64 = 0
        Dim oldValue As Int64 = 0
        Dim location As New PointF(e.X, e.Y)

        ' A press on the tracker starts a drag. Capturing the mouse keeps MouseMove and MouseUp
        ' events arriving even when the pointer leaves the control.
        If Me._trackerRect.Contains(location) Then
            ' A second press during a drag is ignored, so the grab offset recorded at the first
            ' press is kept.
            If Me.leftButtonDown Then Return
            Me.leftButtonDown = True
            Me.Capture = True

            Select Case Me._orientation
                Case Orientation.Horizontal
                    ' The offset of the pointer inside the tracker is stored so that the grabbed
                    ' point stays under the pointer while dragging.
                    Me.mouseStartPos = location.X - Me._trackerRect.X

                Case Orientation.Vertical
                    Me.mouseStartPos = location.Y - Me._trackerRect.Y

            End Select

        Else
            ' A press elsewhere moves the tracker so that its centre lands under the pointer.
            ' newValue is the offset above Minimum, and a press within half a tracker of either
            ' end snaps to that end.
            Select Case Me._orientation

                Case Orientation.Horizontal
                    If location.X + Me._trackerSize.Width \ 2 >= Me.Width - Me._indentWidth Then
                        newValue = Me.Maximum - Me.Minimum
                    ElseIf location.X - Me._trackerSize.Width \ 2 <= Me._indentWidth Then
                        newValue = 0
                    Else
                        ' Example: Width 200, indents of 6, a 16-pixel tracker, range 0 to 10 and
                        ' a click at X = 100 give (100 - 6 - 8) * 10 / 172 + 0.5 = 5.5, and Fix
                        ' gives 5.
                        newValue = CLng(Fix((location.X - Me._indentWidth - Me._trackerSize.Width \ 2) * (Me.Maximum - Me.Minimum) / (Me.Width - 2 * Me._indentWidth - Me._trackerSize.Width) + 0.5))
                    End If
                Case Orientation.Vertical
                    ' The vertical case is inverted: the bottom maps to offset 0 and the top to
                    ' the full range.
                    If location.Y + Me._trackerSize.Width \ 2 >= Me.Height - Me._indentHeight Then
                        newValue = 0
                    ElseIf location.Y - Me._trackerSize.Width \ 2 <= Me._indentHeight Then
                        newValue = Me.Maximum - Me.Minimum
                    Else
                        newValue = CLng(Fix((Me.Height - location.Y - Me._indentHeight - Me._trackerSize.Width \ 2) * (Me.Maximum - Me.Minimum) / _
                            (Me.Height - 2 * Me._indentHeight - Me._trackerSize.Width) + 0.5))
                    End If
            End Select
            oldValue = _value
            ' The field is written directly, without the Value setter. This method repaints itself
            ' and raises Scroll and then ValueChanged only when the value actually changed.
            _value = Me.Minimum + newValue
            Me.Refresh()
            If oldValue <> _value Then
                Me.OnScroll()
                Me.OnValueChanged(Me.Value)
            End If
        End If

    End Sub

    Private Sub OnMouseUpSlider(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Me.MouseUp
        ' Ends any drag and releases the mouse capture taken on mouse-down.
        Me.leftButtonDown = False
        Me.Capture = False
    End Sub

    Private Sub OnMouseMoveSlider(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Me.MouseMove
        Dim newValue As Int64 = 0
        Dim oldValue As Int64 = 0
        Dim location As New PointF(e.X, e.Y)

        ' Movement changes the value only during a drag started on the tracker.
        If Me.leftButtonDown Then
            Try
                Select Case Me._orientation
                    Case Orientation.Horizontal
                        ' The tracker's left edge is X - mouseStartPos. The value snaps to Maximum
                        ' when the tracker's right edge reaches the right indent, and to Minimum
                        ' when the left edge reaches the left indent. Otherwise the left edge's
                        ' offset is mapped over the 172-pixel travel in the default example, so X
                        ' = 100 with a grab offset of 8 gives 86 * 10 / 172 + 0.5 = 5.5, which Fix
                        ' turns into 5.
                        If location.X + Me._trackerSize.Width - Me.mouseStartPos >= Me.Width - Me._indentWidth Then
                            newValue = Me.Maximum - Me.Minimum
                        ElseIf location.X - Me.mouseStartPos <= Me._indentWidth Then
                            newValue = 0
                        Else
                            newValue = CLng(Fix((location.X - Me.mouseStartPos - Me._indentWidth) * (Me.Maximum - Me.Minimum) _
                                / (Me.Width - 2 * Me._indentWidth - Me._trackerSize.Width) + 0.5))
                        End If

                    Case Orientation.Vertical
                        If location.Y + Me._trackerSize.Width \ 2 >= Me.Height - Me._indentHeight Then
                            newValue = 0
                        ElseIf location.Y + Me._trackerSize.Width \ 2 <= Me._indentHeight Then
                            newValue = Me.Maximum - Me.Minimum
                        Else
                            ' The tracker's bottom edge is Y - mouseStartPos + tracker width. Its
                            ' distance above the bottom indent is mapped over the same travel
                            ' length as in the horizontal case.
                            newValue = CLng(Fix((Me.Height - location.Y + Me.mouseStartPos - Me._trackerSize.Width - Me._indentHeight) _
                                * (Me.Maximum - Me.Minimum) / (Me.Height - 2 * Me._indentHeight - Me._trackerSize.Width) + 0.5))
                        End If

                End Select
            Catch
            Finally

                ' If the computation above throws, newValue stays 0, and the assignment below
                ' moves the value to Minimum.
                oldValue = _value
                ' Goes through the Value setter, which clamps to the range and raises ValueChanged.
                Me.Value = Me.Minimum + newValue
                Me.Refresh()
                ' Scroll is raised only for a real change. ValueChanged has already been raised by
                ' the Value setter.
                If oldValue <> _value Then
                    Me.OnScroll()
                End If
            End Try
        End If

    End Sub

    ''' <summary>
    ''' leftButtonDown is true from a press on the tracker until the next mouse-up. mouseStartPos
    ''' holds the pointer's offset into the tracker at that press, and is -1 before any grab.
    ''' </summary>
    Private leftButtonDown As Boolean
    Private mouseStartPos As Single = -1

    Private _nfiForInts As System.Globalization.NumberFormatInfo = (New System.Globalization.CultureInfo("en-US", False)).NumberFormat
    ''' <summary>
    ''' Only OnPaint assigns this rectangle. Until the first paint it is empty, so an early click
    ''' always takes the jump-to-point path.
    ''' </summary>
    Public _trackerRect As RectangleF = RectangleF.Empty

    Public Sub New()

        MyBase.New()
        ' UserPaint and AllPaintingInWmPaint leave all drawing, background included, to OnPaint.
        ' The double-buffering flags avoid flicker, ResizeRedraw repaints after any resize, and
        ' SupportsTransparentBackColor must be set before BackColor is set to Transparent below.
        SetStyle(ControlStyles.AllPaintingInWmPaint Or _
            ControlStyles.DoubleBuffer Or _
            ControlStyles.OptimizedDoubleBuffer Or _
            ControlStyles.SupportsTransparentBackColor Or _
            ControlStyles.UserPaint Or _
            ControlStyles.ResizeRedraw, True)
        ' These are the same defaults that ResetAppearance writes. They are assigned to the fields
        ' directly, so no setter refits or repaints mid-construction.
        Me.Font = New Font("Verdana", CSng(8.25), FontStyle.Bold, GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = Color.FromArgb(CType(123, Byte), CType(125, Byte), CType(123, Byte))
        Me.BackColor = Color.Transparent
        Me._tickColor = Color.FromArgb(CType(148, Byte), CType(146, Byte), CType(148, Byte))
        Me._tickHeight = 4
        Me._trackerColor = Color.FromArgb(CType(24, Byte), CType(130, Byte), CType(198, Byte))
        Me._trackerSize = New Size(16, 16)
        Me._indentWidth = 6
        Me._indentHeight = 6
        Me._trackLineColor = Color.FromArgb(CType(90, Byte), CType(93, Byte), CType(90, Byte))
        Me._trackLineHeight = 3
        Me._borderStyle = SliderBorderStyle.None
        Me._borderColor = SystemColors.ActiveBorder
        Me._autoSize = True

        ' Only the height is fitted, because a new control starts horizontal. Assigning it raises
        ' OnSizeChanged, which fits the same height again.
        Me.Height = Me.FitSize.Height
    End Sub

End Class 'Int64Slider

End Namespace
