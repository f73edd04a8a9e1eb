' Stand-in for ComponentOne C1.C1Preview: the laid-out pages (what each page draws, in points from the paper's corner)
' and their drawing onto a System.Drawing.Graphics (screen, printer) or any other canvas.

Namespace C1.C1Preview

    ''' <summary>A surface a page can be drawn on (GDI+ here; the preview's PDF export has its own).</summary>
    Friend Interface IPageCanvas
        Sub DrawText(text As String, font As Font, color As Color, rect As RectangleF, alignH As AlignHorzEnum, alignV As AlignVertEnum, wrap As Boolean)
        Sub DrawLine(x1 As Single, y1 As Single, x2 As Single, y2 As Single, width As Single, color As Color, dash As DashStyle)
        Sub FillRectangle(rect As RectangleF, color As Color)
        Sub DrawImage(img As Image, rect As RectangleF)
    End Interface

    Friend MustInherit Class PageItem
        Public MustOverride Sub Draw(c As IPageCanvas, pageNo As Integer, pageCount As Integer)
    End Class

    Friend Class TextItem
        Inherits PageItem
        Public Text As String
        Public Font As Font
        Public Color As Color
        Public Rect As RectangleF
        Public AlignH As AlignHorzEnum
        Public AlignV As AlignVertEnum
        Public Wrap As Boolean

        Public Overrides Sub Draw(c As IPageCanvas, pageNo As Integer, pageCount As Integer)
            Dim t As String = Text.Replace("[PageNo]", pageNo.ToString()).Replace("[PageCount]", pageCount.ToString())
            c.DrawText(t, Font, Color, Rect, AlignH, AlignV, Wrap)
        End Sub
    End Class

    Friend Class LineItem
        Inherits PageItem
        Public X1, Y1, X2, Y2, Width As Single
        Public Color As Color
        Public Dash As DashStyle

        Public Overrides Sub Draw(c As IPageCanvas, pageNo As Integer, pageCount As Integer)
            c.DrawLine(X1, Y1, X2, Y2, Width, Color, Dash)
        End Sub
    End Class

    Friend Class FillItem
        Inherits PageItem
        Public Rect As RectangleF
        Public Color As Color

        Public Overrides Sub Draw(c As IPageCanvas, pageNo As Integer, pageCount As Integer)
            c.FillRectangle(Rect, Color)
        End Sub
    End Class

    Friend Class ImageItem
        Inherits PageItem
        Public Image As Image
        Public Rect As RectangleF

        Public Overrides Sub Draw(c As IPageCanvas, pageNo As Integer, pageCount As Integer)
            c.DrawImage(Image, Rect)
        End Sub
    End Class

    ''' <summary>One laid-out page.</summary>
    Public Class Page
        Friend ReadOnly Items As New List(Of PageItem)
        Friend ReadOnly SizePt As SizeF
        Friend ReadOnly Landscape As Boolean
        Friend ReadOnly PaperKind As System.Drawing.Printing.PaperKind
        Private ReadOnly _index As Integer

        Friend Sub New(index As Integer, sizePt As SizeF, landscape As Boolean, paperKind As System.Drawing.Printing.PaperKind)
            _index = index : Me.SizePt = sizePt : Me.Landscape = landscape : Me.PaperKind = paperKind
        End Sub

        Public ReadOnly Property PageNo As Integer
            Get
                Return _index + 1
            End Get
        End Property

        ''' <summary>Whether the page shows the text (search).</summary>
        Friend Function ContainsText(text As String, matchCase As Boolean, wholeWord As Boolean) As Boolean
            Dim cmp As StringComparison = If(matchCase, StringComparison.Ordinal, StringComparison.OrdinalIgnoreCase)
            For Each it As PageItem In Items
                Dim t As TextItem = TryCast(it, TextItem)
                If t Is Nothing Then Continue For
                Dim i As Integer = t.Text.IndexOf(text, cmp)
                While i >= 0
                    If Not wholeWord Then Return True
                    Dim okL As Boolean = i = 0 OrElse Not Char.IsLetterOrDigit(t.Text(i - 1))
                    Dim okR As Boolean = i + text.Length >= t.Text.Length OrElse Not Char.IsLetterOrDigit(t.Text(i + text.Length))
                    If okL AndAlso okR Then Return True
                    i = t.Text.IndexOf(text, i + 1, cmp)
                End While
            Next
            Return False
        End Function

        Friend Sub Draw(c As IPageCanvas, pageCount As Integer)
            For Each it As PageItem In Items
                it.Draw(c, _index + 1, pageCount)
            Next
        End Sub

        ''' <summary>Draws onto a Graphics in points that draws text larger than asked by a factor.</summary>
        Friend Sub DrawToPoints(g As Graphics, pageCount As Integer, textInflation As Single)
            Draw(GdiCanvas.ForPoints(g, textInflation), pageCount)
        End Sub

        ''' <summary>Draws the page onto a Graphics in pixels, at the given pixels per point.</summary>
        Friend Sub DrawTo(g As Graphics, pageCount As Integer, pixelsPerPoint As Single)
            Draw(New GdiCanvas(g, pixelsPerPoint), pageCount)
        End Sub
    End Class

    Public Class PageCollection
        Implements IEnumerable(Of Page)
        Friend ReadOnly List As New List(Of Page)

        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(index As Integer) As Page
            Get
                Return List(index)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator(Of Page) Implements IEnumerable(Of Page).GetEnumerator
            Return List.GetEnumerator()
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return List.GetEnumerator()
        End Function
    End Class

    ''' <summary>
    ''' Draws page items with GDI+. With a scale of 1 the Graphics is in points (printing); the preview gives the
    ''' pixels per point and a Graphics in pixels, and every coordinate and font is scaled here rather than through a
    ''' world transform (libgdiplus places text wrongly under a scaling transform).
    ''' </summary>
    Friend Class GdiCanvas
        Implements IPageCanvas
        Private ReadOnly _g As Graphics
        Private ReadOnly _k As Single
        Private ReadOnly _scaled As Boolean
        Private ReadOnly _fonts As New Dictionary(Of Font, Font)

        Public Sub New(g As Graphics, pixelsPerPoint As Single)
            _g = g : _k = pixelsPerPoint : _scaled = True
        End Sub

        Private Function R(rect As RectangleF) As RectangleF
            If Not _scaled Then Return rect
            Return New RectangleF(rect.X * _k, rect.Y * _k, rect.Width * _k, rect.Height * _k)
        End Function

        Private ReadOnly _fontScale As Single = 1.0F

        ''' <summary>A Graphics in points whose text comes out larger than asked by a factor (printing under libgdiplus).</summary>
        Public Shared Function ForPoints(g As Graphics, textInflation As Single) As GdiCanvas
            Return New GdiCanvas(g, 1.0F / textInflation, True)
        End Function

        Private Sub New(g As Graphics, fontScale As Single, pointsOnly As Boolean)
            _g = g : _k = 1.0F : _scaled = False : _fontScale = fontScale
        End Sub

        Private Function F(font As Font) As Font
            If Not _scaled Then Return font
            Dim sf As Font = Nothing
            If Not _fonts.TryGetValue(font, sf) Then
                sf = New Font(font.FontFamily, Math.Max(0.5F, font.SizeInPoints * _k), font.Style, GraphicsUnit.Pixel, font.GdiCharSet)
                _fonts(font) = sf
            End If
            Return sf
        End Function

        Friend Shared Function MakeFormat(alignH As AlignHorzEnum, alignV As AlignVertEnum, wrap As Boolean) As StringFormat
            ' Typographic spacing, but drawn clipped to the box and with a last line that fits only in part still shown.
            Dim sf As New StringFormat(StringFormat.GenericTypographic)
            sf.FormatFlags = (sf.FormatFlags Or StringFormatFlags.MeasureTrailingSpaces) And Not (StringFormatFlags.LineLimit Or StringFormatFlags.NoClip)
            If Not wrap Then sf.FormatFlags = sf.FormatFlags Or StringFormatFlags.NoWrap
            sf.Trimming = StringTrimming.None
            Select Case alignH
                Case AlignHorzEnum.Center : sf.Alignment = StringAlignment.Center
                Case AlignHorzEnum.Right : sf.Alignment = StringAlignment.Far
                Case Else : sf.Alignment = StringAlignment.Near
            End Select
            Select Case alignV
                Case AlignVertEnum.Center : sf.LineAlignment = StringAlignment.Center
                Case AlignVertEnum.Bottom : sf.LineAlignment = StringAlignment.Far
                Case Else : sf.LineAlignment = StringAlignment.Near
            End Select
            Return sf
        End Function

        Public Sub DrawText(text As String, font As Font, color As Color, rect As RectangleF, alignH As AlignHorzEnum, alignV As AlignVertEnum, wrap As Boolean) Implements IPageCanvas.DrawText
            If String.IsNullOrEmpty(text) OrElse rect.Width <= 0 OrElse rect.Height <= 0 Then Return
            Dim fnt As Font = F(font)
            Using sf As StringFormat = MakeFormat(alignH, alignV, wrap), b As New SolidBrush(color)
                ' DrawString clips to its box. Text taller than its box is drawn from the top and cut at its bottom.
                Dim need As SizeF = C1PrintDocument.MeasureTextPt(text, font, rect.Width, wrap)
                If need.Height > rect.Height + 0.5F Then
                    sf.LineAlignment = StringAlignment.Near
                End If
                ' The printer gets the font measured, drawn smaller with the page: a font made smaller has each glyph's
                ' advance rounded to a whole point there (6 pt for a half-width 11 pt glyph measured 5.25 pt), so a line
                ' measured to fit wrapped and lost its tail.
                Dim gs As GraphicsState = _g.Save()
                If Not _scaled Then
                    _g.ScaleTransform(_fontScale, _fontScale)
                    rect = New RectangleF(rect.X / _fontScale, rect.Y / _fontScale, rect.Width / _fontScale, rect.Height / _fontScale)
                End If
                _g.DrawString(text, fnt, b, R(rect), sf)
                _g.Restore(gs)
            End Using
        End Sub

        Public Sub DrawLine(x1 As Single, y1 As Single, x2 As Single, y2 As Single, width As Single, color As Color, dash As DashStyle) Implements IPageCanvas.DrawLine
            Using p As New Pen(color, Math.Max(If(_scaled, 1.0F, 0.1F), width * _k))
                p.DashStyle = dash
                _g.DrawLine(p, x1 * _k, y1 * _k, x2 * _k, y2 * _k)
            End Using
        End Sub

        Public Sub FillRectangle(rect As RectangleF, color As Color) Implements IPageCanvas.FillRectangle
            Using b As New SolidBrush(color)
                _g.FillRectangle(b, R(rect))
            End Using
        End Sub

        Public Sub DrawImage(img As Image, rect As RectangleF) Implements IPageCanvas.DrawImage
            _g.DrawImage(img, R(rect))
        End Sub
    End Class

End Namespace
