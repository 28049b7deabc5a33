' Stand-in for the outside library Skybound.VisualTips (a tooltip-balloon component library), which is not to be had here.
' A plain popup shows a tip's title, image, text and footer (or, for a disabled item, its
' DisabledMessage and DisabledText) when the pointer rests on a tipped control or tool-strip
' item; TipPopup is raised first and may cancel the tip or rewrite it. Pressing a tip's
' AccessKey while the pointer is on its item raises AccessKeyPressed. ShowTip shows a tip that
' stays until it is clicked or Esc is pressed. DisplayMode, Animation and Shadow are kept but
' the popup is plain: no fading, rolling or shadow. Only the members 002_TelriVex uses are here.

Namespace Skybound.VisualTips

    Public Enum VisualTipDisplayMode
        FadeImage
    End Enum

    Public Enum VisualTipAnimation
        Roll
    End Enum

    Public Enum VisualTipShadow
        System
    End Enum

    Public Class VisualTip
        Public Property Text As String = ""
        Public Property Title As String = ""
        Public Property TitleImage As Image
        Public Property Image As Image
        Public Property FooterImage As Image
        Public Property FooterText As String = ""
        Public Property DisabledMessage As String = ""
        Public Property DisabledText As String = ""
        Public Property MaximumWidth As Integer = 300
        Public Property AccessKey As Shortcut = Shortcut.None

        Public Sub New()
        End Sub

        Public Sub New(ByVal text As String, ByVal title As String)
            Me.Text = text
            Me.Title = title
        End Sub
    End Class

    Public Class VisualTipEventArgs
        Inherits EventArgs

        Private ReadOnly m_instance As Object
        Private ReadOnly m_tip As VisualTip

        Public Sub New(ByVal instance As Object, ByVal tip As VisualTip)
            m_instance = instance
            m_tip = tip
        End Sub

        ''' <summary>The control or tool-strip item the tip belongs to.</summary>
        Public ReadOnly Property Instance() As Object
            Get
                Return m_instance
            End Get
        End Property

        Public ReadOnly Property Tip() As VisualTip
            Get
                Return m_tip
            End Get
        End Property

        Public Property Cancel As Boolean
    End Class

    Public Delegate Sub VisualTipEventHandler(ByVal sender As Object, ByVal e As VisualTipEventArgs)

    Public Class VisualTipProvider
        Inherits Component
        Implements IMessageFilter

        Private Const WM_KEYDOWN As Integer = &H100
        Private Const WM_SYSKEYDOWN As Integer = &H104

        Private ReadOnly m_tips As New Dictionary(Of Object, VisualTip)
        Private ReadOnly m_hoverTimer As New Timer()
        Private m_hover As Object          ' the tipped control or item under the pointer
        Private m_hoverWindow As TipWindow ' the popup shown for m_hover
        Private m_shownWindow As TipWindow ' the popup shown by ShowTip

        Public Event TipPopup As VisualTipEventHandler
        Public Event AccessKeyPressed As VisualTipEventHandler

        Public Property ShowAlways As Boolean
        Public Property DisplayAtMousePosition As Boolean
        Public Property DisplayMode As VisualTipDisplayMode
        Public Property Animation As VisualTipAnimation
        Public Property Shadow As VisualTipShadow
        Public Property Renderer As Rendering.VisualTipRenderer = New Rendering.VisualTipOfficeRenderer()

        Public Sub New()
            m_hoverTimer.Interval = SystemInformation.MouseHoverTime
            AddHandler m_hoverTimer.Tick, AddressOf HoverTimer_Tick
            Application.AddMessageFilter(Me)
        End Sub

        Public Sub New(ByVal container As IContainer)
            Me.New()
            container.Add(Me)
        End Sub

        ''' <summary>Gives a Control or a ToolStripItem its tip (Nothing removes it).</summary>
        Public Sub SetVisualTip(ByVal target As Object, ByVal tip As VisualTip)
            If tip Is Nothing Then
                m_tips.Remove(target)
                Return
            End If
            Dim known As Boolean = m_tips.ContainsKey(target)
            m_tips(target) = tip
            If known Then Return
            If TypeOf target Is ToolStripItem Then
                ' Disabled items raise no mouse events of their own, so the pointer is followed
                ' on the tool strip that owns the item.
                Dim item As ToolStripItem = DirectCast(target, ToolStripItem)
                If item.Owner IsNot Nothing Then HookOwner(item.Owner)
                AddHandler item.OwnerChanged, Sub(sender As Object, e As EventArgs)
                                                  If item.Owner IsNot Nothing Then HookOwner(item.Owner)
                                              End Sub
            ElseIf TypeOf target Is Control Then
                Dim ctl As Control = DirectCast(target, Control)
                AddHandler ctl.MouseMove, Sub(sender As Object, e As MouseEventArgs) PointerOn(ctl)
                AddHandler ctl.MouseLeave, Sub(sender As Object, e As EventArgs) PointerOn(Nothing)
                AddHandler ctl.MouseDown, Sub(sender As Object, e As MouseEventArgs) HideHoverTip()
            End If
        End Sub

        Private ReadOnly m_owners As New List(Of ToolStrip)

        Private Sub HookOwner(ByVal owner As ToolStrip)
            If m_owners.Contains(owner) Then Return
            m_owners.Add(owner)
            AddHandler owner.MouseMove, Sub(sender As Object, e As MouseEventArgs)
                                            Dim item As ToolStripItem = owner.GetItemAt(e.Location)
                                            PointerOn(If(item IsNot Nothing AndAlso m_tips.ContainsKey(item), item, Nothing))
                                        End Sub
            AddHandler owner.MouseLeave, Sub(sender As Object, e As EventArgs) PointerOn(Nothing)
            AddHandler owner.MouseDown, Sub(sender As Object, e As MouseEventArgs) HideHoverTip()
        End Sub

        ' The pointer is now on target (Nothing: on no tipped item); the tip pops up when it
        ' rests there for the hover time.
        Private Sub PointerOn(ByVal target As Object)
            If target Is m_hover Then Return
            HideHoverTip()
            m_hover = target
            m_hoverTimer.Stop()
            If target IsNot Nothing Then m_hoverTimer.Start()
        End Sub

        Private Sub HoverTimer_Tick(ByVal sender As Object, ByVal e As EventArgs)
            m_hoverTimer.Stop()
            If m_hover Is Nothing OrElse Not m_tips.ContainsKey(m_hover) Then Return
            Dim tip As VisualTip = m_tips(m_hover)
            Dim args As New VisualTipEventArgs(m_hover, tip)
            RaiseEvent TipPopup(Me, args)
            If args.Cancel Then Return

            Dim enabled As Boolean
            Dim bounds As Rectangle
            Dim owner As Control
            If TypeOf m_hover Is ToolStripItem Then
                Dim item As ToolStripItem = DirectCast(m_hover, ToolStripItem)
                enabled = item.Enabled
                owner = item.Owner
                bounds = item.Owner.RectangleToScreen(item.Bounds)
            Else
                owner = DirectCast(m_hover, Control)
                enabled = owner.Enabled
                bounds = If(owner.Parent Is Nothing, owner.Bounds, owner.Parent.RectangleToScreen(owner.Bounds))
            End If
            ' Unless ShowAlways is set, no tip shows while another form is the active one.
            Dim active As Form = Form.ActiveForm
            Dim ownerForm As Form = owner.FindForm()
            If Not ShowAlways AndAlso active IsNot Nothing AndAlso ownerForm IsNot Nothing AndAlso active IsNot ownerForm Then Return
            If DisplayAtMousePosition Then bounds = New Rectangle(Cursor.Position, Size.Empty)
            Dim window As New TipWindow(Renderer, tip, Not enabled, bounds, False)
            AddHandler window.FormClosed, Sub(closedSender As Object, closedArgs As FormClosedEventArgs)
                                              If m_hoverWindow Is window Then m_hoverWindow = Nothing
                                          End Sub
            m_hoverWindow = window
            window.Show()
        End Sub

        Private Sub HideHoverTip()
            m_hoverTimer.Stop()
            If m_hoverWindow IsNot Nothing Then m_hoverWindow.Close()
        End Sub

        ''' <summary>
        ''' Shows tip below bounds (a zero-size rectangle: below that point) until it is clicked
        ''' or Esc is pressed.
        ''' </summary>
        Public Sub ShowTip(ByVal tip As VisualTip, ByVal bounds As Rectangle)
            If m_shownWindow IsNot Nothing Then m_shownWindow.Close()
            Dim window As New TipWindow(Renderer, tip, False, bounds, True)
            AddHandler window.FormClosed, Sub(closedSender As Object, closedArgs As FormClosedEventArgs)
                                              If m_shownWindow Is window Then m_shownWindow = Nothing
                                          End Sub
            m_shownWindow = window
            window.Show()
        End Sub

        ' Watches the keyboard of the whole application: the tip's access key on the item under
        ' the pointer raises AccessKeyPressed; Esc closes the tips.
        Private Function PreFilterMessage(ByRef m As Message) As Boolean Implements IMessageFilter.PreFilterMessage
            If m.Msg <> WM_KEYDOWN AndAlso m.Msg <> WM_SYSKEYDOWN Then Return False
            Dim key As Keys = CType(CInt(m.WParam.ToInt64() And &HFFFF), Keys) Or Control.ModifierKeys
            If key = Keys.Escape AndAlso (m_shownWindow IsNot Nothing OrElse m_hoverWindow IsNot Nothing) Then
                HideHoverTip()
                If m_shownWindow IsNot Nothing Then m_shownWindow.Close()
                Return True
            End If
            If m_hover Is Nothing OrElse Not m_tips.ContainsKey(m_hover) Then Return False
            Dim tip As VisualTip = m_tips(m_hover)
            If tip.AccessKey = Shortcut.None OrElse CInt(tip.AccessKey) <> CInt(key) Then Return False
            HideHoverTip()
            RaiseEvent AccessKeyPressed(Me, New VisualTipEventArgs(m_hover, tip))
            Return True
        End Function

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                Application.RemoveMessageFilter(Me)
                HideHoverTip()
                m_hoverTimer.Dispose()
                If m_shownWindow IsNot Nothing Then m_shownWindow.Close()
            End If
            MyBase.Dispose(disposing)
        End Sub

        ' The popup: a borderless top-most window the renderer paints; a click closes it.
        Private Class TipWindow
            Inherits Form

            Private ReadOnly m_renderer As Rendering.VisualTipRenderer
            Private ReadOnly m_tip As VisualTip
            Private ReadOnly m_disabled As Boolean
            Private ReadOnly m_activate As Boolean

            Public Sub New(ByVal renderer As Rendering.VisualTipRenderer, ByVal tip As VisualTip, ByVal disabled As Boolean, ByVal bounds As Rectangle, ByVal activate As Boolean)
                m_renderer = renderer
                m_tip = tip
                m_disabled = disabled
                m_activate = activate
                FormBorderStyle = FormBorderStyle.None
                ShowInTaskbar = False
                StartPosition = FormStartPosition.Manual
                TopMost = True
                DoubleBuffered = True
                Using g As Graphics = CreateGraphics()
                    ClientSize = m_renderer.GetSize(g, tip, disabled)
                End Using
                ' Below the bounds (a point: below the pointer), kept on the screen.
                Dim area As Rectangle = Screen.FromPoint(bounds.Location).WorkingArea
                Dim top As Integer = bounds.Bottom + If(bounds.Height = 0, 20, 2)
                If top + Height > area.Bottom Then top = bounds.Top - Height - 2
                Location = New Point(Math.Max(area.Left, Math.Min(bounds.Left, area.Right - Width)), Math.Max(area.Top, top))
            End Sub

            Protected Overrides ReadOnly Property ShowWithoutActivation() As Boolean
                Get
                    Return Not m_activate
                End Get
            End Property

            Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
                m_renderer.Draw(e.Graphics, m_tip, m_disabled, ClientRectangle)
            End Sub

            Protected Overrides Sub OnClick(ByVal e As EventArgs)
                Close()
            End Sub
        End Class
    End Class

End Namespace

Namespace Skybound.VisualTips.Rendering

    ''' <summary>Lays out and paints a tip: title, image and text, footer.</summary>
    Public MustInherit Class VisualTipRenderer
        Public MustOverride Function GetSize(ByVal g As Graphics, ByVal tip As VisualTip, ByVal disabled As Boolean) As Size
        Public MustOverride Sub Draw(ByVal g As Graphics, ByVal tip As VisualTip, ByVal disabled As Boolean, ByVal bounds As Rectangle)
    End Class

    Public Class VisualTipOfficeRenderer
        Inherits VisualTipRenderer

        Private Const Pad As Integer = 8
        Private ReadOnly m_font As Font = SystemFonts.MessageBoxFont
        Private ReadOnly m_boldFont As New Font(SystemFonts.MessageBoxFont, FontStyle.Bold)

        ' The body of a disabled item's tip is its DisabledMessage and DisabledText, when it has them.
        Private Shared Function BodyText(ByVal tip As VisualTip, ByVal disabled As Boolean) As String
            If disabled AndAlso (tip.DisabledMessage <> "" OrElse tip.DisabledText <> "") Then Return tip.DisabledText
            Return tip.Text
        End Function

        Private Function Measure(ByVal g As Graphics, ByVal text As String, ByVal font As Font, ByVal width As Integer) As Size
            If String.IsNullOrEmpty(text) Then Return Size.Empty
            Return Size.Ceiling(g.MeasureString(text, font, width))
        End Function

        ' The parts of the tip, top to bottom, as (font, text, image) rows.
        Private Function Rows(ByVal tip As VisualTip, ByVal disabled As Boolean) As List(Of Tuple(Of Font, String, Image))
            Dim list As New List(Of Tuple(Of Font, String, Image))
            If tip.Title <> "" OrElse tip.TitleImage IsNot Nothing Then list.Add(Tuple.Create(m_boldFont, tip.Title, tip.TitleImage))
            If disabled AndAlso tip.DisabledMessage <> "" Then list.Add(Tuple.Create(m_boldFont, tip.DisabledMessage, CType(Nothing, Image)))
            list.Add(Tuple.Create(m_font, BodyText(tip, disabled), tip.Image))
            If tip.FooterText <> "" OrElse tip.FooterImage IsNot Nothing Then list.Add(Tuple.Create(m_font, tip.FooterText, tip.FooterImage))
            Return list
        End Function

        Private Shared Function ImageSize(ByVal image As Image) As Size
            If image Is Nothing Then Return Size.Empty
            Return New Size(Math.Min(image.Width, 48), Math.Min(image.Height, 48))
        End Function

        Public Overrides Function GetSize(ByVal g As Graphics, ByVal tip As VisualTip, ByVal disabled As Boolean) As Size
            Dim width As Integer = 0
            Dim height As Integer = Pad
            For Each row As Tuple(Of Font, String, Image) In Rows(tip, disabled)
                Dim img As Size = ImageSize(row.Item3)
                Dim textSize As Size = Measure(g, row.Item2, row.Item1, tip.MaximumWidth - 2 * Pad - img.Width)
                width = Math.Max(width, img.Width + If(img.Width > 0, Pad, 0) + textSize.Width)
                height += Math.Max(img.Height, textSize.Height) + Pad
            Next
            Return New Size(Math.Min(width + 2 * Pad, Math.Max(tip.MaximumWidth, 2 * Pad)), height)
        End Function

        Public Overrides Sub Draw(ByVal g As Graphics, ByVal tip As VisualTip, ByVal disabled As Boolean, ByVal bounds As Rectangle)
            Using back As New Drawing2D.LinearGradientBrush(bounds, Color.White, Color.FromArgb(201, 217, 239), Drawing2D.LinearGradientMode.Vertical)
                g.FillRectangle(back, bounds)
            End Using
            g.DrawRectangle(New Pen(Color.FromArgb(118, 118, 118)), bounds.X, bounds.Y, bounds.Width - 1, bounds.Height - 1)
            Dim y As Integer = bounds.Top + Pad
            Dim rowList As List(Of Tuple(Of Font, String, Image)) = Rows(tip, disabled)
            For index As Integer = 0 To rowList.Count - 1
                Dim row As Tuple(Of Font, String, Image) = rowList(index)
                ' The footer sits under a separator line.
                If index = rowList.Count - 1 AndAlso index > 0 AndAlso (tip.FooterText <> "" OrElse tip.FooterImage IsNot Nothing) Then
                    g.DrawLine(Pens.DarkGray, bounds.Left + Pad, y - Pad \ 2, bounds.Right - Pad, y - Pad \ 2)
                End If
                Dim img As Size = ImageSize(row.Item3)
                Dim x As Integer = bounds.Left + Pad
                If row.Item3 IsNot Nothing Then
                    g.DrawImage(row.Item3, New Rectangle(x, y, img.Width, img.Height))
                    x += img.Width + Pad
                End If
                Dim textSize As Size = Measure(g, row.Item2, row.Item1, bounds.Right - Pad - x)
                If textSize.Width > 0 Then g.DrawString(row.Item2, row.Item1, Brushes.Black, New RectangleF(x, y, bounds.Right - Pad - x, textSize.Height))
                y += Math.Max(img.Height, textSize.Height) + Pad
            Next
        End Sub
    End Class

End Namespace
