Partial Class FormExpCalc
	Inherits System.Windows.Forms.Form

	'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
	'Windows フォーム デザイナーを使用して変更できます。  
	'コード エディターを使って変更しないでください。
	<System.Diagnostics.DebuggerStepThrough()>
	Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormExpCalc))
		Me.GridOther = New C1.Win.C1FlexGrid.C1FlexGrid()
		Me.TextToolTip = New System.Windows.Forms.TextBox()
		Me.ButtonOK = New System.Windows.Forms.Button()
		Me.ButtonCancel = New System.Windows.Forms.Button()
		Me.ButtonRenewal = New System.Windows.Forms.Button()
		Me.CheckExpDisp = New System.Windows.Forms.CheckBox()
		Me.ButtonHosei = New System.Windows.Forms.Button()
		Me.CheckTax = New System.Windows.Forms.CheckBox()
		Me.ImageList16 = New System.Windows.Forms.ImageList(Me.components)
		Me.TabMain = New System.Windows.Forms.TabControl()
		Me.TabMainPage0 = New System.Windows.Forms.TabPage()
		Me.CheckAnything2 = New System.Windows.Forms.CheckBox()
		Me.CheckAnything1 = New System.Windows.Forms.CheckBox()
		Me.ComboHoseiHolidayType = New System.Windows.Forms.ComboBox()
		Me.CheckHoseiIct = New System.Windows.Forms.CheckBox()
		Me.ComboHoseiHoliday = New System.Windows.Forms.ComboBox()
		Me.ComboHisaiTiku = New System.Windows.Forms.ComboBox()
		Me.CheckHoseiHoliday = New System.Windows.Forms.CheckBox()
		Me.GroupAnything = New System.Windows.Forms.GroupBox()
		Me.GridAnything = New C1.Win.C1FlexGrid.C1FlexGrid()
		Me.CheckHisaiRoumu = New System.Windows.Forms.CheckBox()
		Me.GroupKouki = New System.Windows.Forms.GroupBox()
		Me.LabelKouki = New System.Windows.Forms.Label()
		Me.TextKouki = New System.Windows.Forms.TextBox()
		Me.ComboDouroIji = New System.Windows.Forms.ComboBox()
		Me.LabelDouroIji = New System.Windows.Forms.Label()
		Me.ButtonKikiKansetu = New System.Windows.Forms.Button()
		Me.ButtonTouki = New System.Windows.Forms.Button()
		Me.CheckKikiKansetu = New System.Windows.Forms.CheckBox()
		Me.GroupRitu0 = New System.Windows.Forms.GroupBox()
		Me.GridRitu0 = New C1.Win.C1FlexGrid.C1FlexGrid()
		Me.CheckYusou = New System.Windows.Forms.CheckBox()
		Me.GroupKeiyaku = New System.Windows.Forms.GroupBox()
		Me.ButtonKeiyaku = New System.Windows.Forms.Button()
		Me.GridKeiyaku = New C1.Win.C1FlexGrid.C1FlexGrid()
		Me.GroupRound0 = New System.Windows.Forms.GroupBox()
		Me.CheckTotalRoundAdd0 = New System.Windows.Forms.CheckBox()
		Me.ComboIppanRoundKind0 = New System.Windows.Forms.ComboBox()
		Me.ComboIppanRoundPos0 = New System.Windows.Forms.ComboBox()
		Me.LabelRoundIppan0 = New System.Windows.Forms.Label()
		Me.ComboGenbaRoundKind0 = New System.Windows.Forms.ComboBox()
		Me.ComboKyotuRoundKind0 = New System.Windows.Forms.ComboBox()
		Me.ComboTotalRoundKind0 = New System.Windows.Forms.ComboBox()
		Me.ComboTyokuRoundKind0 = New System.Windows.Forms.ComboBox()
		Me.ComboGenbaRoundPos0 = New System.Windows.Forms.ComboBox()
		Me.LabelRoundGenba0 = New System.Windows.Forms.Label()
		Me.ComboKyotuRoundPos0 = New System.Windows.Forms.ComboBox()
		Me.LabelRoundKyotu0 = New System.Windows.Forms.Label()
		Me.ComboTotalRoundPos0 = New System.Windows.Forms.ComboBox()
		Me.ComboTyokuRoundPos0 = New System.Windows.Forms.ComboBox()
		Me.LabelRoundTotal0 = New System.Windows.Forms.Label()
		Me.LabelRoundTyoku0 = New System.Windows.Forms.Label()
		Me.CheckHoseiSabou = New System.Windows.Forms.CheckBox()
		Me.GroupKousyu = New System.Windows.Forms.GroupBox()
		Me.GridKousyu = New C1.Win.C1FlexGrid.C1FlexGrid()
		Me.GroupBasyo = New System.Windows.Forms.GroupBox()
		Me.ComboDaitoshi = New System.Windows.Forms.ComboBox()
		Me.GridBasyo = New C1.Win.C1FlexGrid.C1FlexGrid()
		Me.GroupMaebarai = New System.Windows.Forms.GroupBox()
		Me.GridMaebarai = New C1.Win.C1FlexGrid.C1FlexGrid()
		Me.TabMainPage1 = New System.Windows.Forms.TabPage()
		Me.GroupRitu1 = New System.Windows.Forms.GroupBox()
		Me.GridRitu1 = New C1.Win.C1FlexGrid.C1FlexGrid()
		Me.GroupRound1 = New System.Windows.Forms.GroupBox()
		Me.CheckTotalRoundAdd1 = New System.Windows.Forms.CheckBox()
		Me.ComboIppanRoundKind1 = New System.Windows.Forms.ComboBox()
		Me.ComboIppanRoundPos1 = New System.Windows.Forms.ComboBox()
		Me.LabelRoundIppan1 = New System.Windows.Forms.Label()
		Me.ComboGenbaRoundKind1 = New System.Windows.Forms.ComboBox()
		Me.ComboKyotuRoundKind1 = New System.Windows.Forms.ComboBox()
		Me.ComboTyokuRoundKind1 = New System.Windows.Forms.ComboBox()
		Me.ComboTotalRoundKind1 = New System.Windows.Forms.ComboBox()
		Me.ComboGenbaRoundPos1 = New System.Windows.Forms.ComboBox()
		Me.LabelRoundGenba1 = New System.Windows.Forms.Label()
		Me.ComboKyotuRoundPos1 = New System.Windows.Forms.ComboBox()
		Me.LabelRoundKyotu1 = New System.Windows.Forms.Label()
		Me.ComboTyokuRoundPos1 = New System.Windows.Forms.ComboBox()
		Me.ComboTotalRoundPos1 = New System.Windows.Forms.ComboBox()
		Me.LabelRoundTyoku1 = New System.Windows.Forms.Label()
		Me.LabelRoundTotal1 = New System.Windows.Forms.Label()
		Me.CheckImageUp = New System.Windows.Forms.CheckBox()
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.HelpProv = New System.Windows.Forms.HelpProvider()
		CType(Me.GridOther, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.TabMain.SuspendLayout()
		Me.TabMainPage0.SuspendLayout()
		Me.GroupAnything.SuspendLayout()
		CType(Me.GridAnything, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.GroupKouki.SuspendLayout()
		Me.GroupRitu0.SuspendLayout()
		CType(Me.GridRitu0, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.GroupKeiyaku.SuspendLayout()
		CType(Me.GridKeiyaku, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.GroupRound0.SuspendLayout()
		Me.GroupKousyu.SuspendLayout()
		CType(Me.GridKousyu, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.GroupBasyo.SuspendLayout()
		CType(Me.GridBasyo, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.GroupMaebarai.SuspendLayout()
		CType(Me.GridMaebarai, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.TabMainPage1.SuspendLayout()
		Me.GroupRitu1.SuspendLayout()
		CType(Me.GridRitu1, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.GroupRound1.SuspendLayout()
		Me.SuspendLayout()
		'
		'GridOther
		'
		Me.GridOther.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
		Me.GridOther.AllowEditing = False
		Me.GridOther.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.None
		Me.GridOther.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
		Me.GridOther.BackColor = System.Drawing.SystemColors.Control
		Me.GridOther.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.FixedSingle
		Me.GridOther.ColumnInfo = "1,0,0,0,0,90,Columns:"
		Me.GridOther.Enabled = False
		Me.GridOther.ExtendLastCol = True
		Me.GridOther.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.None
		Me.GridOther.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
		Me.GridOther.HighLight = C1.Win.C1FlexGrid.HighLightEnum.Never
		Me.GridOther.Location = New System.Drawing.Point(527, 179)
		Me.GridOther.Name = "GridOther"
		Me.GridOther.Rows.Count = 11
		Me.GridOther.Rows.DefaultSize = 18
		Me.GridOther.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
		Me.GridOther.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Cell
		Me.GridOther.Size = New System.Drawing.Size(74, 255)
		Me.GridOther.StyleInfo = resources.GetString("GridOther.StyleInfo")
		Me.GridOther.TabIndex = 39
		'
		'TextToolTip
		'
		Me.TextToolTip.AcceptsReturn = True
		Me.TextToolTip.BackColor = System.Drawing.SystemColors.Control
		Me.TextToolTip.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.TextToolTip.ForeColor = System.Drawing.SystemColors.WindowText
		Me.TextToolTip.Location = New System.Drawing.Point(168, 456)
		Me.TextToolTip.MaxLength = 0
		Me.TextToolTip.Multiline = True
		Me.TextToolTip.Name = "TextToolTip"
		Me.TextToolTip.ReadOnly = True
		Me.TextToolTip.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.TextToolTip.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
		Me.TextToolTip.Size = New System.Drawing.Size(427, 65)
		Me.TextToolTip.TabIndex = 22
		'
		'ButtonOK
		'
		Me.ButtonOK.BackColor = System.Drawing.SystemColors.Control
		Me.ButtonOK.CausesValidation = False
		Me.ButtonOK.Cursor = System.Windows.Forms.Cursors.Default
		Me.ButtonOK.ForeColor = System.Drawing.SystemColors.ControlText
		Me.ButtonOK.Location = New System.Drawing.Point(517, 21)
		Me.ButtonOK.Name = "ButtonOK"
		Me.ButtonOK.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ButtonOK.Size = New System.Drawing.Size(94, 24)
		Me.ButtonOK.TabIndex = 0
		Me.ButtonOK.Text = "OK"
		Me.ButtonOK.UseVisualStyleBackColor = True
		'
		'ButtonCancel
		'
		Me.ButtonCancel.BackColor = System.Drawing.SystemColors.Control
		Me.ButtonCancel.CausesValidation = False
		Me.ButtonCancel.Cursor = System.Windows.Forms.Cursors.Default
		Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.ButtonCancel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.ButtonCancel.Location = New System.Drawing.Point(517, 53)
		Me.ButtonCancel.Name = "ButtonCancel"
		Me.ButtonCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ButtonCancel.Size = New System.Drawing.Size(94, 24)
		Me.ButtonCancel.TabIndex = 1
		Me.ButtonCancel.Text = "ｷｬﾝｾﾙ"
		Me.ButtonCancel.UseVisualStyleBackColor = True
		'
		'ButtonRenewal
		'
		Me.ButtonRenewal.BackColor = System.Drawing.SystemColors.Control
		Me.ButtonRenewal.CausesValidation = False
		Me.ButtonRenewal.Cursor = System.Windows.Forms.Cursors.Default
		Me.ButtonRenewal.ForeColor = System.Drawing.SystemColors.ControlText
		Me.ButtonRenewal.Location = New System.Drawing.Point(517, 87)
		Me.ButtonRenewal.Name = "ButtonRenewal"
		Me.ButtonRenewal.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ButtonRenewal.Size = New System.Drawing.Size(94, 24)
		Me.ButtonRenewal.TabIndex = 2
		Me.ButtonRenewal.Text = "更新"
		Me.ButtonRenewal.UseVisualStyleBackColor = True
		Me.ButtonRenewal.Visible = False
		'
		'CheckExpDisp
		'
		Me.CheckExpDisp.AutoSize = True
		Me.CheckExpDisp.BackColor = System.Drawing.SystemColors.Control
		Me.CheckExpDisp.CausesValidation = False
		Me.CheckExpDisp.Cursor = System.Windows.Forms.Cursors.Default
		Me.CheckExpDisp.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CheckExpDisp.Location = New System.Drawing.Point(8, 474)
		Me.CheckExpDisp.Name = "CheckExpDisp"
		Me.CheckExpDisp.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CheckExpDisp.Size = New System.Drawing.Size(72, 16)
		Me.CheckExpDisp.TabIndex = 20
		Me.CheckExpDisp.Text = "内訳記載"
		Me.CheckExpDisp.UseVisualStyleBackColor = True
		'
		'ButtonHosei
		'
		Me.ButtonHosei.BackColor = System.Drawing.SystemColors.Control
		Me.ButtonHosei.CausesValidation = False
		Me.ButtonHosei.Cursor = System.Windows.Forms.Cursors.Default
		Me.ButtonHosei.ForeColor = System.Drawing.SystemColors.ControlText
		Me.ButtonHosei.Location = New System.Drawing.Point(517, 128)
		Me.ButtonHosei.Name = "ButtonHosei"
		Me.ButtonHosei.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ButtonHosei.Size = New System.Drawing.Size(94, 24)
		Me.ButtonHosei.TabIndex = 3
		Me.ButtonHosei.Text = "その他補正"
		Me.ButtonHosei.UseVisualStyleBackColor = True
		'
		'CheckTax
		'
		Me.CheckTax.AutoSize = True
		Me.CheckTax.BackColor = System.Drawing.SystemColors.Control
		Me.CheckTax.CausesValidation = False
		Me.CheckTax.Cursor = System.Windows.Forms.Cursors.Default
		Me.CheckTax.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CheckTax.Location = New System.Drawing.Point(8, 492)
		Me.CheckTax.Name = "CheckTax"
		Me.CheckTax.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CheckTax.Size = New System.Drawing.Size(72, 16)
		Me.CheckTax.TabIndex = 21
		Me.CheckTax.Text = "消費税等"
		Me.CheckTax.UseVisualStyleBackColor = True
		'
		'ImageList16
		'
		Me.ImageList16.ImageStream = CType(resources.GetObject("ImageList16.ImageStream"), System.Windows.Forms.ImageListStreamer)
		Me.ImageList16.TransparentColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.ImageList16.Images.SetKeyName(0, "")
		Me.ImageList16.Images.SetKeyName(1, "")
		Me.ImageList16.Images.SetKeyName(2, "")
		Me.ImageList16.Images.SetKeyName(3, "")
		'
		'TabMain
		'
		Me.TabMain.Controls.Add(Me.TabMainPage0)
		Me.TabMain.Controls.Add(Me.TabMainPage1)
		Me.TabMain.Location = New System.Drawing.Point(0, 0)
		Me.TabMain.Name = "TabMain"
		Me.TabMain.SelectedIndex = 0
		Me.TabMain.Size = New System.Drawing.Size(507, 449)
		Me.TabMain.TabIndex = 4
		'
		'TabMainPage0
		'
		Me.TabMainPage0.BackColor = System.Drawing.SystemColors.Control
		Me.TabMainPage0.Controls.Add(Me.CheckAnything2)
		Me.TabMainPage0.Controls.Add(Me.CheckAnything1)
		Me.TabMainPage0.Controls.Add(Me.ComboHoseiHolidayType)
		Me.TabMainPage0.Controls.Add(Me.CheckHoseiIct)
		Me.TabMainPage0.Controls.Add(Me.ComboHoseiHoliday)
		Me.TabMainPage0.Controls.Add(Me.ComboHisaiTiku)
		Me.TabMainPage0.Controls.Add(Me.CheckHoseiHoliday)
		Me.TabMainPage0.Controls.Add(Me.GroupAnything)
		Me.TabMainPage0.Controls.Add(Me.CheckHisaiRoumu)
		Me.TabMainPage0.Controls.Add(Me.GroupKouki)
		Me.TabMainPage0.Controls.Add(Me.ComboDouroIji)
		Me.TabMainPage0.Controls.Add(Me.LabelDouroIji)
		Me.TabMainPage0.Controls.Add(Me.ButtonKikiKansetu)
		Me.TabMainPage0.Controls.Add(Me.ButtonTouki)
		Me.TabMainPage0.Controls.Add(Me.CheckKikiKansetu)
		Me.TabMainPage0.Controls.Add(Me.GroupRitu0)
		Me.TabMainPage0.Controls.Add(Me.CheckYusou)
		Me.TabMainPage0.Controls.Add(Me.GroupKeiyaku)
		Me.TabMainPage0.Controls.Add(Me.GroupRound0)
		Me.TabMainPage0.Controls.Add(Me.CheckHoseiSabou)
		Me.TabMainPage0.Controls.Add(Me.GroupKousyu)
		Me.TabMainPage0.Controls.Add(Me.GroupBasyo)
		Me.TabMainPage0.Controls.Add(Me.GroupMaebarai)
		Me.TabMainPage0.Cursor = System.Windows.Forms.Cursors.Default
		Me.TabMainPage0.ForeColor = System.Drawing.SystemColors.ControlText
		Me.TabMainPage0.Location = New System.Drawing.Point(4, 22)
		Me.TabMainPage0.Name = "TabMainPage0"
		Me.TabMainPage0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.TabMainPage0.Size = New System.Drawing.Size(499, 423)
		Me.TabMainPage0.TabIndex = 24
		Me.TabMainPage0.Text = "経費条件"
		'
		'CheckAnything2
		'
		Me.CheckAnything2.AutoSize = True
		Me.CheckAnything2.Location = New System.Drawing.Point(436, 316)
		Me.CheckAnything2.Name = "CheckAnything2"
		Me.CheckAnything2.Size = New System.Drawing.Size(42, 16)
		Me.CheckAnything2.TabIndex = 18
		Me.CheckAnything2.Text = "･･･"
		Me.CheckAnything2.UseVisualStyleBackColor = True
		Me.CheckAnything2.Visible = False
		'
		'CheckAnything1
		'
		Me.CheckAnything1.AutoSize = True
		Me.CheckAnything1.Location = New System.Drawing.Point(411, 306)
		Me.CheckAnything1.Name = "CheckAnything1"
		Me.CheckAnything1.Size = New System.Drawing.Size(42, 16)
		Me.CheckAnything1.TabIndex = 17
		Me.CheckAnything1.Text = "･･･"
		Me.CheckAnything1.UseVisualStyleBackColor = True
		Me.CheckAnything1.Visible = False
		'
		'ComboHoseiHolidayType
		'
		Me.ComboHoseiHolidayType.BackColor = System.Drawing.SystemColors.Window
		Me.ComboHoseiHolidayType.Cursor = System.Windows.Forms.Cursors.Default
		Me.ComboHoseiHolidayType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.ComboHoseiHolidayType.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.ComboHoseiHolidayType.ForeColor = System.Drawing.SystemColors.WindowText
		Me.ComboHoseiHolidayType.Location = New System.Drawing.Point(283, 286)
		Me.ComboHoseiHolidayType.Name = "ComboHoseiHolidayType"
		Me.ComboHoseiHolidayType.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ComboHoseiHolidayType.Size = New System.Drawing.Size(56, 20)
		Me.ComboHoseiHolidayType.TabIndex = 15
		Me.ComboHoseiHolidayType.Visible = False
		'
		'CheckHoseiIct
		'
		Me.CheckHoseiIct.AutoSize = True
		Me.CheckHoseiIct.BackColor = System.Drawing.SystemColors.Control
		Me.CheckHoseiIct.Cursor = System.Windows.Forms.Cursors.Default
		Me.CheckHoseiIct.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CheckHoseiIct.Location = New System.Drawing.Point(323, 350)
		Me.CheckHoseiIct.Name = "CheckHoseiIct"
		Me.CheckHoseiIct.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CheckHoseiIct.Size = New System.Drawing.Size(78, 16)
		Me.CheckHoseiIct.TabIndex = 14
		Me.CheckHoseiIct.Text = "ICT・・・"
		Me.CheckHoseiIct.UseVisualStyleBackColor = True
		Me.CheckHoseiIct.Visible = False
		'
		'ComboHoseiHoliday
		'
		Me.ComboHoseiHoliday.BackColor = System.Drawing.SystemColors.Window
		Me.ComboHoseiHoliday.Cursor = System.Windows.Forms.Cursors.Default
		Me.ComboHoseiHoliday.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.ComboHoseiHoliday.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.ComboHoseiHoliday.ForeColor = System.Drawing.SystemColors.WindowText
		Me.ComboHoseiHoliday.Location = New System.Drawing.Point(304, 403)
		Me.ComboHoseiHoliday.Name = "ComboHoseiHoliday"
		Me.ComboHoseiHoliday.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ComboHoseiHoliday.Size = New System.Drawing.Size(56, 20)
		Me.ComboHoseiHoliday.TabIndex = 10
		Me.ComboHoseiHoliday.Visible = False
		'
		'ComboHisaiTiku
		'
		Me.ComboHisaiTiku.BackColor = System.Drawing.SystemColors.Window
		Me.ComboHisaiTiku.Cursor = System.Windows.Forms.Cursors.Default
		Me.ComboHisaiTiku.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.ComboHisaiTiku.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.ComboHisaiTiku.ForeColor = System.Drawing.SystemColors.WindowText
		Me.ComboHisaiTiku.Location = New System.Drawing.Point(304, 327)
		Me.ComboHisaiTiku.Name = "ComboHisaiTiku"
		Me.ComboHisaiTiku.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ComboHisaiTiku.Size = New System.Drawing.Size(56, 20)
		Me.ComboHisaiTiku.TabIndex = 9
		Me.ComboHisaiTiku.Visible = False
		'
		'CheckHoseiHoliday
		'
		Me.CheckHoseiHoliday.AutoSize = True
		Me.CheckHoseiHoliday.BackColor = System.Drawing.SystemColors.Control
		Me.CheckHoseiHoliday.Cursor = System.Windows.Forms.Cursors.Default
		Me.CheckHoseiHoliday.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CheckHoseiHoliday.Location = New System.Drawing.Point(240, 406)
		Me.CheckHoseiHoliday.Name = "CheckHoseiHoliday"
		Me.CheckHoseiHoliday.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CheckHoseiHoliday.Size = New System.Drawing.Size(108, 16)
		Me.CheckHoseiHoliday.TabIndex = 9
		Me.CheckHoseiHoliday.Text = "週休２日・・・"
		Me.CheckHoseiHoliday.UseVisualStyleBackColor = True
		Me.CheckHoseiHoliday.Visible = False
		'
		'GroupAnything
		'
		Me.GroupAnything.BackColor = System.Drawing.SystemColors.Control
		Me.GroupAnything.Controls.Add(Me.GridAnything)
		Me.GroupAnything.ForeColor = System.Drawing.SystemColors.ControlText
		Me.GroupAnything.Location = New System.Drawing.Point(414, 22)
		Me.GroupAnything.Name = "GroupAnything"
		Me.GroupAnything.Padding = New System.Windows.Forms.Padding(0)
		Me.GroupAnything.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.GroupAnything.Size = New System.Drawing.Size(177, 75)
		Me.GroupAnything.TabIndex = 9
		Me.GroupAnything.TabStop = False
		Me.GroupAnything.Text = "Anything"
		Me.GroupAnything.Visible = False
		'
		'GridAnything
		'
		Me.GridAnything.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
		Me.GridAnything.AllowEditing = False
		Me.GridAnything.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.None
		Me.GridAnything.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
		Me.GridAnything.BackColor = System.Drawing.SystemColors.Control
		Me.GridAnything.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.None
		Me.GridAnything.ColumnInfo = "2,0,0,0,0,90,Columns:"
		Me.GridAnything.ExtendLastCol = True
		Me.GridAnything.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
		Me.GridAnything.HighLight = C1.Win.C1FlexGrid.HighLightEnum.Never
		Me.GridAnything.Location = New System.Drawing.Point(24, 16)
		Me.GridAnything.Name = "GridAnything"
		Me.GridAnything.Rows.Count = 4
		Me.GridAnything.Rows.DefaultSize = 18
		Me.GridAnything.Rows.Fixed = 0
		Me.GridAnything.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Cell
		Me.GridAnything.Size = New System.Drawing.Size(129, 41)
		Me.GridAnything.StyleInfo = resources.GetString("GridAnything.StyleInfo")
		Me.GridAnything.TabIndex = 9
		'
		'CheckHisaiRoumu
		'
		Me.CheckHisaiRoumu.AutoSize = True
		Me.CheckHisaiRoumu.BackColor = System.Drawing.SystemColors.Control
		Me.CheckHisaiRoumu.Cursor = System.Windows.Forms.Cursors.Default
		Me.CheckHisaiRoumu.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CheckHisaiRoumu.Location = New System.Drawing.Point(267, 318)
		Me.CheckHisaiRoumu.Name = "CheckHisaiRoumu"
		Me.CheckHisaiRoumu.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CheckHisaiRoumu.Size = New System.Drawing.Size(150, 16)
		Me.CheckHisaiRoumu.TabIndex = 8
		Me.CheckHisaiRoumu.Text = "被災地以外労務確保･･･"
		Me.CheckHisaiRoumu.UseVisualStyleBackColor = True
		Me.CheckHisaiRoumu.Visible = False
		'
		'GroupKouki
		'
		Me.GroupKouki.Controls.Add(Me.LabelKouki)
		Me.GroupKouki.Controls.Add(Me.TextKouki)
		Me.GroupKouki.Location = New System.Drawing.Point(24, 349)
		Me.GroupKouki.Name = "GroupKouki"
		Me.GroupKouki.Size = New System.Drawing.Size(179, 63)
		Me.GroupKouki.TabIndex = 6
		Me.GroupKouki.TabStop = False
		Me.GroupKouki.Text = "工　期"
		Me.GroupKouki.Visible = False
		'
		'LabelKouki
		'
		Me.LabelKouki.AutoSize = True
		Me.LabelKouki.Location = New System.Drawing.Point(97, 28)
		Me.LabelKouki.Name = "LabelKouki"
		Me.LabelKouki.Size = New System.Drawing.Size(29, 12)
		Me.LabelKouki.TabIndex = 1
		Me.LabelKouki.Text = "か月"
		'
		'TextKouki
		'
		Me.TextKouki.Location = New System.Drawing.Point(22, 25)
		Me.TextKouki.Name = "TextKouki"
		Me.TextKouki.Size = New System.Drawing.Size(69, 19)
		Me.TextKouki.TabIndex = 8
		'
		'ComboDouroIji
		'
		Me.ComboDouroIji.BackColor = System.Drawing.SystemColors.Window
		Me.ComboDouroIji.Cursor = System.Windows.Forms.Cursors.Default
		Me.ComboDouroIji.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.ComboDouroIji.ForeColor = System.Drawing.SystemColors.WindowText
		Me.ComboDouroIji.Location = New System.Drawing.Point(437, 347)
		Me.ComboDouroIji.Name = "ComboDouroIji"
		Me.ComboDouroIji.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ComboDouroIji.Size = New System.Drawing.Size(56, 20)
		Me.ComboDouroIji.TabIndex = 11
		Me.ComboDouroIji.Visible = False
		'
		'LabelDouroIji
		'
		Me.LabelDouroIji.AutoSize = True
		Me.LabelDouroIji.BackColor = System.Drawing.SystemColors.Control
		Me.LabelDouroIji.Cursor = System.Windows.Forms.Cursors.Default
		Me.LabelDouroIji.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LabelDouroIji.Location = New System.Drawing.Point(386, 335)
		Me.LabelDouroIji.Name = "LabelDouroIji"
		Me.LabelDouroIji.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LabelDouroIji.Size = New System.Drawing.Size(101, 12)
		Me.LabelDouroIji.TabIndex = 10
		Me.LabelDouroIji.Text = "維持工事の補正："
		Me.LabelDouroIji.Visible = False
		'
		'ButtonKikiKansetu
		'
		Me.ButtonKikiKansetu.BackColor = System.Drawing.SystemColors.Control
		Me.ButtonKikiKansetu.CausesValidation = False
		Me.ButtonKikiKansetu.Cursor = System.Windows.Forms.Cursors.Default
		Me.ButtonKikiKansetu.ForeColor = System.Drawing.SystemColors.ControlText
		Me.ButtonKikiKansetu.Location = New System.Drawing.Point(371, 398)
		Me.ButtonKikiKansetu.Name = "ButtonKikiKansetu"
		Me.ButtonKikiKansetu.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ButtonKikiKansetu.Size = New System.Drawing.Size(117, 24)
		Me.ButtonKikiKansetu.TabIndex = 10
		Me.ButtonKikiKansetu.Text = "機器間接費の設定"
		Me.ButtonKikiKansetu.UseVisualStyleBackColor = True
		Me.ButtonKikiKansetu.Visible = False
		'
		'ButtonTouki
		'
		Me.ButtonTouki.BackColor = System.Drawing.SystemColors.Control
		Me.ButtonTouki.CausesValidation = False
		Me.ButtonTouki.Cursor = System.Windows.Forms.Cursors.Default
		Me.ButtonTouki.ForeColor = System.Drawing.SystemColors.ControlText
		Me.ButtonTouki.Location = New System.Drawing.Point(388, 369)
		Me.ButtonTouki.Name = "ButtonTouki"
		Me.ButtonTouki.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ButtonTouki.Size = New System.Drawing.Size(101, 24)
		Me.ButtonTouki.TabIndex = 12
		Me.ButtonTouki.Text = "施工時期 補正"
		Me.ButtonTouki.UseVisualStyleBackColor = True
		Me.ButtonTouki.Visible = False
		'
		'CheckKikiKansetu
		'
		Me.CheckKikiKansetu.AutoSize = True
		Me.CheckKikiKansetu.BackColor = System.Drawing.SystemColors.Control
		Me.CheckKikiKansetu.Cursor = System.Windows.Forms.Cursors.Default
		Me.CheckKikiKansetu.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CheckKikiKansetu.Location = New System.Drawing.Point(240, 389)
		Me.CheckKikiKansetu.Name = "CheckKikiKansetu"
		Me.CheckKikiKansetu.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CheckKikiKansetu.Size = New System.Drawing.Size(108, 16)
		Me.CheckKikiKansetu.TabIndex = 9
		Me.CheckKikiKansetu.Text = "機器間接・・・"
		Me.CheckKikiKansetu.UseVisualStyleBackColor = True
		Me.CheckKikiKansetu.Visible = False
		'
		'GroupRitu0
		'
		Me.GroupRitu0.BackColor = System.Drawing.SystemColors.Control
		Me.GroupRitu0.Controls.Add(Me.GridRitu0)
		Me.GroupRitu0.ForeColor = System.Drawing.SystemColors.ControlText
		Me.GroupRitu0.Location = New System.Drawing.Point(332, 104)
		Me.GroupRitu0.Name = "GroupRitu0"
		Me.GroupRitu0.Padding = New System.Windows.Forms.Padding(0)
		Me.GroupRitu0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.GroupRitu0.Size = New System.Drawing.Size(257, 196)
		Me.GroupRitu0.TabIndex = 1
		Me.GroupRitu0.TabStop = False
		Me.GroupRitu0.Text = " 経費率の設定"
		Me.GroupRitu0.Visible = False
		'
		'GridRitu0
		'
		Me.GridRitu0.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
		Me.GridRitu0.AllowEditing = False
		Me.GridRitu0.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.None
		Me.GridRitu0.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
		Me.GridRitu0.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.FixedSingle
		Me.GridRitu0.ColumnInfo = "2,1,0,0,0,90,Columns:"
		Me.GridRitu0.DrawMode = C1.Win.C1FlexGrid.DrawModeEnum.OwnerDraw
		Me.GridRitu0.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
		Me.GridRitu0.HighLight = C1.Win.C1FlexGrid.HighLightEnum.Never
		Me.GridRitu0.Location = New System.Drawing.Point(16, 24)
		Me.GridRitu0.Name = "GridRitu0"
		Me.GridRitu0.Rows.Count = 3
		Me.GridRitu0.Rows.DefaultSize = 18
		Me.GridRitu0.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Cell
		Me.GridRitu0.Size = New System.Drawing.Size(225, 153)
		Me.GridRitu0.StyleInfo = resources.GetString("GridRitu0.StyleInfo")
		Me.GridRitu0.TabIndex = 6
		Me.GridRitu0.Tree.Style = C1.Win.C1FlexGrid.TreeStyleFlags.None
		'
		'CheckYusou
		'
		Me.CheckYusou.AutoSize = True
		Me.CheckYusou.BackColor = System.Drawing.SystemColors.Control
		Me.CheckYusou.Cursor = System.Windows.Forms.Cursors.Default
		Me.CheckYusou.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CheckYusou.Location = New System.Drawing.Point(240, 370)
		Me.CheckYusou.Name = "CheckYusou"
		Me.CheckYusou.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CheckYusou.Size = New System.Drawing.Size(108, 16)
		Me.CheckYusou.TabIndex = 6
		Me.CheckYusou.Text = "海上輸送・・・"
		Me.CheckYusou.UseVisualStyleBackColor = True
		Me.CheckYusou.Visible = False
		'
		'GroupKeiyaku
		'
		Me.GroupKeiyaku.BackColor = System.Drawing.SystemColors.Control
		Me.GroupKeiyaku.Controls.Add(Me.ButtonKeiyaku)
		Me.GroupKeiyaku.Controls.Add(Me.GridKeiyaku)
		Me.GroupKeiyaku.ForeColor = System.Drawing.SystemColors.ControlText
		Me.GroupKeiyaku.Location = New System.Drawing.Point(240, 192)
		Me.GroupKeiyaku.Name = "GroupKeiyaku"
		Me.GroupKeiyaku.Padding = New System.Windows.Forms.Padding(0)
		Me.GroupKeiyaku.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.GroupKeiyaku.Size = New System.Drawing.Size(177, 75)
		Me.GroupKeiyaku.TabIndex = 5
		Me.GroupKeiyaku.TabStop = False
		Me.GroupKeiyaku.Text = "契約保証"
		Me.GroupKeiyaku.Visible = False
		'
		'ButtonKeiyaku
		'
		Me.ButtonKeiyaku.BackColor = System.Drawing.SystemColors.Control
		Me.ButtonKeiyaku.CausesValidation = False
		Me.ButtonKeiyaku.Cursor = System.Windows.Forms.Cursors.Default
		Me.ButtonKeiyaku.ForeColor = System.Drawing.SystemColors.ControlText
		Me.ButtonKeiyaku.Location = New System.Drawing.Point(41, 25)
		Me.ButtonKeiyaku.Name = "ButtonKeiyaku"
		Me.ButtonKeiyaku.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ButtonKeiyaku.Size = New System.Drawing.Size(55, 24)
		Me.ButtonKeiyaku.TabIndex = 10
		Me.ButtonKeiyaku.Text = "設定"
		Me.ButtonKeiyaku.UseVisualStyleBackColor = True
		'
		'GridKeiyaku
		'
		Me.GridKeiyaku.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
		Me.GridKeiyaku.AllowEditing = False
		Me.GridKeiyaku.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.None
		Me.GridKeiyaku.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
		Me.GridKeiyaku.BackColor = System.Drawing.SystemColors.Control
		Me.GridKeiyaku.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.None
		Me.GridKeiyaku.ColumnInfo = "2,0,0,0,0,90,Columns:"
		Me.GridKeiyaku.ExtendLastCol = True
		Me.GridKeiyaku.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
		Me.GridKeiyaku.HighLight = C1.Win.C1FlexGrid.HighLightEnum.Never
		Me.GridKeiyaku.Location = New System.Drawing.Point(24, 16)
		Me.GridKeiyaku.Name = "GridKeiyaku"
		Me.GridKeiyaku.Rows.Count = 4
		Me.GridKeiyaku.Rows.DefaultSize = 18
		Me.GridKeiyaku.Rows.Fixed = 0
		Me.GridKeiyaku.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Cell
		Me.GridKeiyaku.Size = New System.Drawing.Size(129, 41)
		Me.GridKeiyaku.StyleInfo = resources.GetString("GridKeiyaku.StyleInfo")
		Me.GridKeiyaku.TabIndex = 9
		'
		'GroupRound0
		'
		Me.GroupRound0.BackColor = System.Drawing.SystemColors.Control
		Me.GroupRound0.Controls.Add(Me.CheckTotalRoundAdd0)
		Me.GroupRound0.Controls.Add(Me.ComboIppanRoundKind0)
		Me.GroupRound0.Controls.Add(Me.ComboIppanRoundPos0)
		Me.GroupRound0.Controls.Add(Me.LabelRoundIppan0)
		Me.GroupRound0.Controls.Add(Me.ComboGenbaRoundKind0)
		Me.GroupRound0.Controls.Add(Me.ComboKyotuRoundKind0)
		Me.GroupRound0.Controls.Add(Me.ComboTotalRoundKind0)
		Me.GroupRound0.Controls.Add(Me.ComboTyokuRoundKind0)
		Me.GroupRound0.Controls.Add(Me.ComboGenbaRoundPos0)
		Me.GroupRound0.Controls.Add(Me.LabelRoundGenba0)
		Me.GroupRound0.Controls.Add(Me.ComboKyotuRoundPos0)
		Me.GroupRound0.Controls.Add(Me.LabelRoundKyotu0)
		Me.GroupRound0.Controls.Add(Me.ComboTotalRoundPos0)
		Me.GroupRound0.Controls.Add(Me.ComboTyokuRoundPos0)
		Me.GroupRound0.Controls.Add(Me.LabelRoundTotal0)
		Me.GroupRound0.Controls.Add(Me.LabelRoundTyoku0)
		Me.GroupRound0.ForeColor = System.Drawing.SystemColors.ControlText
		Me.GroupRound0.Location = New System.Drawing.Point(24, 218)
		Me.GroupRound0.Name = "GroupRound0"
		Me.GroupRound0.Padding = New System.Windows.Forms.Padding(0)
		Me.GroupRound0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.GroupRound0.Size = New System.Drawing.Size(234, 125)
		Me.GroupRound0.TabIndex = 6
		Me.GroupRound0.TabStop = False
		Me.GroupRound0.Text = "切捨"
		'
		'CheckTotalRoundAdd0
		'
		Me.CheckTotalRoundAdd0.AutoSize = True
		Me.CheckTotalRoundAdd0.BackColor = System.Drawing.SystemColors.Control
		Me.CheckTotalRoundAdd0.Cursor = System.Windows.Forms.Cursors.Default
		Me.CheckTotalRoundAdd0.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CheckTotalRoundAdd0.Location = New System.Drawing.Point(24, 113)
		Me.CheckTotalRoundAdd0.Name = "CheckTotalRoundAdd0"
		Me.CheckTotalRoundAdd0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CheckTotalRoundAdd0.Size = New System.Drawing.Size(180, 16)
		Me.CheckTotalRoundAdd0.TabIndex = 10
		Me.CheckTotalRoundAdd0.Text = "工事価格の調整分を計上する"
		Me.ToolTip1.SetToolTip(Me.CheckTotalRoundAdd0, "工事価格を丸めるときの調整分を一般管理費等に計上します。")
		Me.CheckTotalRoundAdd0.UseVisualStyleBackColor = True
		Me.CheckTotalRoundAdd0.Visible = False
		'
		'ComboIppanRoundKind0
		'
		Me.ComboIppanRoundKind0.BackColor = System.Drawing.SystemColors.Window
		Me.ComboIppanRoundKind0.CausesValidation = False
		Me.ComboIppanRoundKind0.Cursor = System.Windows.Forms.Cursors.Default
		Me.ComboIppanRoundKind0.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.ComboIppanRoundKind0.ForeColor = System.Drawing.SystemColors.WindowText
		Me.ComboIppanRoundKind0.ImeMode = System.Windows.Forms.ImeMode.Disable
		Me.ComboIppanRoundKind0.Items.AddRange(New Object() {"      1", "     10", "    100", "  1,000", " 10,000", "100,000"})
		Me.ComboIppanRoundKind0.Location = New System.Drawing.Point(154, 77)
		Me.ComboIppanRoundKind0.Name = "ComboIppanRoundKind0"
		Me.ComboIppanRoundKind0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ComboIppanRoundKind0.Size = New System.Drawing.Size(77, 20)
		Me.ComboIppanRoundKind0.TabIndex = 7
		Me.ComboIppanRoundKind0.Visible = False
		'
		'ComboIppanRoundPos0
		'
		Me.ComboIppanRoundPos0.BackColor = System.Drawing.SystemColors.Window
		Me.ComboIppanRoundPos0.CausesValidation = False
		Me.ComboIppanRoundPos0.Cursor = System.Windows.Forms.Cursors.Default
		Me.ComboIppanRoundPos0.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.ComboIppanRoundPos0.ForeColor = System.Drawing.SystemColors.WindowText
		Me.ComboIppanRoundPos0.ImeMode = System.Windows.Forms.ImeMode.Disable
		Me.ComboIppanRoundPos0.Items.AddRange(New Object() {"      1", "     10", "    100", "  1,000", " 10,000", "100,000"})
		Me.ComboIppanRoundPos0.Location = New System.Drawing.Point(80, 77)
		Me.ComboIppanRoundPos0.Name = "ComboIppanRoundPos0"
		Me.ComboIppanRoundPos0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ComboIppanRoundPos0.Size = New System.Drawing.Size(77, 20)
		Me.ComboIppanRoundPos0.TabIndex = 6
		Me.ComboIppanRoundPos0.Visible = False
		'
		'LabelRoundIppan0
		'
		Me.LabelRoundIppan0.AutoSize = True
		Me.LabelRoundIppan0.BackColor = System.Drawing.SystemColors.Control
		Me.LabelRoundIppan0.Cursor = System.Windows.Forms.Cursors.Default
		Me.LabelRoundIppan0.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LabelRoundIppan0.Location = New System.Drawing.Point(22, 77)
		Me.LabelRoundIppan0.Name = "LabelRoundIppan0"
		Me.LabelRoundIppan0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LabelRoundIppan0.Size = New System.Drawing.Size(65, 12)
		Me.LabelRoundIppan0.TabIndex = 37
		Me.LabelRoundIppan0.Text = "一般管理："
		Me.LabelRoundIppan0.Visible = False
		'
		'ComboGenbaRoundKind0
		'
		Me.ComboGenbaRoundKind0.BackColor = System.Drawing.SystemColors.Window
		Me.ComboGenbaRoundKind0.CausesValidation = False
		Me.ComboGenbaRoundKind0.Cursor = System.Windows.Forms.Cursors.Default
		Me.ComboGenbaRoundKind0.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.ComboGenbaRoundKind0.ForeColor = System.Drawing.SystemColors.WindowText
		Me.ComboGenbaRoundKind0.ImeMode = System.Windows.Forms.ImeMode.Disable
		Me.ComboGenbaRoundKind0.Items.AddRange(New Object() {"      1", "     10", "    100", "  1,000", " 10,000", "100,000"})
		Me.ComboGenbaRoundKind0.Location = New System.Drawing.Point(154, 58)
		Me.ComboGenbaRoundKind0.Name = "ComboGenbaRoundKind0"
		Me.ComboGenbaRoundKind0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ComboGenbaRoundKind0.Size = New System.Drawing.Size(77, 20)
		Me.ComboGenbaRoundKind0.TabIndex = 5
		Me.ComboGenbaRoundKind0.Visible = False
		'
		'ComboKyotuRoundKind0
		'
		Me.ComboKyotuRoundKind0.BackColor = System.Drawing.SystemColors.Window
		Me.ComboKyotuRoundKind0.CausesValidation = False
		Me.ComboKyotuRoundKind0.Cursor = System.Windows.Forms.Cursors.Default
		Me.ComboKyotuRoundKind0.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.ComboKyotuRoundKind0.ForeColor = System.Drawing.SystemColors.WindowText
		Me.ComboKyotuRoundKind0.ImeMode = System.Windows.Forms.ImeMode.Disable
		Me.ComboKyotuRoundKind0.Items.AddRange(New Object() {"      1", "     10", "    100", "  1,000", " 10,000", "100,000"})
		Me.ComboKyotuRoundKind0.Location = New System.Drawing.Point(154, 37)
		Me.ComboKyotuRoundKind0.Name = "ComboKyotuRoundKind0"
		Me.ComboKyotuRoundKind0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ComboKyotuRoundKind0.Size = New System.Drawing.Size(77, 20)
		Me.ComboKyotuRoundKind0.TabIndex = 3
		Me.ComboKyotuRoundKind0.Visible = False
		'
		'ComboTotalRoundKind0
		'
		Me.ComboTotalRoundKind0.BackColor = System.Drawing.SystemColors.Window
		Me.ComboTotalRoundKind0.CausesValidation = False
		Me.ComboTotalRoundKind0.Cursor = System.Windows.Forms.Cursors.Default
		Me.ComboTotalRoundKind0.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.ComboTotalRoundKind0.ForeColor = System.Drawing.SystemColors.WindowText
		Me.ComboTotalRoundKind0.ImeMode = System.Windows.Forms.ImeMode.Disable
		Me.ComboTotalRoundKind0.Items.AddRange(New Object() {"      1", "     10", "    100", "  1,000", " 10,000", "100,000"})
		Me.ComboTotalRoundKind0.Location = New System.Drawing.Point(154, 98)
		Me.ComboTotalRoundKind0.Name = "ComboTotalRoundKind0"
		Me.ComboTotalRoundKind0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ComboTotalRoundKind0.Size = New System.Drawing.Size(77, 20)
		Me.ComboTotalRoundKind0.TabIndex = 9
		Me.ComboTotalRoundKind0.Visible = False
		'
		'ComboTyokuRoundKind0
		'
		Me.ComboTyokuRoundKind0.BackColor = System.Drawing.SystemColors.Window
		Me.ComboTyokuRoundKind0.CausesValidation = False
		Me.ComboTyokuRoundKind0.Cursor = System.Windows.Forms.Cursors.Default
		Me.ComboTyokuRoundKind0.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.ComboTyokuRoundKind0.ForeColor = System.Drawing.SystemColors.WindowText
		Me.ComboTyokuRoundKind0.ImeMode = System.Windows.Forms.ImeMode.Disable
		Me.ComboTyokuRoundKind0.Items.AddRange(New Object() {"      1", "     10", "    100", "  1,000", " 10,000", "100,000"})
		Me.ComboTyokuRoundKind0.Location = New System.Drawing.Point(154, 16)
		Me.ComboTyokuRoundKind0.Name = "ComboTyokuRoundKind0"
		Me.ComboTyokuRoundKind0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ComboTyokuRoundKind0.Size = New System.Drawing.Size(77, 20)
		Me.ComboTyokuRoundKind0.TabIndex = 1
		Me.ComboTyokuRoundKind0.Visible = False
		'
		'ComboGenbaRoundPos0
		'
		Me.ComboGenbaRoundPos0.BackColor = System.Drawing.SystemColors.Window
		Me.ComboGenbaRoundPos0.CausesValidation = False
		Me.ComboGenbaRoundPos0.Cursor = System.Windows.Forms.Cursors.Default
		Me.ComboGenbaRoundPos0.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.ComboGenbaRoundPos0.ForeColor = System.Drawing.SystemColors.WindowText
		Me.ComboGenbaRoundPos0.ImeMode = System.Windows.Forms.ImeMode.Disable
		Me.ComboGenbaRoundPos0.Items.AddRange(New Object() {"      1", "     10", "    100", "  1,000", " 10,000", "100,000"})
		Me.ComboGenbaRoundPos0.Location = New System.Drawing.Point(80, 58)
		Me.ComboGenbaRoundPos0.Name = "ComboGenbaRoundPos0"
		Me.ComboGenbaRoundPos0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ComboGenbaRoundPos0.Size = New System.Drawing.Size(77, 20)
		Me.ComboGenbaRoundPos0.TabIndex = 4
		Me.ComboGenbaRoundPos0.Visible = False
		'
		'LabelRoundGenba0
		'
		Me.LabelRoundGenba0.AutoSize = True
		Me.LabelRoundGenba0.BackColor = System.Drawing.SystemColors.Control
		Me.LabelRoundGenba0.Cursor = System.Windows.Forms.Cursors.Default
		Me.LabelRoundGenba0.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LabelRoundGenba0.Location = New System.Drawing.Point(22, 58)
		Me.LabelRoundGenba0.Name = "LabelRoundGenba0"
		Me.LabelRoundGenba0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LabelRoundGenba0.Size = New System.Drawing.Size(65, 12)
		Me.LabelRoundGenba0.TabIndex = 34
		Me.LabelRoundGenba0.Text = "現場管理："
		Me.LabelRoundGenba0.Visible = False
		'
		'ComboKyotuRoundPos0
		'
		Me.ComboKyotuRoundPos0.BackColor = System.Drawing.SystemColors.Window
		Me.ComboKyotuRoundPos0.CausesValidation = False
		Me.ComboKyotuRoundPos0.Cursor = System.Windows.Forms.Cursors.Default
		Me.ComboKyotuRoundPos0.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.ComboKyotuRoundPos0.ForeColor = System.Drawing.SystemColors.WindowText
		Me.ComboKyotuRoundPos0.ImeMode = System.Windows.Forms.ImeMode.Disable
		Me.ComboKyotuRoundPos0.Items.AddRange(New Object() {"      1", "     10", "    100", "  1,000", " 10,000", "100,000"})
		Me.ComboKyotuRoundPos0.Location = New System.Drawing.Point(80, 37)
		Me.ComboKyotuRoundPos0.Name = "ComboKyotuRoundPos0"
		Me.ComboKyotuRoundPos0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ComboKyotuRoundPos0.Size = New System.Drawing.Size(77, 20)
		Me.ComboKyotuRoundPos0.TabIndex = 2
		Me.ComboKyotuRoundPos0.Visible = False
		'
		'LabelRoundKyotu0
		'
		Me.LabelRoundKyotu0.AutoSize = True
		Me.LabelRoundKyotu0.BackColor = System.Drawing.SystemColors.Control
		Me.LabelRoundKyotu0.Cursor = System.Windows.Forms.Cursors.Default
		Me.LabelRoundKyotu0.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LabelRoundKyotu0.Location = New System.Drawing.Point(22, 37)
		Me.LabelRoundKyotu0.Name = "LabelRoundKyotu0"
		Me.LabelRoundKyotu0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LabelRoundKyotu0.Size = New System.Drawing.Size(65, 12)
		Me.LabelRoundKyotu0.TabIndex = 32
		Me.LabelRoundKyotu0.Text = "共通仮設："
		Me.LabelRoundKyotu0.Visible = False
		'
		'ComboTotalRoundPos0
		'
		Me.ComboTotalRoundPos0.BackColor = System.Drawing.SystemColors.Window
		Me.ComboTotalRoundPos0.CausesValidation = False
		Me.ComboTotalRoundPos0.Cursor = System.Windows.Forms.Cursors.Default
		Me.ComboTotalRoundPos0.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.ComboTotalRoundPos0.ForeColor = System.Drawing.SystemColors.WindowText
		Me.ComboTotalRoundPos0.ImeMode = System.Windows.Forms.ImeMode.Disable
		Me.ComboTotalRoundPos0.Items.AddRange(New Object() {"      1", "     10", "    100", "  1,000", " 10,000", "100,000"})
		Me.ComboTotalRoundPos0.Location = New System.Drawing.Point(80, 98)
		Me.ComboTotalRoundPos0.Name = "ComboTotalRoundPos0"
		Me.ComboTotalRoundPos0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ComboTotalRoundPos0.Size = New System.Drawing.Size(77, 20)
		Me.ComboTotalRoundPos0.TabIndex = 8
		'
		'ComboTyokuRoundPos0
		'
		Me.ComboTyokuRoundPos0.BackColor = System.Drawing.SystemColors.Window
		Me.ComboTyokuRoundPos0.CausesValidation = False
		Me.ComboTyokuRoundPos0.Cursor = System.Windows.Forms.Cursors.Default
		Me.ComboTyokuRoundPos0.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.ComboTyokuRoundPos0.ForeColor = System.Drawing.SystemColors.WindowText
		Me.ComboTyokuRoundPos0.ImeMode = System.Windows.Forms.ImeMode.Disable
		Me.ComboTyokuRoundPos0.Items.AddRange(New Object() {"      1", "     10", "    100", "  1,000", " 10,000", "100,000"})
		Me.ComboTyokuRoundPos0.Location = New System.Drawing.Point(80, 16)
		Me.ComboTyokuRoundPos0.Name = "ComboTyokuRoundPos0"
		Me.ComboTyokuRoundPos0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ComboTyokuRoundPos0.Size = New System.Drawing.Size(77, 20)
		Me.ComboTyokuRoundPos0.TabIndex = 0
		'
		'LabelRoundTotal0
		'
		Me.LabelRoundTotal0.AutoSize = True
		Me.LabelRoundTotal0.BackColor = System.Drawing.SystemColors.Control
		Me.LabelRoundTotal0.Cursor = System.Windows.Forms.Cursors.Default
		Me.LabelRoundTotal0.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LabelRoundTotal0.Location = New System.Drawing.Point(22, 98)
		Me.LabelRoundTotal0.Name = "LabelRoundTotal0"
		Me.LabelRoundTotal0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LabelRoundTotal0.Size = New System.Drawing.Size(65, 12)
		Me.LabelRoundTotal0.TabIndex = 30
		Me.LabelRoundTotal0.Text = "工事価格："
		'
		'LabelRoundTyoku0
		'
		Me.LabelRoundTyoku0.AutoSize = True
		Me.LabelRoundTyoku0.BackColor = System.Drawing.SystemColors.Control
		Me.LabelRoundTyoku0.Cursor = System.Windows.Forms.Cursors.Default
		Me.LabelRoundTyoku0.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LabelRoundTyoku0.Location = New System.Drawing.Point(22, 16)
		Me.LabelRoundTyoku0.Name = "LabelRoundTyoku0"
		Me.LabelRoundTyoku0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LabelRoundTyoku0.Size = New System.Drawing.Size(41, 12)
		Me.LabelRoundTyoku0.TabIndex = 29
		Me.LabelRoundTyoku0.Text = "直工："
		'
		'CheckHoseiSabou
		'
		Me.CheckHoseiSabou.AutoSize = True
		Me.CheckHoseiSabou.BackColor = System.Drawing.SystemColors.Control
		Me.CheckHoseiSabou.Cursor = System.Windows.Forms.Cursors.Default
		Me.CheckHoseiSabou.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CheckHoseiSabou.Location = New System.Drawing.Point(240, 351)
		Me.CheckHoseiSabou.Name = "CheckHoseiSabou"
		Me.CheckHoseiSabou.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CheckHoseiSabou.Size = New System.Drawing.Size(84, 16)
		Me.CheckHoseiSabou.TabIndex = 5
		Me.CheckHoseiSabou.Text = "砂防・・・"
		Me.CheckHoseiSabou.UseVisualStyleBackColor = True
		Me.CheckHoseiSabou.Visible = False
		'
		'GroupKousyu
		'
		Me.GroupKousyu.BackColor = System.Drawing.SystemColors.Control
		Me.GroupKousyu.Controls.Add(Me.GridKousyu)
		Me.GroupKousyu.ForeColor = System.Drawing.SystemColors.ControlText
		Me.GroupKousyu.Location = New System.Drawing.Point(8, 10)
		Me.GroupKousyu.Name = "GroupKousyu"
		Me.GroupKousyu.Padding = New System.Windows.Forms.Padding(0)
		Me.GroupKousyu.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.GroupKousyu.Size = New System.Drawing.Size(225, 224)
		Me.GroupKousyu.TabIndex = 0
		Me.GroupKousyu.TabStop = False
		Me.GroupKousyu.Visible = False
		'
		'GridKousyu
		'
		Me.GridKousyu.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
		Me.GridKousyu.AllowEditing = False
		Me.GridKousyu.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.None
		Me.GridKousyu.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
		Me.GridKousyu.BackColor = System.Drawing.SystemColors.Control
		Me.GridKousyu.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.None
		Me.GridKousyu.ColumnInfo = "2,0,0,0,0,90,Columns:"
		Me.GridKousyu.ExtendLastCol = True
		Me.GridKousyu.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
		Me.GridKousyu.HighLight = C1.Win.C1FlexGrid.HighLightEnum.Never
		Me.GridKousyu.Location = New System.Drawing.Point(16, 24)
		Me.GridKousyu.Name = "GridKousyu"
		Me.GridKousyu.Rows.Count = 20
		Me.GridKousyu.Rows.DefaultSize = 18
		Me.GridKousyu.Rows.Fixed = 0
		Me.GridKousyu.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Cell
		Me.GridKousyu.Size = New System.Drawing.Size(133, 178)
		Me.GridKousyu.StyleInfo = resources.GetString("GridKousyu.StyleInfo")
		Me.GridKousyu.TabIndex = 5
		'
		'GroupBasyo
		'
		Me.GroupBasyo.BackColor = System.Drawing.SystemColors.Control
		Me.GroupBasyo.Controls.Add(Me.ComboDaitoshi)
		Me.GroupBasyo.Controls.Add(Me.GridBasyo)
		Me.GroupBasyo.ForeColor = System.Drawing.SystemColors.ControlText
		Me.GroupBasyo.Location = New System.Drawing.Point(240, 8)
		Me.GroupBasyo.Name = "GroupBasyo"
		Me.GroupBasyo.Padding = New System.Windows.Forms.Padding(0)
		Me.GroupBasyo.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.GroupBasyo.Size = New System.Drawing.Size(163, 94)
		Me.GroupBasyo.TabIndex = 3
		Me.GroupBasyo.TabStop = False
		Me.GroupBasyo.Text = "工事場所区分"
		Me.GroupBasyo.Visible = False
		'
		'ComboDaitoshi
		'
		Me.ComboDaitoshi.BackColor = System.Drawing.SystemColors.Window
		Me.ComboDaitoshi.CausesValidation = False
		Me.ComboDaitoshi.Cursor = System.Windows.Forms.Cursors.Default
		Me.ComboDaitoshi.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.ComboDaitoshi.ForeColor = System.Drawing.SystemColors.WindowText
		Me.ComboDaitoshi.ImeMode = System.Windows.Forms.ImeMode.Disable
		Me.ComboDaitoshi.Items.AddRange(New Object() {"      1", "     10", "    100", "  1,000", " 10,000", "100,000"})
		Me.ComboDaitoshi.Location = New System.Drawing.Point(43, 37)
		Me.ComboDaitoshi.Name = "ComboDaitoshi"
		Me.ComboDaitoshi.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ComboDaitoshi.Size = New System.Drawing.Size(77, 20)
		Me.ComboDaitoshi.TabIndex = 8
		Me.ComboDaitoshi.Visible = False
		'
		'GridBasyo
		'
		Me.GridBasyo.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
		Me.GridBasyo.AllowEditing = False
		Me.GridBasyo.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.None
		Me.GridBasyo.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
		Me.GridBasyo.BackColor = System.Drawing.SystemColors.Control
		Me.GridBasyo.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.None
		Me.GridBasyo.ColumnInfo = "2,0,0,0,0,90,Columns:"
		Me.GridBasyo.ExtendLastCol = True
		Me.GridBasyo.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
		Me.GridBasyo.HighLight = C1.Win.C1FlexGrid.HighLightEnum.Never
		Me.GridBasyo.Location = New System.Drawing.Point(24, 16)
		Me.GridBasyo.Name = "GridBasyo"
		Me.GridBasyo.Rows.Count = 4
		Me.GridBasyo.Rows.DefaultSize = 18
		Me.GridBasyo.Rows.Fixed = 0
		Me.GridBasyo.Size = New System.Drawing.Size(129, 73)
		Me.GridBasyo.StyleInfo = resources.GetString("GridBasyo.StyleInfo")
		Me.GridBasyo.TabIndex = 7
		'
		'GroupMaebarai
		'
		Me.GroupMaebarai.BackColor = System.Drawing.SystemColors.Control
		Me.GroupMaebarai.Controls.Add(Me.GridMaebarai)
		Me.GroupMaebarai.ForeColor = System.Drawing.SystemColors.ControlText
		Me.GroupMaebarai.Location = New System.Drawing.Point(240, 112)
		Me.GroupMaebarai.Name = "GroupMaebarai"
		Me.GroupMaebarai.Padding = New System.Windows.Forms.Padding(0)
		Me.GroupMaebarai.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.GroupMaebarai.Size = New System.Drawing.Size(161, 70)
		Me.GroupMaebarai.TabIndex = 4
		Me.GroupMaebarai.TabStop = False
		Me.GroupMaebarai.Text = "前払金割合区分"
		Me.GroupMaebarai.Visible = False
		'
		'GridMaebarai
		'
		Me.GridMaebarai.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
		Me.GridMaebarai.AllowEditing = False
		Me.GridMaebarai.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.None
		Me.GridMaebarai.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
		Me.GridMaebarai.BackColor = System.Drawing.SystemColors.Control
		Me.GridMaebarai.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.None
		Me.GridMaebarai.ColumnInfo = "2,0,0,0,0,90,Columns:"
		Me.GridMaebarai.ExtendLastCol = True
		Me.GridMaebarai.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
		Me.GridMaebarai.HighLight = C1.Win.C1FlexGrid.HighLightEnum.Never
		Me.GridMaebarai.Location = New System.Drawing.Point(32, 16)
		Me.GridMaebarai.Name = "GridMaebarai"
		Me.GridMaebarai.Rows.Count = 4
		Me.GridMaebarai.Rows.DefaultSize = 18
		Me.GridMaebarai.Rows.Fixed = 0
		Me.GridMaebarai.Size = New System.Drawing.Size(129, 49)
		Me.GridMaebarai.StyleInfo = resources.GetString("GridMaebarai.StyleInfo")
		Me.GridMaebarai.TabIndex = 8
		'
		'TabMainPage1
		'
		Me.TabMainPage1.BackColor = System.Drawing.SystemColors.Control
		Me.TabMainPage1.Controls.Add(Me.GroupRitu1)
		Me.TabMainPage1.Controls.Add(Me.GroupRound1)
		Me.TabMainPage1.Cursor = System.Windows.Forms.Cursors.Default
		Me.TabMainPage1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.TabMainPage1.Location = New System.Drawing.Point(4, 22)
		Me.TabMainPage1.Name = "TabMainPage1"
		Me.TabMainPage1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.TabMainPage1.Size = New System.Drawing.Size(499, 423)
		Me.TabMainPage1.TabIndex = 23
		Me.TabMainPage1.Text = "　実   行　 "
		'
		'GroupRitu1
		'
		Me.GroupRitu1.BackColor = System.Drawing.SystemColors.Control
		Me.GroupRitu1.Controls.Add(Me.GridRitu1)
		Me.GroupRitu1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.GroupRitu1.Location = New System.Drawing.Point(16, 16)
		Me.GroupRitu1.Name = "GroupRitu1"
		Me.GroupRitu1.Padding = New System.Windows.Forms.Padding(0)
		Me.GroupRitu1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.GroupRitu1.Size = New System.Drawing.Size(257, 255)
		Me.GroupRitu1.TabIndex = 0
		Me.GroupRitu1.TabStop = False
		Me.GroupRitu1.Text = " 経費率の設定"
		'
		'GridRitu1
		'
		Me.GridRitu1.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
		Me.GridRitu1.AllowEditing = False
		Me.GridRitu1.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.None
		Me.GridRitu1.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
		Me.GridRitu1.ColumnInfo = "2,1,0,0,0,90,Columns:"
		Me.GridRitu1.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
		Me.GridRitu1.HighLight = C1.Win.C1FlexGrid.HighLightEnum.Never
		Me.GridRitu1.Location = New System.Drawing.Point(16, 24)
		Me.GridRitu1.Name = "GridRitu1"
		Me.GridRitu1.Rows.Count = 2
		Me.GridRitu1.Rows.DefaultSize = 18
		Me.GridRitu1.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Cell
		Me.GridRitu1.Size = New System.Drawing.Size(225, 153)
		Me.GridRitu1.StyleInfo = resources.GetString("GridRitu1.StyleInfo")
		Me.GridRitu1.TabIndex = 16
		Me.GridRitu1.Tree.Style = C1.Win.C1FlexGrid.TreeStyleFlags.None
		'
		'GroupRound1
		'
		Me.GroupRound1.BackColor = System.Drawing.SystemColors.Control
		Me.GroupRound1.Controls.Add(Me.CheckTotalRoundAdd1)
		Me.GroupRound1.Controls.Add(Me.ComboIppanRoundKind1)
		Me.GroupRound1.Controls.Add(Me.ComboIppanRoundPos1)
		Me.GroupRound1.Controls.Add(Me.LabelRoundIppan1)
		Me.GroupRound1.Controls.Add(Me.ComboGenbaRoundKind1)
		Me.GroupRound1.Controls.Add(Me.ComboKyotuRoundKind1)
		Me.GroupRound1.Controls.Add(Me.ComboTyokuRoundKind1)
		Me.GroupRound1.Controls.Add(Me.ComboTotalRoundKind1)
		Me.GroupRound1.Controls.Add(Me.ComboGenbaRoundPos1)
		Me.GroupRound1.Controls.Add(Me.LabelRoundGenba1)
		Me.GroupRound1.Controls.Add(Me.ComboKyotuRoundPos1)
		Me.GroupRound1.Controls.Add(Me.LabelRoundKyotu1)
		Me.GroupRound1.Controls.Add(Me.ComboTyokuRoundPos1)
		Me.GroupRound1.Controls.Add(Me.ComboTotalRoundPos1)
		Me.GroupRound1.Controls.Add(Me.LabelRoundTyoku1)
		Me.GroupRound1.Controls.Add(Me.LabelRoundTotal1)
		Me.GroupRound1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.GroupRound1.Location = New System.Drawing.Point(16, 288)
		Me.GroupRound1.Name = "GroupRound1"
		Me.GroupRound1.Padding = New System.Windows.Forms.Padding(0)
		Me.GroupRound1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.GroupRound1.Size = New System.Drawing.Size(297, 124)
		Me.GroupRound1.TabIndex = 1
		Me.GroupRound1.TabStop = False
		Me.GroupRound1.Text = "切捨"
		'
		'CheckTotalRoundAdd1
		'
		Me.CheckTotalRoundAdd1.AutoSize = True
		Me.CheckTotalRoundAdd1.BackColor = System.Drawing.SystemColors.Control
		Me.CheckTotalRoundAdd1.Cursor = System.Windows.Forms.Cursors.Default
		Me.CheckTotalRoundAdd1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CheckTotalRoundAdd1.Location = New System.Drawing.Point(61, 108)
		Me.CheckTotalRoundAdd1.Name = "CheckTotalRoundAdd1"
		Me.CheckTotalRoundAdd1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CheckTotalRoundAdd1.Size = New System.Drawing.Size(180, 16)
		Me.CheckTotalRoundAdd1.TabIndex = 10
		Me.CheckTotalRoundAdd1.Text = "工事価格の調整分を計上する"
		Me.ToolTip1.SetToolTip(Me.CheckTotalRoundAdd1, "工事価格を丸めるときの調整分を一般管理費等に計上します。")
		Me.CheckTotalRoundAdd1.UseVisualStyleBackColor = True
		Me.CheckTotalRoundAdd1.Visible = False
		'
		'ComboIppanRoundKind1
		'
		Me.ComboIppanRoundKind1.BackColor = System.Drawing.SystemColors.Window
		Me.ComboIppanRoundKind1.CausesValidation = False
		Me.ComboIppanRoundKind1.Cursor = System.Windows.Forms.Cursors.Default
		Me.ComboIppanRoundKind1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.ComboIppanRoundKind1.ForeColor = System.Drawing.SystemColors.WindowText
		Me.ComboIppanRoundKind1.ImeMode = System.Windows.Forms.ImeMode.Disable
		Me.ComboIppanRoundKind1.Items.AddRange(New Object() {"      1", "     10", "    100", "  1,000", " 10,000", "100,000"})
		Me.ComboIppanRoundKind1.Location = New System.Drawing.Point(205, 81)
		Me.ComboIppanRoundKind1.Name = "ComboIppanRoundKind1"
		Me.ComboIppanRoundKind1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ComboIppanRoundKind1.Size = New System.Drawing.Size(89, 20)
		Me.ComboIppanRoundKind1.TabIndex = 7
		Me.ComboIppanRoundKind1.Visible = False
		'
		'ComboIppanRoundPos1
		'
		Me.ComboIppanRoundPos1.BackColor = System.Drawing.SystemColors.Window
		Me.ComboIppanRoundPos1.CausesValidation = False
		Me.ComboIppanRoundPos1.Cursor = System.Windows.Forms.Cursors.Default
		Me.ComboIppanRoundPos1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.ComboIppanRoundPos1.ForeColor = System.Drawing.SystemColors.WindowText
		Me.ComboIppanRoundPos1.ImeMode = System.Windows.Forms.ImeMode.Disable
		Me.ComboIppanRoundPos1.Items.AddRange(New Object() {"      1", "     10", "    100", "  1,000", " 10,000", "100,000"})
		Me.ComboIppanRoundPos1.Location = New System.Drawing.Point(112, 82)
		Me.ComboIppanRoundPos1.Name = "ComboIppanRoundPos1"
		Me.ComboIppanRoundPos1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ComboIppanRoundPos1.Size = New System.Drawing.Size(89, 20)
		Me.ComboIppanRoundPos1.TabIndex = 6
		Me.ComboIppanRoundPos1.Visible = False
		'
		'LabelRoundIppan1
		'
		Me.LabelRoundIppan1.AutoSize = True
		Me.LabelRoundIppan1.BackColor = System.Drawing.SystemColors.Control
		Me.LabelRoundIppan1.Cursor = System.Windows.Forms.Cursors.Default
		Me.LabelRoundIppan1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LabelRoundIppan1.Location = New System.Drawing.Point(8, 85)
		Me.LabelRoundIppan1.Name = "LabelRoundIppan1"
		Me.LabelRoundIppan1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LabelRoundIppan1.Size = New System.Drawing.Size(65, 12)
		Me.LabelRoundIppan1.TabIndex = 41
		Me.LabelRoundIppan1.Text = "一般管理："
		Me.LabelRoundIppan1.Visible = False
		'
		'ComboGenbaRoundKind1
		'
		Me.ComboGenbaRoundKind1.BackColor = System.Drawing.SystemColors.Window
		Me.ComboGenbaRoundKind1.CausesValidation = False
		Me.ComboGenbaRoundKind1.Cursor = System.Windows.Forms.Cursors.Default
		Me.ComboGenbaRoundKind1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.ComboGenbaRoundKind1.ForeColor = System.Drawing.SystemColors.WindowText
		Me.ComboGenbaRoundKind1.ImeMode = System.Windows.Forms.ImeMode.Disable
		Me.ComboGenbaRoundKind1.Items.AddRange(New Object() {"      1", "     10", "    100", "  1,000", " 10,000", "100,000"})
		Me.ComboGenbaRoundKind1.Location = New System.Drawing.Point(205, 62)
		Me.ComboGenbaRoundKind1.Name = "ComboGenbaRoundKind1"
		Me.ComboGenbaRoundKind1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ComboGenbaRoundKind1.Size = New System.Drawing.Size(89, 20)
		Me.ComboGenbaRoundKind1.TabIndex = 5
		Me.ComboGenbaRoundKind1.Visible = False
		'
		'ComboKyotuRoundKind1
		'
		Me.ComboKyotuRoundKind1.BackColor = System.Drawing.SystemColors.Window
		Me.ComboKyotuRoundKind1.CausesValidation = False
		Me.ComboKyotuRoundKind1.Cursor = System.Windows.Forms.Cursors.Default
		Me.ComboKyotuRoundKind1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.ComboKyotuRoundKind1.ForeColor = System.Drawing.SystemColors.WindowText
		Me.ComboKyotuRoundKind1.ImeMode = System.Windows.Forms.ImeMode.Disable
		Me.ComboKyotuRoundKind1.Items.AddRange(New Object() {"      1", "     10", "    100", "  1,000", " 10,000", "100,000"})
		Me.ComboKyotuRoundKind1.Location = New System.Drawing.Point(205, 39)
		Me.ComboKyotuRoundKind1.Name = "ComboKyotuRoundKind1"
		Me.ComboKyotuRoundKind1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ComboKyotuRoundKind1.Size = New System.Drawing.Size(89, 20)
		Me.ComboKyotuRoundKind1.TabIndex = 3
		Me.ComboKyotuRoundKind1.Visible = False
		'
		'ComboTyokuRoundKind1
		'
		Me.ComboTyokuRoundKind1.BackColor = System.Drawing.SystemColors.Window
		Me.ComboTyokuRoundKind1.CausesValidation = False
		Me.ComboTyokuRoundKind1.Cursor = System.Windows.Forms.Cursors.Default
		Me.ComboTyokuRoundKind1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.ComboTyokuRoundKind1.ForeColor = System.Drawing.SystemColors.WindowText
		Me.ComboTyokuRoundKind1.ImeMode = System.Windows.Forms.ImeMode.Disable
		Me.ComboTyokuRoundKind1.Items.AddRange(New Object() {"      1", "     10", "    100", "  1,000", " 10,000", "100,000"})
		Me.ComboTyokuRoundKind1.Location = New System.Drawing.Point(205, 16)
		Me.ComboTyokuRoundKind1.Name = "ComboTyokuRoundKind1"
		Me.ComboTyokuRoundKind1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ComboTyokuRoundKind1.Size = New System.Drawing.Size(89, 20)
		Me.ComboTyokuRoundKind1.TabIndex = 1
		Me.ComboTyokuRoundKind1.Visible = False
		'
		'ComboTotalRoundKind1
		'
		Me.ComboTotalRoundKind1.BackColor = System.Drawing.SystemColors.Window
		Me.ComboTotalRoundKind1.CausesValidation = False
		Me.ComboTotalRoundKind1.Cursor = System.Windows.Forms.Cursors.Default
		Me.ComboTotalRoundKind1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.ComboTotalRoundKind1.ForeColor = System.Drawing.SystemColors.WindowText
		Me.ComboTotalRoundKind1.ImeMode = System.Windows.Forms.ImeMode.Disable
		Me.ComboTotalRoundKind1.Items.AddRange(New Object() {"      1", "     10", "    100", "  1,000", " 10,000", "100,000"})
		Me.ComboTotalRoundKind1.Location = New System.Drawing.Point(205, 103)
		Me.ComboTotalRoundKind1.Name = "ComboTotalRoundKind1"
		Me.ComboTotalRoundKind1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ComboTotalRoundKind1.Size = New System.Drawing.Size(89, 20)
		Me.ComboTotalRoundKind1.TabIndex = 9
		Me.ComboTotalRoundKind1.Visible = False
		'
		'ComboGenbaRoundPos1
		'
		Me.ComboGenbaRoundPos1.BackColor = System.Drawing.SystemColors.Window
		Me.ComboGenbaRoundPos1.CausesValidation = False
		Me.ComboGenbaRoundPos1.Cursor = System.Windows.Forms.Cursors.Default
		Me.ComboGenbaRoundPos1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.ComboGenbaRoundPos1.ForeColor = System.Drawing.SystemColors.WindowText
		Me.ComboGenbaRoundPos1.ImeMode = System.Windows.Forms.ImeMode.Disable
		Me.ComboGenbaRoundPos1.Items.AddRange(New Object() {"      1", "     10", "    100", "  1,000", " 10,000", "100,000"})
		Me.ComboGenbaRoundPos1.Location = New System.Drawing.Point(112, 62)
		Me.ComboGenbaRoundPos1.Name = "ComboGenbaRoundPos1"
		Me.ComboGenbaRoundPos1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ComboGenbaRoundPos1.Size = New System.Drawing.Size(89, 20)
		Me.ComboGenbaRoundPos1.TabIndex = 4
		Me.ComboGenbaRoundPos1.Visible = False
		'
		'LabelRoundGenba1
		'
		Me.LabelRoundGenba1.AutoSize = True
		Me.LabelRoundGenba1.BackColor = System.Drawing.SystemColors.Control
		Me.LabelRoundGenba1.Cursor = System.Windows.Forms.Cursors.Default
		Me.LabelRoundGenba1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LabelRoundGenba1.Location = New System.Drawing.Point(8, 64)
		Me.LabelRoundGenba1.Name = "LabelRoundGenba1"
		Me.LabelRoundGenba1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LabelRoundGenba1.Size = New System.Drawing.Size(65, 12)
		Me.LabelRoundGenba1.TabIndex = 38
		Me.LabelRoundGenba1.Text = "現場管理："
		Me.LabelRoundGenba1.Visible = False
		'
		'ComboKyotuRoundPos1
		'
		Me.ComboKyotuRoundPos1.BackColor = System.Drawing.SystemColors.Window
		Me.ComboKyotuRoundPos1.CausesValidation = False
		Me.ComboKyotuRoundPos1.Cursor = System.Windows.Forms.Cursors.Default
		Me.ComboKyotuRoundPos1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.ComboKyotuRoundPos1.ForeColor = System.Drawing.SystemColors.WindowText
		Me.ComboKyotuRoundPos1.ImeMode = System.Windows.Forms.ImeMode.Disable
		Me.ComboKyotuRoundPos1.Items.AddRange(New Object() {"      1", "     10", "    100", "  1,000", " 10,000", "100,000"})
		Me.ComboKyotuRoundPos1.Location = New System.Drawing.Point(112, 39)
		Me.ComboKyotuRoundPos1.Name = "ComboKyotuRoundPos1"
		Me.ComboKyotuRoundPos1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ComboKyotuRoundPos1.Size = New System.Drawing.Size(89, 20)
		Me.ComboKyotuRoundPos1.TabIndex = 2
		Me.ComboKyotuRoundPos1.Visible = False
		'
		'LabelRoundKyotu1
		'
		Me.LabelRoundKyotu1.AutoSize = True
		Me.LabelRoundKyotu1.BackColor = System.Drawing.SystemColors.Control
		Me.LabelRoundKyotu1.Cursor = System.Windows.Forms.Cursors.Default
		Me.LabelRoundKyotu1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LabelRoundKyotu1.Location = New System.Drawing.Point(8, 40)
		Me.LabelRoundKyotu1.Name = "LabelRoundKyotu1"
		Me.LabelRoundKyotu1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LabelRoundKyotu1.Size = New System.Drawing.Size(65, 12)
		Me.LabelRoundKyotu1.TabIndex = 36
		Me.LabelRoundKyotu1.Text = "共通仮設："
		Me.LabelRoundKyotu1.Visible = False
		'
		'ComboTyokuRoundPos1
		'
		Me.ComboTyokuRoundPos1.BackColor = System.Drawing.SystemColors.Window
		Me.ComboTyokuRoundPos1.CausesValidation = False
		Me.ComboTyokuRoundPos1.Cursor = System.Windows.Forms.Cursors.Default
		Me.ComboTyokuRoundPos1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.ComboTyokuRoundPos1.ForeColor = System.Drawing.SystemColors.WindowText
		Me.ComboTyokuRoundPos1.ImeMode = System.Windows.Forms.ImeMode.Disable
		Me.ComboTyokuRoundPos1.Items.AddRange(New Object() {"      1", "     10", "    100", "  1,000", " 10,000", "100,000"})
		Me.ComboTyokuRoundPos1.Location = New System.Drawing.Point(112, 16)
		Me.ComboTyokuRoundPos1.Name = "ComboTyokuRoundPos1"
		Me.ComboTyokuRoundPos1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ComboTyokuRoundPos1.Size = New System.Drawing.Size(89, 20)
		Me.ComboTyokuRoundPos1.TabIndex = 0
		'
		'ComboTotalRoundPos1
		'
		Me.ComboTotalRoundPos1.BackColor = System.Drawing.SystemColors.Window
		Me.ComboTotalRoundPos1.CausesValidation = False
		Me.ComboTotalRoundPos1.Cursor = System.Windows.Forms.Cursors.Default
		Me.ComboTotalRoundPos1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.ComboTotalRoundPos1.ForeColor = System.Drawing.SystemColors.WindowText
		Me.ComboTotalRoundPos1.ImeMode = System.Windows.Forms.ImeMode.Disable
		Me.ComboTotalRoundPos1.Items.AddRange(New Object() {"      1", "     10", "    100", "  1,000", " 10,000", "100,000"})
		Me.ComboTotalRoundPos1.Location = New System.Drawing.Point(112, 103)
		Me.ComboTotalRoundPos1.Name = "ComboTotalRoundPos1"
		Me.ComboTotalRoundPos1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ComboTotalRoundPos1.Size = New System.Drawing.Size(89, 20)
		Me.ComboTotalRoundPos1.TabIndex = 8
		'
		'LabelRoundTyoku1
		'
		Me.LabelRoundTyoku1.AutoSize = True
		Me.LabelRoundTyoku1.BackColor = System.Drawing.SystemColors.Control
		Me.LabelRoundTyoku1.Cursor = System.Windows.Forms.Cursors.Default
		Me.LabelRoundTyoku1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LabelRoundTyoku1.Location = New System.Drawing.Point(8, 16)
		Me.LabelRoundTyoku1.Name = "LabelRoundTyoku1"
		Me.LabelRoundTyoku1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LabelRoundTyoku1.Size = New System.Drawing.Size(41, 12)
		Me.LabelRoundTyoku1.TabIndex = 34
		Me.LabelRoundTyoku1.Text = "直工："
		'
		'LabelRoundTotal1
		'
		Me.LabelRoundTotal1.AutoSize = True
		Me.LabelRoundTotal1.BackColor = System.Drawing.SystemColors.Control
		Me.LabelRoundTotal1.Cursor = System.Windows.Forms.Cursors.Default
		Me.LabelRoundTotal1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LabelRoundTotal1.Location = New System.Drawing.Point(8, 106)
		Me.LabelRoundTotal1.Name = "LabelRoundTotal1"
		Me.LabelRoundTotal1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LabelRoundTotal1.Size = New System.Drawing.Size(65, 12)
		Me.LabelRoundTotal1.TabIndex = 33
		Me.LabelRoundTotal1.Text = "工事価格："
		'
		'CheckImageUp
		'
		Me.CheckImageUp.AutoSize = True
		Me.CheckImageUp.BackColor = System.Drawing.SystemColors.Control
		Me.CheckImageUp.CausesValidation = False
		Me.CheckImageUp.Cursor = System.Windows.Forms.Cursors.Default
		Me.CheckImageUp.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CheckImageUp.Location = New System.Drawing.Point(8, 456)
		Me.CheckImageUp.Name = "CheckImageUp"
		Me.CheckImageUp.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CheckImageUp.Size = New System.Drawing.Size(132, 16)
		Me.CheckImageUp.TabIndex = 19
		Me.CheckImageUp.Text = "イメージアップ経費"
		Me.CheckImageUp.UseVisualStyleBackColor = True
		Me.CheckImageUp.Visible = False
		'
		'FormExpCalc
		'
		Me.AcceptButton = Me.ButtonOK
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.CancelButton = Me.ButtonCancel
		Me.ClientSize = New System.Drawing.Size(618, 530)
		Me.Controls.Add(Me.GridOther)
		Me.Controls.Add(Me.TextToolTip)
		Me.Controls.Add(Me.ButtonOK)
		Me.Controls.Add(Me.ButtonCancel)
		Me.Controls.Add(Me.ButtonRenewal)
		Me.Controls.Add(Me.CheckExpDisp)
		Me.Controls.Add(Me.ButtonHosei)
		Me.Controls.Add(Me.CheckTax)
		Me.Controls.Add(Me.TabMain)
		Me.Controls.Add(Me.CheckImageUp)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Location = New System.Drawing.Point(3, 22)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "FormExpCalc"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.HelpProv.SetShowHelp(Me, True)
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "Form1"
		CType(Me.GridOther, System.ComponentModel.ISupportInitialize).EndInit()
		Me.TabMain.ResumeLayout(False)
		Me.TabMainPage0.ResumeLayout(False)
		Me.TabMainPage0.PerformLayout()
		Me.GroupAnything.ResumeLayout(False)
		CType(Me.GridAnything, System.ComponentModel.ISupportInitialize).EndInit()
		Me.GroupKouki.ResumeLayout(False)
		Me.GroupKouki.PerformLayout()
		Me.GroupRitu0.ResumeLayout(False)
		CType(Me.GridRitu0, System.ComponentModel.ISupportInitialize).EndInit()
		Me.GroupKeiyaku.ResumeLayout(False)
		CType(Me.GridKeiyaku, System.ComponentModel.ISupportInitialize).EndInit()
		Me.GroupRound0.ResumeLayout(False)
		Me.GroupRound0.PerformLayout()
		Me.GroupKousyu.ResumeLayout(False)
		CType(Me.GridKousyu, System.ComponentModel.ISupportInitialize).EndInit()
		Me.GroupBasyo.ResumeLayout(False)
		CType(Me.GridBasyo, System.ComponentModel.ISupportInitialize).EndInit()
		Me.GroupMaebarai.ResumeLayout(False)
		CType(Me.GridMaebarai, System.ComponentModel.ISupportInitialize).EndInit()
		Me.TabMainPage1.ResumeLayout(False)
		Me.GroupRitu1.ResumeLayout(False)
		CType(Me.GridRitu1, System.ComponentModel.ISupportInitialize).EndInit()
		Me.GroupRound1.ResumeLayout(False)
		Me.GroupRound1.PerformLayout()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub

End Class
