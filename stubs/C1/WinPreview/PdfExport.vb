' Stand-in for ComponentOne's PDF export of C1PrintDocument pages (the preview's Save action): the laid-out pages
' are drawn onto PDFsharp pages, with fonts found through fontconfig (a Japanese-capable TrueType font).

Namespace C1.Win.C1Preview

    ''' <summary>
    ''' Writes a C1PrintDocument to PDF with PDFsharp. Save generates the pages when there are none
    ''' and the document is not in start/end mode, copies the document info, and sizes one PDF page
    ''' in points for each laid-out page. Each page then draws itself onto a PdfCanvas, which maps
    ''' text, lines, fills and images onto XGraphics. Fonts come from FontconfigResolver, which is
    ''' installed once when no resolver is set. It asks fc-match for a TrueType file with Japanese
    ''' for each family and style, then falls back to a sans Japanese match and then to scanning
    ''' font folders, and it caches the results. Text with characters above U+024F switches to a
    ''' Japanese-capable family when its own family lacks Japanese.
    ''' </summary>
    Friend Module PdfExport

        Private _resolverSet As Boolean

        ''' <summary>Writes every page of the document to a PDF file.</summary>
        Friend Sub Save(doc As C1PrintDocument, fileName As String)
            EnsureResolver()
            If doc.Pages.Count = 0 AndAlso Not doc.IsStartEndDocMode Then doc.Generate()
            Using pdf As New PdfDocument()
                pdf.Info.Title = doc.DocumentInfo.Title
                pdf.Info.Subject = doc.DocumentInfo.Subject
                pdf.Info.Author = doc.DocumentInfo.Author
                pdf.Info.Creator = doc.DocumentInfo.Creator
                For Each p As Page In doc.Pages
                    Dim pp As PdfPage = pdf.AddPage()
                    pp.Width = XUnit.FromPoint(p.SizePt.Width)
                    pp.Height = XUnit.FromPoint(p.SizePt.Height)
                    Using g As XGraphics = XGraphics.FromPdfPage(pp)
                        p.Draw(New PdfCanvas(g), doc.Pages.Count)
                    End Using
                Next
                pdf.Save(fileName)
            End Using
        End Sub

        Private Sub EnsureResolver()
            If _resolverSet Then Return
            _resolverSet = True
            If GlobalFontSettings.FontResolver Is Nothing Then GlobalFontSettings.FontResolver = New FontconfigResolver()
        End Sub

        ''' <summary>Finds font files with fc-match, preferring TrueType fonts that hold Japanese.</summary>
        Private Class FontconfigResolver
            Implements IFontResolver

            Private ReadOnly _cache As New Dictionary(Of String, String)
            Friend Const JapaneseFamily As String = "@ja"
            Private Shared ReadOnly _jaFamilies As New Dictionary(Of String, Boolean)

            ''' <summary>Whether the installed font of that family holds Japanese.</summary>
            Friend Shared Function HasJapanese(family As String) As Boolean
                SyncLock _jaFamilies
                    Dim v As Boolean
                    If Not _jaFamilies.TryGetValue(family, v) Then
                        Dim f As String = Match(family & ":fontformat=TrueType")
                        Dim ja As String = Match(family & ":lang=ja:fontformat=TrueType")
                        v = f IsNot Nothing AndAlso f = ja AndAlso Run("fc-list", """:file=" & f & ":lang=ja"" file").Trim() <> ""
                        _jaFamilies(family) = v
                    End If
                    Return v
                End SyncLock
            End Function

            Public Function ResolveTypeface(familyName As String, bold As Boolean, italic As Boolean) As FontResolverInfo Implements IFontResolver.ResolveTypeface
                Dim key As String = familyName & "|" & bold & "|" & italic
                Dim file As String = Nothing
                SyncLock _cache
                    If Not _cache.TryGetValue(key, file) Then
                        Dim fam As String = If(familyName = JapaneseFamily, "", familyName)
                        file = Match(fam & ":lang=ja:fontformat=TrueType" & If(bold, ":bold", "") & If(italic, ":italic", ""))
                        If file Is Nothing Then file = Match("sans:lang=ja:fontformat=TrueType")
                        If file Is Nothing Then file = AnyTrueType()
                        _cache(key) = file
                    End If
                End SyncLock
                If file Is Nothing Then Return Nothing
                ' Bold/italic the file lacks are simulated.
                Return New FontResolverInfo(file, bold AndAlso Not file.ToLowerInvariant().Contains("bold"), italic AndAlso Not file.ToLowerInvariant().Contains("italic") AndAlso Not file.ToLowerInvariant().Contains("oblique"))
            End Function

            Public Function GetFont(faceName As String) As Byte() Implements IFontResolver.GetFont
                Return System.IO.File.ReadAllBytes(faceName)
            End Function

            Private Shared Function Match(pattern As String) As String
                Dim f As String = Run("fc-match", "-f ""%{file}"" """ & pattern.Replace("""", "") & """").Trim()
                If f <> "" AndAlso System.IO.File.Exists(f) AndAlso f.ToLowerInvariant().EndsWith(".ttf") Then Return f
                Return Nothing
            End Function

            Private Shared Function Run(exe As String, arguments As String) As String
                Try
                    Dim psi As New System.Diagnostics.ProcessStartInfo(exe, arguments) With {
                        .UseShellExecute = False, .RedirectStandardOutput = True, .CreateNoWindow = True}
                    Using p As System.Diagnostics.Process = System.Diagnostics.Process.Start(psi)
                        Dim o As String = p.StandardOutput.ReadToEnd()
                        p.WaitForExit()
                        Return o
                    End Using
                Catch
                    Return ""
                End Try
            End Function

            ''' <summary>Without fontconfig: a TrueType file, one whose name tells of Japanese first.</summary>
            Private Shared Function AnyTrueType() As String
                Dim files As New List(Of String)
                For Each d As String In New String() {"/usr/share/fonts", "/usr/local/share/fonts", Environment.GetFolderPath(Environment.SpecialFolder.Fonts)}
                    If String.IsNullOrEmpty(d) OrElse Not System.IO.Directory.Exists(d) Then Continue For
                    files.AddRange(System.IO.Directory.GetFiles(d, "*.ttf", System.IO.SearchOption.AllDirectories))
                Next
                For Each hint As String In New String() {"ipag", "ipa", "japanese", "gothic", "msgothic", "meiryo", "cjk"}
                    Dim f As String = files.FirstOrDefault(Function(x) System.IO.Path.GetFileName(x).ToLowerInvariant().Contains(hint))
                    If f IsNot Nothing Then Return f
                Next
                Return files.FirstOrDefault()
            End Function
        End Class

        ''' <summary>Draws page items (points) with PDFsharp.</summary>
        Private Class PdfCanvas
            Implements IPageCanvas

            Private ReadOnly _g As XGraphics

            Public Sub New(g As XGraphics)
                _g = g
            End Sub

            ''' <summary>The font; text beyond Latin goes to a Japanese-capable font when the family lacks it.</summary>
            Private Shared Function ToXFont(f As Font, text As String) As XFont
                Dim st As XFontStyleEx = XFontStyleEx.Regular
                If f.Bold Then st = st Or XFontStyleEx.Bold
                If f.Italic Then st = st Or XFontStyleEx.Italic
                If f.Underline Then st = st Or XFontStyleEx.Underline
                Dim family As String = f.Name
                If text.Any(Function(ch) AscW(ch) > &H24F) AndAlso Not FontconfigResolver.HasJapanese(family) Then family = FontconfigResolver.JapaneseFamily
                Return New XFont(family, f.SizeInPoints, st)
            End Function

            Public Sub DrawText(text As String, font As Font, color As Color, rect As RectangleF, alignH As AlignHorzEnum, alignV As AlignVertEnum, wrap As Boolean) Implements IPageCanvas.DrawText
                If String.IsNullOrEmpty(text) OrElse rect.Width <= 0 OrElse rect.Height <= 0 Then Return
                Dim xf As XFont = ToXFont(font, text)
                Dim lines As List(Of String) = WrapLines(text, xf, rect.Width, wrap)
                ' As on paper: a closing line break starts no line, and text taller than its box is drawn from the top.
                If lines.Count > 1 AndAlso lines(lines.Count - 1) = "" Then lines.RemoveAt(lines.Count - 1)
                If C1PrintDocument.MeasureTextPt(text, font, rect.Width, wrap).Height > rect.Height + 0.5F Then alignV = AlignVertEnum.Top
                Dim lineH As Double = xf.GetHeight()
                Dim total As Double = lineH * lines.Count
                Dim y As Double = rect.Y
                If alignV = AlignVertEnum.Center Then y += (rect.Height - total) / 2
                If alignV = AlignVertEnum.Bottom Then y += rect.Height - total
                Dim state As XGraphicsState = _g.Save()
                _g.IntersectClip(New XRect(rect.X - 0.5, rect.Y - 0.5, rect.Width + 1, rect.Height + 1))
                Dim brush As New XSolidBrush(XColor.FromArgb(color.A, color.R, color.G, color.B))
                For Each line As String In lines
                    Dim w As Double = _g.MeasureString(line, xf).Width
                    Dim x As Double = rect.X
                    If alignH = AlignHorzEnum.Center Then x += (rect.Width - w) / 2
                    If alignH = AlignHorzEnum.Right Then x += rect.Width - w
                    _g.DrawString(line, xf, brush, New XRect(x, y, Math.Max(w, 1), lineH), XStringFormats.TopLeft)
                    y += lineH
                Next
                _g.Restore(state)
            End Sub

            Private Function WrapLines(text As String, xf As XFont, width As Single, wrap As Boolean) As List(Of String)
                Dim result As New List(Of String)
                For Each para As String In text.Replace(vbCrLf, vbLf).Replace(vbCr, vbLf).Split(ControlChars.Lf)
                    If Not wrap OrElse _g.MeasureString(para, xf).Width <= width Then
                        result.Add(para)
                        Continue For
                    End If
                    ' Break at the last space that fits after some text (not in a leading indent), else between any two
                    ' characters (Japanese text).
                    Dim rest As String = para
                    While rest.Length > 0
                        Dim n As Integer = 1
                        While n < rest.Length AndAlso _g.MeasureString(rest.Substring(0, n + 1), xf).Width <= width
                            n += 1
                        End While
                        If n < rest.Length Then
                            Dim sp As Integer = rest.LastIndexOf(" "c, n)
                            If sp > 0 AndAlso rest.Substring(0, sp).Trim() <> "" Then n = sp + 1
                        End If
                        result.Add(rest.Substring(0, n).TrimEnd())
                        rest = rest.Substring(n)
                    End While
                Next
                Return result
            End Function

            Public Sub DrawLine(x1 As Single, y1 As Single, x2 As Single, y2 As Single, width As Single, color As Color, dash As DashStyle) Implements IPageCanvas.DrawLine
                Dim pen As New XPen(XColor.FromArgb(color.A, color.R, color.G, color.B), Math.Max(0.1, width))
                Select Case dash
                    Case DashStyle.Dash : pen.DashStyle = XDashStyle.Dash
                    Case DashStyle.Dot : pen.DashStyle = XDashStyle.Dot
                    Case DashStyle.DashDot : pen.DashStyle = XDashStyle.DashDot
                    Case DashStyle.DashDotDot : pen.DashStyle = XDashStyle.DashDotDot
                End Select
                _g.DrawLine(pen, x1, y1, x2, y2)
            End Sub

            Public Sub FillRectangle(rect As RectangleF, color As Color) Implements IPageCanvas.FillRectangle
                _g.DrawRectangle(New XSolidBrush(XColor.FromArgb(color.A, color.R, color.G, color.B)), rect.X, rect.Y, rect.Width, rect.Height)
            End Sub

            Public Sub DrawImage(img As Image, rect As RectangleF) Implements IPageCanvas.DrawImage
                Using ms As New System.IO.MemoryStream()
                    img.Save(ms, Imaging.ImageFormat.Png)
                    ms.Position = 0
                    Using xi As XImage = XImage.FromStream(ms)
                        _g.DrawImage(xi, rect.X, rect.Y, rect.Width, rect.Height)
                    End Using
                End Using
            End Sub
        End Class
    End Module

End Namespace
