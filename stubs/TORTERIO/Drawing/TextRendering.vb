' Stand-in for the host's text drawing: TORTERIO2DEngine.NativeTextRenderer (GDI+, kerning as a horizontal scale), RTFRenderer and HTML.HtmlRenderer (plain text).
Namespace TORTERIO.TORTERIO2DEngine
    Public Class NativeTextRenderer
        Implements IDisposable
        Private ReadOnly m_G As Graphics
        Private ReadOnly m_Format As New StringFormat(StringFormat.GenericTypographic)

        Public Sub New(g As Graphics, flag As Boolean)
            m_G = g
        End Sub

        Public Sub SetTextAlignTopLeft()
            m_Format.Alignment = StringAlignment.Near
            m_Format.LineAlignment = StringAlignment.Near
        End Sub

        Public Function MeasureString(text As String, font As Font, num As Single, kerning As Double) As SizeF
            Dim s = m_G.MeasureString(text, font, PointF.Empty, m_Format)
            Return New SizeF(CSng(s.Width * kerning), s.Height)
        End Function

        ' The text goes through a path, because libgdiplus misplaces glyphs under a non-uniform ScaleTransform.
        Public Sub DrawString_Org(text As String, font As Font, color As Color, pos As PointF, n1 As Single, n2 As Single, n3 As Single, b1 As Boolean, b2 As Boolean, kerning As Double, b3 As Boolean, color2 As Color)
            ' Page units per point, from an installed font (Mono's GetHeight fails on private fonts).
            Dim em As Single
            Using f As New Font(FontFamily.GenericSansSerif, 10, GraphicsUnit.Point)
                em = font.SizeInPoints * f.GetHeight(m_G) / f.GetHeight(72)
            End Using
            Using p As New Drawing2D.GraphicsPath, br As New SolidBrush(color), mx As New Drawing2D.Matrix(CSng(kerning), 0, 0, 1, pos.X, pos.Y)
                p.AddString(text, font.FontFamily, font.Style, em, PointF.Empty, m_Format)
                p.Transform(mx)
                Dim sm = m_G.SmoothingMode
                m_G.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                m_G.FillPath(br, p)
                m_G.SmoothingMode = sm
            End Using
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            m_Format.Dispose()
        End Sub
    End Class
End Namespace

Namespace TORTERIO
    Public Class RTFRenderer
        Inherits RichTextBox

        Public Sub Draw(rect As Rectangle, g As Graphics)
            Using br As New SolidBrush(ForeColor)
                g.DrawString(Text, Font, br, rect, StringFormat.GenericTypographic)
            End Using
        End Sub
    End Class
End Namespace

Namespace TORTERIO.HTML
    Public Class HtmlRenderer
        Private Shared Function PlainText(html As String) As String
            Dim s = Text.RegularExpressions.Regex.Replace(html, "<br\s*/?>|</p>|</div>", vbLf, Text.RegularExpressions.RegexOptions.IgnoreCase)
            Return Net.WebUtility.HtmlDecode(Text.RegularExpressions.Regex.Replace(s, "<[^>]*>", "")).Trim()
        End Function

        Public Shared Function Measure(g As Graphics, html As String) As SizeF
            Return g.MeasureString(PlainText(html), SystemFonts.DefaultFont)
        End Function

        Public Shared Sub Render(g As Graphics, html As String, pos As PointF, maxWidth As Single)
            Dim t = PlainText(html)
            g.DrawString(t, SystemFonts.DefaultFont, Brushes.Black, New RectangleF(pos, g.MeasureString(t, SystemFonts.DefaultFont, CInt(maxWidth))))
        End Sub
    End Class
End Namespace
