' Stand-in for ComponentOne C1.C1Preview.C1PrintDocument: a document whose body (tables, texts) is laid out into
' pages of the page settings given, or drawn page by page between StartDoc and EndDoc (RenderDirect...), and
' printed through System.Drawing.Printing.PrintDocument.

Namespace C1.C1Preview

    ''' <summary>Where the layout stands: the pages made so far and the flow position on the last one (points).</summary>
    Friend Class LayoutContext
        Friend ReadOnly Doc As C1PrintDocument
        Friend Page As Page
        Friend Y As Single
        Private _bodyLeft As Single
        Friend BodyLeftOverride As Single = Single.NaN
        Friend BodyTop As Single
        Friend BodyWidth As Single
        Friend BodyBottom As Single

        Friend Sub New(doc As C1PrintDocument)
            Me.Doc = doc
        End Sub

        Friend Property BodyLeft As Single
            Get
                Return If(Single.IsNaN(BodyLeftOverride), _bodyLeft, BodyLeftOverride)
            End Get
            Set(value As Single)
                _bodyLeft = value
            End Set
        End Property

        Friend ReadOnly Property Remaining As Single
            Get
                Return BodyBottom - Y
            End Get
        End Property

        Friend ReadOnly Property AtPageTop As Boolean
            Get
                Return Y <= BodyTop + 0.01F
            End Get
        End Property

        Friend Sub NewPage()
            Page = Doc.AddPage()
            Dim ps As C1PageSettings = Doc.PageLayout.PageSettings
            BodyLeft = CSng(ps.LeftMargin.Points)
            BodyWidth = CSng(ps.Width.Points - ps.LeftMargin.Points - ps.RightMargin.Points)
            BodyTop = CSng(ps.TopMargin.Points) + Doc.HeaderHeight(Me)
            BodyBottom = CSng(ps.Height.Points - ps.BottomMargin.Points) - Doc.FooterHeight(Me)
            Y = BodyTop
        End Sub

        Friend Sub AddLine(ld As LineDef, x1 As Single, y1 As Single, x2 As Single, y2 As Single)
            If ld Is Nothing OrElse Not ld.IsVisible Then Return
            Page.Items.Add(New LineItem With {.X1 = x1, .Y1 = y1, .X2 = x2, .Y2 = y2, .Width = CSng(ld.Width.Points), .Color = ld.Color, .Dash = ld.DashStyle})
        End Sub

        Friend Function MeasureText(text As String, font As Font, widthPt As Single, wrap As Boolean) As SizeF
            Return C1PrintDocument.MeasureTextPt(text, font, widthPt, wrap)
        End Function
    End Class

    Public Class C1PrintDocument
        Inherits Component
        Implements ISupportInitialize

        Private _pageLayout As New PageLayout()
        Private ReadOnly _documentInfo As New DocumentInfo()
        Private ReadOnly _style As New Style()
        Private ReadOnly _body As RenderArea
        Private ReadOnly _pages As New PageCollection()
        Private _defaultUnit As UnitTypeEnum = UnitTypeEnum.Inch
        Private _startEnd As Boolean
        Private _direct As Boolean
        Private _ctx As LayoutContext
        Private _directGraphicsBitmap As Bitmap

        Public Event DocumentChanged As EventHandler

        Public Sub New()
            _body = New RenderArea(Me)
            _body.Style.Parent = _style
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        Public ReadOnly Property PageLayout As PageLayout
            Get
                Return _pageLayout
            End Get
        End Property

        Public ReadOnly Property DocumentInfo As DocumentInfo
            Get
                Return _documentInfo
            End Get
        End Property

        ''' <summary>The document's base style (font and text settings every object inherits).</summary>
        Public ReadOnly Property Style As Style
            Get
                Return _style
            End Get
        End Property

        Public ReadOnly Property Body As RenderArea
            Get
                Return _body
            End Get
        End Property

        Public ReadOnly Property Pages As PageCollection
            Get
                Return _pages
            End Get
        End Property

        Public Property DefaultUnit As UnitTypeEnum
            Get
                Return _defaultUnit
            End Get
            Set(value As UnitTypeEnum)
                _defaultUnit = value
            End Set
        End Property

        Public Property AllowNonReflowableDocs As Boolean

        Public ReadOnly Property IsStartEndDocMode As Boolean
            Get
                Return _startEnd
            End Get
        End Property

