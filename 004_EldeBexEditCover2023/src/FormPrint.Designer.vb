<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormPrint
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    Friend WithEvents hlp As System.Windows.Forms.HelpProvider
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormPrint))
        Me.hlp = New System.Windows.Forms.HelpProvider()
        Me.prev = New C1.Win.C1Preview.C1PrintPreviewControl()
        Me.doc = New C1.C1Preview.C1PrintDocument()
        Me.pdfDoc = New C1.C1Pdf.C1PdfDocument()
        CType(Me.prev, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.prev.PreviewPane, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.prev.SuspendLayout()
        CType(Me.doc, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'prev
        '
        Me.prev.AvailablePreviewActions = C1.Win.C1Preview.C1PreviewActionFlags.None
        Me.prev.Dock = System.Windows.Forms.DockStyle.Fill
        Me.prev.Location = New System.Drawing.Point(0, 0)
        Me.prev.Name = "prev"
        Me.prev.NavigationPanelVisible = False
        Me.prev.PreviewPane.Document = Me.doc
        Me.prev.PreviewPane.ExportOptions.Content = New C1.Win.C1Preview.ExporterOptions() {New C1.Win.C1Preview.ExporterOptions("C1dExportProvider", "C1.C1Preview.Export.C1dOptionsForm", False, True, False), New C1.Win.C1Preview.ExporterOptions("PdfExportProvider", "C1.C1Preview.Export.PdfOptionsForm", True, False, False), New C1.Win.C1Preview.ExporterOptions("RtfExportProvider", "C1.C1Preview.Export.RtfOptionsForm", False, True, True), New C1.Win.C1Preview.ExporterOptions("DocxExportProvider", "C1.C1Preview.Export.DocxOptionsForm", False, True, True), New C1.Win.C1Preview.ExporterOptions("XlsExportProvider", "C1.C1Preview.Export.XlsOptionsForm", False, True, True), New C1.Win.C1Preview.ExporterOptions("XlsxExportProvider", "C1.C1Preview.Export.XlsxOptionsForm", False, True, True), New C1.Win.C1Preview.ExporterOptions("EmfExportProvider", "C1.C1Preview.Export.EmfOptionsForm", False, True, True), New C1.Win.C1Preview.ExporterOptions("TiffExportProvider", "C1.C1Preview.Export.ImagesOptionsForm", False, True, True), New C1.Win.C1Preview.ExporterOptions("PngExportProvider", "C1.C1Preview.Export.ImagesOptionsForm", False, True, True), New C1.Win.C1Preview.ExporterOptions("JpegExportProvider", "C1.C1Preview.Export.ImagesOptionsForm", False, True, True), New C1.Win.C1Preview.ExporterOptions("GifExportProvider", "C1.C1Preview.Export.ImagesOptionsForm", False, True, True), New C1.Win.C1Preview.ExporterOptions("BmpExportProvider", "C1.C1Preview.Export.ImagesOptionsForm", False, True, True), New C1.Win.C1Preview.ExporterOptions("HtmlExportProvider", "C1.C1Preview.Export.HtmlOptionsForm", False, True, True), New C1.Win.C1Preview.ExporterOptions("C1dxExportProvider", "C1.C1Preview.Export.C1dOptionsForm", False, True, False), New C1.Win.C1Preview.ExporterOptions("C1dbExportProvider", "C1.C1Preview.Export.C1dOptionsForm", False, True, False), New C1.Win.C1Preview.ExporterOptions("C1mdxExportProvider", "C1.C1Preview.Export.C1mdxOptionsForm", False, True, False)}
        Me.prev.PreviewPane.HideMargins = C1.Win.C1Preview.HideMarginsFlags.None
        Me.prev.PreviewPane.HistoryOptions.MaxHistoryLength = 10
        Me.prev.PreviewPane.IntegrateExternalTools = True
        Me.prev.PreviewPane.ShowRulers = C1.Win.C1Preview.ShowRulersFlags.None
        Me.prev.PreviewPane.ShowToolTips = False
        Me.prev.PreviewPane.SidesPadding = New System.Drawing.Size(10, 18)
        Me.prev.PreviewPane.TabIndex = 0
        Me.prev.Size = New System.Drawing.Size(487, 357)
        Me.prev.StatusBarVisible = False
        Me.prev.TabIndex = 1
        Me.prev.Text = "C1PrintPreviewControl1"
        Me.prev.ToolBars.File.Open.Image = CType(resources.GetObject("prev.ToolBars.File.Open.Image"), System.Drawing.Image)
        Me.prev.ToolBars.File.Open.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.prev.ToolBars.File.Open.Name = "btnFileOpen"
        Me.prev.ToolBars.File.Open.Size = New System.Drawing.Size(32, 22)
        Me.prev.ToolBars.File.Open.Tag = "C1PreviewActionEnum.FileOpen"
        Me.prev.ToolBars.File.Open.ToolTipText = "ファイルを開く"
        Me.prev.ToolBars.File.Open.Visible = False
        Me.prev.ToolBars.File.PageSetup.Image = CType(resources.GetObject("prev.ToolBars.File.PageSetup.Image"), System.Drawing.Image)
        Me.prev.ToolBars.File.PageSetup.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.prev.ToolBars.File.PageSetup.Name = "btnPageSetup"
        Me.prev.ToolBars.File.PageSetup.Size = New System.Drawing.Size(23, 22)
        Me.prev.ToolBars.File.PageSetup.Tag = "C1PreviewActionEnum.PageSetup"
        Me.prev.ToolBars.File.PageSetup.ToolTipText = "ページ設定"
        Me.prev.ToolBars.File.PageSetup.Visible = False
        Me.prev.ToolBars.File.Print.Image = CType(resources.GetObject("prev.ToolBars.File.Print.Image"), System.Drawing.Image)
        Me.prev.ToolBars.File.Print.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.prev.ToolBars.File.Print.Name = "btnPrint"
        Me.prev.ToolBars.File.Print.Size = New System.Drawing.Size(23, 22)
        Me.prev.ToolBars.File.Print.Tag = "C1PreviewActionEnum.Print"
        Me.prev.ToolBars.File.Print.ToolTipText = "印刷"
        Me.prev.ToolBars.File.Print.Visible = False
        Me.prev.ToolBars.File.Reflow.Image = CType(resources.GetObject("prev.ToolBars.File.Reflow.Image"), System.Drawing.Image)
        Me.prev.ToolBars.File.Reflow.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.prev.ToolBars.File.Reflow.Name = "btnReflow"
        Me.prev.ToolBars.File.Reflow.Size = New System.Drawing.Size(23, 22)
        Me.prev.ToolBars.File.Reflow.Tag = "C1PreviewActionEnum.Reflow"
        Me.prev.ToolBars.File.Reflow.ToolTipText = "リフロー"
        Me.prev.ToolBars.File.Reflow.Visible = False
        Me.prev.ToolBars.File.Save.Image = CType(resources.GetObject("prev.ToolBars.File.Save.Image"), System.Drawing.Image)
        Me.prev.ToolBars.File.Save.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.prev.ToolBars.File.Save.Name = "btnFileSave"
        Me.prev.ToolBars.File.Save.Size = New System.Drawing.Size(23, 22)
        Me.prev.ToolBars.File.Save.Tag = "C1PreviewActionEnum.FileSave"
        Me.prev.ToolBars.File.Save.ToolTipText = "ファイルの保存"
        Me.prev.ToolBars.File.Save.Visible = False
        Me.prev.ToolBars.Navigation.GoFirst.Image = CType(resources.GetObject("prev.ToolBars.Navigation.GoFirst.Image"), System.Drawing.Image)
        Me.prev.ToolBars.Navigation.GoFirst.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.prev.ToolBars.Navigation.GoFirst.Name = "btnGoFirst"
        Me.prev.ToolBars.Navigation.GoFirst.Size = New System.Drawing.Size(23, 22)
        Me.prev.ToolBars.Navigation.GoFirst.Tag = "C1PreviewActionEnum.GoFirst"
        Me.prev.ToolBars.Navigation.GoFirst.ToolTipText = "最初のページへ移動"
        Me.prev.ToolBars.Navigation.GoFirst.Visible = False
        Me.prev.ToolBars.Navigation.GoLast.Image = CType(resources.GetObject("prev.ToolBars.Navigation.GoLast.Image"), System.Drawing.Image)
        Me.prev.ToolBars.Navigation.GoLast.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.prev.ToolBars.Navigation.GoLast.Name = "btnGoLast"
        Me.prev.ToolBars.Navigation.GoLast.Size = New System.Drawing.Size(23, 20)
        Me.prev.ToolBars.Navigation.GoLast.Tag = "C1PreviewActionEnum.GoLast"
        Me.prev.ToolBars.Navigation.GoLast.ToolTipText = "最後のページへ移動"
        Me.prev.ToolBars.Navigation.GoLast.Visible = False
        Me.prev.ToolBars.Navigation.GoNext.Image = CType(resources.GetObject("prev.ToolBars.Navigation.GoNext.Image"), System.Drawing.Image)
        Me.prev.ToolBars.Navigation.GoNext.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.prev.ToolBars.Navigation.GoNext.Name = "btnGoNext"
        Me.prev.ToolBars.Navigation.GoNext.Size = New System.Drawing.Size(23, 20)
        Me.prev.ToolBars.Navigation.GoNext.Tag = "C1PreviewActionEnum.GoNext"
        Me.prev.ToolBars.Navigation.GoNext.ToolTipText = "次のページへ移動"
        Me.prev.ToolBars.Navigation.GoNext.Visible = False
        Me.prev.ToolBars.Navigation.GoPrev.Image = CType(resources.GetObject("prev.ToolBars.Navigation.GoPrev.Image"), System.Drawing.Image)
        Me.prev.ToolBars.Navigation.GoPrev.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.prev.ToolBars.Navigation.GoPrev.Name = "btnGoPrev"
        Me.prev.ToolBars.Navigation.GoPrev.Size = New System.Drawing.Size(23, 20)
        Me.prev.ToolBars.Navigation.GoPrev.Tag = "C1PreviewActionEnum.GoPrev"
        Me.prev.ToolBars.Navigation.GoPrev.ToolTipText = "前のページへ移動"
        Me.prev.ToolBars.Navigation.GoPrev.Visible = False
        Me.prev.ToolBars.Navigation.HistoryNext.Image = CType(resources.GetObject("prev.ToolBars.Navigation.HistoryNext.Image"), System.Drawing.Image)
        Me.prev.ToolBars.Navigation.HistoryNext.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.prev.ToolBars.Navigation.HistoryNext.Name = "btnHistoryNext"
        Me.prev.ToolBars.Navigation.HistoryNext.Size = New System.Drawing.Size(32, 20)
        Me.prev.ToolBars.Navigation.HistoryNext.Tag = "C1PreviewActionEnum.HistoryNext"
        Me.prev.ToolBars.Navigation.HistoryNext.ToolTipText = "次の画面"
        Me.prev.ToolBars.Navigation.HistoryNext.Visible = False
        Me.prev.ToolBars.Navigation.HistoryPrev.Image = CType(resources.GetObject("prev.ToolBars.Navigation.HistoryPrev.Image"), System.Drawing.Image)
        Me.prev.ToolBars.Navigation.HistoryPrev.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.prev.ToolBars.Navigation.HistoryPrev.Name = "btnHistoryPrev"
        Me.prev.ToolBars.Navigation.HistoryPrev.Size = New System.Drawing.Size(32, 20)
        Me.prev.ToolBars.Navigation.HistoryPrev.Tag = "C1PreviewActionEnum.HistoryPrev"
        Me.prev.ToolBars.Navigation.HistoryPrev.ToolTipText = "前の画面"
        Me.prev.ToolBars.Navigation.HistoryPrev.Visible = False
        Me.prev.ToolBars.Navigation.LblOfPages.Name = "lblOfPages"
        Me.prev.ToolBars.Navigation.LblOfPages.Size = New System.Drawing.Size(23, 15)
        Me.prev.ToolBars.Navigation.LblOfPages.Tag = "C1PreviewActionEnum.GoPageCount"
        Me.prev.ToolBars.Navigation.LblOfPages.Text = "/ 0"
        Me.prev.ToolBars.Navigation.LblOfPages.Visible = False
        Me.prev.ToolBars.Navigation.LblPage.Name = "lblPage"
        Me.prev.ToolBars.Navigation.LblPage.Size = New System.Drawing.Size(37, 15)
        Me.prev.ToolBars.Navigation.LblPage.Tag = "C1PreviewActionEnum.GoPageLabel"
        Me.prev.ToolBars.Navigation.LblPage.Text = "ページ"
        Me.prev.ToolBars.Navigation.LblPage.Visible = False
        Me.prev.ToolBars.Navigation.PageNo.Name = "txtPageNo"
        Me.prev.ToolBars.Navigation.PageNo.Size = New System.Drawing.Size(34, 23)
        Me.prev.ToolBars.Navigation.PageNo.Tag = "C1PreviewActionEnum.GoPageNumber"
        Me.prev.ToolBars.Navigation.PageNo.Text = "1"
        Me.prev.ToolBars.Navigation.PageNo.Visible = False
        Me.prev.ToolBars.Navigation.ToolTipPageNo = Nothing
        Me.prev.ToolBars.Page.Continuous.Image = CType(resources.GetObject("prev.ToolBars.Page.Continuous.Image"), System.Drawing.Image)
        Me.prev.ToolBars.Page.Continuous.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.prev.ToolBars.Page.Continuous.Name = "btnPageContinuous"
        Me.prev.ToolBars.Page.Continuous.Size = New System.Drawing.Size(23, 22)
        Me.prev.ToolBars.Page.Continuous.Tag = "C1PreviewActionEnum.PageContinuous"
        Me.prev.ToolBars.Page.Continuous.ToolTipText = "連続ページ"
        Me.prev.ToolBars.Page.Continuous.Visible = False
        Me.prev.ToolBars.Page.Facing.Image = CType(resources.GetObject("prev.ToolBars.Page.Facing.Image"), System.Drawing.Image)
        Me.prev.ToolBars.Page.Facing.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.prev.ToolBars.Page.Facing.Name = "btnPageFacing"
        Me.prev.ToolBars.Page.Facing.Size = New System.Drawing.Size(23, 20)
        Me.prev.ToolBars.Page.Facing.Tag = "C1PreviewActionEnum.PageFacing"
        Me.prev.ToolBars.Page.Facing.ToolTipText = "見開きページ"
        Me.prev.ToolBars.Page.Facing.Visible = False
        Me.prev.ToolBars.Page.FacingContinuous.Image = CType(resources.GetObject("prev.ToolBars.Page.FacingContinuous.Image"), System.Drawing.Image)
        Me.prev.ToolBars.Page.FacingContinuous.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.prev.ToolBars.Page.FacingContinuous.Name = "btnPageFacingContinuous"
        Me.prev.ToolBars.Page.FacingContinuous.Size = New System.Drawing.Size(23, 20)
        Me.prev.ToolBars.Page.FacingContinuous.Tag = "C1PreviewActionEnum.PageFacingContinuous"
        Me.prev.ToolBars.Page.FacingContinuous.ToolTipText = "連続見開きページ"
        Me.prev.ToolBars.Page.FacingContinuous.Visible = False
        Me.prev.ToolBars.Page.Single.Image = CType(resources.GetObject("prev.ToolBars.Page.Single.Image"), System.Drawing.Image)
        Me.prev.ToolBars.Page.Single.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.prev.ToolBars.Page.Single.Name = "btnPageSingle"
        Me.prev.ToolBars.Page.Single.Size = New System.Drawing.Size(23, 22)
        Me.prev.ToolBars.Page.Single.Tag = "C1PreviewActionEnum.PageSingle"
        Me.prev.ToolBars.Page.Single.ToolTipText = "単一ページ"
        Me.prev.ToolBars.Page.Single.Visible = False
        Me.prev.ToolBars.Search.CloseSearch.Image = CType(resources.GetObject("prev.ToolBars.Search.CloseSearch.Image"), System.Drawing.Image)
        Me.prev.ToolBars.Search.CloseSearch.Name = "btnCloseSearch"
        Me.prev.ToolBars.Search.CloseSearch.Size = New System.Drawing.Size(23, 22)
        Me.prev.ToolBars.Search.CloseSearch.Tag = "C1PreviewActionEnum.CloseSearch"
        Me.prev.ToolBars.Search.CloseSearch.ToolTipText = "閉じる"
        Me.prev.ToolBars.Search.CloseSearch.Visible = False
        Me.prev.ToolBars.Search.MatchCase.Name = "btnMatchCase"
        Me.prev.ToolBars.Search.MatchCase.Size = New System.Drawing.Size(54, 22)
        Me.prev.ToolBars.Search.MatchCase.Tag = "C1PreviewActionEnum.MatchCase"
        Me.prev.ToolBars.Search.MatchCase.Text = "一致する"
        Me.prev.ToolBars.Search.MatchCase.ToolTipText = "大文字と小文字を区別して検索"
        Me.prev.ToolBars.Search.MatchCase.Visible = False
        Me.prev.ToolBars.Search.MatchWholeWord.Name = "btnMatchWholeWord"
        Me.prev.ToolBars.Search.MatchWholeWord.Size = New System.Drawing.Size(59, 22)
        Me.prev.ToolBars.Search.MatchWholeWord.Tag = "C1PreviewActionEnum.MatchWholeWord"
        Me.prev.ToolBars.Search.MatchWholeWord.Text = "単語全体"
        Me.prev.ToolBars.Search.MatchWholeWord.ToolTipText = "単語全体に一致する"
        Me.prev.ToolBars.Search.MatchWholeWord.Visible = False
        Me.prev.ToolBars.Search.SearchLabel.Name = "lblSearch"
        Me.prev.ToolBars.Search.SearchLabel.Size = New System.Drawing.Size(34, 22)
        Me.prev.ToolBars.Search.SearchLabel.Tag = "C1PreviewActionEnum.SearchLabel"
        Me.prev.ToolBars.Search.SearchLabel.Text = "検索:"
        Me.prev.ToolBars.Search.SearchLabel.Visible = False
        Me.prev.ToolBars.Search.SearchNext.Image = CType(resources.GetObject("prev.ToolBars.Search.SearchNext.Image"), System.Drawing.Image)
        Me.prev.ToolBars.Search.SearchNext.Name = "btnSearchNext"
        Me.prev.ToolBars.Search.SearchNext.Size = New System.Drawing.Size(23, 22)
        Me.prev.ToolBars.Search.SearchNext.Tag = "C1PreviewActionEnum.SearchNext"
        Me.prev.ToolBars.Search.SearchNext.ToolTipText = "次を検索"
        Me.prev.ToolBars.Search.SearchNext.Visible = False
        Me.prev.ToolBars.Search.SearchPrevious.Image = CType(resources.GetObject("prev.ToolBars.Search.SearchPrevious.Image"), System.Drawing.Image)
        Me.prev.ToolBars.Search.SearchPrevious.Name = "btnSearchPrevious"
        Me.prev.ToolBars.Search.SearchPrevious.Size = New System.Drawing.Size(23, 22)
        Me.prev.ToolBars.Search.SearchPrevious.Tag = "C1PreviewActionEnum.SearchPrevious"
        Me.prev.ToolBars.Search.SearchPrevious.ToolTipText = "前を検索"
        Me.prev.ToolBars.Search.SearchPrevious.Visible = False
        Me.prev.ToolBars.Search.SearchText.Name = "txtSearchText"
        Me.prev.ToolBars.Search.SearchText.Size = New System.Drawing.Size(200, 25)
        Me.prev.ToolBars.Search.SearchText.Tag = "C1PreviewActionEnum.SearchText"
        Me.prev.ToolBars.Search.SearchText.Visible = False
        Me.prev.ToolBars.Text.Find.Image = CType(resources.GetObject("prev.ToolBars.Text.Find.Image"), System.Drawing.Image)
        Me.prev.ToolBars.Text.Find.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.prev.ToolBars.Text.Find.Name = "btnFind"
        Me.prev.ToolBars.Text.Find.Size = New System.Drawing.Size(23, 20)
        Me.prev.ToolBars.Text.Find.Tag = "C1PreviewActionEnum.Find"
        Me.prev.ToolBars.Text.Find.ToolTipText = "テキストの検索"
        Me.prev.ToolBars.Text.Find.Visible = False
        Me.prev.ToolBars.Text.Hand.Image = CType(resources.GetObject("prev.ToolBars.Text.Hand.Image"), System.Drawing.Image)
        Me.prev.ToolBars.Text.Hand.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.prev.ToolBars.Text.Hand.Name = "btnHandTool"
        Me.prev.ToolBars.Text.Hand.Size = New System.Drawing.Size(23, 22)
        Me.prev.ToolBars.Text.Hand.Tag = "C1PreviewActionEnum.HandTool"
        Me.prev.ToolBars.Text.Hand.ToolTipText = "ハンドツール"
        Me.prev.ToolBars.Text.Hand.Visible = False
        Me.prev.ToolBars.Text.SelectText.Image = CType(resources.GetObject("prev.ToolBars.Text.SelectText.Image"), System.Drawing.Image)
        Me.prev.ToolBars.Text.SelectText.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.prev.ToolBars.Text.SelectText.Name = "btnSelectTextTool"
        Me.prev.ToolBars.Text.SelectText.Size = New System.Drawing.Size(23, 20)
        Me.prev.ToolBars.Text.SelectText.Tag = "C1PreviewActionEnum.SelectTextTool"
        Me.prev.ToolBars.Text.SelectText.ToolTipText = "テキスト選択ツール"
        Me.prev.ToolBars.Text.SelectText.Visible = False
        Me.prev.ToolBars.Zoom.DropZoomFactor.Name = "dropZoomFactor"
        Me.prev.ToolBars.Zoom.DropZoomFactor.Size = New System.Drawing.Size(13, 22)
        Me.prev.ToolBars.Zoom.DropZoomFactor.Tag = "C1PreviewActionEnum.ZoomFactor"
        Me.prev.ToolBars.Zoom.DropZoomFactor.Visible = False
        Me.prev.ToolBars.Zoom.ToolTipZoomFactor = Nothing
        Me.prev.ToolBars.Zoom.ZoomFactor.Name = "txtZoomFactor"
        Me.prev.ToolBars.Zoom.ZoomFactor.Size = New System.Drawing.Size(34, 25)
        Me.prev.ToolBars.Zoom.ZoomFactor.Tag = "C1PreviewActionEnum.ZoomFactor"
        Me.prev.ToolBars.Zoom.ZoomFactor.Text = "100%"
        Me.prev.ToolBars.Zoom.ZoomFactor.Visible = False
        Me.prev.ToolBars.Zoom.ZoomIn.Image = CType(resources.GetObject("prev.ToolBars.Zoom.ZoomIn.Image"), System.Drawing.Image)
        Me.prev.ToolBars.Zoom.ZoomIn.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.prev.ToolBars.Zoom.ZoomIn.Name = "btnZoomIn"
        Me.prev.ToolBars.Zoom.ZoomIn.Size = New System.Drawing.Size(23, 22)
        Me.prev.ToolBars.Zoom.ZoomIn.Tag = "C1PreviewActionEnum.ZoomIn"
        Me.prev.ToolBars.Zoom.ZoomIn.ToolTipText = "ズームイン"
        Me.prev.ToolBars.Zoom.ZoomIn.Visible = False
        Me.prev.ToolBars.Zoom.ZoomInTool.Image = CType(resources.GetObject("prev.ToolBars.Zoom.ZoomInTool.Image"), System.Drawing.Image)
        Me.prev.ToolBars.Zoom.ZoomInTool.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.prev.ToolBars.Zoom.ZoomInTool.Name = "itemZoomInTool"
        Me.prev.ToolBars.Zoom.ZoomInTool.Size = New System.Drawing.Size(153, 22)
        Me.prev.ToolBars.Zoom.ZoomInTool.Tag = "C1PreviewActionEnum.ZoomInTool"
        Me.prev.ToolBars.Zoom.ZoomInTool.Text = "ズームインツール"
        Me.prev.ToolBars.Zoom.ZoomInTool.ToolTipText = "ズームインツール"
        Me.prev.ToolBars.Zoom.ZoomOut.Image = CType(resources.GetObject("prev.ToolBars.Zoom.ZoomOut.Image"), System.Drawing.Image)
        Me.prev.ToolBars.Zoom.ZoomOut.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.prev.ToolBars.Zoom.ZoomOut.Name = "btnZoomOut"
        Me.prev.ToolBars.Zoom.ZoomOut.Size = New System.Drawing.Size(23, 22)
        Me.prev.ToolBars.Zoom.ZoomOut.Tag = "C1PreviewActionEnum.ZoomOut"
        Me.prev.ToolBars.Zoom.ZoomOut.ToolTipText = "ズームアウト"
        Me.prev.ToolBars.Zoom.ZoomOut.Visible = False
        Me.prev.ToolBars.Zoom.ZoomOutTool.Image = CType(resources.GetObject("prev.ToolBars.Zoom.ZoomOutTool.Image"), System.Drawing.Image)
        Me.prev.ToolBars.Zoom.ZoomOutTool.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.prev.ToolBars.Zoom.ZoomOutTool.Name = "itemZoomOutTool"
        Me.prev.ToolBars.Zoom.ZoomOutTool.Size = New System.Drawing.Size(153, 22)
        Me.prev.ToolBars.Zoom.ZoomOutTool.Tag = "C1PreviewActionEnum.ZoomOutTool"
        Me.prev.ToolBars.Zoom.ZoomOutTool.Text = "ズームアウトツール"
        Me.prev.ToolBars.Zoom.ZoomOutTool.ToolTipText = "ズームアウトツール"
        Me.prev.ToolBars.Zoom.ZoomTool.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.prev.ToolBars.Zoom.ZoomInTool, Me.prev.ToolBars.Zoom.ZoomOutTool})
        Me.prev.ToolBars.Zoom.ZoomTool.Image = CType(resources.GetObject("prev.ToolBars.Zoom.ZoomTool.Image"), System.Drawing.Image)
        Me.prev.ToolBars.Zoom.ZoomTool.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.prev.ToolBars.Zoom.ZoomTool.Name = "btnZoomTool"
        Me.prev.ToolBars.Zoom.ZoomTool.Size = New System.Drawing.Size(32, 22)
        Me.prev.ToolBars.Zoom.ZoomTool.Tag = "C1PreviewActionEnum.ZoomInTool"
        Me.prev.ToolBars.Zoom.ZoomTool.ToolTipText = "ズームインツール"
        Me.prev.ToolBars.Zoom.ZoomTool.Visible = False
        '
        'doc
        '
        '
        'pdfDoc
        '
        Me.pdfDoc.DocumentInfo.Author = ""
        Me.pdfDoc.DocumentInfo.CreationDate = New Date(CType(0, Long))
        Me.pdfDoc.DocumentInfo.Creator = ""
        Me.pdfDoc.DocumentInfo.Keywords = ""
        Me.pdfDoc.DocumentInfo.Producer = "ComponentOne C1Pdf"
        Me.pdfDoc.DocumentInfo.Subject = ""
        Me.pdfDoc.DocumentInfo.Title = ""
        Me.pdfDoc.MaxHeaderBookmarkLevel = 0
        Me.pdfDoc.PdfVersion = "1.3"
        Me.pdfDoc.RefDC = Nothing
        Me.pdfDoc.RotateAngle = 0.0!
        Me.pdfDoc.UseFastTextOut = True
        Me.pdfDoc.UseFontShaping = True
        '
        'FormPrint
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(487, 357)
        Me.ControlBox = False
        Me.Controls.Add(Me.prev)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormPrint"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        CType(Me.prev.PreviewPane, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.prev, System.ComponentModel.ISupportInitialize).EndInit()
        Me.prev.ResumeLayout(False)
        Me.prev.PerformLayout()
        CType(Me.doc, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents prev As C1.Win.C1Preview.C1PrintPreviewControl
    Friend WithEvents doc As C1.C1Preview.C1PrintDocument
    Friend WithEvents pdfDoc As C1.C1Pdf.C1PdfDocument
End Class
