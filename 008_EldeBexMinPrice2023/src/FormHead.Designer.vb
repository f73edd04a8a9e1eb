Partial Class FormHead
    Inherits System.Windows.Forms.Form
#Region "Windows フォーム デザイナーで生成されたコード "
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormHead))
        Me.ButtonSetting = New System.Windows.Forms.Button()
        Me.ButtonHelp = New System.Windows.Forms.Button()
        Me.ButtonInit = New System.Windows.Forms.Button()
        Me.ButtonSave = New System.Windows.Forms.Button()
        Me.ButtonPrint = New System.Windows.Forms.Button()
        Me.ButtonExpItiran = New System.Windows.Forms.Button()
        Me.ButtonConstInfo = New System.Windows.Forms.Button()
        Me.ButtonExpHosei = New System.Windows.Forms.Button()
        Me.ButtonLoad = New System.Windows.Forms.Button()
        Me.GroupMain1 = New System.Windows.Forms.GroupBox()
        Me.GridHead2 = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.GridHead1 = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.GridHead0 = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.GridFixed = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.ButtonMinPrice = New System.Windows.Forms.Button()
        Me.ButtonExpTumiage = New System.Windows.Forms.Button()
        Me.ButtonExpMain = New System.Windows.Forms.Button()
        Me.GridExplain = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.LabelExpMain = New System.Windows.Forms.Label()
        Me.LabelExpTumiage = New System.Windows.Forms.Label()
        Me.LabelExpHosei = New System.Windows.Forms.Label()
        Me.LabelMinPrice = New System.Windows.Forms.Label()
        Me.LabelConstInfo = New System.Windows.Forms.Label()
        Me.LabelExpHoseiBackB = New System.Windows.Forms.Label()
        Me.LabelMinPriceBackB = New System.Windows.Forms.Label()
        Me.LabelExpTumiageBackB = New System.Windows.Forms.Label()
        Me.LabelExpMainBackB = New System.Windows.Forms.Label()
        Me.LabelConstInfoBackB = New System.Windows.Forms.Label()
        Me.LabelMinPriceBackL = New System.Windows.Forms.Label()
        Me.LabelExpHoseiBackL = New System.Windows.Forms.Label()
        Me.LabelExpTumiageBackL = New System.Windows.Forms.Label()
        Me.LabelExpMainBackL = New System.Windows.Forms.Label()
        Me.LabelConstInfoBackL = New System.Windows.Forms.Label()
        Me.HelpProv = New System.Windows.Forms.HelpProvider()
        Me.DialogSave = New System.Windows.Forms.SaveFileDialog()
        Me.DialogOpen = New System.Windows.Forms.OpenFileDialog()
        Me.Label2DanExplain1 = New System.Windows.Forms.Label()
        Me.Label2DanExplain2 = New System.Windows.Forms.Label()
        Me.GroupMain1.SuspendLayout()
        CType(Me.GridHead2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridHead1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridHead0, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridFixed, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridExplain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ButtonSetting
        '
        Me.ButtonSetting.BackColor = System.Drawing.SystemColors.Control
        Me.ButtonSetting.Cursor = System.Windows.Forms.Cursors.Default
        Me.ButtonSetting.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ButtonSetting.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ButtonSetting.Location = New System.Drawing.Point(256, 550)
        Me.ButtonSetting.Name = "ButtonSetting"
        Me.ButtonSetting.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ButtonSetting.Size = New System.Drawing.Size(77, 27)
        Me.ButtonSetting.TabIndex = 32
        Me.ButtonSetting.Text = "設定"
        Me.ButtonSetting.UseVisualStyleBackColor = True
        '
        'ButtonHelp
        '
        Me.ButtonHelp.BackColor = System.Drawing.SystemColors.Control
        Me.ButtonHelp.Cursor = System.Windows.Forms.Cursors.Default
        Me.ButtonHelp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ButtonHelp.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ButtonHelp.Location = New System.Drawing.Point(256, 519)
        Me.ButtonHelp.Name = "ButtonHelp"
        Me.ButtonHelp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ButtonHelp.Size = New System.Drawing.Size(77, 27)
        Me.ButtonHelp.TabIndex = 31
        Me.ButtonHelp.Text = "ヘルプ"
        Me.ButtonHelp.UseVisualStyleBackColor = True
        '
        'ButtonInit
        '
        Me.ButtonInit.BackColor = System.Drawing.SystemColors.Control
        Me.ButtonInit.Cursor = System.Windows.Forms.Cursors.Default
        Me.ButtonInit.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ButtonInit.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ButtonInit.Location = New System.Drawing.Point(174, 519)
        Me.ButtonInit.Name = "ButtonInit"
        Me.ButtonInit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ButtonInit.Size = New System.Drawing.Size(77, 27)
        Me.ButtonInit.TabIndex = 7
        Me.ButtonInit.Text = "新規作成"
        Me.ButtonInit.UseVisualStyleBackColor = True
        '
        'ButtonSave
        '
        Me.ButtonSave.BackColor = System.Drawing.SystemColors.Control
        Me.ButtonSave.Cursor = System.Windows.Forms.Cursors.Default
        Me.ButtonSave.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ButtonSave.Image = CType(resources.GetObject("ButtonSave.Image"), System.Drawing.Image)
        Me.ButtonSave.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ButtonSave.Location = New System.Drawing.Point(8, 519)
        Me.ButtonSave.Name = "ButtonSave"
        Me.ButtonSave.Padding = New System.Windows.Forms.Padding(1)
        Me.ButtonSave.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ButtonSave.Size = New System.Drawing.Size(77, 57)
        Me.ButtonSave.TabIndex = 5
        Me.ButtonSave.Text = "保存"
        Me.ButtonSave.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ButtonSave.UseVisualStyleBackColor = True
        '
        'ButtonPrint
        '
        Me.ButtonPrint.BackColor = System.Drawing.SystemColors.Control
        Me.ButtonPrint.Cursor = System.Windows.Forms.Cursors.Default
        Me.ButtonPrint.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ButtonPrint.Image = CType(resources.GetObject("ButtonPrint.Image"), System.Drawing.Image)
        Me.ButtonPrint.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ButtonPrint.Location = New System.Drawing.Point(91, 519)
        Me.ButtonPrint.Name = "ButtonPrint"
        Me.ButtonPrint.Padding = New System.Windows.Forms.Padding(1)
        Me.ButtonPrint.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ButtonPrint.Size = New System.Drawing.Size(77, 57)
        Me.ButtonPrint.TabIndex = 6
        Me.ButtonPrint.Text = "印刷"
        Me.ButtonPrint.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ButtonPrint.UseVisualStyleBackColor = True
        '
        'ButtonExpItiran
        '
        Me.ButtonExpItiran.BackColor = System.Drawing.SystemColors.Control
        Me.ButtonExpItiran.Cursor = System.Windows.Forms.Cursors.Default
        Me.ButtonExpItiran.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ButtonExpItiran.Location = New System.Drawing.Point(757, 377)
        Me.ButtonExpItiran.Name = "ButtonExpItiran"
        Me.ButtonExpItiran.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ButtonExpItiran.Size = New System.Drawing.Size(150, 27)
        Me.ButtonExpItiran.TabIndex = 14
        Me.ButtonExpItiran.Text = "経費計算式の確認"
        Me.ButtonExpItiran.UseVisualStyleBackColor = True
        '
        'ButtonConstInfo
        '
        Me.ButtonConstInfo.BackColor = System.Drawing.SystemColors.Control
        Me.ButtonConstInfo.Cursor = System.Windows.Forms.Cursors.Default
        Me.ButtonConstInfo.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ButtonConstInfo.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ButtonConstInfo.Image = CType(resources.GetObject("ButtonConstInfo.Image"), System.Drawing.Image)
        Me.ButtonConstInfo.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ButtonConstInfo.Location = New System.Drawing.Point(10, 13)
        Me.ButtonConstInfo.Name = "ButtonConstInfo"
        Me.ButtonConstInfo.Padding = New System.Windows.Forms.Padding(0, 5, 0, 7)
        Me.ButtonConstInfo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ButtonConstInfo.Size = New System.Drawing.Size(77, 75)
        Me.ButtonConstInfo.TabIndex = 0
        Me.ButtonConstInfo.Text = "①工事情報"
        Me.ButtonConstInfo.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ButtonConstInfo.UseVisualStyleBackColor = True
        '
        'ButtonExpHosei
        '
        Me.ButtonExpHosei.BackColor = System.Drawing.SystemColors.Control
        Me.ButtonExpHosei.Cursor = System.Windows.Forms.Cursors.Default
        Me.ButtonExpHosei.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ButtonExpHosei.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ButtonExpHosei.Image = CType(resources.GetObject("ButtonExpHosei.Image"), System.Drawing.Image)
        Me.ButtonExpHosei.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ButtonExpHosei.Location = New System.Drawing.Point(12, 320)
        Me.ButtonExpHosei.Name = "ButtonExpHosei"
        Me.ButtonExpHosei.Padding = New System.Windows.Forms.Padding(0, 5, 0, 7)
        Me.ButtonExpHosei.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ButtonExpHosei.Size = New System.Drawing.Size(73, 75)
        Me.ButtonExpHosei.TabIndex = 3
        Me.ButtonExpHosei.Text = "④経費補正"
        Me.ButtonExpHosei.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ButtonExpHosei.UseVisualStyleBackColor = True
        '
        'ButtonLoad
        '
        Me.ButtonLoad.BackColor = System.Drawing.SystemColors.Control
        Me.ButtonLoad.Cursor = System.Windows.Forms.Cursors.Default
        Me.ButtonLoad.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ButtonLoad.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ButtonLoad.Location = New System.Drawing.Point(174, 550)
        Me.ButtonLoad.Name = "ButtonLoad"
        Me.ButtonLoad.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ButtonLoad.Size = New System.Drawing.Size(77, 27)
        Me.ButtonLoad.TabIndex = 8
        Me.ButtonLoad.Text = "呼び出し"
        Me.ButtonLoad.UseVisualStyleBackColor = True
        '
        'GroupMain1
        '
        Me.GroupMain1.BackColor = System.Drawing.SystemColors.Control
        Me.GroupMain1.Controls.Add(Me.GridHead2)
        Me.GroupMain1.Controls.Add(Me.GridHead1)
        Me.GroupMain1.Controls.Add(Me.GridHead0)
        Me.GroupMain1.Controls.Add(Me.GridFixed)
        Me.GroupMain1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GroupMain1.Location = New System.Drawing.Point(343, 4)
        Me.GroupMain1.Name = "GroupMain1"
        Me.GroupMain1.Padding = New System.Windows.Forms.Padding(0)
        Me.GroupMain1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GroupMain1.Size = New System.Drawing.Size(566, 365)
        Me.GroupMain1.TabIndex = 13
        Me.GroupMain1.TabStop = False
        '
        'GridHead2
        '
        Me.GridHead2.AllowEditing = False
        Me.GridHead2.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.None
        Me.GridHead2.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.GridHead2.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.None
        Me.GridHead2.ColumnInfo = "10,0,0,0,0,90,Columns:"
        Me.GridHead2.HighLight = C1.Win.C1FlexGrid.HighLightEnum.Never
        Me.GridHead2.KeyActionEnter = C1.Win.C1FlexGrid.KeyActionEnum.None
        Me.GridHead2.Location = New System.Drawing.Point(153, 129)
        Me.GridHead2.Name = "GridHead2"
        Me.GridHead2.Rows.Count = 2
        Me.GridHead2.Rows.DefaultSize = 18
        Me.GridHead2.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Cell
        Me.GridHead2.Size = New System.Drawing.Size(137, 88)
        Me.GridHead2.TabIndex = 12
        '
        'GridHead1
        '
        Me.GridHead1.AllowEditing = False
        Me.GridHead1.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.None
        Me.GridHead1.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.GridHead1.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.None
        Me.GridHead1.ColumnInfo = "10,0,0,0,0,90,Columns:"
        Me.GridHead1.HighLight = C1.Win.C1FlexGrid.HighLightEnum.Never
        Me.GridHead1.KeyActionEnter = C1.Win.C1FlexGrid.KeyActionEnum.None
        Me.GridHead1.Location = New System.Drawing.Point(88, 91)
        Me.GridHead1.Name = "GridHead1"
        Me.GridHead1.Rows.Count = 2
        Me.GridHead1.Rows.DefaultSize = 18
        Me.GridHead1.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Cell
        Me.GridHead1.Size = New System.Drawing.Size(137, 88)
        Me.GridHead1.TabIndex = 11
        '
        'GridHead0
        '
        Me.GridHead0.AllowEditing = False
        Me.GridHead0.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.None
        Me.GridHead0.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.GridHead0.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.None
        Me.GridHead0.ColumnInfo = "10,1,0,0,0,90,Columns:"
        Me.GridHead0.HighLight = C1.Win.C1FlexGrid.HighLightEnum.Never
        Me.GridHead0.KeyActionEnter = C1.Win.C1FlexGrid.KeyActionEnum.None
        Me.GridHead0.Location = New System.Drawing.Point(0, 67)
        Me.GridHead0.Name = "GridHead0"
        Me.GridHead0.Rows.Count = 2
        Me.GridHead0.Rows.DefaultSize = 18
        Me.GridHead0.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Cell
        Me.GridHead0.Size = New System.Drawing.Size(137, 88)
        Me.GridHead0.TabIndex = 10
        '
        'GridFixed
        '
        Me.GridFixed.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.GridFixed.AllowEditing = False
        Me.GridFixed.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.None
        Me.GridFixed.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.GridFixed.AutoResize = True
        Me.GridFixed.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.None
        Me.GridFixed.ColumnInfo = "20,1,0,6,0,90,Columns:"
        Me.GridFixed.ExtendLastCol = True
        Me.GridFixed.Location = New System.Drawing.Point(2, 20)
        Me.GridFixed.Name = "GridFixed"
        Me.GridFixed.Rows.Count = 1
        Me.GridFixed.Rows.DefaultSize = 18
        Me.GridFixed.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.GridFixed.Size = New System.Drawing.Size(267, 17)
        Me.GridFixed.TabIndex = 9
        '
        'ButtonMinPrice
        '
        Me.ButtonMinPrice.BackColor = System.Drawing.SystemColors.Control
        Me.ButtonMinPrice.Cursor = System.Windows.Forms.Cursors.Default
        Me.ButtonMinPrice.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ButtonMinPrice.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ButtonMinPrice.Image = CType(resources.GetObject("ButtonMinPrice.Image"), System.Drawing.Image)
        Me.ButtonMinPrice.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ButtonMinPrice.Location = New System.Drawing.Point(9, 422)
        Me.ButtonMinPrice.Name = "ButtonMinPrice"
        Me.ButtonMinPrice.Padding = New System.Windows.Forms.Padding(0, 5, 0, 0)
        Me.ButtonMinPrice.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ButtonMinPrice.Size = New System.Drawing.Size(77, 75)
        Me.ButtonMinPrice.TabIndex = 4
        Me.ButtonMinPrice.Text = "⑤制限価格" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "　基準選択"
        Me.ButtonMinPrice.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ButtonMinPrice.UseVisualStyleBackColor = True
        '
        'ButtonExpTumiage
        '
        Me.ButtonExpTumiage.BackColor = System.Drawing.SystemColors.Control
        Me.ButtonExpTumiage.Cursor = System.Windows.Forms.Cursors.Default
        Me.ButtonExpTumiage.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ButtonExpTumiage.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ButtonExpTumiage.Image = CType(resources.GetObject("ButtonExpTumiage.Image"), System.Drawing.Image)
        Me.ButtonExpTumiage.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ButtonExpTumiage.Location = New System.Drawing.Point(10, 218)
        Me.ButtonExpTumiage.Name = "ButtonExpTumiage"
        Me.ButtonExpTumiage.Padding = New System.Windows.Forms.Padding(0, 5, 0, 7)
        Me.ButtonExpTumiage.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ButtonExpTumiage.Size = New System.Drawing.Size(77, 75)
        Me.ButtonExpTumiage.TabIndex = 2
        Me.ButtonExpTumiage.Text = "③積上経費"
        Me.ButtonExpTumiage.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ButtonExpTumiage.UseVisualStyleBackColor = True
        '
        'ButtonExpMain
        '
        Me.ButtonExpMain.BackColor = System.Drawing.SystemColors.Control
        Me.ButtonExpMain.Cursor = System.Windows.Forms.Cursors.Default
        Me.ButtonExpMain.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ButtonExpMain.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ButtonExpMain.Image = CType(resources.GetObject("ButtonExpMain.Image"), System.Drawing.Image)
        Me.ButtonExpMain.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ButtonExpMain.Location = New System.Drawing.Point(10, 116)
        Me.ButtonExpMain.Name = "ButtonExpMain"
        Me.ButtonExpMain.Padding = New System.Windows.Forms.Padding(0, 5, 0, 7)
        Me.ButtonExpMain.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ButtonExpMain.Size = New System.Drawing.Size(77, 75)
        Me.ButtonExpMain.TabIndex = 1
        Me.ButtonExpMain.Text = "②経費条件"
        Me.ButtonExpMain.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ButtonExpMain.UseVisualStyleBackColor = True
        '
        'GridExplain
        '
        Me.GridExplain.AllowEditing = False
        Me.GridExplain.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.None
        Me.GridExplain.ColumnInfo = "10,1,0,0,0,90,Columns:"
        Me.GridExplain.DrawMode = C1.Win.C1FlexGrid.DrawModeEnum.OwnerDraw
        Me.GridExplain.ExtendLastCol = True
        Me.GridExplain.Font = New System.Drawing.Font("MS UI Gothic", 9.0!)
        Me.GridExplain.HighLight = C1.Win.C1FlexGrid.HighLightEnum.WithFocus
        Me.GridExplain.KeyActionEnter = C1.Win.C1FlexGrid.KeyActionEnum.None
        Me.GridExplain.Location = New System.Drawing.Point(343, 414)
        Me.GridExplain.Name = "GridExplain"
        Me.GridExplain.Rows.Count = 3
        Me.GridExplain.Rows.DefaultSize = 18
        Me.GridExplain.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Cell
        Me.GridExplain.Size = New System.Drawing.Size(566, 162)
        Me.GridExplain.StyleInfo = resources.GetString("GridExplain.StyleInfo")
        Me.GridExplain.TabIndex = 15
        '
        'LabelExpMain
        '
        Me.LabelExpMain.BackColor = System.Drawing.SystemColors.Window
        Me.LabelExpMain.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelExpMain.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelExpMain.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelExpMain.Location = New System.Drawing.Point(102, 112)
        Me.LabelExpMain.Name = "LabelExpMain"
        Me.LabelExpMain.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelExpMain.Size = New System.Drawing.Size(225, 81)
        Me.LabelExpMain.TabIndex = 30
        '
        'LabelExpTumiage
        '
        Me.LabelExpTumiage.BackColor = System.Drawing.SystemColors.Window
        Me.LabelExpTumiage.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelExpTumiage.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelExpTumiage.Location = New System.Drawing.Point(102, 214)
        Me.LabelExpTumiage.Name = "LabelExpTumiage"
        Me.LabelExpTumiage.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelExpTumiage.Size = New System.Drawing.Size(225, 81)
        Me.LabelExpTumiage.TabIndex = 29
        '
        'LabelExpHosei
        '
        Me.LabelExpHosei.BackColor = System.Drawing.SystemColors.Window
        Me.LabelExpHosei.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelExpHosei.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelExpHosei.Location = New System.Drawing.Point(102, 317)
        Me.LabelExpHosei.Name = "LabelExpHosei"
        Me.LabelExpHosei.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelExpHosei.Size = New System.Drawing.Size(225, 81)
        Me.LabelExpHosei.TabIndex = 28
        '
        'LabelMinPrice
        '
        Me.LabelMinPrice.BackColor = System.Drawing.SystemColors.Window
        Me.LabelMinPrice.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelMinPrice.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelMinPrice.Location = New System.Drawing.Point(102, 419)
        Me.LabelMinPrice.Name = "LabelMinPrice"
        Me.LabelMinPrice.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelMinPrice.Size = New System.Drawing.Size(225, 81)
        Me.LabelMinPrice.TabIndex = 27
        '
        'LabelConstInfo
        '
        Me.LabelConstInfo.BackColor = System.Drawing.SystemColors.Window
        Me.LabelConstInfo.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelConstInfo.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelConstInfo.Location = New System.Drawing.Point(102, 10)
        Me.LabelConstInfo.Name = "LabelConstInfo"
        Me.LabelConstInfo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelConstInfo.Size = New System.Drawing.Size(225, 81)
        Me.LabelConstInfo.TabIndex = 26
        '
        'LabelExpHoseiBackB
        '
        Me.LabelExpHoseiBackB.BackColor = System.Drawing.SystemColors.ControlLight
        Me.LabelExpHoseiBackB.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelExpHoseiBackB.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelExpHoseiBackB.Location = New System.Drawing.Point(-1, 311)
        Me.LabelExpHoseiBackB.Name = "LabelExpHoseiBackB"
        Me.LabelExpHoseiBackB.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelExpHoseiBackB.Size = New System.Drawing.Size(96, 93)
        Me.LabelExpHoseiBackB.TabIndex = 25
        '
        'LabelMinPriceBackB
        '
        Me.LabelMinPriceBackB.BackColor = System.Drawing.SystemColors.ControlLight
        Me.LabelMinPriceBackB.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelMinPriceBackB.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelMinPriceBackB.Location = New System.Drawing.Point(-1, 413)
        Me.LabelMinPriceBackB.Name = "LabelMinPriceBackB"
        Me.LabelMinPriceBackB.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelMinPriceBackB.Size = New System.Drawing.Size(96, 93)
        Me.LabelMinPriceBackB.TabIndex = 19
        '
        'LabelExpTumiageBackB
        '
        Me.LabelExpTumiageBackB.BackColor = System.Drawing.SystemColors.ControlLight
        Me.LabelExpTumiageBackB.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelExpTumiageBackB.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelExpTumiageBackB.Location = New System.Drawing.Point(-1, 209)
        Me.LabelExpTumiageBackB.Name = "LabelExpTumiageBackB"
        Me.LabelExpTumiageBackB.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelExpTumiageBackB.Size = New System.Drawing.Size(96, 93)
        Me.LabelExpTumiageBackB.TabIndex = 18
        '
        'LabelExpMainBackB
        '
        Me.LabelExpMainBackB.BackColor = System.Drawing.SystemColors.ControlLight
        Me.LabelExpMainBackB.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelExpMainBackB.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelExpMainBackB.Location = New System.Drawing.Point(-1, 107)
        Me.LabelExpMainBackB.Name = "LabelExpMainBackB"
        Me.LabelExpMainBackB.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelExpMainBackB.Size = New System.Drawing.Size(96, 93)
        Me.LabelExpMainBackB.TabIndex = 17
        '
        'LabelConstInfoBackB
        '
        Me.LabelConstInfoBackB.BackColor = System.Drawing.SystemColors.ControlLight
        Me.LabelConstInfoBackB.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelConstInfoBackB.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelConstInfoBackB.Location = New System.Drawing.Point(-1, 4)
        Me.LabelConstInfoBackB.Name = "LabelConstInfoBackB"
        Me.LabelConstInfoBackB.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelConstInfoBackB.Size = New System.Drawing.Size(96, 93)
        Me.LabelConstInfoBackB.TabIndex = 16
        '
        'LabelMinPriceBackL
        '
        Me.LabelMinPriceBackL.BackColor = System.Drawing.SystemColors.Window
        Me.LabelMinPriceBackL.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelMinPriceBackL.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelMinPriceBackL.Location = New System.Drawing.Point(96, 413)
        Me.LabelMinPriceBackL.Name = "LabelMinPriceBackL"
        Me.LabelMinPriceBackL.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelMinPriceBackL.Size = New System.Drawing.Size(237, 93)
        Me.LabelMinPriceBackL.TabIndex = 24
        '
        'LabelExpHoseiBackL
        '
        Me.LabelExpHoseiBackL.BackColor = System.Drawing.SystemColors.Window
        Me.LabelExpHoseiBackL.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelExpHoseiBackL.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelExpHoseiBackL.Location = New System.Drawing.Point(96, 311)
        Me.LabelExpHoseiBackL.Name = "LabelExpHoseiBackL"
        Me.LabelExpHoseiBackL.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelExpHoseiBackL.Size = New System.Drawing.Size(237, 93)
        Me.LabelExpHoseiBackL.TabIndex = 23
        '
        'LabelExpTumiageBackL
        '
        Me.LabelExpTumiageBackL.BackColor = System.Drawing.SystemColors.Window
        Me.LabelExpTumiageBackL.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelExpTumiageBackL.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelExpTumiageBackL.Location = New System.Drawing.Point(96, 208)
        Me.LabelExpTumiageBackL.Name = "LabelExpTumiageBackL"
        Me.LabelExpTumiageBackL.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelExpTumiageBackL.Size = New System.Drawing.Size(237, 93)
        Me.LabelExpTumiageBackL.TabIndex = 22
        '
        'LabelExpMainBackL
        '
        Me.LabelExpMainBackL.BackColor = System.Drawing.SystemColors.Window
        Me.LabelExpMainBackL.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelExpMainBackL.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelExpMainBackL.Location = New System.Drawing.Point(96, 106)
        Me.LabelExpMainBackL.Name = "LabelExpMainBackL"
        Me.LabelExpMainBackL.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelExpMainBackL.Size = New System.Drawing.Size(237, 93)
        Me.LabelExpMainBackL.TabIndex = 21
        '
        'LabelConstInfoBackL
        '
        Me.LabelConstInfoBackL.BackColor = System.Drawing.SystemColors.Window
        Me.LabelConstInfoBackL.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelConstInfoBackL.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelConstInfoBackL.Location = New System.Drawing.Point(96, 4)
        Me.LabelConstInfoBackL.Name = "LabelConstInfoBackL"
        Me.LabelConstInfoBackL.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelConstInfoBackL.Size = New System.Drawing.Size(237, 93)
        Me.LabelConstInfoBackL.TabIndex = 20
        '
        'DialogOpen
        '
        Me.DialogOpen.FileName = "OpenFileDialog1"
        '
        'Label2DanExplain1
        '
        Me.Label2DanExplain1.AutoSize = True
        Me.Label2DanExplain1.Location = New System.Drawing.Point(352, 378)
        Me.Label2DanExplain1.Name = "Label2DanExplain1"
        Me.Label2DanExplain1.Size = New System.Drawing.Size(0, 12)
        Me.Label2DanExplain1.TabIndex = 33
        Me.Label2DanExplain1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label2DanExplain2
        '
        Me.Label2DanExplain2.AutoSize = True
        Me.Label2DanExplain2.Location = New System.Drawing.Point(352, 394)
        Me.Label2DanExplain2.Name = "Label2DanExplain2"
        Me.Label2DanExplain2.Size = New System.Drawing.Size(0, 12)
        Me.Label2DanExplain2.TabIndex = 34
        Me.Label2DanExplain2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'FormHead
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(915, 585)
        Me.Controls.Add(Me.Label2DanExplain2)
        Me.Controls.Add(Me.Label2DanExplain1)
        Me.Controls.Add(Me.ButtonSetting)
        Me.Controls.Add(Me.ButtonHelp)
        Me.Controls.Add(Me.ButtonInit)
        Me.Controls.Add(Me.ButtonSave)
        Me.Controls.Add(Me.ButtonPrint)
        Me.Controls.Add(Me.ButtonExpItiran)
        Me.Controls.Add(Me.ButtonConstInfo)
        Me.Controls.Add(Me.ButtonExpHosei)
        Me.Controls.Add(Me.ButtonLoad)
        Me.Controls.Add(Me.GroupMain1)
        Me.Controls.Add(Me.ButtonMinPrice)
        Me.Controls.Add(Me.ButtonExpTumiage)
        Me.Controls.Add(Me.ButtonExpMain)
        Me.Controls.Add(Me.GridExplain)
        Me.Controls.Add(Me.LabelExpMain)
        Me.Controls.Add(Me.LabelExpTumiage)
        Me.Controls.Add(Me.LabelExpHosei)
        Me.Controls.Add(Me.LabelMinPrice)
        Me.Controls.Add(Me.LabelConstInfo)
        Me.Controls.Add(Me.LabelExpHoseiBackB)
        Me.Controls.Add(Me.LabelMinPriceBackB)
        Me.Controls.Add(Me.LabelExpTumiageBackB)
        Me.Controls.Add(Me.LabelExpMainBackB)
        Me.Controls.Add(Me.LabelConstInfoBackB)
        Me.Controls.Add(Me.LabelMinPriceBackL)
        Me.Controls.Add(Me.LabelExpHoseiBackL)
        Me.Controls.Add(Me.LabelExpTumiageBackL)
        Me.Controls.Add(Me.LabelExpMainBackL)
        Me.Controls.Add(Me.LabelConstInfoBackL)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(8, 40)
        Me.Name = "FormHead"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "制限価格逆算"
        Me.GroupMain1.ResumeLayout(False)
        CType(Me.GridHead2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridHead1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridHead0, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridFixed, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridExplain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region
End Class