#Region "units"
        ''' <summary>A length in the document's unit converted to another unit.</summary>
        Public Function ConvertUnit(value As Double, units As UnitTypeEnum) As Double
            Return value * Unit.PointsPer(_defaultUnit) / Unit.PointsPer(ResolveUnit(units))
        End Function

        Public Function ConvertUnit(value As Unit, units As UnitTypeEnum) As Double
            Dim pts As Double
            If value.Units = UnitTypeEnum.Document Then pts = value.Value * Unit.PointsPer(_defaultUnit) Else pts = value.Points
            Return pts / Unit.PointsPer(ResolveUnit(units))
        End Function

        Private Function ResolveUnit(u As UnitTypeEnum) As UnitTypeEnum
            Return If(u = UnitTypeEnum.Document, _defaultUnit, u)
        End Function

        Private Shared _measureBitmap As Bitmap
        Private Shared ReadOnly _measureLock As New Object()

        ''' <summary>Size in points of text in a font, wrapped to a width (points) where asked.</summary>
        Friend Shared Function MeasureTextPt(text As String, font As Font, widthPt As Single, wrap As Boolean) As SizeF
            SyncLock _measureLock
                If _measureBitmap Is Nothing Then _measureBitmap = New Bitmap(1, 1)
                ' Measured in pixels and turned into points (libgdiplus measures in pixels whatever the page unit).
                Using g As Graphics = Graphics.FromImage(_measureBitmap)
                    g.PageUnit = GraphicsUnit.Pixel
                    Dim k As Single = g.DpiX / 72.0F
                    Using sf As StringFormat = GdiCanvas.MakeFormat(AlignHorzEnum.Left, AlignVertEnum.Top, wrap)
                        If String.IsNullOrEmpty(text) Then text = " "
                        Dim s As SizeF = g.MeasureString(text, font, New SizeF(If(wrap, Math.Max(1.0F, widthPt * k), 100000.0F), 100000.0F), sf)
                        Return New SizeF(s.Width / k, Math.Max(s.Height, font.GetHeight(g)) / k)
                    End Using
                End Using
            End SyncLock
        End Function
#End Region

#Region "layout"
        Friend Function AddPage() As Page
            Dim ps As C1PageSettings = _pageLayout.PageSettings
            Dim p As New Page(_pages.Count, New SizeF(CSng(ps.Width.Points), CSng(ps.Height.Points)), ps.Landscape, ps.PaperKind)
            _pages.List.Add(p)
            Return p
        End Function

        Friend Function HeaderHeight(ctx As LayoutContext) As Single
            Dim h As RenderObject = _pageLayout.PageHeader
            If h Is Nothing Then Return 0
            If h.Style.Parent Is Nothing Then h.Style.Parent = _style
            Dim ps As C1PageSettings = _pageLayout.PageSettings
            Return h.MeasureHeight(ctx, h.WidthPt(CSng(ps.Width.Points - ps.LeftMargin.Points - ps.RightMargin.Points)))
        End Function

        Friend Function FooterHeight(ctx As LayoutContext) As Single
            Dim f As RenderObject = _pageLayout.PageFooter
            If f Is Nothing Then Return 0
            If f.Style.Parent Is Nothing Then f.Style.Parent = _style
            Dim ps As C1PageSettings = _pageLayout.PageSettings
            Return f.MeasureHeight(ctx, f.WidthPt(CSng(ps.Width.Points - ps.LeftMargin.Points - ps.RightMargin.Points)))
        End Function

        ''' <summary>Page headers and footers on every page ([PageNo]/[PageCount] are filled when drawn).</summary>
        Private Sub AddHeadersFooters(ctx As LayoutContext)
            Dim ps As C1PageSettings = _pageLayout.PageSettings
            Dim w As Single = CSng(ps.Width.Points - ps.LeftMargin.Points - ps.RightMargin.Points)
            Dim keep As Page = ctx.Page
            For Each p As Page In _pages.List
                ctx.Page = p
                If _pageLayout.PageHeader IsNot Nothing Then
                    Dim h As RenderObject = _pageLayout.PageHeader
                    h.Draw(ctx, New RectangleF(CSng(ps.LeftMargin.Points), CSng(ps.TopMargin.Points), h.WidthPt(w), HeaderHeight(ctx)))
                End If
                If _pageLayout.PageFooter IsNot Nothing Then
                    Dim f As RenderObject = _pageLayout.PageFooter
                    Dim fh As Single = FooterHeight(ctx)
                    f.Draw(ctx, New RectangleF(CSng(ps.LeftMargin.Points), CSng(ps.Height.Points - ps.BottomMargin.Points) - fh, f.WidthPt(w), fh))
                End If
            Next
            ctx.Page = keep
        End Sub

        ''' <summary>Lays the body out into pages (unless the pages were drawn directly between StartDoc and EndDoc).</summary>
        ''' <summary>Set when the body changed since the last layout.</summary>
        Friend Dirty As Boolean

        Public Sub Generate()
            If _startEnd OrElse _direct Then Return
            Dirty = False
            Unit.DocumentUnit = _defaultUnit
            _pages.List.Clear()
            Dim ctx As New LayoutContext(Me)
            ctx.NewPage()
            _body.LayoutInto(ctx)
            AddHeadersFooters(ctx)
            RaiseEvent DocumentChanged(Me, EventArgs.Empty)
        End Sub

        Public Sub Reflow()
            Generate()
        End Sub

        ''' <summary>Empties the document and sets its page layout (paper, margins, header, footer) back as new.</summary>
        Public Sub Clear()
            _pageLayout = New PageLayout()
            _body.Children.Clear()
            _pages.List.Clear()
            _direct = False
            _startEnd = False
            _ctx = Nothing
            RaiseEvent DocumentChanged(Me, EventArgs.Empty)
        End Sub
