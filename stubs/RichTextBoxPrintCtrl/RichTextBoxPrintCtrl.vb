' Stand-in for the outside library RichTextBoxPrintCtrl (a printable RichTextBox), which is not to be had here.
' The library asks the Windows rich edit control to format a page (EM_FORMATRANGE); that is
' not to be had here, so Print lays the text out itself: paragraph by paragraph, each in the
' font of its first character, with tab stops and word wrap inside the page's margin bounds,
' and returns the index of the first character not printed. Only the members 002_TelriVex
' calls are here.

Namespace RichTextBoxPrintCtrl

    Public Class RichTextBoxPrintCtrl
        Inherits RichTextBox

        ' Tab stops in the control's pixels; kept here because not every RichTextBox keeps them.
        Private m_tabs As Integer() = New Integer() {}

        Public Shadows Property SelectionTabs() As Integer()
            Get
                Return MyBase.SelectionTabs
            End Get
            Set(ByVal value As Integer())
                MyBase.SelectionTabs = value
                m_tabs = value
            End Set
        End Property

        ''' <summary>
        ''' Draws the text from charFrom (up to charTo) that fits in e.MarginBounds on e.Graphics
        ''' and returns the index of the first character not printed.
        ''' </summary>
        Public Function Print(ByVal charFrom As Integer, ByVal charTo As Integer, ByVal e As PrintPageEventArgs) As Integer
            Dim text As String = Me.Text
            Dim area As Rectangle = e.MarginBounds
            Dim g As Graphics = e.Graphics
            Dim fmt As StringFormat = CType(StringFormat.GenericTypographic.Clone(), StringFormat)
            fmt.FormatFlags = fmt.FormatFlags Or StringFormatFlags.MeasureTrailingSpaces
            Dim selStart As Integer = SelectionStart
            Dim selLength As Integer = SelectionLength
            Dim y As Single = area.Top
            Dim pos As Integer = charFrom
            charTo = Math.Min(charTo, text.Length)

            While pos < charTo
                Dim paraEnd As Integer = text.IndexOf(ControlChars.Lf, pos)
                If paraEnd < 0 OrElse paraEnd > charTo Then paraEnd = charTo
                Me.Select(pos, 1)
                Dim font As Font = If(SelectionFont, Me.Font)
                Dim lineHeight As Single = font.GetHeight(g)

                ' Rows of the paragraph: words go on the row while they fit.
                Dim rowStart As Integer = pos
                Dim i As Integer = pos
                Do
                    Dim x As Single = area.Left
                    Dim pieces As New List(Of KeyValuePair(Of Single, String))
                    While i < paraEnd
                        Dim tokenEnd As Integer = i + 1
                        Dim c As Char = text(i)
                        If c <> ControlChars.Tab AndAlso c <> ControlChars.Cr AndAlso c <> " "c Then
                            While tokenEnd < paraEnd AndAlso text(tokenEnd) <> ControlChars.Tab AndAlso text(tokenEnd) <> " "c AndAlso text(tokenEnd) <> ControlChars.Cr
                                tokenEnd += 1
                            End While
                        End If
                        Dim token As String = text.Substring(i, tokenEnd - i)
                        Dim width As Single
                        If c = ControlChars.Tab Then
                            width = NextTabStop(x - area.Left) + area.Left - x
                        ElseIf c = ControlChars.Cr Then
                            width = 0
                        Else
                            width = g.MeasureString(token, font, New PointF(0, 0), fmt).Width
                        End If
                        If x + width > area.Right AndAlso i > rowStart AndAlso c <> " "c Then Exit While
                        If width > 0 AndAlso c <> ControlChars.Tab Then pieces.Add(New KeyValuePair(Of Single, String)(x, token))
                        x += width
                        i = tokenEnd
                    End While

                    ' A row that does not fit ends the page, unless it is the page's first row.
                    If y + lineHeight > area.Bottom AndAlso y > area.Top Then
                        Me.Select(selStart, selLength)
                        Return rowStart
                    End If
                    For Each piece As KeyValuePair(Of Single, String) In pieces
                        g.DrawString(piece.Value, font, Brushes.Black, piece.Key, y, fmt)
                    Next
                    y += lineHeight
                    rowStart = i
                Loop While i < paraEnd
                pos = paraEnd + 1
            End While
            Me.Select(selStart, selLength)
            Return Math.Min(pos, charTo)
        End Function

        ' The next tab stop after offset x, in page units (1/100 inch); the control's stops are
        ' in pixels at 96 dpi, then every half inch.
        Private Function NextTabStop(ByVal x As Single) As Single
            For Each tabPixels As Integer In m_tabs
                Dim tabStop As Single = tabPixels * 100.0F / 96.0F
                If tabStop > x Then Return tabStop
            Next
            Return CSng((Math.Floor(x / 50.0F) + 1) * 50.0F)
        End Function

    End Class

End Namespace
