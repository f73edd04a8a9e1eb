<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DialogExpRate
    Inherits System.Windows.Forms.Form
#Region "Windows フォーム デザイナによって生成されたコード "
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
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DialogExpRate))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.fraExpGassanOpt = New System.Windows.Forms.GroupBox()
        Me._OptExp_1 = New System.Windows.Forms.RadioButton()
        Me._OptExp_0 = New System.Windows.Forms.RadioButton()
        Me.MainMenu1 = New System.Windows.Forms.MenuStrip()
        Me.menu_Renamed = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCopy = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPaste = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBar = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuInsert = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDelete = New System.Windows.Forms.ToolStripMenuItem()
        Me.Cmd積上 = New System.Windows.Forms.Button()
        Me.Img = New System.Windows.Forms.ImageList(Me.components)
        Me.CmdUp = New System.Windows.Forms.Button()
        Me.CmdDwn = New System.Windows.Forms.Button()
        Me.CmdLeft = New System.Windows.Forms.Button()
        Me.CmdRight = New System.Windows.Forms.Button()
        Me.CmdClose = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.vsTab1 = New System.Windows.Forms.TabControl()
        Me._fraMain_2 = New System.Windows.Forms.TabPage()
        Me.fra合算 = New System.Windows.Forms.Panel()
        Me.ChkExpTax = New System.Windows.Forms.CheckBox()
        Me.grid合算 = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.Lbl合算 = New System.Windows.Forms.Label()
        Me.picSplit = New System.Windows.Forms.PictureBox()
        Me.gridWord = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.gridExp = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.gridUnitPrice = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.LblWord_Help = New System.Windows.Forms.Label()
        Me.LblCaption = New System.Windows.Forms.Label()
        Me.Image2 = New System.Windows.Forms.PictureBox()
        Me._fraMain_1 = New System.Windows.Forms.TabPage()
        Me.gridHosei = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me._fraMain_0 = New System.Windows.Forms.TabPage()
        Me.gridRitu = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.tlb = New System.Windows.Forms.ToolStrip()
        Me._tlb_Button1 = New System.Windows.Forms.ToolStripButton()
        Me._tlb_Button2 = New System.Windows.Forms.ToolStripButton()
        Me._tlb_Button3 = New System.Windows.Forms.ToolStripButton()
        Me._tlb_Button4 = New System.Windows.Forms.ToolStripButton()
        Me.fraExpGassanOpt.SuspendLayout()
        Me.MainMenu1.SuspendLayout()
        Me.vsTab1.SuspendLayout()
        Me._fraMain_2.SuspendLayout()
        Me.fra合算.SuspendLayout()
        CType(Me.grid合算, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picSplit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gridWord, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gridExp, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gridUnitPrice, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Image2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._fraMain_1.SuspendLayout()
        CType(Me.gridHosei, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._fraMain_0.SuspendLayout()
        CType(Me.gridRitu, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tlb.SuspendLayout()
        Me.SuspendLayout()
        '
        'fraExpGassanOpt
        '
        Me.fraExpGassanOpt.BackColor = System.Drawing.SystemColors.Control
        Me.fraExpGassanOpt.Controls.Add(Me._OptExp_1)
        Me.fraExpGassanOpt.Controls.Add(Me._OptExp_0)
        Me.fraExpGassanOpt.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraExpGassanOpt.Location = New System.Drawing.Point(8, 8)
        Me.fraExpGassanOpt.Name = "fraExpGassanOpt"
        Me.fraExpGassanOpt.Padding = New System.Windows.Forms.Padding(0)
        Me.fraExpGassanOpt.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraExpGassanOpt.Size = New System.Drawing.Size(284, 46)
        Me.fraExpGassanOpt.TabIndex = 23
        Me.fraExpGassanOpt.TabStop = False
        Me.fraExpGassanOpt.Text = "経費率設定対象"
        Me.ToolTip1.SetToolTip(Me.fraExpGassanOpt, "直接入力した金額の場合の経費率を自動的に計算します。合算経費など、直接工事費が経費対象額と異なる場合に使用します。")
        '
        '_OptExp_1
        '
        Me._OptExp_1.BackColor = System.Drawing.SystemColors.Control
        Me._OptExp_1.CausesValidation = False
        Me._OptExp_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._OptExp_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._OptExp_1.Location = New System.Drawing.Point(160, 22)
        Me._OptExp_1.Name = "_OptExp_1"
        Me._OptExp_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._OptExp_1.Size = New System.Drawing.Size(104, 14)
        Me._OptExp_1.TabIndex = 11
        Me._OptExp_1.TabStop = True
        Me._OptExp_1.Text = "合計金額"
        Me._OptExp_1.UseVisualStyleBackColor = True
        '
        '_OptExp_0
        '
        Me._OptExp_0.BackColor = System.Drawing.SystemColors.Control
        Me._OptExp_0.CausesValidation = False
        Me._OptExp_0.Checked = True
        Me._OptExp_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._OptExp_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._OptExp_0.Location = New System.Drawing.Point(32, 22)
        Me._OptExp_0.Name = "_OptExp_0"
        Me._OptExp_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._OptExp_0.Size = New System.Drawing.Size(104, 14)
        Me._OptExp_0.TabIndex = 10
        Me._OptExp_0.TabStop = True
        Me._OptExp_0.Text = "直接工事費"
        Me._OptExp_0.UseVisualStyleBackColor = True
        '
        'MainMenu1
        '
        Me.MainMenu1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menu_Renamed})
        Me.MainMenu1.Location = New System.Drawing.Point(0, 0)
        Me.MainMenu1.Name = "MainMenu1"
        Me.MainMenu1.Size = New System.Drawing.Size(766, 24)
        Me.MainMenu1.TabIndex = 18
        '
        'menu_Renamed
        '
        Me.menu_Renamed.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuCopy, Me.mnuPaste, Me.mnuBar, Me.mnuInsert, Me.mnuDelete})
        Me.menu_Renamed.Name = "menu_Renamed"
        Me.menu_Renamed.Size = New System.Drawing.Size(139, 20)
        Me.menu_Renamed.Text = "経費環境のUser 右ｸﾘｯｸ"
        Me.menu_Renamed.Visible = False
        '
        'mnuCopy
        '
        Me.mnuCopy.Name = "mnuCopy"
        Me.mnuCopy.Size = New System.Drawing.Size(154, 22)
        Me.mnuCopy.Text = "％行コピー(&C)"
        '
        'mnuPaste
        '
        Me.mnuPaste.Name = "mnuPaste"
        Me.mnuPaste.Size = New System.Drawing.Size(154, 22)
        Me.mnuPaste.Text = "％行貼り付け(&P)"
        '
        'mnuBar
        '
        Me.mnuBar.Name = "mnuBar"
        Me.mnuBar.Size = New System.Drawing.Size(151, 6)
        '
        'mnuInsert
        '
        Me.mnuInsert.Name = "mnuInsert"
        Me.mnuInsert.Size = New System.Drawing.Size(154, 22)
        Me.mnuInsert.Text = "行挿入(&I)"
        '
        'mnuDelete
        '
        Me.mnuDelete.Name = "mnuDelete"
        Me.mnuDelete.Size = New System.Drawing.Size(154, 22)
        Me.mnuDelete.Text = "行削除(&D)"
        '
        'Cmd積上
        '
        Me.Cmd積上.BackColor = System.Drawing.SystemColors.Control
        Me.Cmd積上.CausesValidation = False
        Me.Cmd積上.Cursor = System.Windows.Forms.Cursors.Default
        Me.Cmd積上.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Cmd積上.Location = New System.Drawing.Point(504, 512)
        Me.Cmd積上.Name = "Cmd積上"
        Me.Cmd積上.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Cmd積上.Size = New System.Drawing.Size(80, 27)
        Me.Cmd積上.TabIndex = 2
        Me.Cmd積上.Text = "積上経費"
        Me.Cmd積上.UseVisualStyleBackColor = True
        Me.Cmd積上.Visible = False
        '
        'Img
        '
        Me.Img.ImageStream = CType(resources.GetObject("Img.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.Img.TransparentColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Img.Images.SetKeyName(0, "")
        Me.Img.Images.SetKeyName(1, "")
        Me.Img.Images.SetKeyName(2, "")
        Me.Img.Images.SetKeyName(3, "")
        '
        'CmdUp
        '
        Me.CmdUp.BackColor = System.Drawing.SystemColors.Control
        Me.CmdUp.CausesValidation = False
        Me.CmdUp.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdUp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdUp.Image = CType(resources.GetObject("CmdUp.Image"), System.Drawing.Image)
        Me.CmdUp.Location = New System.Drawing.Point(56, 496)
        Me.CmdUp.Name = "CmdUp"
        Me.CmdUp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdUp.Size = New System.Drawing.Size(48, 20)
        Me.CmdUp.TabIndex = 14
        Me.CmdUp.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.CmdUp.UseVisualStyleBackColor = True
        '
        'CmdDwn
        '
        Me.CmdDwn.BackColor = System.Drawing.SystemColors.Control
        Me.CmdDwn.CausesValidation = False
        Me.CmdDwn.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdDwn.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdDwn.Image = CType(resources.GetObject("CmdDwn.Image"), System.Drawing.Image)
        Me.CmdDwn.Location = New System.Drawing.Point(56, 520)
        Me.CmdDwn.Name = "CmdDwn"
        Me.CmdDwn.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdDwn.Size = New System.Drawing.Size(48, 20)
        Me.CmdDwn.TabIndex = 17
        Me.CmdDwn.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.CmdDwn.UseVisualStyleBackColor = True
        '
        'CmdLeft
        '
        Me.CmdLeft.BackColor = System.Drawing.SystemColors.Control
        Me.CmdLeft.CausesValidation = False
        Me.CmdLeft.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdLeft.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdLeft.Image = CType(resources.GetObject("CmdLeft.Image"), System.Drawing.Image)
        Me.CmdLeft.Location = New System.Drawing.Point(8, 512)
        Me.CmdLeft.Name = "CmdLeft"
        Me.CmdLeft.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdLeft.Size = New System.Drawing.Size(48, 20)
        Me.CmdLeft.TabIndex = 15
        Me.CmdLeft.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.CmdLeft.UseVisualStyleBackColor = True
        '
        'CmdRight
        '
        Me.CmdRight.BackColor = System.Drawing.SystemColors.Control
        Me.CmdRight.CausesValidation = False
        Me.CmdRight.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdRight.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdRight.Image = CType(resources.GetObject("CmdRight.Image"), System.Drawing.Image)
        Me.CmdRight.Location = New System.Drawing.Point(104, 512)
        Me.CmdRight.Name = "CmdRight"
        Me.CmdRight.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdRight.Size = New System.Drawing.Size(48, 20)
        Me.CmdRight.TabIndex = 16
        Me.CmdRight.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.CmdRight.UseVisualStyleBackColor = True
        '
        'CmdClose
        '
        Me.CmdClose.BackColor = System.Drawing.SystemColors.Control
        Me.CmdClose.CausesValidation = False
        Me.CmdClose.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CmdClose.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdClose.Location = New System.Drawing.Point(680, 512)
        Me.CmdClose.Name = "CmdClose"
        Me.CmdClose.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdClose.Size = New System.Drawing.Size(80, 27)
        Me.CmdClose.TabIndex = 1
        Me.CmdClose.Text = "ｷｬﾝｾﾙ"
        Me.CmdClose.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.CausesValidation = False
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(592, 512)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(80, 27)
        Me.cmdOK.TabIndex = 0
        Me.cmdOK.Text = "保存"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'vsTab1
        '
        Me.vsTab1.Controls.Add(Me._fraMain_2)
        Me.vsTab1.Controls.Add(Me._fraMain_1)
        Me.vsTab1.Controls.Add(Me._fraMain_0)
        Me.vsTab1.Location = New System.Drawing.Point(0, 52)
        Me.vsTab1.Name = "vsTab1"
        Me.vsTab1.SelectedIndex = 0
        Me.vsTab1.Size = New System.Drawing.Size(768, 434)
        Me.vsTab1.TabIndex = 4
        '
        '_fraMain_2
        '
        Me._fraMain_2.BackColor = System.Drawing.SystemColors.Control
        Me._fraMain_2.Controls.Add(Me.fra合算)
        Me._fraMain_2.Controls.Add(Me.picSplit)
        Me._fraMain_2.Controls.Add(Me.gridWord)
        Me._fraMain_2.Controls.Add(Me.gridExp)
        Me._fraMain_2.Controls.Add(Me.gridUnitPrice)
        Me._fraMain_2.Controls.Add(Me.LblWord_Help)
        Me._fraMain_2.Controls.Add(Me.LblCaption)
        Me._fraMain_2.Controls.Add(Me.Image2)
        Me._fraMain_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._fraMain_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me._fraMain_2.Location = New System.Drawing.Point(4, 22)
        Me._fraMain_2.Name = "_fraMain_2"
        Me._fraMain_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._fraMain_2.Size = New System.Drawing.Size(760, 408)
        Me._fraMain_2.TabIndex = 20
        Me._fraMain_2.Text = "Frame1"
        '
        'fra合算
        '
        Me.fra合算.BackColor = System.Drawing.SystemColors.Control
        Me.fra合算.Controls.Add(Me.ChkExpTax)
        Me.fra合算.Controls.Add(Me.fraExpGassanOpt)
        Me.fra合算.Controls.Add(Me.grid合算)
        Me.fra合算.Controls.Add(Me.Lbl合算)
        Me.fra合算.Cursor = System.Windows.Forms.Cursors.Default
        Me.fra合算.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fra合算.Location = New System.Drawing.Point(336, 224)
        Me.fra合算.Name = "fra合算"
        Me.fra合算.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fra合算.Size = New System.Drawing.Size(215, 177)
        Me.fra合算.TabIndex = 22
        Me.fra合算.Visible = False
        '
        'ChkExpTax
        '
        Me.ChkExpTax.BackColor = System.Drawing.SystemColors.Control
        Me.ChkExpTax.CausesValidation = False
        Me.ChkExpTax.Cursor = System.Windows.Forms.Cursors.Default
        Me.ChkExpTax.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChkExpTax.Location = New System.Drawing.Point(8, 120)
        Me.ChkExpTax.Name = "ChkExpTax"
        Me.ChkExpTax.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ChkExpTax.Size = New System.Drawing.Size(105, 14)
        Me.ChkExpTax.TabIndex = 13
        Me.ChkExpTax.Text = "消費税含む"
        Me.ChkExpTax.UseVisualStyleBackColor = True
        '
        'grid合算
        '
        Me.grid合算.ColumnInfo = "10,1,0,0,0,90,Columns:"
        Me.grid合算.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.grid合算.Location = New System.Drawing.Point(8, 64)
        Me.grid合算.Name = "grid合算"
        Me.grid合算.Rows.DefaultSize = 18
        Me.grid合算.Size = New System.Drawing.Size(337, 41)
        Me.grid合算.StyleInfo = resources.GetString("grid合算.StyleInfo")
        Me.grid合算.TabIndex = 12
        '
        'Lbl合算
        '
        Me.Lbl合算.BackColor = System.Drawing.SystemColors.Control
        Me.Lbl合算.Cursor = System.Windows.Forms.Cursors.Default
        Me.Lbl合算.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Lbl合算.Location = New System.Drawing.Point(120, 120)
        Me.Lbl合算.Name = "Lbl合算"
        Me.Lbl合算.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Lbl合算.Size = New System.Drawing.Size(432, 14)
        Me.Lbl合算.TabIndex = 24
        Me.Lbl合算.Text = "※ 経費の対象金額が0円の場合は、その経費は計算しません。"
        '
        'picSplit
        '
        Me.picSplit.BackColor = System.Drawing.SystemColors.Window
        Me.picSplit.Cursor = System.Windows.Forms.Cursors.SizeNS
        Me.picSplit.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.picSplit.ForeColor = System.Drawing.SystemColors.WindowText
        Me.picSplit.Location = New System.Drawing.Point(8, 176)
        Me.picSplit.Name = "picSplit"
        Me.picSplit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picSplit.Size = New System.Drawing.Size(182, 5)
        Me.picSplit.TabIndex = 21
        Me.picSplit.TabStop = False
        Me.picSplit.Visible = False
        '
        'gridWord
        '
        Me.gridWord.ColumnInfo = "10,1,0,0,0,90,Columns:"
        Me.gridWord.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.gridWord.Location = New System.Drawing.Point(32, 0)
        Me.gridWord.Name = "gridWord"
        Me.gridWord.Rows.DefaultSize = 18
        Me.gridWord.Size = New System.Drawing.Size(569, 169)
        Me.gridWord.StyleInfo = resources.GetString("gridWord.StyleInfo")
        Me.gridWord.TabIndex = 7
        '
        'gridExp
        '
        Me.gridExp.ColumnInfo = "10,1,0,0,0,90,Columns:"
        Me.gridExp.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.gridExp.Location = New System.Drawing.Point(16, 248)
        Me.gridExp.Name = "gridExp"
        Me.gridExp.Rows.DefaultSize = 18
        Me.gridExp.Size = New System.Drawing.Size(305, 153)
        Me.gridExp.StyleInfo = resources.GetString("gridExp.StyleInfo")
        Me.gridExp.TabIndex = 9
        Me.gridExp.Visible = False
        '
        'gridUnitPrice
        '
        Me.gridUnitPrice.ColumnInfo = "10,1,0,0,0,90,Columns:"
        Me.gridUnitPrice.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.gridUnitPrice.Location = New System.Drawing.Point(578, 259)
        Me.gridUnitPrice.Name = "gridUnitPrice"
        Me.gridUnitPrice.Rows.DefaultSize = 18
        Me.gridUnitPrice.Size = New System.Drawing.Size(121, 70)
        Me.gridUnitPrice.StyleInfo = resources.GetString("gridUnitPrice.StyleInfo")
        Me.gridUnitPrice.TabIndex = 26
        Me.gridUnitPrice.Visible = False
        '
        'LblWord_Help
        '
        Me.LblWord_Help.BackColor = System.Drawing.SystemColors.Control
        Me.LblWord_Help.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LblWord_Help.Cursor = System.Windows.Forms.Cursors.Default
        Me.LblWord_Help.ForeColor = System.Drawing.Color.Red
        Me.LblWord_Help.Location = New System.Drawing.Point(16, 208)
        Me.LblWord_Help.Name = "LblWord_Help"
        Me.LblWord_Help.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LblWord_Help.Size = New System.Drawing.Size(313, 33)
        Me.LblWord_Help.TabIndex = 8
        Me.LblWord_Help.Visible = False
        '
        'LblCaption
        '
        Me.LblCaption.AutoSize = True
        Me.LblCaption.BackColor = System.Drawing.Color.Transparent
        Me.LblCaption.Cursor = System.Windows.Forms.Cursors.Default
        Me.LblCaption.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LblCaption.ForeColor = System.Drawing.Color.White
        Me.LblCaption.Location = New System.Drawing.Point(16, 184)
        Me.LblCaption.Name = "LblCaption"
        Me.LblCaption.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LblCaption.Size = New System.Drawing.Size(70, 12)
        Me.LblCaption.TabIndex = 25
        Me.LblCaption.Text = "呼出中です"
        '
        'Image2
        '
        Me.Image2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Image2.Image = CType(resources.GetObject("Image2.Image"), System.Drawing.Image)
        Me.Image2.Location = New System.Drawing.Point(8, 184)
        Me.Image2.Name = "Image2"
        Me.Image2.Size = New System.Drawing.Size(696, 18)
        Me.Image2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.Image2.TabIndex = 27
        Me.Image2.TabStop = False
        '
        '_fraMain_1
        '
        Me._fraMain_1.BackColor = System.Drawing.SystemColors.Control
        Me._fraMain_1.Controls.Add(Me.gridHosei)
        Me._fraMain_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._fraMain_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._fraMain_1.Location = New System.Drawing.Point(4, 22)
        Me._fraMain_1.Name = "_fraMain_1"
        Me._fraMain_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._fraMain_1.Size = New System.Drawing.Size(760, 408)
        Me._fraMain_1.TabIndex = 19
        Me._fraMain_1.Text = "Frame1"
        '
        'gridHosei
        '
        Me.gridHosei.CausesValidation = False
        Me.gridHosei.ColumnInfo = "10,1,0,0,0,90,Columns:"
        Me.gridHosei.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.gridHosei.Location = New System.Drawing.Point(0, 32)
        Me.gridHosei.Name = "gridHosei"
        Me.gridHosei.Rows.DefaultSize = 18
        Me.gridHosei.Size = New System.Drawing.Size(537, 241)
        Me.gridHosei.StyleInfo = resources.GetString("gridHosei.StyleInfo")
        Me.gridHosei.TabIndex = 6
        '
        '_fraMain_0
        '
        Me._fraMain_0.BackColor = System.Drawing.SystemColors.Control
        Me._fraMain_0.Controls.Add(Me.gridRitu)
        Me._fraMain_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._fraMain_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._fraMain_0.Location = New System.Drawing.Point(4, 22)
        Me._fraMain_0.Name = "_fraMain_0"
        Me._fraMain_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._fraMain_0.Size = New System.Drawing.Size(760, 408)
        Me._fraMain_0.TabIndex = 18
        Me._fraMain_0.Text = "Frame1"
        '
        'gridRitu
        '
        Me.gridRitu.CausesValidation = False
        Me.gridRitu.ColumnInfo = "10,1,0,0,0,90,Columns:"
        Me.gridRitu.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.gridRitu.Location = New System.Drawing.Point(0, 0)
        Me.gridRitu.Name = "gridRitu"
        Me.gridRitu.Rows.DefaultSize = 18
        Me.gridRitu.Size = New System.Drawing.Size(593, 297)
        Me.gridRitu.StyleInfo = resources.GetString("gridRitu.StyleInfo")
        Me.gridRitu.TabIndex = 5
        '
        'tlb
        '
        Me.tlb.CanOverflow = False
        Me.tlb.ImageList = Me.Img
        Me.tlb.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me._tlb_Button1, Me._tlb_Button2, Me._tlb_Button3, Me._tlb_Button4})
        Me.tlb.Location = New System.Drawing.Point(0, 0)
        Me.tlb.Name = "tlb"
        Me.tlb.ShowItemToolTips = False
        Me.tlb.Size = New System.Drawing.Size(766, 27)
        Me.tlb.TabIndex = 3
        Me.tlb.Visible = False
        '
        '_tlb_Button1
        '
        Me._tlb_Button1.AutoSize = False
        Me._tlb_Button1.CheckOnClick = True
        Me._tlb_Button1.ImageIndex = 0
        Me._tlb_Button1.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me._tlb_Button1.Name = "_tlb_Button1"
        Me._tlb_Button1.Size = New System.Drawing.Size(92, 24)
        Me._tlb_Button1.Text = "率・金額　"
        '
        '_tlb_Button2
        '
        Me._tlb_Button2.AutoSize = False
        Me._tlb_Button2.CheckOnClick = True
        Me._tlb_Button2.ImageIndex = 1
        Me._tlb_Button2.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me._tlb_Button2.Name = "_tlb_Button2"
        Me._tlb_Button2.Size = New System.Drawing.Size(92, 24)
        Me._tlb_Button2.Text = "率　詳細　"
        '
        '_tlb_Button3
        '
        Me._tlb_Button3.AutoSize = False
        Me._tlb_Button3.CheckOnClick = True
        Me._tlb_Button3.ImageIndex = 2
        Me._tlb_Button3.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me._tlb_Button3.Name = "_tlb_Button3"
        Me._tlb_Button3.Size = New System.Drawing.Size(92, 24)
        Me._tlb_Button3.Text = "合算経費　"
        '
        '_tlb_Button4
        '
        Me._tlb_Button4.AutoSize = False
        Me._tlb_Button4.CheckOnClick = True
        Me._tlb_Button4.ImageIndex = 1
        Me._tlb_Button4.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me._tlb_Button4.Name = "_tlb_Button4"
        Me._tlb_Button4.Size = New System.Drawing.Size(92, 24)
        Me._tlb_Button4.Text = "ﾕﾆｯﾄ経費率 "
        '
        'DialogExpRate
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.CmdClose
        Me.ClientSize = New System.Drawing.Size(766, 543)
        Me.Controls.Add(Me.Cmd積上)
        Me.Controls.Add(Me.CmdUp)
        Me.Controls.Add(Me.CmdDwn)
        Me.Controls.Add(Me.CmdLeft)
        Me.Controls.Add(Me.CmdRight)
        Me.Controls.Add(Me.CmdClose)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.vsTab1)
        Me.Controls.Add(Me.MainMenu1)
        Me.Controls.Add(Me.tlb)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Location = New System.Drawing.Point(3, 22)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DialogExpRate"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.fraExpGassanOpt.ResumeLayout(False)
        Me.MainMenu1.ResumeLayout(False)
        Me.MainMenu1.PerformLayout()
        Me.vsTab1.ResumeLayout(False)
        Me._fraMain_2.ResumeLayout(False)
        Me._fraMain_2.PerformLayout()
        Me.fra合算.ResumeLayout(False)
        CType(Me.grid合算, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picSplit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gridWord, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gridExp, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gridUnitPrice, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Image2, System.ComponentModel.ISupportInitialize).EndInit()
        Me._fraMain_1.ResumeLayout(False)
        CType(Me.gridHosei, System.ComponentModel.ISupportInitialize).EndInit()
        Me._fraMain_0.ResumeLayout(False)
        CType(Me.gridRitu, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tlb.ResumeLayout(False)
        Me.tlb.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents mnuCopy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPaste As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBar As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuInsert As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDelete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menu_Renamed As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MainMenu1 As System.Windows.Forms.MenuStrip
    Friend WithEvents Cmd積上 As System.Windows.Forms.Button
    Friend WithEvents Img As System.Windows.Forms.ImageList
    Friend WithEvents CmdUp As System.Windows.Forms.Button
    Friend WithEvents CmdDwn As System.Windows.Forms.Button
    Friend WithEvents CmdLeft As System.Windows.Forms.Button
    Friend WithEvents CmdRight As System.Windows.Forms.Button
    Friend WithEvents CmdClose As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents ChkExpTax As System.Windows.Forms.CheckBox
    Friend WithEvents _OptExp_1 As System.Windows.Forms.RadioButton
    Friend WithEvents _OptExp_0 As System.Windows.Forms.RadioButton
    Friend WithEvents fraExpGassanOpt As System.Windows.Forms.GroupBox
    Friend WithEvents grid合算 As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents Lbl合算 As System.Windows.Forms.Label
    Friend WithEvents fra合算 As System.Windows.Forms.Panel
    Friend WithEvents picSplit As System.Windows.Forms.PictureBox
    Friend WithEvents gridWord As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents gridExp As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents gridUnitPrice As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents LblWord_Help As System.Windows.Forms.Label
    Friend WithEvents LblCaption As System.Windows.Forms.Label
    Friend WithEvents Image2 As System.Windows.Forms.PictureBox
    Friend WithEvents gridHosei As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents gridRitu As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents vsTab1 As System.Windows.Forms.TabControl
    Friend WithEvents _tlb_Button1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents _tlb_Button2 As System.Windows.Forms.ToolStripButton
    Friend WithEvents _tlb_Button3 As System.Windows.Forms.ToolStripButton
    Friend WithEvents _tlb_Button4 As System.Windows.Forms.ToolStripButton
    Friend WithEvents tlb As System.Windows.Forms.ToolStrip
    Friend WithEvents _fraMain_2 As System.Windows.Forms.TabPage
    Friend WithEvents _fraMain_1 As System.Windows.Forms.TabPage
    Friend WithEvents _fraMain_0 As System.Windows.Forms.TabPage
#End Region
End Class
