Partial Class FormMain
    Inherits System.Windows.Forms.Form

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormMain))
        Me.MainMenu1 = New System.Windows.Forms.MenuStrip()
        Me.mnuFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileStyle = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileNew = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileSave = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFilePrint = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFilePrinterSetting = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFilePreview = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileBar1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuFileClose = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileReturn = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEdit = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEditUndo = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEditBar0 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuEditItemCopy = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEditBar1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuEditDel = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEditSpace3 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuEditCenter = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEditFormLineLR = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEditFormLineLRLeft = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEditFormLineLRCenter = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEditFormLineLRRight = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEditFormLineTB = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEditFormLineTBTop = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEditFormLineTBCenter = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEditFormLineTBBottom = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEditIntervalLR = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEditIntervalLREven = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEditIntervalLRNone = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEditIntervalLRWide = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEditIntervalLRNarrow = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEditIntervalTB = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEditIntervalTBEven = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEditIntervalTBNone = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEditIntervalTBWide = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEditIntervalTBNarrow = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEditSize = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEditSizeWidth = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEditSizeHeight = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEditSizeBoth = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEditSpace2 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuEditUCoverZOrder = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEditUCoverZOrder0 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEditUCoverZOrder1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEditLock = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuView = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuViewTool = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuViewBar1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuViewOption = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuViewBar2 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuViewZoom0 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuViewZoom1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuViewBar3 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuViewCoverItems = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelpHelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelpVersion = New System.Windows.Forms.ToolStripMenuItem()
        Me.picButton = New System.Windows.Forms.Panel()
        Me.fraInfo = New System.Windows.Forms.Panel()
        Me.lblMeasure = New System.Windows.Forms.Label()
        Me.optWorkMode0 = New System.Windows.Forms.RadioButton()
        Me.optWorkMode1 = New System.Windows.Forms.RadioButton()
        Me.optWorkMode2 = New System.Windows.Forms.RadioButton()
        Me.optWorkMode3 = New System.Windows.Forms.RadioButton()
        Me.fraMovePage = New System.Windows.Forms.Panel()
        Me.cmdMovePage1 = New System.Windows.Forms.Button()
        Me.cboMovePage = New System.Windows.Forms.ComboBox()
        Me.cmdMovePage0 = New System.Windows.Forms.Button()
        Me.ils = New System.Windows.Forms.ImageList(Me.components)
        Me.tlb = New System.Windows.Forms.ToolStrip()
        Me.tlbButton1 = New System.Windows.Forms.ToolStripButton()
        Me.tlbButton2 = New System.Windows.Forms.ToolStripSeparator()
        Me.tlbButton3 = New System.Windows.Forms.ToolStripButton()
        Me.tlbButton4 = New System.Windows.Forms.ToolStripSeparator()
        Me.tlbButton5 = New System.Windows.Forms.ToolStripButton()
        Me.tlbButton6 = New System.Windows.Forms.ToolStripButton()
        Me.tlbButton7 = New System.Windows.Forms.ToolStripSeparator()
        Me.tlbButton8 = New System.Windows.Forms.ToolStripButton()
        Me.tlbButton9 = New System.Windows.Forms.ToolStripButton()
        Me.tlbButton10 = New System.Windows.Forms.ToolStripButton()
        Me.tlbButton11 = New System.Windows.Forms.ToolStripSeparator()
        Me.tlbButton12 = New System.Windows.Forms.ToolStripButton()
        Me.tlbButton13 = New System.Windows.Forms.ToolStripButton()
        Me.tlbButton14 = New System.Windows.Forms.ToolStripButton()
        Me.tlbButton15 = New System.Windows.Forms.ToolStripButton()
        Me.tlbButton16 = New System.Windows.Forms.ToolStripButton()
        Me.tlbButton17 = New System.Windows.Forms.ToolStripSeparator()
        Me.tlbButton18 = New System.Windows.Forms.ToolStripButton()
        Me.tlbButton19 = New System.Windows.Forms.ToolStripSeparator()
        Me.tlbButton20 = New System.Windows.Forms.ToolStripButton()
        Me.tlbButton21 = New System.Windows.Forms.ToolStripSeparator()
        Me.fraSyorui = New System.Windows.Forms.Panel()
        Me.lblInfo = New System.Windows.Forms.Label()
        Me.cboSyoruiHead1 = New System.Windows.Forms.ComboBox()
        Me.lblSyoruiHead1 = New System.Windows.Forms.Label()
        Me.cboSyoruiHead0 = New System.Windows.Forms.ComboBox()
        Me.lblSyoruiHead0 = New System.Windows.Forms.Label()
        Me.cboZoom = New System.Windows.Forms.ComboBox()
        Me.lblZoom = New System.Windows.Forms.Label()
        Me.cboSyoruiCover = New System.Windows.Forms.ComboBox()
        Me.lblSyoruiCover = New System.Windows.Forms.Label()
        Me.hlp = New System.Windows.Forms.HelpProvider()
        Me.MainMenu1.SuspendLayout()
        Me.picButton.SuspendLayout()
        Me.fraInfo.SuspendLayout()
        Me.fraMovePage.SuspendLayout()
        Me.tlb.SuspendLayout()
        Me.fraSyorui.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainMenu1
        '
        Me.MainMenu1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFile, Me.mnuEdit, Me.mnuView, Me.mnuHelp})
        Me.MainMenu1.Location = New System.Drawing.Point(0, 0)
        Me.MainMenu1.Name = "MainMenu1"
        Me.MainMenu1.Size = New System.Drawing.Size(785, 24)
        Me.MainMenu1.TabIndex = 7
        '
        'mnuFile
        '
        Me.mnuFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFileStyle, Me.mnuFileNew, Me.mnuFileSave, Me.mnuFilePrint, Me.mnuFilePrinterSetting, Me.mnuFilePreview, Me.mnuFileBar1, Me.mnuFileClose, Me.mnuFileReturn})
        Me.mnuFile.MergeAction = System.Windows.Forms.MergeAction.Remove
        Me.mnuFile.Name = "mnuFile"
        Me.mnuFile.Size = New System.Drawing.Size(67, 20)
        Me.mnuFile.Text = "ファイル(&F)"
        '
        'mnuFileStyle
        '
        Me.mnuFileStyle.Name = "mnuFileStyle"
        Me.mnuFileStyle.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.O), System.Windows.Forms.Keys)
        Me.mnuFileStyle.Size = New System.Drawing.Size(190, 22)
        Me.mnuFileStyle.Text = "書式選択(&O)..."
        '
        'mnuFileNew
        '
        Me.mnuFileNew.Name = "mnuFileNew"
        Me.mnuFileNew.Size = New System.Drawing.Size(190, 22)
        Me.mnuFileNew.Text = "新規作成(&N)"
        '
        'mnuFileSave
        '
        Me.mnuFileSave.Name = "mnuFileSave"
        Me.mnuFileSave.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
        Me.mnuFileSave.Size = New System.Drawing.Size(190, 22)
        Me.mnuFileSave.Text = "保存(&S)"
        '
        'mnuFilePrint
        '
        Me.mnuFilePrint.Name = "mnuFilePrint"
        Me.mnuFilePrint.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.P), System.Windows.Forms.Keys)
        Me.mnuFilePrint.Size = New System.Drawing.Size(190, 22)
        Me.mnuFilePrint.Text = "印刷(&P)"
        '
        'mnuFilePrinterSetting
        '
        Me.mnuFilePrinterSetting.Name = "mnuFilePrinterSetting"
        Me.mnuFilePrinterSetting.Size = New System.Drawing.Size(190, 22)
        Me.mnuFilePrinterSetting.Text = "プリンタの設定(&U)..."
        '
        'mnuFilePreview
        '
        Me.mnuFilePreview.Name = "mnuFilePreview"
        Me.mnuFilePreview.Size = New System.Drawing.Size(190, 22)
        Me.mnuFilePreview.Text = "プレビュー(&P)"
        '
        'mnuFileBar1
        '
        Me.mnuFileBar1.Name = "mnuFileBar1"
        Me.mnuFileBar1.Size = New System.Drawing.Size(187, 6)
        '
        'mnuFileClose
        '
        Me.mnuFileClose.Name = "mnuFileClose"
        Me.mnuFileClose.Size = New System.Drawing.Size(190, 22)
        Me.mnuFileClose.Text = "終了(&C)"
        '
        'mnuFileReturn
        '
        Me.mnuFileReturn.Name = "mnuFileReturn"
        Me.mnuFileReturn.Size = New System.Drawing.Size(190, 22)
        Me.mnuFileReturn.Text = "戻る(&R)"
        '
        'mnuEdit
        '
        Me.mnuEdit.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuEditUndo, Me.mnuEditBar0, Me.mnuEditItemCopy, Me.mnuEditBar1, Me.mnuEditDel, Me.mnuEditSpace3, Me.mnuEditCenter, Me.mnuEditFormLineLR, Me.mnuEditFormLineTB, Me.mnuEditIntervalLR, Me.mnuEditIntervalTB, Me.mnuEditSize, Me.mnuEditSpace2, Me.mnuEditUCoverZOrder, Me.mnuEditLock})
        Me.mnuEdit.MergeAction = System.Windows.Forms.MergeAction.Remove
        Me.mnuEdit.Name = "mnuEdit"
        Me.mnuEdit.Size = New System.Drawing.Size(57, 20)
        Me.mnuEdit.Text = "編集(&E)"
        '
        'mnuEditUndo
        '
        Me.mnuEditUndo.Name = "mnuEditUndo"
        Me.mnuEditUndo.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Z), System.Windows.Forms.Keys)
        Me.mnuEditUndo.Size = New System.Drawing.Size(183, 22)
        Me.mnuEditUndo.Text = "元に戻す"
        '
        'mnuEditBar0
        '
        Me.mnuEditBar0.Name = "mnuEditBar0"
        Me.mnuEditBar0.Size = New System.Drawing.Size(180, 6)
        '
        'mnuEditItemCopy
        '
        Me.mnuEditItemCopy.Name = "mnuEditItemCopy"
        Me.mnuEditItemCopy.Size = New System.Drawing.Size(183, 22)
        Me.mnuEditItemCopy.Text = "項目のコピーを作成"
        '
        'mnuEditBar1
        '
        Me.mnuEditBar1.Name = "mnuEditBar1"
        Me.mnuEditBar1.Size = New System.Drawing.Size(180, 6)
        '
        'mnuEditDel
        '
        Me.mnuEditDel.Name = "mnuEditDel"
        Me.mnuEditDel.Size = New System.Drawing.Size(183, 22)
        Me.mnuEditDel.Text = "項目の削除(&D)"
        '
        'mnuEditSpace3
        '
        Me.mnuEditSpace3.Name = "mnuEditSpace3"
        Me.mnuEditSpace3.Size = New System.Drawing.Size(180, 6)
        '
        'mnuEditCenter
        '
        Me.mnuEditCenter.Name = "mnuEditCenter"
        Me.mnuEditCenter.Size = New System.Drawing.Size(183, 22)
        Me.mnuEditCenter.Text = "中央へ移動(&C)"
        '
        'mnuEditFormLineLR
        '
        Me.mnuEditFormLineLR.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuEditFormLineLRLeft, Me.mnuEditFormLineLRCenter, Me.mnuEditFormLineLRRight})
        Me.mnuEditFormLineLR.Name = "mnuEditFormLineLR"
        Me.mnuEditFormLineLR.Size = New System.Drawing.Size(183, 22)
        Me.mnuEditFormLineLR.Text = "整列（左右）"
        '
        'mnuEditFormLineLRLeft
        '
        Me.mnuEditFormLineLRLeft.Name = "mnuEditFormLineLRLeft"
        Me.mnuEditFormLineLRLeft.Size = New System.Drawing.Size(98, 22)
        Me.mnuEditFormLineLRLeft.Text = "左"
        '
        'mnuEditFormLineLRCenter
        '
        Me.mnuEditFormLineLRCenter.Name = "mnuEditFormLineLRCenter"
        Me.mnuEditFormLineLRCenter.Size = New System.Drawing.Size(98, 22)
        Me.mnuEditFormLineLRCenter.Text = "中央"
        '
        'mnuEditFormLineLRRight
        '
        Me.mnuEditFormLineLRRight.Name = "mnuEditFormLineLRRight"
        Me.mnuEditFormLineLRRight.Size = New System.Drawing.Size(98, 22)
        Me.mnuEditFormLineLRRight.Text = "右"
        '
        'mnuEditFormLineTB
        '
        Me.mnuEditFormLineTB.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuEditFormLineTBTop, Me.mnuEditFormLineTBCenter, Me.mnuEditFormLineTBBottom})
        Me.mnuEditFormLineTB.Name = "mnuEditFormLineTB"
        Me.mnuEditFormLineTB.Size = New System.Drawing.Size(183, 22)
        Me.mnuEditFormLineTB.Text = "整列（上下）"
        '
        'mnuEditFormLineTBTop
        '
        Me.mnuEditFormLineTBTop.Name = "mnuEditFormLineTBTop"
        Me.mnuEditFormLineTBTop.Size = New System.Drawing.Size(98, 22)
        Me.mnuEditFormLineTBTop.Text = "上"
        '
        'mnuEditFormLineTBCenter
        '
        Me.mnuEditFormLineTBCenter.Name = "mnuEditFormLineTBCenter"
        Me.mnuEditFormLineTBCenter.Size = New System.Drawing.Size(98, 22)
        Me.mnuEditFormLineTBCenter.Text = "中央"
        '
        'mnuEditFormLineTBBottom
        '
        Me.mnuEditFormLineTBBottom.Name = "mnuEditFormLineTBBottom"
        Me.mnuEditFormLineTBBottom.Size = New System.Drawing.Size(98, 22)
        Me.mnuEditFormLineTBBottom.Text = "下"
        '
        'mnuEditIntervalLR
        '
        Me.mnuEditIntervalLR.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuEditIntervalLREven, Me.mnuEditIntervalLRNone, Me.mnuEditIntervalLRWide, Me.mnuEditIntervalLRNarrow})
        Me.mnuEditIntervalLR.Name = "mnuEditIntervalLR"
        Me.mnuEditIntervalLR.Size = New System.Drawing.Size(183, 22)
        Me.mnuEditIntervalLR.Text = "左右の間隔"
        '
        'mnuEditIntervalLREven
        '
        Me.mnuEditIntervalLREven.Name = "mnuEditIntervalLREven"
        Me.mnuEditIntervalLREven.Size = New System.Drawing.Size(116, 22)
        Me.mnuEditIntervalLREven.Text = "均等"
        '
        'mnuEditIntervalLRNone
        '
        Me.mnuEditIntervalLRNone.Name = "mnuEditIntervalLRNone"
        Me.mnuEditIntervalLRNone.Size = New System.Drawing.Size(116, 22)
        Me.mnuEditIntervalLRNone.Text = "間隔なし"
        '
        'mnuEditIntervalLRWide
        '
        Me.mnuEditIntervalLRWide.Name = "mnuEditIntervalLRWide"
        Me.mnuEditIntervalLRWide.Size = New System.Drawing.Size(116, 22)
        Me.mnuEditIntervalLRWide.Text = "広く"
        '
        'mnuEditIntervalLRNarrow
        '
        Me.mnuEditIntervalLRNarrow.Name = "mnuEditIntervalLRNarrow"
        Me.mnuEditIntervalLRNarrow.Size = New System.Drawing.Size(116, 22)
        Me.mnuEditIntervalLRNarrow.Text = "狭く"
        '
        'mnuEditIntervalTB
        '
        Me.mnuEditIntervalTB.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuEditIntervalTBEven, Me.mnuEditIntervalTBNone, Me.mnuEditIntervalTBWide, Me.mnuEditIntervalTBNarrow})
        Me.mnuEditIntervalTB.Name = "mnuEditIntervalTB"
        Me.mnuEditIntervalTB.Size = New System.Drawing.Size(183, 22)
        Me.mnuEditIntervalTB.Text = "上下の間隔"
        '
        'mnuEditIntervalTBEven
        '
        Me.mnuEditIntervalTBEven.Name = "mnuEditIntervalTBEven"
        Me.mnuEditIntervalTBEven.Size = New System.Drawing.Size(116, 22)
        Me.mnuEditIntervalTBEven.Text = "均等"
        '
        'mnuEditIntervalTBNone
        '
        Me.mnuEditIntervalTBNone.Name = "mnuEditIntervalTBNone"
        Me.mnuEditIntervalTBNone.Size = New System.Drawing.Size(116, 22)
        Me.mnuEditIntervalTBNone.Text = "間隔なし"
        '
        'mnuEditIntervalTBWide
        '
        Me.mnuEditIntervalTBWide.Name = "mnuEditIntervalTBWide"
        Me.mnuEditIntervalTBWide.Size = New System.Drawing.Size(116, 22)
        Me.mnuEditIntervalTBWide.Text = "広く"
        '
        'mnuEditIntervalTBNarrow
        '
        Me.mnuEditIntervalTBNarrow.Name = "mnuEditIntervalTBNarrow"
        Me.mnuEditIntervalTBNarrow.Size = New System.Drawing.Size(116, 22)
        Me.mnuEditIntervalTBNarrow.Text = "狭く"
        '
        'mnuEditSize
        '
        Me.mnuEditSize.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuEditSizeWidth, Me.mnuEditSizeHeight, Me.mnuEditSizeBoth})
        Me.mnuEditSize.Name = "mnuEditSize"
        Me.mnuEditSize.Size = New System.Drawing.Size(183, 22)
        Me.mnuEditSize.Text = "同じｻｲｽﾞに揃える"
        '
        'mnuEditSizeWidth
        '
        Me.mnuEditSizeWidth.Name = "mnuEditSizeWidth"
        Me.mnuEditSizeWidth.Size = New System.Drawing.Size(115, 22)
        Me.mnuEditSizeWidth.Text = "幅"
        '
        'mnuEditSizeHeight
        '
        Me.mnuEditSizeHeight.Name = "mnuEditSizeHeight"
        Me.mnuEditSizeHeight.Size = New System.Drawing.Size(115, 22)
        Me.mnuEditSizeHeight.Text = "高さ"
        '
        'mnuEditSizeBoth
        '
        Me.mnuEditSizeBoth.Name = "mnuEditSizeBoth"
        Me.mnuEditSizeBoth.Size = New System.Drawing.Size(115, 22)
        Me.mnuEditSizeBoth.Text = "幅と高さ"
        '
        'mnuEditSpace2
        '
        Me.mnuEditSpace2.Name = "mnuEditSpace2"
        Me.mnuEditSpace2.Size = New System.Drawing.Size(180, 6)
        '
        'mnuEditUCoverZOrder
        '
        Me.mnuEditUCoverZOrder.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuEditUCoverZOrder0, Me.mnuEditUCoverZOrder1})
        Me.mnuEditUCoverZOrder.Name = "mnuEditUCoverZOrder"
        Me.mnuEditUCoverZOrder.Size = New System.Drawing.Size(183, 22)
        Me.mnuEditUCoverZOrder.Text = "表示順序"
        '
        'mnuEditUCoverZOrder0
        '
        Me.mnuEditUCoverZOrder0.Name = "mnuEditUCoverZOrder0"
        Me.mnuEditUCoverZOrder0.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.J), System.Windows.Forms.Keys)
        Me.mnuEditUCoverZOrder0.Size = New System.Drawing.Size(160, 22)
        Me.mnuEditUCoverZOrder0.Text = "最前面へ"
        '
        'mnuEditUCoverZOrder1
        '
        Me.mnuEditUCoverZOrder1.Name = "mnuEditUCoverZOrder1"
        Me.mnuEditUCoverZOrder1.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.K), System.Windows.Forms.Keys)
        Me.mnuEditUCoverZOrder1.Size = New System.Drawing.Size(160, 22)
        Me.mnuEditUCoverZOrder1.Text = "最背面へ"
        '
        'mnuEditLock
        '
        Me.mnuEditLock.Name = "mnuEditLock"
        Me.mnuEditLock.Size = New System.Drawing.Size(183, 22)
        Me.mnuEditLock.Text = "マウスでの移動不可(&L)"
        '
        'mnuView
        '
        Me.mnuView.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuViewTool, Me.mnuViewBar1, Me.mnuViewOption, Me.mnuViewBar2, Me.mnuViewZoom0, Me.mnuViewZoom1, Me.mnuViewBar3, Me.mnuViewCoverItems})
        Me.mnuView.MergeAction = System.Windows.Forms.MergeAction.Remove
        Me.mnuView.Name = "mnuView"
        Me.mnuView.Size = New System.Drawing.Size(58, 20)
        Me.mnuView.Text = "設定(&V)"
        '
        'mnuViewTool
        '
        Me.mnuViewTool.Name = "mnuViewTool"
        Me.mnuViewTool.Size = New System.Drawing.Size(155, 22)
        Me.mnuViewTool.Text = "設定画面を表示"
        '
        'mnuViewBar1
        '
        Me.mnuViewBar1.Name = "mnuViewBar1"
        Me.mnuViewBar1.Size = New System.Drawing.Size(152, 6)
        '
        'mnuViewOption
        '
        Me.mnuViewOption.Name = "mnuViewOption"
        Me.mnuViewOption.Size = New System.Drawing.Size(155, 22)
        Me.mnuViewOption.Text = "オプション(&O)..."
        '
        'mnuViewBar2
        '
        Me.mnuViewBar2.Name = "mnuViewBar2"
        Me.mnuViewBar2.Size = New System.Drawing.Size(152, 6)
        '
        'mnuViewZoom0
        '
        Me.mnuViewZoom0.Name = "mnuViewZoom0"
        Me.mnuViewZoom0.Size = New System.Drawing.Size(155, 22)
        Me.mnuViewZoom0.Text = "縮小(&O)"
        '
        'mnuViewZoom1
        '
        Me.mnuViewZoom1.Name = "mnuViewZoom1"
        Me.mnuViewZoom1.Size = New System.Drawing.Size(155, 22)
        Me.mnuViewZoom1.Text = "拡大(&I)"
        '
        'mnuViewBar3
        '
        Me.mnuViewBar3.Name = "mnuViewBar3"
        Me.mnuViewBar3.Size = New System.Drawing.Size(152, 6)
        '
        'mnuViewCoverItems
        '
        Me.mnuViewCoverItems.Name = "mnuViewCoverItems"
        Me.mnuViewCoverItems.Size = New System.Drawing.Size(155, 22)
        Me.mnuViewCoverItems.Text = "表題の編集"
        '
        'mnuHelp
        '
        Me.mnuHelp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuHelpHelp, Me.mnuHelpVersion})
        Me.mnuHelp.MergeAction = System.Windows.Forms.MergeAction.Remove
        Me.mnuHelp.Name = "mnuHelp"
        Me.mnuHelp.Size = New System.Drawing.Size(65, 20)
        Me.mnuHelp.Text = "ヘルプ(&H)"
        '
        'mnuHelpHelp
        '
        Me.mnuHelpHelp.Name = "mnuHelpHelp"
        Me.mnuHelpHelp.Size = New System.Drawing.Size(167, 22)
        Me.mnuHelpHelp.Text = "ヘルプ(&H)"
        '
        'mnuHelpVersion
        '
        Me.mnuHelpVersion.Name = "mnuHelpVersion"
        Me.mnuHelpVersion.Size = New System.Drawing.Size(167, 22)
        Me.mnuHelpVersion.Text = "バージョン情報(&A)..."
        '
        'picButton
        '
        Me.picButton.BackColor = System.Drawing.SystemColors.Control
        Me.picButton.Controls.Add(Me.fraInfo)
        Me.picButton.Controls.Add(Me.optWorkMode0)
        Me.picButton.Controls.Add(Me.optWorkMode1)
        Me.picButton.Controls.Add(Me.optWorkMode2)
        Me.picButton.Controls.Add(Me.optWorkMode3)
        Me.picButton.Controls.Add(Me.fraMovePage)
        Me.picButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.picButton.Dock = System.Windows.Forms.DockStyle.Top
        Me.picButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.picButton.Location = New System.Drawing.Point(0, 82)
        Me.picButton.Name = "picButton"
        Me.picButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picButton.Size = New System.Drawing.Size(785, 36)
        Me.picButton.TabIndex = 6
        Me.picButton.TabStop = True
        Me.picButton.Visible = False
        '
        'fraInfo
        '
        Me.fraInfo.BackColor = System.Drawing.SystemColors.Control
        Me.fraInfo.Controls.Add(Me.lblMeasure)
        Me.fraInfo.Cursor = System.Windows.Forms.Cursors.Default
        Me.fraInfo.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraInfo.Location = New System.Drawing.Point(611, 2)
        Me.fraInfo.Name = "fraInfo"
        Me.fraInfo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraInfo.Size = New System.Drawing.Size(164, 31)
        Me.fraInfo.TabIndex = 12
        '
        'lblMeasure
        '
        Me.lblMeasure.AutoSize = True
        Me.lblMeasure.Location = New System.Drawing.Point(16, 8)
        Me.lblMeasure.Name = "lblMeasure"
        Me.lblMeasure.Size = New System.Drawing.Size(23, 12)
        Me.lblMeasure.TabIndex = 0
        Me.lblMeasure.Text = "###"
        '
        'optWorkMode0
        '
        Me.optWorkMode0.Appearance = System.Windows.Forms.Appearance.Button
        Me.optWorkMode0.BackColor = System.Drawing.SystemColors.Control
        Me.optWorkMode0.Cursor = System.Windows.Forms.Cursors.Default
        Me.optWorkMode0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optWorkMode0.Location = New System.Drawing.Point(0, 5)
        Me.optWorkMode0.Name = "optWorkMode0"
        Me.optWorkMode0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optWorkMode0.Size = New System.Drawing.Size(100, 24)
        Me.optWorkMode0.TabIndex = 3
        Me.optWorkMode0.TabStop = True
        Me.optWorkMode0.Tag = "0"
        Me.optWorkMode0.Text = "書式編集"
        Me.optWorkMode0.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.optWorkMode0.UseVisualStyleBackColor = True
        '
        'optWorkMode1
        '
        Me.optWorkMode1.Appearance = System.Windows.Forms.Appearance.Button
        Me.optWorkMode1.BackColor = System.Drawing.SystemColors.Control
        Me.optWorkMode1.Cursor = System.Windows.Forms.Cursors.Default
        Me.optWorkMode1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optWorkMode1.Location = New System.Drawing.Point(103, 5)
        Me.optWorkMode1.Name = "optWorkMode1"
        Me.optWorkMode1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optWorkMode1.Size = New System.Drawing.Size(100, 24)
        Me.optWorkMode1.TabIndex = 4
        Me.optWorkMode1.TabStop = True
        Me.optWorkMode1.Tag = "1"
        Me.optWorkMode1.Text = "印刷物編集"
        Me.optWorkMode1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.optWorkMode1.UseVisualStyleBackColor = True
        '
        'optWorkMode2
        '
        Me.optWorkMode2.Appearance = System.Windows.Forms.Appearance.Button
        Me.optWorkMode2.BackColor = System.Drawing.SystemColors.Control
        Me.optWorkMode2.Cursor = System.Windows.Forms.Cursors.Default
        Me.optWorkMode2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optWorkMode2.Location = New System.Drawing.Point(207, 4)
        Me.optWorkMode2.Name = "optWorkMode2"
        Me.optWorkMode2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optWorkMode2.Size = New System.Drawing.Size(100, 24)
        Me.optWorkMode2.TabIndex = 5
        Me.optWorkMode2.TabStop = True
        Me.optWorkMode2.Tag = "2"
        Me.optWorkMode2.Text = "印刷プレビュー"
        Me.optWorkMode2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.optWorkMode2.UseVisualStyleBackColor = True
        '
        'optWorkMode3
        '
        Me.optWorkMode3.Appearance = System.Windows.Forms.Appearance.Button
        Me.optWorkMode3.BackColor = System.Drawing.SystemColors.Control
        Me.optWorkMode3.Checked = True
        Me.optWorkMode3.Cursor = System.Windows.Forms.Cursors.Default
        Me.optWorkMode3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optWorkMode3.Location = New System.Drawing.Point(311, 5)
        Me.optWorkMode3.Name = "optWorkMode3"
        Me.optWorkMode3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optWorkMode3.Size = New System.Drawing.Size(100, 24)
        Me.optWorkMode3.TabIndex = 11
        Me.optWorkMode3.TabStop = True
        Me.optWorkMode3.Tag = "3"
        Me.optWorkMode3.Text = "書式編集(2ページ目以降)"
        Me.optWorkMode3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.optWorkMode3.UseVisualStyleBackColor = True
        Me.optWorkMode3.Visible = False
        '
        'fraMovePage
        '
        Me.fraMovePage.BackColor = System.Drawing.SystemColors.Control
        Me.fraMovePage.Controls.Add(Me.cmdMovePage1)
        Me.fraMovePage.Controls.Add(Me.cboMovePage)
        Me.fraMovePage.Controls.Add(Me.cmdMovePage0)
        Me.fraMovePage.Cursor = System.Windows.Forms.Cursors.Default
        Me.fraMovePage.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraMovePage.Location = New System.Drawing.Point(431, 2)
        Me.fraMovePage.Name = "fraMovePage"
        Me.fraMovePage.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraMovePage.Size = New System.Drawing.Size(192, 28)
        Me.fraMovePage.TabIndex = 7
        '
        'cmdMovePage1
        '
        Me.cmdMovePage1.BackColor = System.Drawing.SystemColors.Control
        Me.cmdMovePage1.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdMovePage1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdMovePage1.Location = New System.Drawing.Point(168, 2)
        Me.cmdMovePage1.Name = "cmdMovePage1"
        Me.cmdMovePage1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdMovePage1.Size = New System.Drawing.Size(20, 24)
        Me.cmdMovePage1.TabIndex = 10
        Me.cmdMovePage1.TabStop = False
        Me.cmdMovePage1.Text = ">"
        Me.cmdMovePage1.UseVisualStyleBackColor = True
        '
        'cboMovePage
        '
        Me.cboMovePage.BackColor = System.Drawing.SystemColors.Window
        Me.cboMovePage.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboMovePage.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboMovePage.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboMovePage.Location = New System.Drawing.Point(4, 4)
        Me.cboMovePage.Name = "cboMovePage"
        Me.cboMovePage.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboMovePage.Size = New System.Drawing.Size(139, 20)
        Me.cboMovePage.TabIndex = 9
        '
        'cmdMovePage0
        '
        Me.cmdMovePage0.BackColor = System.Drawing.SystemColors.Control
        Me.cmdMovePage0.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdMovePage0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdMovePage0.Location = New System.Drawing.Point(146, 2)
        Me.cmdMovePage0.Name = "cmdMovePage0"
        Me.cmdMovePage0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdMovePage0.Size = New System.Drawing.Size(20, 24)
        Me.cmdMovePage0.TabIndex = 8
        Me.cmdMovePage0.TabStop = False
        Me.cmdMovePage0.Text = "<"
        Me.cmdMovePage0.UseVisualStyleBackColor = True
        '
        'ils
        '
        Me.ils.ImageStream = CType(resources.GetObject("ils.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ils.TransparentColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.ils.Images.SetKeyName(0, "")
        Me.ils.Images.SetKeyName(1, "")
        Me.ils.Images.SetKeyName(2, "")
        Me.ils.Images.SetKeyName(3, "")
        Me.ils.Images.SetKeyName(4, "")
        Me.ils.Images.SetKeyName(5, "")
        Me.ils.Images.SetKeyName(6, "")
        Me.ils.Images.SetKeyName(7, "")
        Me.ils.Images.SetKeyName(8, "")
        Me.ils.Images.SetKeyName(9, "")
        Me.ils.Images.SetKeyName(10, "")
        Me.ils.Images.SetKeyName(11, "Drag")
        Me.ils.Images.SetKeyName(12, "Drag2")
        Me.ils.Images.SetKeyName(13, "Mouse")
        Me.ils.Images.SetKeyName(14, "LineIns")
        Me.ils.Images.SetKeyName(15, "LineDel")
        Me.ils.Images.SetKeyName(16, "")
        Me.ils.Images.SetKeyName(17, "")
        Me.ils.Images.SetKeyName(18, "")
        Me.ils.Images.SetKeyName(19, "")
        Me.ils.Images.SetKeyName(20, "")
        '
        'tlb
        '
        Me.tlb.CanOverflow = False
        Me.tlb.ImageList = Me.ils
        Me.tlb.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tlbButton1, Me.tlbButton2, Me.tlbButton3, Me.tlbButton4, Me.tlbButton5, Me.tlbButton6, Me.tlbButton7, Me.tlbButton8, Me.tlbButton9, Me.tlbButton10, Me.tlbButton11, Me.tlbButton12, Me.tlbButton13, Me.tlbButton14, Me.tlbButton15, Me.tlbButton16, Me.tlbButton17, Me.tlbButton18, Me.tlbButton19, Me.tlbButton20, Me.tlbButton21})
        Me.tlb.Location = New System.Drawing.Point(0, 24)
        Me.tlb.Name = "tlb"
        Me.tlb.ShowItemToolTips = False
        Me.tlb.Size = New System.Drawing.Size(785, 58)
        Me.tlb.TabIndex = 0
        '
        'tlbButton1
        '
        Me.tlbButton1.AutoSize = False
        Me.tlbButton1.ImageIndex = 10
        Me.tlbButton1.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tlbButton1.Name = "tlbButton1"
        Me.tlbButton1.Size = New System.Drawing.Size(64, 55)
        Me.tlbButton1.Tag = "MENU"
        Me.tlbButton1.Text = "総合ﾒﾆｭｰ"
        Me.tlbButton1.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.tlbButton1.ToolTipText = "総合メニュー"
        Me.tlbButton1.Visible = False
        '
        'tlbButton2
        '
        Me.tlbButton2.Name = "tlbButton2"
        Me.tlbButton2.Size = New System.Drawing.Size(6, 58)
        Me.tlbButton2.Tag = "SPACE1"
        Me.tlbButton2.Visible = False
        '
        'tlbButton3
        '
        Me.tlbButton3.AutoSize = False
        Me.tlbButton3.ImageIndex = 19
        Me.tlbButton3.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tlbButton3.Name = "tlbButton3"
        Me.tlbButton3.Size = New System.Drawing.Size(64, 55)
        Me.tlbButton3.Tag = "STYLE"
        Me.tlbButton3.Text = " 書式選択 "
        Me.tlbButton3.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'tlbButton4
        '
        Me.tlbButton4.Name = "tlbButton4"
        Me.tlbButton4.Size = New System.Drawing.Size(6, 58)
        Me.tlbButton4.Tag = "SPACE2"
        Me.tlbButton4.Visible = False
        '
        'tlbButton5
        '
        Me.tlbButton5.AutoSize = False
        Me.tlbButton5.ImageIndex = 20
        Me.tlbButton5.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tlbButton5.Name = "tlbButton5"
        Me.tlbButton5.Size = New System.Drawing.Size(64, 55)
        Me.tlbButton5.Tag = "SAVE"
        Me.tlbButton5.Text = "保存"
        Me.tlbButton5.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.tlbButton5.Visible = False
        '
        'tlbButton6
        '
        Me.tlbButton6.AutoSize = False
        Me.tlbButton6.ImageIndex = 2
        Me.tlbButton6.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tlbButton6.Name = "tlbButton6"
        Me.tlbButton6.Size = New System.Drawing.Size(64, 55)
        Me.tlbButton6.Tag = "PRINT"
        Me.tlbButton6.Text = " 印　刷 "
        Me.tlbButton6.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.tlbButton6.Visible = False
        '
        'tlbButton7
        '
        Me.tlbButton7.Name = "tlbButton7"
        Me.tlbButton7.Size = New System.Drawing.Size(6, 58)
        Me.tlbButton7.Tag = "SPACE3"
        Me.tlbButton7.Visible = False
        '
        'tlbButton8
        '
        Me.tlbButton8.AutoSize = False
        Me.tlbButton8.CheckOnClick = True
        Me.tlbButton8.ImageIndex = 6
        Me.tlbButton8.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tlbButton8.Name = "tlbButton8"
        Me.tlbButton8.Size = New System.Drawing.Size(64, 55)
        Me.tlbButton8.Tag = "TOOL"
        Me.tlbButton8.Text = "設定画面"
        Me.tlbButton8.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.tlbButton8.Visible = False
        '
        'tlbButton9
        '
        Me.tlbButton9.AutoSize = False
        Me.tlbButton9.ImageIndex = 8
        Me.tlbButton9.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tlbButton9.Name = "tlbButton9"
        Me.tlbButton9.Size = New System.Drawing.Size(64, 55)
        Me.tlbButton9.Tag = "ZOOMDOWN"
        Me.tlbButton9.Text = "縮小"
        Me.tlbButton9.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.tlbButton9.Visible = False
        '
        'tlbButton10
        '
        Me.tlbButton10.AutoSize = False
        Me.tlbButton10.ImageIndex = 9
        Me.tlbButton10.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tlbButton10.Name = "tlbButton10"
        Me.tlbButton10.Size = New System.Drawing.Size(64, 55)
        Me.tlbButton10.Tag = "ZOOMUP"
        Me.tlbButton10.Text = "拡大"
        Me.tlbButton10.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.tlbButton10.Visible = False
        '
        'tlbButton11
        '
        Me.tlbButton11.Name = "tlbButton11"
        Me.tlbButton11.Size = New System.Drawing.Size(6, 58)
        Me.tlbButton11.Tag = "SPACE4"
        Me.tlbButton11.Visible = False
        '
        'tlbButton12
        '
        Me.tlbButton12.AutoSize = False
        Me.tlbButton12.ImageIndex = 16
        Me.tlbButton12.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tlbButton12.Name = "tlbButton12"
        Me.tlbButton12.Size = New System.Drawing.Size(64, 55)
        Me.tlbButton12.Tag = "EDITNEW"
        Me.tlbButton12.Text = "新規作成"
        Me.tlbButton12.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.tlbButton12.Visible = False
        '
        'tlbButton13
        '
        Me.tlbButton13.AutoSize = False
        Me.tlbButton13.ImageIndex = 14
        Me.tlbButton13.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tlbButton13.Name = "tlbButton13"
        Me.tlbButton13.Size = New System.Drawing.Size(64, 55)
        Me.tlbButton13.Tag = "EDITLINEINS"
        Me.tlbButton13.Text = "行挿入"
        Me.tlbButton13.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.tlbButton13.Visible = False
        '
        'tlbButton14
        '
        Me.tlbButton14.AutoSize = False
        Me.tlbButton14.ImageIndex = 15
        Me.tlbButton14.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tlbButton14.Name = "tlbButton14"
        Me.tlbButton14.Size = New System.Drawing.Size(64, 55)
        Me.tlbButton14.Tag = "EDITLINEDEL"
        Me.tlbButton14.Text = "行削除"
        Me.tlbButton14.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.tlbButton14.Visible = False
        '
        'tlbButton15
        '
        Me.tlbButton15.AutoSize = False
        Me.tlbButton15.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tlbButton15.Name = "tlbButton15"
        Me.tlbButton15.Size = New System.Drawing.Size(64, 55)
        Me.tlbButton15.Tag = "LOADBACKPIC"
        Me.tlbButton15.Text = "背景読込"
        Me.tlbButton15.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.tlbButton15.Visible = False
        '
        'tlbButton16
        '
        Me.tlbButton16.AutoSize = False
        Me.tlbButton16.ImageIndex = 17
        Me.tlbButton16.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tlbButton16.Name = "tlbButton16"
        Me.tlbButton16.Size = New System.Drawing.Size(64, 55)
        Me.tlbButton16.Tag = "RETURN"
        Me.tlbButton16.Text = "  戻る  "
        Me.tlbButton16.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.tlbButton16.Visible = False
        '
        'tlbButton17
        '
        Me.tlbButton17.Name = "tlbButton17"
        Me.tlbButton17.Size = New System.Drawing.Size(6, 58)
        Me.tlbButton17.Tag = "SPACE5"
        '
        'tlbButton18
        '
        Me.tlbButton18.AutoSize = False
        Me.tlbButton18.ImageIndex = 18
        Me.tlbButton18.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tlbButton18.Name = "tlbButton18"
        Me.tlbButton18.Size = New System.Drawing.Size(64, 55)
        Me.tlbButton18.Tag = "HELP"
        Me.tlbButton18.Text = "  ヘルプ  "
        Me.tlbButton18.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'tlbButton19
        '
        Me.tlbButton19.Name = "tlbButton19"
        Me.tlbButton19.Size = New System.Drawing.Size(6, 58)
        Me.tlbButton19.Tag = "SPACE6"
        '
        'tlbButton20
        '
        Me.tlbButton20.AutoSize = False
        Me.tlbButton20.ImageIndex = 7
        Me.tlbButton20.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tlbButton20.Name = "tlbButton20"
        Me.tlbButton20.Size = New System.Drawing.Size(64, 55)
        Me.tlbButton20.Tag = "STAFF"
        Me.tlbButton20.Text = "スタッフ"
        Me.tlbButton20.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.tlbButton20.Visible = False
        '
        'tlbButton21
        '
        Me.tlbButton21.Name = "tlbButton21"
        Me.tlbButton21.Size = New System.Drawing.Size(6, 58)
        Me.tlbButton21.Tag = "SPACEEND"
        Me.tlbButton21.Visible = False
        '
        'fraSyorui
        '
        Me.fraSyorui.BackColor = System.Drawing.SystemColors.Control
        Me.fraSyorui.Controls.Add(Me.lblInfo)
        Me.fraSyorui.Controls.Add(Me.cboSyoruiHead1)
        Me.fraSyorui.Controls.Add(Me.lblSyoruiHead1)
        Me.fraSyorui.Controls.Add(Me.cboSyoruiHead0)
        Me.fraSyorui.Controls.Add(Me.lblSyoruiHead0)
        Me.fraSyorui.Controls.Add(Me.cboZoom)
        Me.fraSyorui.Controls.Add(Me.lblZoom)
        Me.fraSyorui.Controls.Add(Me.cboSyoruiCover)
        Me.fraSyorui.Controls.Add(Me.lblSyoruiCover)
        Me.fraSyorui.Location = New System.Drawing.Point(365, 27)
        Me.fraSyorui.Name = "fraSyorui"
        Me.fraSyorui.Size = New System.Drawing.Size(307, 55)
        Me.fraSyorui.TabIndex = 8
        '
        'lblInfo
        '
        Me.lblInfo.AutoSize = True
        Me.lblInfo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblInfo.Location = New System.Drawing.Point(274, 36)
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.Size = New System.Drawing.Size(15, 14)
        Me.lblInfo.TabIndex = 8
        Me.lblInfo.Text = "　"
        Me.lblInfo.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.lblInfo.Visible = False
        '
        'cboSyoruiHead1
        '
        Me.cboSyoruiHead1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSyoruiHead1.FormattingEnabled = True
        Me.cboSyoruiHead1.Location = New System.Drawing.Point(180, 33)
        Me.cboSyoruiHead1.Name = "cboSyoruiHead1"
        Me.cboSyoruiHead1.Size = New System.Drawing.Size(74, 20)
        Me.cboSyoruiHead1.TabIndex = 7
        '
        'lblSyoruiHead1
        '
        Me.lblSyoruiHead1.AutoSize = True
        Me.lblSyoruiHead1.Location = New System.Drawing.Point(139, 33)
        Me.lblSyoruiHead1.Name = "lblSyoruiHead1"
        Me.lblSyoruiHead1.Size = New System.Drawing.Size(35, 12)
        Me.lblSyoruiHead1.TabIndex = 6
        Me.lblSyoruiHead1.Text = "下段："
        '
        'cboSyoruiHead0
        '
        Me.cboSyoruiHead0.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSyoruiHead0.FormattingEnabled = True
        Me.cboSyoruiHead0.Location = New System.Drawing.Point(44, 30)
        Me.cboSyoruiHead0.Name = "cboSyoruiHead0"
        Me.cboSyoruiHead0.Size = New System.Drawing.Size(74, 20)
        Me.cboSyoruiHead0.TabIndex = 5
        '
        'lblSyoruiHead0
        '
        Me.lblSyoruiHead0.AutoSize = True
        Me.lblSyoruiHead0.Location = New System.Drawing.Point(3, 30)
        Me.lblSyoruiHead0.Name = "lblSyoruiHead0"
        Me.lblSyoruiHead0.Size = New System.Drawing.Size(35, 12)
        Me.lblSyoruiHead0.TabIndex = 4
        Me.lblSyoruiHead0.Text = "上段："
        '
        'cboZoom
        '
        Me.cboZoom.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboZoom.FormattingEnabled = True
        Me.cboZoom.Location = New System.Drawing.Point(212, 7)
        Me.cboZoom.Name = "cboZoom"
        Me.cboZoom.Size = New System.Drawing.Size(68, 20)
        Me.cboZoom.TabIndex = 3
        '
        'lblZoom
        '
        Me.lblZoom.AutoSize = True
        Me.lblZoom.Location = New System.Drawing.Point(139, 12)
        Me.lblZoom.Name = "lblZoom"
        Me.lblZoom.Size = New System.Drawing.Size(59, 12)
        Me.lblZoom.TabIndex = 2
        Me.lblZoom.Text = "表示倍率："
        '
        'cboSyoruiCover
        '
        Me.cboSyoruiCover.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSyoruiCover.FormattingEnabled = True
        Me.cboSyoruiCover.Location = New System.Drawing.Point(47, 7)
        Me.cboSyoruiCover.Name = "cboSyoruiCover"
        Me.cboSyoruiCover.Size = New System.Drawing.Size(74, 20)
        Me.cboSyoruiCover.TabIndex = 1
        '
        'lblSyoruiCover
        '
        Me.lblSyoruiCover.AutoSize = True
        Me.lblSyoruiCover.Location = New System.Drawing.Point(3, 11)
        Me.lblSyoruiCover.Name = "lblSyoruiCover"
        Me.lblSyoruiCover.Size = New System.Drawing.Size(47, 12)
        Me.lblSyoruiCover.TabIndex = 0
        Me.lblSyoruiCover.Text = "書類名："
        '
        'FormMain
        '
        Me.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.ClientSize = New System.Drawing.Size(785, 549)
        Me.Controls.Add(Me.fraSyorui)
        Me.Controls.Add(Me.picButton)
        Me.Controls.Add(Me.tlb)
        Me.Controls.Add(Me.MainMenu1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.IsMdiContainer = True
        Me.Location = New System.Drawing.Point(9, 28)
        Me.MainMenuStrip = Me.MainMenu1
        Me.Name = "FormMain"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text = "表紙編集"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.MainMenu1.ResumeLayout(False)
        Me.MainMenu1.PerformLayout()
        Me.picButton.ResumeLayout(False)
        Me.fraInfo.ResumeLayout(False)
        Me.fraInfo.PerformLayout()
        Me.fraMovePage.ResumeLayout(False)
        Me.tlb.ResumeLayout(False)
        Me.tlb.PerformLayout()
        Me.fraSyorui.ResumeLayout(False)
        Me.fraSyorui.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
