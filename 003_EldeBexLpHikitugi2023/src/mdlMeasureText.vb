' Measures text in display pixels through GDI+ and caches every result in one table, keyed by the
' hash of the string, the font's properties and a suffix naming the kind of measure. Three methods
' are used: MeasureString gives layout sizes, MeasureCharacterRanges gives range bounds without
' layout padding, and the Correct functions draw the text in black on a bitmap and scan for the
' pixels that changed. A 1x1 bitmap only supplies the Graphics each call measures with. Cached
' values stay until ClearTextWidthData empties the table.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text

Public Module mdlMeasureText

    ''' <summary>
    ''' Holds widths and heights alike, as Integer or Single values; the keys are Integer hash
    ''' codes, not the key strings themselves.
    ''' </summary>
    Private textWidths As New Hashtable
    ''' <summary>
    ''' Never drawn on; it only gives each call a Graphics to measure with.
    ''' </summary>
    Private canvas As New Bitmap(1, 1)

    '行の高さと文字列の幅を取得するfunction
    Public Function GetTextCorrectLineHeight(ByVal fnt As Font) As Integer
        ' The sample mixes kana, a full-width yen sign, a circled digit, a bar and a box so the
        ' ink height spans the font's tall and low glyphs.
        Return GetTextCorrectHeight("あいうえお￥①｜□", fnt)
    End Function

    Public Function GetTextCorrectHeight(ByVal s As String, ByVal fnt As Font) As Integer
        ' An empty or null string is measured as "①" instead, so the result is a glyph's height
        ' rather than an empty area.
        If ThatsNull(s).Length = 0 Then s = "①"

        ' Unlike the width keys, this key uses Font.ToString rather than separate name and size
        ' fields, plus the Bold and Italic flags.
        Dim size As String = s & fnt.ToString & fnt.Bold.ToString & fnt.Italic.ToString
        Dim hash As Integer = (size & "/CorrectHeight").GetHashCode()
        If textWidths.ContainsKey(hash) Then Return CInt(textWidths(hash))

        Using g As Graphics = Graphics.FromImage(canvas)
            g.TextRenderingHint = TextRenderingHint.AntiAlias
            g.PageUnit = GraphicsUnit.Display
            Dim format As New StringFormat(StringFormat.GenericDefault)
            ' The 1000-pixel width lets MeasureString wrap long text, and the layout size it
            ' returns becomes the size of the bitmap the text is drawn into, so the scanned height
            ' is the ink of the wrapped block.
            Dim size2 As SizeF = g.MeasureString(s, fnt, 1000, format)
            Dim area As Rectangle = MeasureStringPrecisely(g, s, fnt, New Size(CInt(size2.Width), CInt(size2.Height)), format)
            Dim nRet As Integer = area.Height

            textWidths.Add(hash, area.Height)

            format.Dispose()
            g.Dispose()
            Return nRet
        End Using
    End Function


    '文字列の幅を取得するfunction
    Public Function GetTextCorrectWidth(ByVal s As String, ByVal fnt As Font) As Integer
        Return GetTextCorrectWidth(s, fnt, True)
    End Function

    ''' <summary>
    ''' With bNormal True the text is wrapped in box-drawing dashes so leading and trailing spaces
    ''' and the glyphs' side bearings count toward the width, and the dashes' own ink width is then
    ''' removed; False measures the bare ink, as the recursive call for "─" does.
    ''' </summary>
    Public Function GetTextCorrectWidth(ByVal s As String, ByVal fnt As Font, ByVal bNormal As Boolean) As Integer
        If ThatsNull(s).Length = 0 Then Return 0

        Dim size As String = s & "|" & fnt.Name & "|" & fnt.Size.ToString & _
                CInt(fnt.Bold).ToString & "|" & CInt(fnt.Italic).ToString & "|" & CInt(bNormal).ToString
        Dim hash As Integer = (size & "/CorrectWidth").GetHashCode
        If textWidths.ContainsKey(hash) Then Return CInt(textWidths(hash))

        Dim nRet As Integer
        Dim nMargin As Integer
        Using g As Graphics = Graphics.FromImage(canvas)
            g.TextRenderingHint = TextRenderingHint.AntiAlias
            g.PageUnit = GraphicsUnit.Display
            If bNormal Then
                s = "─" & s & "─"
                ' Example: if the ink of "─A─" spans 30 pixels and one "─" alone spans 10, the
                ' result is 30 - 20 = 10.
                nMargin = GetTextCorrectWidth("─", fnt, False) * 2
            End If
            Dim format As New StringFormat(StringFormat.GenericDefault)
            Dim size2 As SizeF = g.MeasureString(s, fnt, New PointF(0, 0), format)
            ' The bitmap is half again larger than the layout size so the ink of the padded string
            ' isn't clipped at the edges.
            Dim area2 As Rectangle = MeasureStringPrecisely(g, s, fnt, New Size(CInt(CInt(size2.Width) * 1.5), CInt(CInt(size2.Height) * 1.5)), format)
            nRet = area2.Width - nMargin
            textWidths.Add(hash, nRet)

            format.Dispose()
            g.Dispose()
        End Using

        Return nRet
    End Function

    Public Function GetTextCorrectWidthWithSpace(ByVal s As String, ByVal fnt As Font, ByVal bGetSpacing As Boolean) As Integer
        Dim nRet As Integer = GetTextCorrectWidth(s, fnt)
        ' Adds the gap between the layout width and the range width of "_", which is the padding
        ' MeasureString puts around text, once per call.
        If bGetSpacing Then nRet += (GetTextWidth("_", fnt) - GetTextClientWidth("_", fnt))
        Return nRet
    End Function

    ''' <summary>
    ''' Draws the text in black on a new bitmap of proposedSize created from g, and returns the box
    ''' of pixels that differ from the bitmap's original background.
    ''' </summary>
    Private Function MeasureStringPrecisely(ByVal g As Graphics, _
                                           ByVal text As String, ByVal font As Font, _
                                           ByVal proposedSize As Size, _
                                           ByVal stringFormat As StringFormat) As Rectangle
        Dim area2 As Rectangle
        Using bmp As New Bitmap(proposedSize.Width, proposedSize.Height, g)

            Using g2 As Graphics = Graphics.FromImage(bmp)
                g2.TextRenderingHint = g.TextRenderingHint
                g2.TextContrast = g.TextContrast
                g2.PixelOffsetMode = g.PixelOffsetMode

                ' The background is sampled from the still-blank corner before drawing, so any
                ' pixel unlike it afterwards is ink.
                Dim backColor As Color = bmp.GetPixel(0, 0)
                g2.DrawString(text, font, Brushes.Black, _
                    New RectangleF(0, 0, proposedSize.Width, proposedSize.Height), _
                    stringFormat)

                area2 = MeasureForegroundArea(bmp, backColor)

                g2.Dispose()
            End Using

            bmp.Dispose()

        End Using

        Return area2
    End Function
    ''' <summary>
    ''' Finds the bounding box of pixels whose ARGB differs from backArgb, checking one pixel at a
    ''' time with GetPixel. Columns are scanned from the left and then from the right, and rows are
    ''' then scanned only between those columns; a bitmap with no such pixel gives Rectangle.Empty.
    ''' </summary>
    Private Function MeasureForegroundArea(ByVal bmp As Bitmap, ByVal backColor As Color) As Rectangle
        Dim backArgb As Integer = backColor.ToArgb()
        Dim width As Integer = bmp.Width

        Dim height As Integer = bmp.Height

        Dim x As Integer
        Dim y As Integer
        'まずX軸を検索
        Dim fx As Integer = -1
        For x = 0 To width - 1
            For y = 0 To height - 1
                If bmp.GetPixel(x, y).ToArgb() <> backArgb Then
                    fx = x
                    Exit For
                End If
            Next y
            If 0 <= fx Then
                Exit For
            End If
        Next x
        If fx < 0 Then
            Return Rectangle.Empty
        End If

        Dim fw As Integer = -1
        ' The right scan stops before fx; if it finds nothing, only column fx has ink.
        For x = width - 1 To fx + 1 Step -1
            For y = 0 To height - 1
                If bmp.GetPixel(x, y).ToArgb() <> backArgb Then
                    fw = x
                    Exit For
                End If

            Next y
            If 0 <= fw Then
                Exit For
            End If
        Next x
        If fw < 0 Then
            fw = fx
        End If
        'X軸の開始位置と幅が決定
        'つぎにY軸を検索
        Dim fy As Integer = -1
        ' Rows are checked only from fx to fw, which already contain every ink pixel.
        For y = 0 To height - 1
            For x = fx To fw
                If bmp.GetPixel(x, y).ToArgb() <> backArgb Then
                    fy = y
                    Exit For
                End If

            Next x
            If 0 <= fy Then
                Exit For
            End If
        Next y
        If fy < 0 Then
            Return Rectangle.Empty
        End If
        Dim fh As Integer = -1
        For y = height - 1 To fy + 1 Step -1
            For x = fx To fw
                If bmp.GetPixel(x, y).ToArgb() <> backArgb Then
                    fh = y
                    Exit For
                End If
            Next x
            If 0 <= fh Then
                Exit For
            End If
        Next y
        If fh < 0 Then
            fh = fy
        End If

        ' Width and height count the inked columns and rows; ink in columns 2 to 9 gives a
        ' width of 8.
        Return New Rectangle(fx, fy, fw - fx + 1, fh - fy + 1)
    End Function

    '行の高さと文字列の幅を取得するfunction
    Public Function GetTextLineHeight(ByVal fnt As Font) As Integer
        Return GetTextHeight("あいうえお￥①｜□", fnt)
    End Function

    ''' <summary>
    ''' Returns MeasureString's layout height, which includes GDI+ padding; an empty string is
    ''' measured as "あ" so a single-line height is still returned.
    ''' </summary>
    Public Function GetTextHeight(ByVal s As String, ByVal fnt As Font) As Single
        If ThatsNull(s).Length = 0 Then s = "あ"

        Dim size As String = s & fnt.Name & fnt.Size.ToString & _
                CInt(fnt.Bold).ToString & CInt(fnt.Italic).ToString
        Dim hash As Integer = (size & "/Height").GetHashCode
        If textWidths.ContainsKey(hash) Then Return CSng(textWidths(hash))

        Using g As Graphics = Graphics.FromImage(canvas)
            g.TextRenderingHint = TextRenderingHint.AntiAlias
            g.PageUnit = GraphicsUnit.Display 'ピクセルで描画
            Dim nRet As SizeF = g.MeasureString(s, fnt)

            textWidths.Add(hash, nRet.Height)
            g.Dispose()

            Return nRet.Height
        End Using
    End Function

    '文字列の幅を取得するfunction
    Public Function GetTextWidth(ByVal s As String, ByVal fnt As Font) As Single
        If ThatsNull(s).Length = 0 Then Return 0

        Dim size As String = s & fnt.Name & fnt.Size.ToString & _
                CInt(fnt.Bold).ToString & CInt(fnt.Italic).ToString
        Dim hash As Integer = (size & "/Width").GetHashCode
        If textWidths.ContainsKey(hash) Then Return CSng(textWidths(hash))

        Dim nRet As Single
        Dim nMargin As Single
        Using g As Graphics = Graphics.FromImage(canvas)
            g.TextRenderingHint = TextRenderingHint.AntiAlias
            g.PageUnit = GraphicsUnit.Display

            ' MeasureString leaves out trailing spaces, so a leading or trailing half- or
            ' full-width space is fenced with "_". Each fence is removed as the width that "__"
            ' adds over "_", which leaves out the fixed padding: if "__" measures 20 and "_"
            ' measures 13, 7 is subtracted.
            If s.Substring(0, 1) = " " OrElse s.Substring(0, 1) = "　" Then
                s = "_" & s
                nMargin += g.MeasureString("__", fnt).Width - g.MeasureString("_", fnt).Width
            End If
            If s.Substring(s.Length - 1, 1) = " " OrElse s.Substring(s.Length - 1, 1) = "　" Then
                s &= "_"
                nMargin += g.MeasureString("__", fnt).Width - g.MeasureString("_", fnt).Width
            End If

            nRet = g.MeasureString(s, fnt).Width
            nRet -= nMargin
            textWidths.Add(hash, nRet)

            g.Dispose()
        End Using
        Return nRet
    End Function

    Public Function GetTextClientLineHeight(ByVal fnt As Font) As Integer
        Return GetTextClientHeight("あいうえお￥①｜□", fnt)
    End Function

    ''' <summary>
    ''' Measures the bounds of one character range covering the whole string, which excludes
    ''' MeasureString's padding; text is laid out in a 500 by 250 rectangle, so longer text wraps
    ''' within it.
    ''' </summary>
    Public Function GetTextClientHeight(ByVal s As String, ByVal fnt As Font) As Single
        If ThatsNull(s).Length = 0 Then s = "あ"

        Dim size As String = s & fnt.Name & fnt.Size.ToString & _
                CInt(fnt.Bold).ToString & CInt(fnt.Italic).ToString
        Dim hash As Integer = (size & "/ClientHeight").GetHashCode
        If textWidths.ContainsKey(hash) Then Return CSng(textWidths(hash))

        Using g As Graphics = Graphics.FromImage(canvas)
            g.TextRenderingHint = TextRenderingHint.AntiAlias
            g.PageUnit = GraphicsUnit.Display 'ピクセルで描画

            Dim sf As New StringFormat(StringFormat.GenericDefault)
            Dim ranges() As CharacterRange = {New CharacterRange(0, s.Length)}
            sf.SetMeasurableCharacterRanges(ranges)

            Dim regions() As Region = g.MeasureCharacterRanges(s, fnt, New RectangleF(0, 0, 500, 250), sf)
            Dim nRet As Single = regions(0).GetBounds(g).Height

            textWidths.Add(hash, regions(0).GetBounds(g).Height)
            For Each r As Region In regions
                r.Dispose()
            Next

            sf.Dispose()
            g.Dispose()

            Return nRet
        End Using
    End Function

    ''' <summary>
    ''' Uses the same range measure as GetTextClientHeight but for width, with NoWrap so long text
    ''' stays on one line, and the same underscore fencing as GetTextWidth so leading and trailing
    ''' spaces count.
    ''' </summary>
    Public Function GetTextClientWidth(ByVal s As String, ByVal fnt As Font) As Single
        If ThatsNull(s).Length = 0 Then Return 0

        Dim size As String = s & fnt.Name & fnt.Size.ToString & _
                CInt(fnt.Bold).ToString & CInt(fnt.Italic).ToString
        Dim hash As Integer = (size & "/ClientWidth").GetHashCode
        If textWidths.ContainsKey(hash) Then Return CSng(textWidths(hash))

        Dim heightMargine As Single
        Using g As Graphics = Graphics.FromImage(canvas)
            g.TextRenderingHint = TextRenderingHint.AntiAlias
            g.PageUnit = GraphicsUnit.Display 'ピクセルで描画

            heightMargine = g.MeasureString("あ", fnt).Width - (g.MeasureString("ああ", fnt).Width - g.MeasureString("あ", fnt).Width)

            Dim nMargin As Single
            If s.Substring(0, 1) = " " OrElse s.Substring(0, 1) = "　" Then
                s = "_" & s
                nMargin += g.MeasureString("__", fnt).Width - g.MeasureString("_", fnt).Width
            End If
            If s.Substring(s.Length - 1, 1) = " " OrElse s.Substring(s.Length - 1, 1) = "　" Then
                s &= "_"
                nMargin += g.MeasureString("__", fnt).Width - g.MeasureString("_", fnt).Width
            End If

            Dim format As StringFormat = New StringFormat(StringFormatFlags.NoWrap Or StringFormatFlags.NoClip)
            Dim ranges() As CharacterRange = {New CharacterRange(0, s.Length)}
            format.SetMeasurableCharacterRanges(ranges)
            Dim size2 As RectangleF = New RectangleF(0, 0, 500, 250)
            Dim regions() As Region = g.MeasureCharacterRanges(s, fnt, size2, format)
            Dim nRet As Single = regions(0).GetBounds(g).Width
            nRet -= nMargin
            For Each r As Region In regions
                r.Dispose()
            Next

            textWidths.Add(hash, nRet)

            format.Dispose()
            g.Dispose()

            Return nRet
        End Using
    End Function

    ''' <summary>
    ''' Every cached kind of measure is dropped, so later calls draw and measure again.
    ''' </summary>
    Public Sub ClearTextWidthData()
        textWidths.Clear()
    End Sub

    ''' <summary>Pixels per inch of the screen, across.</summary>
    Public Function GetDPIHorizontal() As Single
        Using g As Graphics = Graphics.FromImage(canvas)
            Return g.DpiX
        End Using
    End Function

    ''' <summary>Pixels per inch of the screen, down.</summary>
    Public Function GetDPIVertical() As Single
        Using g As Graphics = Graphics.FromImage(canvas)
            Return g.DpiY
        End Using
    End Function

End Module