#End Region

#Region "StartDoc / EndDoc"
        Public Sub StartDoc()
            Unit.DocumentUnit = _defaultUnit
            _pages.List.Clear()
            _startEnd = True
            _direct = True
            _ctx = New LayoutContext(Me)
            _ctx.NewPage()
        End Sub

        Public Sub EndDoc()
            If Not _startEnd Then Return
            AddHeadersFooters(_ctx)
            _startEnd = False
            RaiseEvent DocumentChanged(Me, EventArgs.Empty)
        End Sub

        Public Sub NewPage()
            If _startEnd Then _ctx.NewPage()
        End Sub

        Private ReadOnly Property DirectOrigin As PointF
            Get
                Dim ps As C1PageSettings = _pageLayout.PageSettings
                Return New PointF(CSng(ps.LeftMargin.Points), CSng(ps.TopMargin.Points))
            End Get
        End Property

        ''' <summary>Text at a position of the current page (document units, from the top-left margin).</summary>
        Public Sub RenderDirectText(x As Unit, y As Unit, text As String, width As Unit, height As Unit, textStyle As Style)
            If Not _startEnd Then Return
            Dim st As Style = If(textStyle, _style)
            Dim o As PointF = DirectOrigin
            Dim w As Single = CSng(UnitPt(width))
            Dim h As Single = CSng(If(height.IsAuto, MeasureTextPt(text, st.Font, w, st.WordWrap).Height, UnitPt(height)))
            _ctx.Page.Items.Add(New TextItem With {.Text = If(text, ""), .Font = st.Font, .Color = st.TextColor,
                                .Rect = New RectangleF(o.X + CSng(UnitPt(x)), o.Y + CSng(UnitPt(y)), w, h),
                                .AlignH = st.TextAlignHorz, .AlignV = st.TextAlignVert, .Wrap = st.WordWrap})
        End Sub

        Public Sub RenderDirectText(x As Unit, y As Unit, text As String, width As Unit, textStyle As Style)
            RenderDirectText(x, y, text, width, Unit.Auto, textStyle)
        End Sub

        Public Sub RenderDirectLine(x1 As Unit, y1 As Unit, x2 As Unit, y2 As Unit, lineDef As LineDef)
            If Not _startEnd Then Return
            Dim o As PointF = DirectOrigin
            Dim ld As LineDef = If(lineDef, _style.ShapeLine)
            _ctx.Page.Items.Add(New LineItem With {.X1 = o.X + CSng(UnitPt(x1)), .Y1 = o.Y + CSng(UnitPt(y1)), .X2 = o.X + CSng(UnitPt(x2)), .Y2 = o.Y + CSng(UnitPt(y2)),
                                .Width = CSng(ld.Width.Points), .Color = ld.Color, .Dash = ld.DashStyle})
        End Sub

        Public Sub RenderDirectLine(x1 As Unit, y1 As Unit, x2 As Unit, y2 As Unit)
            RenderDirectLine(x1, y1, x2, y2, Nothing)
        End Sub

        Public Sub RenderDirectRectangle(x As Unit, y As Unit, width As Unit, height As Unit, lineDef As LineDef)
            RenderDirectRectangle(x, y, width, height, lineDef, Color.Empty)
        End Sub

        Public Sub RenderDirectRectangle(x As Unit, y As Unit, width As Unit, height As Unit, lineDef As LineDef, fillColor As Color)
            If Not _startEnd Then Return
            Dim o As PointF = DirectOrigin
            Dim l As Single = o.X + CSng(UnitPt(x)), t As Single = o.Y + CSng(UnitPt(y))
            Dim r As Single = l + CSng(UnitPt(width)), b As Single = t + CSng(UnitPt(height))
            If fillColor.A > 0 Then _ctx.Page.Items.Add(New FillItem With {.Rect = RectangleF.FromLTRB(l, t, r, b), .Color = fillColor})
            Dim ld As LineDef = If(lineDef, _style.ShapeLine)
            _ctx.AddLine(ld, l, t, r, t)
            _ctx.AddLine(ld, r, t, r, b)
            _ctx.AddLine(ld, r, b, l, b)
            _ctx.AddLine(ld, l, b, l, t)
        End Sub

        Public Sub RenderDirectImage(x As Unit, y As Unit, image As Image, width As Unit, height As Unit, align As ImageAlign)
            If Not _startEnd OrElse image Is Nothing Then Return
            Dim o As PointF = DirectOrigin
            Dim rect As New RectangleF(o.X + CSng(UnitPt(x)), o.Y + CSng(UnitPt(y)), CSng(UnitPt(width)), CSng(UnitPt(height)))
            If width.IsAuto Then rect.Width = image.Width * 72.0F / image.HorizontalResolution
            If height.IsAuto Then rect.Height = image.Height * 72.0F / image.VerticalResolution
            Dim a As ImageAlign = If(align, ImageAlign.Default)
            Dim w As Single = image.Width * 72.0F / Math.Max(1.0F, image.HorizontalResolution)
            Dim h As Single = image.Height * 72.0F / Math.Max(1.0F, image.VerticalResolution)
            If a.BestFit OrElse a.StretchHorz OrElse a.StretchVert Then
                If a.KeepAspectRatio Then
                    Dim f As Single = Math.Min(rect.Width / Math.Max(1.0F, w), rect.Height / Math.Max(1.0F, h))
                    If Not a.BestFit AndAlso f > 1 AndAlso Not (a.StretchHorz OrElse a.StretchVert) Then f = 1
                    w *= f : h *= f
                Else
                    If a.BestFit OrElse a.StretchHorz Then w = rect.Width
                    If a.BestFit OrElse a.StretchVert Then h = rect.Height
                End If
            End If
            Dim ix As Single = rect.X, iy As Single = rect.Y
            If a.AlignHorz = ImageAlignHorzEnum.Center Then ix += (rect.Width - w) / 2
            If a.AlignHorz = ImageAlignHorzEnum.Right Then ix += rect.Width - w
            If a.AlignVert = ImageAlignVertEnum.Center Then iy += (rect.Height - h) / 2
            If a.AlignVert = ImageAlignVertEnum.Bottom Then iy += rect.Height - h
            _ctx.Page.Items.Add(New ImageItem With {.Image = CType(image.Clone(), Image), .Rect = New RectangleF(ix, iy, w, h)})
        End Sub

        Public Sub RenderDirectImage(x As Unit, y As Unit, image As Image, width As Unit, height As Unit)
            RenderDirectImage(x, y, image, width, height, Nothing)
        End Sub

        Private Function UnitPt(u As Unit) As Double
            If u.IsAuto Then Return 0
            If u.Units = UnitTypeEnum.Document Then Return u.Value * Unit.PointsPer(_defaultUnit)
            Return u.Points
        End Function

        ''' <summary>Starts drawing through a Graphics (here used to measure text); End closes it.</summary>
        Public Sub RenderDirectGraphicsBegin(x As Unit, y As Unit)
            ' The position and size given to RenderDirectGraphicsBegin are ignored in this stub,
            ' and nothing drawn on CurrentDirectGraphics ever reaches a page. ComponentOne, by
            ' contrast, places what is drawn between RenderDirectGraphicsBegin and
            ' RenderDirectGraphicsEnd on the current page at that position.
            If _directGraphicsBitmap Is Nothing Then _directGraphicsBitmap = New Bitmap(1, 1)
        End Sub

        Public Sub RenderDirectGraphicsBegin(x As Unit, y As Unit, width As Unit, height As Unit)
            RenderDirectGraphicsBegin(x, y)
        End Sub

        ''' <summary>
        ''' The body is empty in this stub. In ComponentOne, this call ends the direct graphics
        ''' drawing and adds it to the page.
        ''' </summary>
        Public Sub RenderDirectGraphicsEnd()
        End Sub

        ''' <summary>A Graphics for measuring at screen resolution (a new one each time; the caller may dispose it).</summary>
        Public ReadOnly Property CurrentDirectGraphics As Graphics
            Get
                ' Each call builds a new Graphics on a 1×1 bitmap, so anything drawn on it is lost
                ' and only measuring works. In ComponentOne, this Graphics draws onto the page.
                If _directGraphicsBitmap Is Nothing Then _directGraphicsBitmap = New Bitmap(1, 1)
                Return Graphics.FromImage(_directGraphicsBitmap)
            End Get
        End Property

        ''' <summary>Adds an object below what is there (to the body outside StartDoc/EndDoc).</summary>
        Public Sub RenderBlock(ro As RenderObject)
            If ro Is Nothing Then Return
            If _startEnd Then
                If ro.Style.Parent Is Nothing Then ro.Style.Parent = _style
                ro.Document = Me
                ro.LayoutInto(_ctx)
            Else
                _body.Children.Add(ro)
            End If
        End Sub

        ''' <summary>Text in the document's font with a font style, as a paragraph of its own.</summary>
        Public Sub RenderInlineText(text As String, fontStyle As FontStyle)
            ' In ComponentOne, inline text continues the current paragraph. Here, each call
            ' instead adds a separate RenderText block, so consecutive calls start new lines.
            Dim rt As New RenderText(Me, text)
            Dim f As Font = _style.Font
            rt.Style.Font = New Font(f.FontFamily, f.SizeInPoints, fontStyle, GraphicsUnit.Point, f.GdiCharSet)
            RenderBlock(rt)
        End Sub
#End Region

#Region "printing"
        Private Sub EnsurePages()
            If _pages.Count = 0 AndAlso Not _startEnd Then Generate()
        End Sub

        Public Function Print() As Boolean
            Return Print(New PrinterSettings(), Nothing, Nothing, False)
        End Function

        Public Function Print(printerSettings As PrinterSettings) As Boolean
            Dim range As OutputRange = Nothing
            If printerSettings IsNot Nothing AndAlso printerSettings.PrintRange = PrintRange.SomePages Then range = New OutputRange(printerSettings.FromPage, printerSettings.ToPage)
            Return Print(printerSettings, Nothing, range, False)
        End Function

        Public Function Print(printerSettings As PrinterSettings, pageSettings As PageSettings, showProgress As Boolean) As Boolean
            Return Print(printerSettings, pageSettings, Nothing, showProgress)
        End Function

        ''' <summary>Sends the pages (those of the range, where given) to the printer.</summary>
        Public Function Print(printerSettings As PrinterSettings, pageSettings As PageSettings, outputRange As OutputRange, showProgress As Boolean) As Boolean
            ' The showProgress argument is never read in this stub, so no progress dialog is
            ' shown, unlike ComponentOne, which shows one when it is true. The pageSettings
            ' argument is not used either.
            Generate()
            EnsurePages()
            Dim pagesToPrint As New List(Of Page)
            For Each p As Page In _pages.List
                If outputRange Is Nothing OrElse outputRange.Contains(p.PageNo) Then pagesToPrint.Add(p)
            Next
            If pagesToPrint.Count = 0 Then Return False
            Return PrintPages(Me, pagesToPrint, printerSettings, _pages.Count)
        End Function

        Friend Shared Function PrintPages(doc As C1PrintDocument, pagesToPrint As List(Of Page), printerSettings As PrinterSettings, pageCount As Integer) As Boolean
            Using pd As New PrintDocument()
                If printerSettings IsNot Nothing Then pd.PrinterSettings = CType(printerSettings.Clone(), PrinterSettings)
                pd.PrinterSettings.PrintRange = PrintRange.AllPages
                pd.DocumentName = If(doc IsNot Nothing AndAlso doc.DocumentInfo.Title <> "", doc.DocumentInfo.Title, "C1PrintDocument")
                pd.PrintController = New StandardPrintController()
                Dim idx As Integer = 0
                ' Mono takes the job's page size from the default page settings, the first page's. Mono lists
                ' every CUPS paper as Custom, so a paper of the page's size (hundredths of an inch) is taken too.
                ' A landscape page is given as a paper of its own shape, not as Landscape: Mono would both turn the
                ' paper and ask CUPS for "landscape", and pstops turns each page once more (only the first page's
                ' own page-size change undoes it).
                Dim setPage As Action(Of PageSettings, Page) = Sub(pgs, pg)
                                                                   pgs.Landscape = False
                                                                   Dim w As Single = Math.Min(pg.SizePt.Width, pg.SizePt.Height) / 0.72F, h As Single = Math.Max(pg.SizePt.Width, pg.SizePt.Height) / 0.72F
                                                                   Try
                                                                       For Each ps As PaperSize In pgs.PrinterSettings.PaperSizes
                                                                           If ps.Kind = pg.PaperKind OrElse Math.Abs(ps.Width - w) + Math.Abs(ps.Height - h) < 10 Then pgs.PaperSize = ps : Exit For
                                                                       Next
                                                                   Catch
                                                                   End Try
                                                                   If pg.Landscape Then pgs.PaperSize = New PaperSize(pgs.PaperSize.PaperName, CInt(h), CInt(w))
                                                               End Sub
                setPage(pd.DefaultPageSettings, pagesToPrint(0))
                AddHandler pd.QueryPageSettings, Sub(s, e)
                                                     If idx < pagesToPrint.Count Then setPage(e.PageSettings, pagesToPrint(idx))
                                                 End Sub
                AddHandler pd.PrintPage, Sub(s, e)
                                             Dim g As Graphics = e.Graphics
                                             g.PageUnit = GraphicsUnit.Point
                                             g.SmoothingMode = SmoothingMode.HighQuality
                                             g.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
                                             Try
                                                 If Not pd.OriginAtMargins Then g.TranslateTransform(-e.PageSettings.HardMarginX * 0.72F, -e.PageSettings.HardMarginY * 0.72F)
                                             Catch
                                             End Try
                                             ' libgdiplus may lay text out larger than the page unit asks for: measure it and
                                             ' make up for it.
                                             Dim inflation As Single = 1.0F
                                             Try
                                                 Using f As New Font(FontFamily.GenericSansSerif, 20.0F, FontStyle.Regular, GraphicsUnit.Point)
                                                     Dim asked As Single = MeasureTextPt("MMMMMMMMMM", f, 100000.0F, False).Width
                                                     Using sf As StringFormat = GdiCanvas.MakeFormat(AlignHorzEnum.Left, AlignVertEnum.Top, False)
                                                         Dim got As Single = g.MeasureString("MMMMMMMMMM", f, New SizeF(100000.0F, 100000.0F), sf).Width
                                                         If asked > 0 AndAlso got > 0 Then inflation = got / asked
                                                     End Using
                                                 End Using
                                             Catch
                                             End Try
                                             If inflation < 0.5F OrElse inflation > 3.0F Then inflation = 1.0F
                                             pagesToPrint(idx).DrawToPoints(g, pageCount, inflation)
                                             idx += 1
                                             e.HasMorePages = idx < pagesToPrint.Count
                                         End Sub
                pd.Print()
            End Using
            Return True
        End Function

        ''' <summary>Shows the print dialog and prints the pages chosen there.</summary>
        Public Function PrintDialog() As Boolean
            Using dlg As New System.Windows.Forms.PrintDialog()
                dlg.AllowSomePages = True
                dlg.UseEXDialog = True
                Generate()
                dlg.PrinterSettings.MinimumPage = 1
                dlg.PrinterSettings.MaximumPage = Math.Max(1, _pages.Count)
                dlg.PrinterSettings.FromPage = 1
                dlg.PrinterSettings.ToPage = Math.Max(1, _pages.Count)
                If dlg.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Return False
                Return Print(dlg.PrinterSettings)
            End Using
        End Function
#End Region

    End Class

End Namespace
