<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Friend Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.mnuMain = New System.Windows.Forms.MenuStrip()
        Me.mnuFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileOpen = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileSave = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileBar1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuFilePrint = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFilePrinter = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileBar2 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuFileTrash = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileBar3 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuFileClose = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEdit = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEditLineAdd = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEditLineEdit = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEditLineDel = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBar3 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuEditLineCut = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEditLineCopy = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEditLinePut = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBar4 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuEditCopyOtherIndex = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEditMoveOtherIndex = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBar6 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuEditFind = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEditUniform = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEditPriceName = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBar5 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuEditImport = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEditRowNumber = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelpHelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelpVersion = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuPopEditUserIndex = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuPopEditUserIndexKind = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuPopEditUserIndexKindRoumu = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuPopEditUserIndexKindKikai = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuPopEditUserIndexKindSizai = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuPopEditUserIndexKindWood = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuPopEditUserIndexKindManure = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuPopEditUserIndexKindSijyo = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuPopEditUserIndexKindHyojyun = New System.Windows.Forms.ToolStripMenuItem()
        Me.ils = New System.Windows.Forms.ImageList(Me.components)
        Me.tlb = New System.Windows.Forms.ToolStrip()
        Me.tlbButtonSave = New System.Windows.Forms.ToolStripButton()
        Me.tlbButtonPrint = New System.Windows.Forms.ToolStripButton()
        Me._tlb_Button3 = New System.Windows.Forms.ToolStripSeparator()
        Me.tlbButtonAdd = New System.Windows.Forms.ToolStripButton()
        Me.tlbButtonEdit = New System.Windows.Forms.ToolStripButton()
        Me.tlbButtonDel = New System.Windows.Forms.ToolStripButton()
        Me._tlb_Button7 = New System.Windows.Forms.ToolStripSeparator()
        Me.tlbButtonFind = New System.Windows.Forms.ToolStripButton()
        Me._tlb_Button9 = New System.Windows.Forms.ToolStripSeparator()
        Me.tlbButtonUniform = New System.Windows.Forms.ToolStripButton()
        Me.tlbButtonImport = New System.Windows.Forms.ToolStripButton()
        Me._tlb_Button12 = New System.Windows.Forms.ToolStripSeparator()
        Me.hlp = New System.Windows.Forms.HelpProvider()
        Me.mnuMain.SuspendLayout()
        Me.tlb.SuspendLayout()
        Me.SuspendLayout()
        '
        'mnuMain
        '
        Me.mnuMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFile, Me.mnuEdit, Me.mnuHelp, Me.MenuPopEditUserIndex})
        Me.mnuMain.Location = New System.Drawing.Point(0, 0)
        Me.mnuMain.Name = "mnuMain"
        Me.mnuMain.Size = New System.Drawing.Size(792, 24)
        Me.mnuMain.TabIndex = 1
        '
        'mnuFile
        '
        Me.mnuFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFileOpen, Me.mnuFileSave, Me.mnuFileBar1, Me.mnuFilePrint, Me.mnuFilePrinter, Me.mnuFileBar2, Me.mnuFileTrash, Me.mnuFileBar3, Me.mnuFileClose})
        Me.mnuFile.MergeAction = System.Windows.Forms.MergeAction.Remove
        Me.mnuFile.Name = "mnuFile"
        Me.mnuFile.Size = New System.Drawing.Size(67, 20)
        Me.mnuFile.Text = "ファイル(&F)"
        '
        'mnuFileOpen
        '
        Me.mnuFileOpen.Name = "mnuFileOpen"
        Me.mnuFileOpen.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.O), System.Windows.Forms.Keys)
        Me.mnuFileOpen.Size = New System.Drawing.Size(168, 22)
        Me.mnuFileOpen.Text = "開く(&O)..."
        '
        'mnuFileSave
        '
        Me.mnuFileSave.Name = "mnuFileSave"
        Me.mnuFileSave.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
        Me.mnuFileSave.Size = New System.Drawing.Size(168, 22)
        Me.mnuFileSave.Text = "保存(&S)"
        '
        'mnuFileBar1
        '
        Me.mnuFileBar1.Name = "mnuFileBar1"
        Me.mnuFileBar1.Size = New System.Drawing.Size(165, 6)
        '
        'mnuFilePrint
        '
        Me.mnuFilePrint.Name = "mnuFilePrint"
        Me.mnuFilePrint.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.P), System.Windows.Forms.Keys)
        Me.mnuFilePrint.Size = New System.Drawing.Size(168, 22)
        Me.mnuFilePrint.Text = "印刷(&P)..."
        '
        'mnuFilePrinter
        '
        Me.mnuFilePrinter.Name = "mnuFilePrinter"
        Me.mnuFilePrinter.Size = New System.Drawing.Size(168, 22)
        Me.mnuFilePrinter.Text = "プリンタの設定(&U)..."
        '
        'mnuFileBar2
        '
        Me.mnuFileBar2.Name = "mnuFileBar2"
        Me.mnuFileBar2.Size = New System.Drawing.Size(165, 6)
        '
        'mnuFileTrash
        '
        Me.mnuFileTrash.Name = "mnuFileTrash"
        Me.mnuFileTrash.Size = New System.Drawing.Size(168, 22)
        Me.mnuFileTrash.Text = "ごみ箱(&T)..."
        '
        'mnuFileBar3
        '
        Me.mnuFileBar3.Name = "mnuFileBar3"
        Me.mnuFileBar3.Size = New System.Drawing.Size(165, 6)
        '
        'mnuFileClose
        '
        Me.mnuFileClose.Name = "mnuFileClose"
        Me.mnuFileClose.Size = New System.Drawing.Size(168, 22)
        Me.mnuFileClose.Text = "終了(Q)"
        '
        'mnuEdit
        '
        Me.mnuEdit.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuEditLineAdd, Me.mnuEditLineEdit, Me.mnuEditLineDel, Me.mnuBar3, Me.mnuEditLineCut, Me.mnuEditLineCopy, Me.mnuEditLinePut, Me.mnuBar4, Me.mnuEditCopyOtherIndex, Me.mnuEditMoveOtherIndex, Me.mnuBar6, Me.mnuEditFind, Me.mnuEditUniform, Me.mnuEditPriceName, Me.mnuBar5, Me.mnuEditImport, Me.mnuEditRowNumber})
        Me.mnuEdit.MergeAction = System.Windows.Forms.MergeAction.Remove
        Me.mnuEdit.Name = "mnuEdit"
        Me.mnuEdit.Size = New System.Drawing.Size(57, 20)
        Me.mnuEdit.Text = "編集(&E)"
        '
        'mnuEditLineAdd
        '
        Me.mnuEditLineAdd.Name = "mnuEditLineAdd"
        Me.mnuEditLineAdd.Size = New System.Drawing.Size(236, 22)
        Me.mnuEditLineAdd.Text = "単価の追加(&A)..."
        '
        'mnuEditLineEdit
        '
        Me.mnuEditLineEdit.Name = "mnuEditLineEdit"
        Me.mnuEditLineEdit.Size = New System.Drawing.Size(236, 22)
        Me.mnuEditLineEdit.Text = "単価の編集(&E)..."
        '
        'mnuEditLineDel
        '
        Me.mnuEditLineDel.Name = "mnuEditLineDel"
        Me.mnuEditLineDel.Size = New System.Drawing.Size(236, 22)
        Me.mnuEditLineDel.Text = "単価の削除(&D)..."
        '
        'mnuBar3
        '
        Me.mnuBar3.Name = "mnuBar3"
        Me.mnuBar3.Size = New System.Drawing.Size(233, 6)
        '
        'mnuEditLineCut
        '
        Me.mnuEditLineCut.Name = "mnuEditLineCut"
        Me.mnuEditLineCut.Size = New System.Drawing.Size(236, 22)
        Me.mnuEditLineCut.Text = "行切り取り(&T)"
        '
        'mnuEditLineCopy
        '
        Me.mnuEditLineCopy.Name = "mnuEditLineCopy"
        Me.mnuEditLineCopy.Size = New System.Drawing.Size(236, 22)
        Me.mnuEditLineCopy.Text = "行コピー(&C)"
        '
        'mnuEditLinePut
        '
        Me.mnuEditLinePut.Enabled = False
        Me.mnuEditLinePut.Name = "mnuEditLinePut"
        Me.mnuEditLinePut.Size = New System.Drawing.Size(236, 22)
        Me.mnuEditLinePut.Text = "行貼り付け(&P)"
        '
        'mnuBar4
        '
        Me.mnuBar4.Name = "mnuBar4"
        Me.mnuBar4.Size = New System.Drawing.Size(233, 6)
        '
        'mnuEditCopyOtherIndex
        '
        Me.mnuEditCopyOtherIndex.Name = "mnuEditCopyOtherIndex"
        Me.mnuEditCopyOtherIndex.Size = New System.Drawing.Size(236, 22)
        Me.mnuEditCopyOtherIndex.Text = "別目次に単価データの複製を作成"
        '
        'mnuEditMoveOtherIndex
        '
        Me.mnuEditMoveOtherIndex.Name = "mnuEditMoveOtherIndex"
        Me.mnuEditMoveOtherIndex.Size = New System.Drawing.Size(236, 22)
        Me.mnuEditMoveOtherIndex.Text = "別目次に単価データを移動"
        '
        'mnuBar6
        '
        Me.mnuBar6.Name = "mnuBar6"
        Me.mnuBar6.Size = New System.Drawing.Size(233, 6)
        '
        'mnuEditFind
        '
        Me.mnuEditFind.Name = "mnuEditFind"
        Me.mnuEditFind.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.F), System.Windows.Forms.Keys)
        Me.mnuEditFind.Size = New System.Drawing.Size(236, 22)
        Me.mnuEditFind.Text = "検索(&F)..."
        '
        'mnuEditUniform
        '
        Me.mnuEditUniform.Name = "mnuEditUniform"
        Me.mnuEditUniform.Size = New System.Drawing.Size(236, 22)
        Me.mnuEditUniform.Text = "単価コピー(&R)..."
        '
        'mnuEditPriceName
        '
        Me.mnuEditPriceName.Name = "mnuEditPriceName"
        Me.mnuEditPriceName.Size = New System.Drawing.Size(236, 22)
        Me.mnuEditPriceName.Text = "単価種類の名称(&N)..."
        '
        'mnuBar5
        '
        Me.mnuBar5.Name = "mnuBar5"
        Me.mnuBar5.Size = New System.Drawing.Size(233, 6)
        '
        'mnuEditImport
        '
        Me.mnuEditImport.Name = "mnuEditImport"
        Me.mnuEditImport.Size = New System.Drawing.Size(236, 22)
        Me.mnuEditImport.Text = "外部単価(&G)..."
        '
        'mnuEditRowNumber
        '
        Me.mnuEditRowNumber.Name = "mnuEditRowNumber"
        Me.mnuEditRowNumber.Size = New System.Drawing.Size(236, 22)
        Me.mnuEditRowNumber.Text = "並順一括設定..."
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
        Me.mnuHelpHelp.Size = New System.Drawing.Size(158, 22)
        Me.mnuHelpHelp.Text = "ヘルプ(&H)"
        '
        'mnuHelpVersion
        '
        Me.mnuHelpVersion.Name = "mnuHelpVersion"
        Me.mnuHelpVersion.Size = New System.Drawing.Size(158, 22)
        Me.mnuHelpVersion.Text = "バージョン情報(&A)"
        '
        'MenuPopEditUserIndex
        '
        Me.MenuPopEditUserIndex.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuPopEditUserIndexKind})
        Me.MenuPopEditUserIndex.MergeAction = System.Windows.Forms.MergeAction.Remove
        Me.MenuPopEditUserIndex.Name = "MenuPopEditUserIndex"
        Me.MenuPopEditUserIndex.Size = New System.Drawing.Size(143, 20)
        Me.MenuPopEditUserIndex.Text = "MenuPopEditUserIndex"
        Me.MenuPopEditUserIndex.Visible = False
        '
        'MenuPopEditUserIndexKind
        '
        Me.MenuPopEditUserIndexKind.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuPopEditUserIndexKindRoumu, Me.MenuPopEditUserIndexKindKikai, Me.MenuPopEditUserIndexKindSizai, Me.MenuPopEditUserIndexKindWood, Me.MenuPopEditUserIndexKindManure, Me.MenuPopEditUserIndexKindSijyo, Me.MenuPopEditUserIndexKindHyojyun})
        Me.MenuPopEditUserIndexKind.Name = "MenuPopEditUserIndexKind"
        Me.MenuPopEditUserIndexKind.Size = New System.Drawing.Size(164, 22)
        Me.MenuPopEditUserIndexKind.Text = "目次に科目を設定"
        '
        'MenuPopEditUserIndexKindRoumu
        '
        Me.MenuPopEditUserIndexKindRoumu.Name = "MenuPopEditUserIndexKindRoumu"
        Me.MenuPopEditUserIndexKindRoumu.Size = New System.Drawing.Size(211, 22)
        Me.MenuPopEditUserIndexKindRoumu.Tag = "0"
        Me.MenuPopEditUserIndexKindRoumu.Text = "[労務]に設定"
        '
        'MenuPopEditUserIndexKindKikai
        '
        Me.MenuPopEditUserIndexKindKikai.Name = "MenuPopEditUserIndexKindKikai"
        Me.MenuPopEditUserIndexKindKikai.Size = New System.Drawing.Size(211, 22)
        Me.MenuPopEditUserIndexKindKikai.Tag = "1"
        Me.MenuPopEditUserIndexKindKikai.Text = "[機械]に設定"
        '
        'MenuPopEditUserIndexKindSizai
        '
        Me.MenuPopEditUserIndexKindSizai.Name = "MenuPopEditUserIndexKindSizai"
        Me.MenuPopEditUserIndexKindSizai.Size = New System.Drawing.Size(211, 22)
        Me.MenuPopEditUserIndexKindSizai.Tag = "2"
        Me.MenuPopEditUserIndexKindSizai.Text = "[資材]に設定"
        '
        'MenuPopEditUserIndexKindWood
        '
        Me.MenuPopEditUserIndexKindWood.Name = "MenuPopEditUserIndexKindWood"
        Me.MenuPopEditUserIndexKindWood.Size = New System.Drawing.Size(211, 22)
        Me.MenuPopEditUserIndexKindWood.Tag = "3"
        Me.MenuPopEditUserIndexKindWood.Text = "[樹木]に設定"
        '
        'MenuPopEditUserIndexKindManure
        '
        Me.MenuPopEditUserIndexKindManure.Name = "MenuPopEditUserIndexKindManure"
        Me.MenuPopEditUserIndexKindManure.Size = New System.Drawing.Size(211, 22)
        Me.MenuPopEditUserIndexKindManure.Tag = "4"
        Me.MenuPopEditUserIndexKindManure.Text = "[肥料･改良材]に設定"
        '
        'MenuPopEditUserIndexKindSijyo
        '
        Me.MenuPopEditUserIndexKindSijyo.Name = "MenuPopEditUserIndexKindSijyo"
        Me.MenuPopEditUserIndexKindSijyo.Size = New System.Drawing.Size(211, 22)
        Me.MenuPopEditUserIndexKindSijyo.Tag = "5"
        Me.MenuPopEditUserIndexKindSijyo.Text = "[市場単価]に設定"
        '
        'MenuPopEditUserIndexKindHyojyun
        '
        Me.MenuPopEditUserIndexKindHyojyun.Name = "MenuPopEditUserIndexKindHyojyun"
        Me.MenuPopEditUserIndexKindHyojyun.Size = New System.Drawing.Size(211, 22)
        Me.MenuPopEditUserIndexKindHyojyun.Tag = "9"
        Me.MenuPopEditUserIndexKindHyojyun.Text = "[土木工事標準単価]に設定"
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
        Me.ils.Images.SetKeyName(8, "Drag")
        Me.ils.Images.SetKeyName(9, "Drag2")
        Me.ils.Images.SetKeyName(10, "Mouse")
        Me.ils.Images.SetKeyName(11, "")
        '
        'tlb
        '
        Me.tlb.CanOverflow = False
        Me.tlb.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tlb.ImageList = Me.ils
        Me.tlb.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tlbButtonSave, Me.tlbButtonPrint, Me._tlb_Button3, Me.tlbButtonAdd, Me.tlbButtonEdit, Me.tlbButtonDel, Me._tlb_Button7, Me.tlbButtonFind, Me._tlb_Button9, Me.tlbButtonUniform, Me.tlbButtonImport, Me._tlb_Button12})
        Me.tlb.Location = New System.Drawing.Point(0, 24)
        Me.tlb.Name = "tlb"
        Me.tlb.Size = New System.Drawing.Size(792, 57)
        Me.tlb.TabIndex = 0
        '
        'tlbButtonSave
        '
        Me.tlbButtonSave.AccessibleName = "SAVE"
        Me.tlbButtonSave.AutoSize = False
        Me.tlbButtonSave.ImageIndex = 0
        Me.tlbButtonSave.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tlbButtonSave.Name = "tlbButtonSave"
        Me.tlbButtonSave.Size = New System.Drawing.Size(65, 54)
        Me.tlbButtonSave.Tag = "SAVE"
        Me.tlbButtonSave.Text = "保存"
        Me.tlbButtonSave.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'tlbButtonPrint
        '
        Me.tlbButtonPrint.AccessibleName = "PRINT"
        Me.tlbButtonPrint.AutoSize = False
        Me.tlbButtonPrint.Image = CType(resources.GetObject("tlbButtonPrint.Image"), System.Drawing.Image)
        Me.tlbButtonPrint.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tlbButtonPrint.Name = "tlbButtonPrint"
        Me.tlbButtonPrint.Size = New System.Drawing.Size(65, 54)
        Me.tlbButtonPrint.Tag = "PRINT"
        Me.tlbButtonPrint.Text = "印刷"
        Me.tlbButtonPrint.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        '_tlb_Button3
        '
        Me._tlb_Button3.Name = "_tlb_Button3"
        Me._tlb_Button3.Size = New System.Drawing.Size(6, 57)
        '
        'tlbButtonAdd
        '
        Me.tlbButtonAdd.AccessibleName = "ADD"
        Me.tlbButtonAdd.AutoSize = False
        Me.tlbButtonAdd.ImageIndex = 2
        Me.tlbButtonAdd.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tlbButtonAdd.Name = "tlbButtonAdd"
        Me.tlbButtonAdd.Size = New System.Drawing.Size(65, 54)
        Me.tlbButtonAdd.Tag = "ADD"
        Me.tlbButtonAdd.Text = "追加"
        Me.tlbButtonAdd.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'tlbButtonEdit
        '
        Me.tlbButtonEdit.AccessibleName = "EDIT"
        Me.tlbButtonEdit.AutoSize = False
        Me.tlbButtonEdit.ImageIndex = 3
        Me.tlbButtonEdit.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tlbButtonEdit.Name = "tlbButtonEdit"
        Me.tlbButtonEdit.Size = New System.Drawing.Size(65, 54)
        Me.tlbButtonEdit.Tag = "EDIT"
        Me.tlbButtonEdit.Text = "編集"
        Me.tlbButtonEdit.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'tlbButtonDel
        '
        Me.tlbButtonDel.AccessibleName = "DEL"
        Me.tlbButtonDel.AutoSize = False
        Me.tlbButtonDel.ImageIndex = 4
        Me.tlbButtonDel.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tlbButtonDel.Name = "tlbButtonDel"
        Me.tlbButtonDel.Size = New System.Drawing.Size(65, 54)
        Me.tlbButtonDel.Tag = "DEL"
        Me.tlbButtonDel.Text = "削除"
        Me.tlbButtonDel.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        '_tlb_Button7
        '
        Me._tlb_Button7.Name = "_tlb_Button7"
        Me._tlb_Button7.Size = New System.Drawing.Size(6, 57)
        '
        'tlbButtonFind
        '
        Me.tlbButtonFind.AccessibleName = "FIND"
        Me.tlbButtonFind.AutoSize = False
        Me.tlbButtonFind.ImageIndex = 5
        Me.tlbButtonFind.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tlbButtonFind.Name = "tlbButtonFind"
        Me.tlbButtonFind.Size = New System.Drawing.Size(65, 54)
        Me.tlbButtonFind.Tag = "FIND"
        Me.tlbButtonFind.Text = "検索"
        Me.tlbButtonFind.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        '_tlb_Button9
        '
        Me._tlb_Button9.Name = "_tlb_Button9"
        Me._tlb_Button9.Size = New System.Drawing.Size(6, 57)
        '
        'tlbButtonUniform
        '
        Me.tlbButtonUniform.AccessibleName = "Uniform"
        Me.tlbButtonUniform.AutoSize = False
        Me.tlbButtonUniform.ImageIndex = 6
        Me.tlbButtonUniform.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tlbButtonUniform.Name = "tlbButtonUniform"
        Me.tlbButtonUniform.Size = New System.Drawing.Size(65, 54)
        Me.tlbButtonUniform.Tag = "UNIFORM"
        Me.tlbButtonUniform.Text = "単価コピー"
        Me.tlbButtonUniform.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'tlbButtonImport
        '
        Me.tlbButtonImport.AccessibleName = "IMPORT"
        Me.tlbButtonImport.AutoSize = False
        Me.tlbButtonImport.ImageIndex = 7
        Me.tlbButtonImport.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tlbButtonImport.Name = "tlbButtonImport"
        Me.tlbButtonImport.Size = New System.Drawing.Size(65, 54)
        Me.tlbButtonImport.Tag = "IMPORT"
        Me.tlbButtonImport.Text = "外部単価"
        Me.tlbButtonImport.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        '_tlb_Button12
        '
        Me._tlb_Button12.Name = "_tlb_Button12"
        Me._tlb_Button12.Size = New System.Drawing.Size(6, 57)
        '
        'frmMain
        '
        Me.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.ClientSize = New System.Drawing.Size(792, 544)
        Me.Controls.Add(Me.tlb)
        Me.Controls.Add(Me.mnuMain)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.IsMdiContainer = True
        Me.Location = New System.Drawing.Point(4, 42)
        Me.Name = "frmMain"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.mnuMain.ResumeLayout(False)
        Me.mnuMain.PerformLayout()
        Me.tlb.ResumeLayout(False)
        Me.tlb.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tlb As System.Windows.Forms.ToolStrip
    Friend WithEvents mnuFileTrash As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileBar3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents mnuFileOpen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileSave As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileBar1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuFilePrint As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFilePrinter As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileBar2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuFileClose As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEditLineAdd As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEditLineEdit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEditLineDel As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBar3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuEditLineCut As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEditLineCopy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEditLinePut As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBar4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuEditCopyOtherIndex As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEditMoveOtherIndex As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBar6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuEditFind As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEditUniform As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEditPriceName As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBar5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuEditImport As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEditRowNumber As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEdit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelpVersion As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMain As System.Windows.Forms.MenuStrip
    Friend WithEvents ils As System.Windows.Forms.ImageList
    Friend WithEvents tlbButtonSave As System.Windows.Forms.ToolStripButton
    Friend WithEvents tlbButtonPrint As System.Windows.Forms.ToolStripButton
    Friend WithEvents _tlb_Button3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tlbButtonAdd As System.Windows.Forms.ToolStripButton
    Friend WithEvents tlbButtonEdit As System.Windows.Forms.ToolStripButton
    Friend WithEvents tlbButtonDel As System.Windows.Forms.ToolStripButton
    Friend WithEvents _tlb_Button7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tlbButtonFind As System.Windows.Forms.ToolStripButton
    Friend WithEvents _tlb_Button9 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tlbButtonUniform As System.Windows.Forms.ToolStripButton
    Friend WithEvents tlbButtonImport As System.Windows.Forms.ToolStripButton
    Friend WithEvents _tlb_Button12 As System.Windows.Forms.ToolStripSeparator
    Private WithEvents hlp As HelpProvider
    Friend WithEvents mnuHelpHelp As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MenuPopEditUserIndex As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuPopEditUserIndexKind As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents MenuPopEditUserIndexKindRoumu As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents MenuPopEditUserIndexKindKikai As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents MenuPopEditUserIndexKindSizai As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents MenuPopEditUserIndexKindWood As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents MenuPopEditUserIndexKindManure As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents MenuPopEditUserIndexKindSijyo As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents MenuPopEditUserIndexKindHyojyun As System.Windows.Forms.ToolStripMenuItem
End Class
