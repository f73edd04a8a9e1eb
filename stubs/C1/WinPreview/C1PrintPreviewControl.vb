' Stand-in for ComponentOne C1.Win.C1Preview: C1PrintPreviewControl (tool bars, preview pane, status bar),
' C1PreviewPane (shows the pages of a C1PrintDocument, zooms, prints, exports to PDF) and the settings types.

Namespace C1.Win.C1Preview

    ''' <summary>
    ''' Imitates a print preview. C1PrintPreviewControl stacks a flow panel of tool bars, a hidden
    ''' navigation panel, a C1PreviewPane and a status strip, and WireActions routes tool bar clicks
    ''' to the pane's StartPageIdx, ZoomFactor, ViewMode, Update and print members, or to dialogs.
    ''' The pane's RefreshPages lays out one pixel rectangle per page at 96 dpi times the zoom, and
    ''' every change of document, zoom or view mode calls it. OnPaint then draws the visible
    ''' rectangles from a small bitmap cache. The pane's PagesChanged, StartPageIdxChanged and
    ''' ZoomFactorChanged events feed back into the page number box, the page count and the zoom
    ''' text.
    ''' </summary>
    <Flags()> Public Enum C1PreviewActionFlags
        None = 0
        All = &H7FFFFFF
    End Enum

    <Flags()> Public Enum HideMarginsFlags
        None = 0
    End Enum

    <Flags()> Public Enum ShowRulersFlags
        None = 0
    End Enum

    Public Enum PreviewViewMode
        [Single] = 0
        Continuous = 1
        Facing = 2
        FacingContinuous = 3
    End Enum

    ''' <summary>One export format the preview offers (designer data).</summary>
    Public Class ExporterOptions
        Public Property ProviderName As String
        Public Property FormTypeName As String
        Public Property Enabled As Boolean
        Public Property ShowOptions As Boolean
        Public Property OpenDocument As Boolean

        Public Sub New(providerName As String, formTypeName As String, enabled As Boolean, showOptions As Boolean, openDocument As Boolean)
            Me.ProviderName = providerName : Me.FormTypeName = formTypeName
            Me.Enabled = enabled : Me.ShowOptions = showOptions : Me.OpenDocument = openDocument
        End Sub
    End Class

    Public Class ExportOptions
        Public Property Content As ExporterOptions() = New ExporterOptions() {}
    End Class

    Public Class HistoryOptions
        Public Property MaxHistoryLength As Integer = 10
    End Class

    ''' <summary>The pane that shows the document's pages.</summary>
    Public Class C1PreviewPane
        Inherits ScrollableControl
        Implements ISupportInitialize

        Private _document As Object
        Private _printerSettings As New PrinterSettings()
        Private _pageSettings As PageSettings
        Private _startPageIdx As Integer
        Private _zoom As Single = 1.0F
        Private _viewMode As PreviewViewMode = PreviewViewMode.Continuous
        Private ReadOnly _exportOptions As New ExportOptions()
        Private ReadOnly _historyOptions As New HistoryOptions()
        Private _pageRects As New List(Of RectangleF)

        Public Event StartPageIdxChanged As EventHandler
        Public Event ZoomFactorChanged As EventHandler
        Public Event PagesChanged As EventHandler

        Public Sub New()
            SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw Or ControlStyles.Selectable, True)
            AutoScroll = True
            BackColor = SystemColors.AppWorkspace
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        Public Property HideMargins As HideMarginsFlags
        Public Property ShowRulers As ShowRulersFlags
        Public Property ShowToolTips As Boolean = True
        Public Property IntegrateExternalTools As Boolean
        Public Property SidesPadding As Size = New Size(10, 10)

        Public ReadOnly Property ExportOptions As ExportOptions
            Get
                Return _exportOptions
            End Get
        End Property

        Public ReadOnly Property HistoryOptions As HistoryOptions
            Get
                Return _historyOptions
            End Get
        End Property

        Public Property PrinterSettings As PrinterSettings
            Get
                Return _printerSettings
            End Get
            Set(value As PrinterSettings)
                _printerSettings = value
                _pageSettings = Nothing
            End Set
        End Property

        ''' <summary>Page settings of the printer the pane prints to.</summary>
        Public Property PageSettings As PageSettings
            Get
                If _pageSettings Is Nothing Then _pageSettings = If(_printerSettings IsNot Nothing, _printerSettings.DefaultPageSettings, New PageSettings())
                Return _pageSettings
            End Get
            Set(value As PageSettings)
                _pageSettings = value
            End Set
        End Property

        ''' <summary>The C1PrintDocument shown.</summary>
        Public Property Document As Object
            Get
                Return _document
            End Get
            Set(value As Object)
                Dim old As C1Doc = TryCast(_document, C1Doc)
                If old IsNot Nothing Then RemoveHandler old.DocumentChanged, AddressOf Document_Changed
                _document = value
                Dim d As C1Doc = TryCast(value, C1Doc)
                If d IsNot Nothing Then AddHandler d.DocumentChanged, AddressOf Document_Changed
                _startPageIdx = 0
                RefreshPages()
            End Set
        End Property

        Private Sub Document_Changed(sender As Object, e As EventArgs)
            RefreshPages()
        End Sub

        Private ReadOnly Property Doc As C1Doc
            Get
                Return TryCast(_document, C1Doc)
            End Get
        End Property

        Public ReadOnly Property Pages As IList(Of C1Page)
            Get
                If Doc Is Nothing Then Return New List(Of C1Page)()
                Return Doc.Pages.List
            End Get
        End Property

        ''' <summary>Index of the page shown at the top of the pane.</summary>
        Public Property StartPageIdx As Integer
            Get
                Return _startPageIdx
            End Get
            Set(value As Integer)
                value = Math.Max(0, Math.Min(value, Pages.Count - 1))
                _startPageIdx = value
                If value < _pageRects.Count Then AutoScrollPosition = New Point(0, CInt(_pageRects(value).Y) - SidesPadding.Height)
                Invalidate()
                RaiseEvent StartPageIdxChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property ZoomFactor As Single
            Get
                Return _zoom
            End Get
            Set(value As Single)
                _zoom = Math.Max(0.1F, Math.Min(8.0F, value))
                RefreshPages()
                RaiseEvent ZoomFactorChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property ViewMode As PreviewViewMode
            Get
                Return _viewMode
            End Get
            Set(value As PreviewViewMode)
                _viewMode = value
                RefreshPages()
            End Set
        End Property

        Public Sub DoZoomIn()
            ZoomFactor = _zoom * 1.25F
        End Sub

        Public Sub DoZoomOut()
            ZoomFactor = _zoom / 1.25F
        End Sub

        ''' <summary>Lays the document out again where it is built from a body, and repaints.</summary>
        Public Shadows Sub Update()
            If Doc IsNot Nothing AndAlso Not Doc.IsStartEndDocMode Then Doc.Generate()
            RefreshPages()
            MyBase.Update()
        End Sub

        Public Overrides Sub Refresh()
            RefreshPages()
            MyBase.Refresh()
        End Sub

        Friend Sub RefreshPages()
            ClearPageImages()
            If Doc IsNot Nothing AndAlso Doc.Pages.Count = 0 AndAlso Not Doc.IsStartEndDocMode Then Doc.Generate()
            ' Page rectangles in pixels: one column (single/continuous) or two (facing).
            _pageRects = New List(Of RectangleF)
            Dim dpi As Single = 96.0F
            Dim pad As Size = SidesPadding
            Dim y As Single = pad.Height
            Dim maxW As Single = 0
            Dim pgs As IList(Of C1Page) = Me.Pages
            ' In this stub, Single is laid out exactly like Continuous, and Facing like
            ' FacingContinuous, so every mode scrolls through all the pages. In the library, the
            ' non-continuous modes show one page or one pair of pages at a time.
            Dim facing As Boolean = _viewMode = PreviewViewMode.Facing OrElse _viewMode = PreviewViewMode.FacingContinuous
            Dim i As Integer = 0
            While i < pgs.Count
                Dim p As C1Page = pgs(i)
                Dim w As Single = p.SizePt.Width / 72.0F * dpi * _zoom
                Dim h As Single = p.SizePt.Height / 72.0F * dpi * _zoom
                _pageRects.Add(New RectangleF(pad.Width, y, w, h))
                Dim rowW As Single = w, rowH As Single = h
                If facing AndAlso i + 1 < pgs.Count Then
                    Dim p2 As C1Page = pgs(i + 1)
                    Dim w2 As Single = p2.SizePt.Width / 72.0F * dpi * _zoom
                    Dim h2 As Single = p2.SizePt.Height / 72.0F * dpi * _zoom
                    _pageRects.Add(New RectangleF(pad.Width + w + pad.Width, y, w2, h2))
                    rowW = w + pad.Width + w2 : rowH = Math.Max(h, h2)
                    i += 1
                End If
                maxW = Math.Max(maxW, rowW)
                y += rowH + pad.Height
                i += 1
            End While
            AutoScrollMinSize = New Size(CInt(maxW + 2 * pad.Width), CInt(y))
            If _startPageIdx >= pgs.Count Then _startPageIdx = Math.Max(0, pgs.Count - 1)
            Invalidate()
            RaiseEvent PagesChanged(Me, EventArgs.Empty)
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            If Doc IsNot Nothing AndAlso Doc.Dirty AndAlso Not Doc.IsStartEndDocMode Then Doc.Generate() : RefreshPages()
            Dim g As Graphics = e.Graphics
            g.Clear(BackColor)
            Dim pgs As IList(Of C1Page) = Me.Pages
            Dim off As Point = AutoScrollPosition
            ' Centre the pages horizontally when the pane is wider than them.
            Dim extraX As Single = Math.Max(0, (ClientSize.Width - AutoScrollMinSize.Width) / 2.0F)
            For i As Integer = 0 To Math.Min(pgs.Count, _pageRects.Count) - 1
                Dim r As RectangleF = _pageRects(i)
                r.Offset(off.X + extraX, off.Y)
                If r.Bottom < 0 OrElse r.Top > ClientSize.Height Then Continue For
                g.FillRectangle(Brushes.DimGray, r.X + 3, r.Y + 3, r.Width, r.Height)
                g.FillRectangle(Brushes.White, r)
                g.DrawRectangle(Pens.Black, r.X, r.Y, r.Width, r.Height)
                Dim img As Bitmap = PageImage(i, pgs(i), pgs.Count, Size.Ceiling(r.Size))
                g.DrawImage(img, New Rectangle(CInt(r.X), CInt(r.Y), img.Width, img.Height))
            Next
            MyBase.OnPaint(e)
        End Sub

        Private ReadOnly _pageImages As New Dictionary(Of Integer, Bitmap)

        ''' <summary>The page drawn at the pane's zoom (kept for the pages in view).</summary>
        Private Function PageImage(index As Integer, p As C1Page, pageCount As Integer, size As Size) As Bitmap
            Dim bmp As Bitmap = Nothing
            If _pageImages.TryGetValue(index, bmp) AndAlso bmp.Size = size Then Return bmp
            If bmp IsNot Nothing Then bmp.Dispose()
            If _pageImages.Count > 8 Then ClearPageImages()
            bmp = New Bitmap(Math.Max(1, size.Width), Math.Max(1, size.Height))
            Using g As Graphics = Graphics.FromImage(bmp)
                g.Clear(Color.White)
                g.PageUnit = GraphicsUnit.Pixel
                g.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
                p.DrawTo(g, pageCount, size.Width / p.SizePt.Width)
            End Using
            _pageImages(index) = bmp
            Return bmp
        End Function

        Private Sub ClearPageImages()
            For Each b As Bitmap In _pageImages.Values
                b.Dispose()
            Next
            _pageImages.Clear()
        End Sub

        Protected Overrides Sub OnScroll(se As ScrollEventArgs)
            MyBase.OnScroll(se)
            UpdateStartPageFromScroll()
            Invalidate()
        End Sub

        Protected Overrides Sub OnMouseWheel(e As MouseEventArgs)
            MyBase.OnMouseWheel(e)
            UpdateStartPageFromScroll()
            Invalidate()
        End Sub

        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            Focus()
        End Sub

        Private Sub UpdateStartPageFromScroll()
            Dim top As Single = -AutoScrollPosition.Y
            For i As Integer = 0 To _pageRects.Count - 1
                If _pageRects(i).Bottom > top + 1 Then
                    If _startPageIdx <> i Then
                        _startPageIdx = i
                        RaiseEvent StartPageIdxChanged(Me, EventArgs.Empty)
                    End If
                    Exit For
                End If
            Next
        End Sub

        Protected Overrides Sub OnResize(e As EventArgs)
            MyBase.OnResize(e)
            Invalidate()
        End Sub

        ''' <summary>Prints every page to the pane's printer.</summary>
        Public Sub Print()
            If Doc IsNot Nothing Then Doc.Print(_printerSettings)
        End Sub

        ''' <summary>Prints the given pages (1-based page numbers) to the named printer.</summary>
        Public Sub Print(printerName As String, pageNumbers As Integer())
            If Doc Is Nothing Then Return
            Dim ps As PrinterSettings = CType(If(_printerSettings, New PrinterSettings()).Clone(), PrinterSettings)
            If Not String.IsNullOrEmpty(printerName) Then ps.PrinterName = printerName
            Dim list As New List(Of C1Page)
            For Each n As Integer In If(pageNumbers, New Integer() {})
                If n >= 1 AndAlso n <= Doc.Pages.Count Then list.Add(Doc.Pages(n - 1))
            Next
            If list.Count > 0 Then C1Doc.PrintPages(Doc, list, ps, Doc.Pages.Count)
        End Sub

        ''' <summary>Index of the first page holding the text after (or before) a page, or -1.</summary>
        Friend Function FindText(text As String, fromPage As Integer, forward As Boolean, matchCase As Boolean, wholeWord As Boolean) As Integer
            If Doc Is Nothing OrElse String.IsNullOrEmpty(text) Then Return -1
            Dim n As Integer = Doc.Pages.Count
            For k As Integer = 1 To n
                Dim i As Integer = If(forward, (fromPage + k) Mod n, ((fromPage - k) Mod n + n) Mod n)
                If Doc.Pages(i).ContainsText(text, matchCase, wholeWord) Then Return i
            Next
            Return -1
        End Function
    End Class

    ''' <summary>The tool bars of the preview control; every item is a ToolStrip item the forms may restyle.</summary>
    Public Class PreviewToolBars
        Public ReadOnly File As New FileToolBar()
        Public ReadOnly Navigation As New NavigationToolBar()
        Public ReadOnly Page As New PageToolBar()
        Public ReadOnly Search As New SearchToolBar()
        Public ReadOnly Text As New TextToolBar()
        Public ReadOnly Zoom As New ZoomToolBar()

        Friend ReadOnly Iterator Property All As IEnumerable(Of ToolStrip)
            Get
                Yield File.ToolStrip
                Yield Navigation.ToolStrip
                Yield Zoom.ToolStrip
                Yield Page.ToolStrip
                Yield Text.ToolStrip
                Yield Search.ToolStrip
            End Get
        End Property
    End Class

    Public MustInherit Class PreviewToolBar
        Public ReadOnly ToolStrip As New ToolStrip() With {.GripStyle = ToolStripGripStyle.Visible, .Dock = DockStyle.None}

        Protected Shared Function Button(name As String, text As String) As ToolStripButton
            Return New ToolStripButton(text) With {.Name = name, .DisplayStyle = ToolStripItemDisplayStyle.ImageAndText, .ToolTipText = text}
        End Function
    End Class

    Public Class FileToolBar
        Inherits PreviewToolBar
        Public ReadOnly Open As ToolStripButton = Button("btnFileOpen", "Open")
        Public ReadOnly PageSetup As ToolStripButton = Button("btnPageSetup", "Page Setup")
        Public ReadOnly Print As ToolStripButton = Button("btnPrint", "Print")
        Public ReadOnly Reflow As ToolStripButton = Button("btnReflow", "Reflow")
        Public ReadOnly Save As ToolStripButton = Button("btnFileSave", "Save")

        Public Sub New()
            ToolStrip.Items.AddRange(New ToolStripItem() {Open, PageSetup, Print, Reflow, Save})
        End Sub
    End Class

    Public Class NavigationToolBar
        Inherits PreviewToolBar
        Public ReadOnly GoFirst As ToolStripButton = Button("btnGoFirst", "First")
        Public ReadOnly GoPrev As ToolStripButton = Button("btnGoPrev", "Previous")
        Public ReadOnly GoNext As ToolStripButton = Button("btnGoNext", "Next")
        Public ReadOnly GoLast As ToolStripButton = Button("btnGoLast", "Last")
        ''' <summary>
        ''' WireActions attaches no handler to Back or Forward, so this stub keeps no page history
        ''' and HistoryOptions has no effect. The library's preview steps through the visited pages
        ''' with these buttons.
        ''' </summary>
        Public ReadOnly HistoryPrev As ToolStripButton = Button("btnHistoryPrev", "Back")
        Public ReadOnly HistoryNext As ToolStripButton = Button("btnHistoryNext", "Forward")
        Public ReadOnly LblPage As New ToolStripLabel("Page") With {.Name = "lblPage"}
        Public ReadOnly PageNo As New ToolStripTextBox() With {.Name = "txtPageNo", .Size = New Size(34, 25), .Text = "1"}
        Public ReadOnly LblOfPages As New ToolStripLabel("of 0") With {.Name = "lblOfPages"}
        Public Property ToolTipPageNo As ToolTip

        Public Sub New()
            ToolStrip.Items.AddRange(New ToolStripItem() {GoFirst, GoPrev, LblPage, PageNo, LblOfPages, GoNext, GoLast, HistoryPrev, HistoryNext})
        End Sub
    End Class

    Public Class PageToolBar
        Inherits PreviewToolBar
        Public ReadOnly [Single] As ToolStripButton = Button("btnPageSingle", "Single page")
        Public ReadOnly Continuous As ToolStripButton = Button("btnPageContinuous", "Continuous")
        Public ReadOnly Facing As ToolStripButton = Button("btnPageFacing", "Facing")
        Public ReadOnly FacingContinuous As ToolStripButton = Button("btnPageFacingContinuous", "Facing continuous")

        Public Sub New()
            ToolStrip.Items.AddRange(New ToolStripItem() {[Single], Continuous, Facing, FacingContinuous})
        End Sub
    End Class

    Public Class SearchToolBar
        Inherits PreviewToolBar
        Public ReadOnly CloseSearch As ToolStripButton = Button("btnCloseSearch", "Close")
        Public ReadOnly SearchLabel As New ToolStripLabel("Find:") With {.Name = "lblSearch"}
        Public ReadOnly SearchText As New ToolStripTextBox() With {.Name = "txtSearchText"}
        Public ReadOnly SearchNext As ToolStripButton = Button("btnSearchNext", "Next")
        Public ReadOnly SearchPrevious As ToolStripButton = Button("btnSearchPrevious", "Previous")
        Public ReadOnly MatchCase As ToolStripButton = Button("btnMatchCase", "Match case")
        Public ReadOnly MatchWholeWord As ToolStripButton = Button("btnMatchWholeWord", "Whole word")

        Public Sub New()
            MatchCase.CheckOnClick = True
            MatchWholeWord.CheckOnClick = True
            ToolStrip.Items.AddRange(New ToolStripItem() {CloseSearch, SearchLabel, SearchText, SearchPrevious, SearchNext, MatchCase, MatchWholeWord})
            ToolStrip.Visible = False
        End Sub
    End Class

    Public Class TextToolBar
        Inherits PreviewToolBar
        ''' <summary>
        ''' Hand and Select text have no handlers here, so clicking them changes nothing. In the
        ''' library's preview, they switch the mouse tool.
        ''' </summary>
        Public ReadOnly Hand As ToolStripButton = Button("btnHandTool", "Hand")
        Public ReadOnly SelectText As ToolStripButton = Button("btnSelectTextTool", "Select text")
        Public ReadOnly Find As ToolStripButton = Button("btnFind", "Find")

        Public Sub New()
            ToolStrip.Items.AddRange(New ToolStripItem() {Hand, SelectText, Find})
        End Sub
    End Class

    Public Class ZoomToolBar
        Inherits PreviewToolBar
        Public ReadOnly ZoomOut As ToolStripButton = Button("btnZoomOut", "Zoom out")
        Public ReadOnly ZoomIn As ToolStripButton = Button("btnZoomIn", "Zoom in")
        Public ReadOnly ZoomFactor As New ToolStripTextBox() With {.Name = "txtZoomFactor", .AutoSize = False, .Size = New Size(45, 25), .Text = "100%"}
        Public ReadOnly DropZoomFactor As New ToolStripDropDownButton() With {.Name = "dropZoomFactor"}
        Public ReadOnly ZoomTool As New ToolStripSplitButton() With {.Name = "btnZoomTool"}
        Public ReadOnly ZoomInTool As New ToolStripMenuItem("Zoom in tool") With {.Name = "itemZoomInTool"}
        Public ReadOnly ZoomOutTool As New ToolStripMenuItem("Zoom out tool") With {.Name = "itemZoomOutTool"}
        Public Property ToolTipZoomFactor As ToolTip

        Public Sub New()
            For Each z As Integer In New Integer() {50, 75, 100, 150, 200}
                DropZoomFactor.DropDownItems.Add(z & "%")
            Next
            ZoomTool.DropDownItems.AddRange(New ToolStripItem() {ZoomInTool, ZoomOutTool})
            ToolStrip.Items.AddRange(New ToolStripItem() {ZoomOut, ZoomIn, ZoomFactor, DropZoomFactor, ZoomTool})
        End Sub
    End Class

    ''' <summary>A print preview: tool bars above the pane, a status bar below.</summary>
    Public Class C1PrintPreviewControl
        Inherits UserControl
        Implements ISupportInitialize

        Private ReadOnly _pane As New C1PreviewPane() With {.Dock = DockStyle.Fill}
        Private ReadOnly _toolBars As New PreviewToolBars()
        Private ReadOnly _toolPanel As New FlowLayoutPanel() With {.Dock = DockStyle.Top, .AutoSize = True, .WrapContents = True, .AutoSizeMode = AutoSizeMode.GrowAndShrink}
        Private ReadOnly _status As New StatusStrip() With {.Dock = DockStyle.Bottom}
        Private ReadOnly _statusLabel As New ToolStripStatusLabel()
        Private ReadOnly _navPanel As New Panel() With {.Dock = DockStyle.Left, .Width = 0, .Visible = False}
        Private _actions As C1PreviewActionFlags = C1PreviewActionFlags.All

        Public Sub New()
            _status.Items.Add(_statusLabel)
            For Each ts As ToolStrip In _toolBars.All
                _toolPanel.Controls.Add(ts)
            Next
            Controls.Add(_pane)
            Controls.Add(_navPanel)
            Controls.Add(_toolPanel)
            Controls.Add(_status)
            WireActions()
            AddHandler _pane.PagesChanged, Sub(s, e) UpdatePageInfo()
            AddHandler _pane.StartPageIdxChanged, Sub(s, e) UpdatePageInfo()
            AddHandler _pane.ZoomFactorChanged, Sub(s, e) _toolBars.Zoom.ZoomFactor.Text = CInt(_pane.ZoomFactor * 100) & "%"
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            UpdatePageInfo()
        End Sub

        Public ReadOnly Property PreviewPane As C1PreviewPane
            Get
                Return _pane
            End Get
        End Property

        Public ReadOnly Property ToolBars As PreviewToolBars
            Get
                Return _toolBars
            End Get
        End Property

        Public Property AvailablePreviewActions As C1PreviewActionFlags
            Get
                Return _actions
            End Get
            Set(value As C1PreviewActionFlags)
                ' The flags are only stored here, and no tool bar item is hidden or disabled by
                ' them. In the library, clearing a flag removes that action from the preview.
                _actions = value
            End Set
        End Property

        Public Property StatusBarVisible As Boolean
            Get
                Return _status.Visible
            End Get
            Set(value As Boolean)
                _status.Visible = value
            End Set
        End Property

        Public Property NavigationPanelVisible As Boolean
            Get
                Return _navPanel.Visible
            End Get
            Set(value As Boolean)
                _navPanel.Visible = value
            End Set
        End Property

        Protected Overrides Sub OnLoad(e As EventArgs)
            MyBase.OnLoad(e)
            ' Text given to the tool bar's text boxes before they were shown does not show under Mono: give it again.
            BeginInvoke(New MethodInvoker(AddressOf UpdatePageInfo))
        End Sub

        Private Sub UpdatePageInfo()
            Dim n As Integer = _pane.Pages.Count
            _toolBars.Navigation.PageNo.Text = ""
            _toolBars.Navigation.PageNo.Text = If(n = 0, "", (_pane.StartPageIdx + 1).ToString())
            _toolBars.Navigation.LblOfPages.Text = "/ " & n
            _statusLabel.Text = If(n = 0, "", String.Format("{0} / {1}", _pane.StartPageIdx + 1, n))
        End Sub

        Private Sub WireActions()
            Dim tb As PreviewToolBars = _toolBars
            AddHandler tb.Navigation.GoFirst.Click, Sub(s, e) _pane.StartPageIdx = 0
            AddHandler tb.Navigation.GoPrev.Click, Sub(s, e) _pane.StartPageIdx = _pane.StartPageIdx - 1
            AddHandler tb.Navigation.GoNext.Click, Sub(s, e) _pane.StartPageIdx = _pane.StartPageIdx + 1
            AddHandler tb.Navigation.GoLast.Click, Sub(s, e) _pane.StartPageIdx = _pane.Pages.Count - 1
            AddHandler tb.Navigation.PageNo.KeyDown, Sub(s, e)
                                                         If e.KeyCode = Keys.Enter Then
                                                             Dim n As Integer
                                                             If Integer.TryParse(tb.Navigation.PageNo.Text, n) Then _pane.StartPageIdx = n - 1
                                                             e.SuppressKeyPress = True
                                                         End If
                                                     End Sub
            AddHandler tb.Zoom.ZoomIn.Click, Sub(s, e) _pane.DoZoomIn()
            AddHandler tb.Zoom.ZoomOut.Click, Sub(s, e) _pane.DoZoomOut()
            ' Picking the zoom-in or zoom-out tool zooms by one step at once here. In the library,
            ' these items choose a mouse tool that zooms where the page is clicked.
            AddHandler tb.Zoom.ZoomInTool.Click, Sub(s, e) _pane.DoZoomIn()
            AddHandler tb.Zoom.ZoomOutTool.Click, Sub(s, e) _pane.DoZoomOut()
            AddHandler tb.Zoom.DropZoomFactor.DropDownItemClicked, Sub(s, e) SetZoomText(e.ClickedItem.Text)
            AddHandler tb.Zoom.ZoomFactor.KeyDown, Sub(s, e)
                                                       If e.KeyCode = Keys.Enter Then SetZoomText(tb.Zoom.ZoomFactor.Text) : e.SuppressKeyPress = True
                                                   End Sub
            AddHandler tb.Page.Single.Click, Sub(s, e) _pane.ViewMode = PreviewViewMode.[Single]
            AddHandler tb.Page.Continuous.Click, Sub(s, e) _pane.ViewMode = PreviewViewMode.Continuous
            AddHandler tb.Page.Facing.Click, Sub(s, e) _pane.ViewMode = PreviewViewMode.Facing
            AddHandler tb.Page.FacingContinuous.Click, Sub(s, e) _pane.ViewMode = PreviewViewMode.FacingContinuous
            AddHandler tb.File.Print.Click, Sub(s, e) PrintWithDialog()
            AddHandler tb.File.Reflow.Click, Sub(s, e) _pane.Update()
            AddHandler tb.File.PageSetup.Click, Sub(s, e) PageSetup()
            AddHandler tb.File.Save.Click, Sub(s, e) SaveAsPdf()
            AddHandler tb.Text.Find.Click, Sub(s, e)
                                               tb.Search.ToolStrip.Visible = True
                                               tb.Search.SearchText.Focus()
                                           End Sub
            AddHandler tb.Search.CloseSearch.Click, Sub(s, e) tb.Search.ToolStrip.Visible = False
            AddHandler tb.Search.SearchNext.Click, Sub(s, e) Search(True)
            AddHandler tb.Search.SearchPrevious.Click, Sub(s, e) Search(False)
        End Sub

        Private Sub SetZoomText(text As String)
            Dim v As Single
            If Single.TryParse(text.Replace("%", "").Trim(), v) AndAlso v > 0 Then _pane.ZoomFactor = v / 100.0F
        End Sub

        Private Sub Search(forward As Boolean)
            Dim i As Integer = _pane.FindText(_toolBars.Search.SearchText.Text, _pane.StartPageIdx, forward, _toolBars.Search.MatchCase.Checked, _toolBars.Search.MatchWholeWord.Checked)
            If i >= 0 Then _pane.StartPageIdx = i
        End Sub

        Private Sub PrintWithDialog()
            Using dlg As New PrintDialog()
                dlg.UseEXDialog = True
                dlg.AllowSomePages = True
                dlg.PrinterSettings = _pane.PrinterSettings
                If dlg.ShowDialog(Me) = DialogResult.OK Then
                    Dim d As C1Doc = TryCast(_pane.Document, C1Doc)
                    If d IsNot Nothing Then d.Print(dlg.PrinterSettings)
                End If
            End Using
        End Sub

        Private Sub PageSetup()
            Dim d As C1Doc = TryCast(_pane.Document, C1Doc)
            If d Is Nothing Then Return
            Using dlg As New PageSetupDialog()
                Dim ps As New PageSettings(_pane.PrinterSettings)
                ps.Landscape = d.PageLayout.PageSettings.Landscape
                dlg.PageSettings = ps
                If dlg.ShowDialog(Me) = DialogResult.OK Then
                    d.PageLayout.PageSettings.FromPageSettings(dlg.PageSettings)
                    _pane.Update()
                End If
            End Using
        End Sub

        ''' <summary>The Save action: the pages written to a PDF file.</summary>
        Private Sub SaveAsPdf()
            Dim d As C1Doc = TryCast(_pane.Document, C1Doc)
            If d Is Nothing Then Return
            Using dlg As New SaveFileDialog()
                ' Saving always writes PDF and ignores ExportOptions.Content, whereas the
                ' library's preview offers the export formats listed there.
                dlg.Filter = "PDF (*.pdf)|*.pdf"
                dlg.DefaultExt = "pdf"
                If dlg.ShowDialog(Me) <> DialogResult.OK Then Return
                PdfExport.Save(d, dlg.FileName)
            End Using
        End Sub
    End Class

End Namespace
