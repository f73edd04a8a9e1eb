<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormPrint
    Inherits System.Windows.Forms.Form
#Region "Windows フォーム デザイナーで生成されたコード "

    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
        MyBase.New()
        'この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()
    End Sub
    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub
    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    '\u30E1\u30E2: \u4EE5\u4E0B\u306E\u30D7\u30ED\u30B7\u30FC\u30B8\u30E3\u306F Windows \u30D5\u30A9\u30FC\u30E0 \u30C7\u30B6\u30A4\u30CA\u30FC\u3067\u5FC5\u8981\u3067\u3059\u3002
    '\u4FEE\u6B63\u306B\u306FWindows \u30D5\u30A9\u30FC\u30E0 \u30C7\u30B6\u30A4\u30CA\u30FC\u3092\u4F7F\u7528\u3057\u3066\u3044\u307E\u3059\u3002
    '\u30B3\u30FC\u30C9 \u30A8\u30C7\u30A3\u30BF\u3092\u4F7F\u7528\u3057\u306A\u3044\u3067\u304F\u3060\u3055\u3044\u3002
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormPrint))
        Me.doc = New C1.C1Preview.C1PrintDocument()
        Me.prev = New C1.Win.C1Preview.C1PrintPreviewControl()
        Me.tlbPrintAll = New System.Windows.Forms.ToolStripButton()
        Me.tlbClose = New System.Windows.Forms.ToolStripButton()
        Me.hlp = New System.Windows.Forms.HelpProvider()
        CType(Me.doc, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.prev, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.prev.PreviewPane, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.prev.SuspendLayout()
        Me.SuspendLayout()
        '
        'doc
        '
        Me.doc.DocumentInfo.Creator = "C1Reports Engine version 2.6.20112.54405"
        '
        'prev
        '
        Me.prev.AvailablePreviewActions = CType(58192642, C1.Win.C1Preview.C1PreviewActionFlags)
        Me.prev.Dock = System.Windows.Forms.DockStyle.Fill
        Me.prev.Location = New System.Drawing.Point(0, 0)
        Me.prev.Name = "prev"
        Me.prev.PreviewPane.Document = Me.doc
        Me.prev.PreviewPane.ExportOptions.Content = New C1.Win.C1Preview.ExporterOptions() {New C1.Win.C1Preview.ExporterOptions("C1dExportProvider", "C1.C1Preview.Export.C1dOptionsForm", False, True, False), New C1.Win.C1Preview.ExporterOptions("PdfExportProvider", "C1.C1Preview.Export.PdfOptionsForm", True, False, False), New C1.Win.C1Preview.ExporterOptions("RtfExportProvider", "C1.C1Preview.Export.RtfOptionsForm", False, True, True), New C1.Win.C1Preview.ExporterOptions("DocxExportProvider", "C1.C1Preview.Export.DocxOptionsForm", False, True, True), New C1.Win.C1Preview.ExporterOptions("XlsExportProvider", "C1.C1Preview.Export.XlsOptionsForm", False, True, True), New C1.Win.C1Preview.ExporterOptions("XlsxExportProvider", "C1.C1Preview.Export.XlsxOptionsForm", False, True, True), New C1.Win.C1Preview.ExporterOptions("EmfExportProvider", "C1.C1Preview.Export.EmfOptionsForm", False, True, True), New C1.Win.C1Preview.ExporterOptions("TiffExportProvider", "C1.C1Preview.Export.ImagesOptionsForm", False, True, True), New C1.Win.C1Preview.ExporterOptions("PngExportProvider", "C1.C1Preview.Export.ImagesOptionsForm", False, True, True), New C1.Win.C1Preview.ExporterOptions("JpegExportProvider", "C1.C1Preview.Export.ImagesOptionsForm", False, True, True), New C1.Win.C1Preview.ExporterOptions("GifExportProvider", "C1.C1Preview.Export.ImagesOptionsForm", False, True, True), New C1.Win.C1Preview.ExporterOptions("BmpExportProvider", "C1.C1Preview.Export.ImagesOptionsForm", False, True, True), New C1.Win.C1Preview.ExporterOptions("HtmlExportProvider", "C1.C1Preview.Export.HtmlOptionsForm", False, True, True), New C1.Win.C1Preview.ExporterOptions("C1dxExportProvider", "C1.C1Preview.Export.C1dOptionsForm", False, True, False), New C1.Win.C1Preview.ExporterOptions("C1dbExportProvider", "C1.C1Preview.Export.C1dOptionsForm", False, True, False), New C1.Win.C1Preview.ExporterOptions("C1mdxExportProvider", "C1.C1Preview.Export.C1mdxOptionsForm", False, True, False)}
        Me.prev.PreviewPane.HideMargins = CType(0, C1.Win.C1Preview.HideMarginsFlags)
        Me.prev.PreviewPane.IntegrateExternalTools = True
        Me.prev.PreviewPane.ShowRulers = CType(0, C1.Win.C1Preview.ShowRulersFlags)
        Me.prev.PreviewPane.ShowToolTips = False
        Me.prev.PreviewPane.TabIndex = 0
        Me.prev.Size = New System.Drawing.Size(939, 542)
        Me.prev.StatusBarVisible = False
        Me.prev.TabIndex = 13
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
        Me.prev.ToolBars.File.Print.Overflow = System.Windows.Forms.ToolStripItemOverflow.Never
        Me.prev.ToolBars.File.Print.Size = New System.Drawing.Size(52, 22)
        Me.prev.ToolBars.File.Print.Tag = "C1PreviewActionEnum.Print"
        Me.prev.ToolBars.File.Print.Text = "印刷"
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
        Me.prev.ToolBars.File.Save.Size = New System.Drawing.Size(140, 22)
        Me.prev.ToolBars.File.Save.Tag = "C1PreviewActionEnum.FileSave"
        Me.prev.ToolBars.File.Save.Text = "PDF形式でファイル保存"
        Me.prev.ToolBars.File.Save.ToolTipText = "PDF形式でファイル保存"
        Me.prev.ToolBars.File.ToolStrip.Dock = System.Windows.Forms.DockStyle.None
        Me.prev.ToolBars.File.ToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.prev.ToolBars.File.Open, Me.prev.ToolBars.File.PageSetup, Me.prev.ToolBars.File.Print, Me.prev.ToolBars.File.Reflow, Me.tlbPrintAll, Me.prev.ToolBars.File.Save, Me.tlbClose})
        Me.prev.ToolBars.File.ToolStrip.Location = New System.Drawing.Point(3, 0)
        Me.prev.ToolBars.File.ToolStrip.Name = "fileStrip"
        Me.prev.ToolBars.File.ToolStrip.Size = New System.Drawing.Size(251, 25)
        Me.prev.ToolBars.File.ToolStrip.TabIndex = 0
        Me.prev.ToolBars.Navigation.GoFirst.Image = CType(resources.GetObject("prev.ToolBars.Navigation.GoFirst.Image"), System.Drawing.Image)
        Me.prev.ToolBars.Navigation.GoFirst.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.prev.ToolBars.Navigation.GoFirst.Name = "btnGoFirst"
        Me.prev.ToolBars.Navigation.GoFirst.Overflow = System.Windows.Forms.ToolStripItemOverflow.Never
        Me.prev.ToolBars.Navigation.GoFirst.Size = New System.Drawing.Size(23, 22)
        Me.prev.ToolBars.Navigation.GoFirst.Tag = "C1PreviewActionEnum.GoFirst"
        Me.prev.ToolBars.Navigation.GoFirst.ToolTipText = "最初のページへ移動"
        Me.prev.ToolBars.Navigation.GoLast.Image = CType(resources.GetObject("prev.ToolBars.Navigation.GoLast.Image"), System.Drawing.Image)
        Me.prev.ToolBars.Navigation.GoLast.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.prev.ToolBars.Navigation.GoLast.Name = "btnGoLast"
        Me.prev.ToolBars.Navigation.GoLast.Overflow = System.Windows.Forms.ToolStripItemOverflow.Never
        Me.prev.ToolBars.Navigation.GoLast.Size = New System.Drawing.Size(23, 22)
        Me.prev.ToolBars.Navigation.GoLast.Tag = "C1PreviewActionEnum.GoLast"
        Me.prev.ToolBars.Navigation.GoLast.ToolTipText = "最後のページへ移動"
        Me.prev.ToolBars.Navigation.GoNext.Image = CType(resources.GetObject("prev.ToolBars.Navigation.GoNext.Image"), System.Drawing.Image)
        Me.prev.ToolBars.Navigation.GoNext.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.prev.ToolBars.Navigation.GoNext.Name = "btnGoNext"
        Me.prev.ToolBars.Navigation.GoNext.Size = New System.Drawing.Size(23, 22)
        Me.prev.ToolBars.Navigation.GoNext.Tag = "C1PreviewActionEnum.GoNext"
        Me.prev.ToolBars.Navigation.GoNext.ToolTipText = "次のページへ移動"
        Me.prev.ToolBars.Navigation.GoPrev.Image = CType(resources.GetObject("prev.ToolBars.Navigation.GoPrev.Image"), System.Drawing.Image)
        Me.prev.ToolBars.Navigation.GoPrev.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.prev.ToolBars.Navigation.GoPrev.Name = "btnGoPrev"
        Me.prev.ToolBars.Navigation.GoPrev.Size = New System.Drawing.Size(23, 22)
        Me.prev.ToolBars.Navigation.GoPrev.Tag = "C1PreviewActionEnum.GoPrev"
        Me.prev.ToolBars.Navigation.GoPrev.ToolTipText = "前のページへ移動"
        Me.prev.ToolBars.Navigation.HistoryNext.Image = CType(resources.GetObject("prev.ToolBars.Navigation.HistoryNext.Image"), System.Drawing.Image)
        Me.prev.ToolBars.Navigation.HistoryNext.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.prev.ToolBars.Navigation.HistoryNext.Name = "btnHistoryNext"
        Me.prev.ToolBars.Navigation.HistoryNext.Size = New System.Drawing.Size(32, 22)
        Me.prev.ToolBars.Navigation.HistoryNext.Tag = "C1PreviewActionEnum.HistoryNext"
        Me.prev.ToolBars.Navigation.HistoryNext.ToolTipText = "次の画面"
        Me.prev.ToolBars.Navigation.HistoryPrev.Image = CType(resources.GetObject("prev.ToolBars.Navigation.HistoryPrev.Image"), System.Drawing.Image)
        Me.prev.ToolBars.Navigation.HistoryPrev.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.prev.ToolBars.Navigation.HistoryPrev.Name = "btnHistoryPrev"
        Me.prev.ToolBars.Navigation.HistoryPrev.Size = New System.Drawing.Size(32, 22)
        Me.prev.ToolBars.Navigation.HistoryPrev.Tag = "C1PreviewActionEnum.HistoryPrev"
        Me.prev.ToolBars.Navigation.HistoryPrev.ToolTipText = "前の画面"
        Me.prev.ToolBars.Navigation.LblPage.Name = "lblPage"
        Me.prev.ToolBars.Navigation.LblPage.Overflow = System.Windows.Forms.ToolStripItemOverflow.Never
        Me.prev.ToolBars.Navigation.LblPage.Size = New System.Drawing.Size(35, 22)
        Me.prev.ToolBars.Navigation.LblPage.Tag = "C1PreviewActionEnum.GoPageLabel"
        Me.prev.ToolBars.Navigation.LblPage.Text = "ページ"
        Me.prev.ToolBars.Navigation.PageNo.Name = "txtPageNo"
        Me.prev.ToolBars.Navigation.PageNo.Overflow = System.Windows.Forms.ToolStripItemOverflow.Never
        Me.prev.ToolBars.Navigation.PageNo.Size = New System.Drawing.Size(34, 25)
        Me.prev.ToolBars.Navigation.PageNo.Tag = "C1PreviewActionEnum.GoPageNumber"
        Me.prev.ToolBars.Navigation.PageNo.Text = "1"
        Me.prev.ToolBars.Navigation.ToolTipPageNo = Nothing
        Me.prev.ToolBars.Page.Continuous.Image = CType(resources.GetObject("prev.ToolBars.Page.Continuous.Image"), System.Drawing.Image)
        Me.prev.ToolBars.Page.Continuous.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.prev.ToolBars.Page.Continuous.Name = "btnPageContinuous"
        Me.prev.ToolBars.Page.Continuous.Overflow = System.Windows.Forms.ToolStripItemOverflow.Never
        Me.prev.ToolBars.Page.Continuous.Size = New System.Drawing.Size(23, 22)
        Me.prev.ToolBars.Page.Continuous.Tag = "C1PreviewActionEnum.PageContinuous"
        Me.prev.ToolBars.Page.Continuous.ToolTipText = "連続ページ"
        Me.prev.ToolBars.Page.Facing.Image = CType(resources.GetObject("prev.ToolBars.Page.Facing.Image"), System.Drawing.Image)
        Me.prev.ToolBars.Page.Facing.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.prev.ToolBars.Page.Facing.Name = "btnPageFacing"
        Me.prev.ToolBars.Page.Facing.Overflow = System.Windows.Forms.ToolStripItemOverflow.Never
        Me.prev.ToolBars.Page.Facing.Size = New System.Drawing.Size(23, 22)
        Me.prev.ToolBars.Page.Facing.Tag = "C1PreviewActionEnum.PageFacing"
        Me.prev.ToolBars.Page.Facing.ToolTipText = "見開きページ"
        Me.prev.ToolBars.Page.Facing.Visible = False
        Me.prev.ToolBars.Page.FacingContinuous.Image = CType(resources.GetObject("prev.ToolBars.Page.FacingContinuous.Image"), System.Drawing.Image)
        Me.prev.ToolBars.Page.FacingContinuous.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.prev.ToolBars.Page.FacingContinuous.Name = "btnPageFacingContinuous"
        Me.prev.ToolBars.Page.FacingContinuous.Overflow = System.Windows.Forms.ToolStripItemOverflow.Never
        Me.prev.ToolBars.Page.FacingContinuous.Size = New System.Drawing.Size(23, 22)
        Me.prev.ToolBars.Page.FacingContinuous.Tag = "C1PreviewActionEnum.PageFacingContinuous"
        Me.prev.ToolBars.Page.FacingContinuous.ToolTipText = "連続見開きページ"
        Me.prev.ToolBars.Page.FacingContinuous.Visible = False
        Me.prev.ToolBars.Page.Single.Image = CType(resources.GetObject("prev.ToolBars.Page.Single.Image"), System.Drawing.Image)
        Me.prev.ToolBars.Page.Single.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.prev.ToolBars.Page.Single.Name = "btnPageSingle"
        Me.prev.ToolBars.Page.Single.Overflow = System.Windows.Forms.ToolStripItemOverflow.Never
        Me.prev.ToolBars.Page.Single.Size = New System.Drawing.Size(23, 22)
        Me.prev.ToolBars.Page.Single.Tag = "C1PreviewActionEnum.PageSingle"
        Me.prev.ToolBars.Page.Single.ToolTipText = "単一ページ"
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
        Me.prev.ToolBars.Text.Find.Size = New System.Drawing.Size(23, 22)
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
        Me.prev.ToolBars.Text.SelectText.Size = New System.Drawing.Size(23, 22)
        Me.prev.ToolBars.Text.SelectText.Tag = "C1PreviewActionEnum.SelectTextTool"
        Me.prev.ToolBars.Text.SelectText.ToolTipText = "テキスト選択ツール"
        Me.prev.ToolBars.Text.SelectText.Visible = False
        Me.prev.ToolBars.Zoom.ToolTipZoomFactor = Nothing
        Me.prev.ToolBars.Zoom.ZoomFactor.AutoSize = False
        Me.prev.ToolBars.Zoom.ZoomFactor.Margin = New System.Windows.Forms.Padding(0)
        Me.prev.ToolBars.Zoom.ZoomFactor.Name = "txtZoomFactor"
        Me.prev.ToolBars.Zoom.ZoomFactor.Size = New System.Drawing.Size(60, 25)
        Me.prev.ToolBars.Zoom.ZoomFactor.Tag = "C1PreviewActionEnum.ZoomFactor"
        Me.prev.ToolBars.Zoom.ZoomFactor.Text = "100%"
        '
        'tlbPrintAll
        '
        Me.tlbPrintAll.Image = CType(resources.GetObject("tlbPrintAll.Image"), System.Drawing.Image)
        Me.tlbPrintAll.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tlbPrintAll.Name = "tlbPrintAll"
        Me.tlbPrintAll.Size = New System.Drawing.Size(51, 22)
        Me.tlbPrintAll.Text = "印刷"
        Me.tlbPrintAll.ToolTipText = "すべてのページを印刷"
        '
        'tlbClose
        '
        Me.tlbClose.Image = CType(resources.GetObject("tlbClose.Image"), System.Drawing.Image)
        Me.tlbClose.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tlbClose.Name = "tlbClose"
        Me.tlbClose.Size = New System.Drawing.Size(48, 22)
        Me.tlbClose.Text = "戻る"
        Me.tlbClose.ToolTipText = "印刷プレビュー画面を閉じます"
        '
        'FormPrint
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(939, 542)
        Me.Controls.Add(Me.prev)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Location = New System.Drawing.Point(8, 30)
        Me.Name = "FormPrint"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "印刷プレビュー"
        CType(Me.doc, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.prev.PreviewPane, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.prev, System.ComponentModel.ISupportInitialize).EndInit()
        Me.prev.ResumeLayout(False)
        Me.prev.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents doc As C1.C1Preview.C1PrintDocument
    Friend WithEvents prev As C1.Win.C1Preview.C1PrintPreviewControl
    Friend WithEvents hlp As System.Windows.Forms.HelpProvider
    Friend WithEvents tlbPrintAll As System.Windows.Forms.ToolStripButton
    Friend WithEvents tlbClose As System.Windows.Forms.ToolStripButton

#End Region
End Class
