<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class DialogCoverEditItem
	Inherits System.Windows.Forms.Form

	'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
	<System.Diagnostics.DebuggerNonUserCode()>
	Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If components IsNot Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub

	'Windows フォーム デザイナーで必要です。
	Private components As System.ComponentModel.IContainer

	'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
	'Windows フォーム デザイナーを使用して変更できます。  
	'コード エディターを使って変更しないでください。
	<System.Diagnostics.DebuggerStepThrough()>
	Private Sub InitializeComponent()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DialogCoverEditItem))
		Me.ButtonOK = New System.Windows.Forms.Button()
		Me.ButtonCancel = New System.Windows.Forms.Button()
		Me.GroupCoverItem = New System.Windows.Forms.GroupBox()
		Me.TextName = New System.Windows.Forms.TextBox()
		Me.GridTitle = New C1.Win.C1FlexGrid.C1FlexGrid()
		Me.LabelTitle2 = New System.Windows.Forms.Label()
		Me.LabelTitle = New System.Windows.Forms.Label()
		Me.LabelName = New System.Windows.Forms.Label()
		Me.GroupFormat2 = New System.Windows.Forms.GroupBox()
		Me.ButtonValueListAdd = New System.Windows.Forms.Button()
		Me.ButtonValueListDel = New System.Windows.Forms.Button()
		Me.GridValueList = New C1.Win.C1FlexGrid.C1FlexGrid()
		Me.LabelValueLine = New System.Windows.Forms.Label()
		Me.LabelValueList = New System.Windows.Forms.Label()
		Me.numupValueLine = New System.Windows.Forms.NumericUpDown()
		Me.GroupFormat0 = New System.Windows.Forms.GroupBox()
		Me.GridPriceFormat = New C1.Win.C1FlexGrid.C1FlexGrid()
		Me.GroupFormat1 = New System.Windows.Forms.GroupBox()
		Me.TextTaxNoneWord = New System.Windows.Forms.TextBox()
		Me.GridTaxFormat = New C1.Win.C1FlexGrid.C1FlexGrid()
		Me.LabelTaxFormat5 = New System.Windows.Forms.Label()
		Me.GridContentA = New C1.Win.C1FlexGrid.C1FlexGrid()
		Me.GridFile = New C1.Win.C1FlexGrid.C1FlexGrid()
		Me.LabelFile = New System.Windows.Forms.Label()
		Me.ButtonExMove1 = New System.Windows.Forms.Button()
		Me.ButtonExMove0 = New System.Windows.Forms.Button()
		Me.ButtonExDel = New System.Windows.Forms.Button()
		Me.ButtonExAdd = New System.Windows.Forms.Button()
		Me.GridContentB = New C1.Win.C1FlexGrid.C1FlexGrid()
		Me.LabelExplain = New System.Windows.Forms.Label()
		Me.vstTab = New System.Windows.Forms.TabControl()
		Me.TabpageName = New System.Windows.Forms.TabPage()
		Me.TabpageNormal = New System.Windows.Forms.TabPage()
		Me.TabpageExtend = New System.Windows.Forms.TabPage()
		Me.hlp = New System.Windows.Forms.HelpProvider()
		Me.GroupCoverItem.SuspendLayout()
		CType(Me.GridTitle, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.GroupFormat2.SuspendLayout()
		CType(Me.GridValueList, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.numupValueLine, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.GroupFormat0.SuspendLayout()
		CType(Me.GridPriceFormat, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.GroupFormat1.SuspendLayout()
		CType(Me.GridTaxFormat, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.GridContentA, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.GridFile, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.GridContentB, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.vstTab.SuspendLayout()
		Me.TabpageName.SuspendLayout()
		Me.TabpageNormal.SuspendLayout()
		Me.TabpageExtend.SuspendLayout()
		Me.SuspendLayout()
		'
		'ButtonOK
		'
		Me.ButtonOK.BackColor = System.Drawing.SystemColors.Control
		Me.ButtonOK.Cursor = System.Windows.Forms.Cursors.Default
		Me.ButtonOK.ForeColor = System.Drawing.SystemColors.ControlText
		Me.ButtonOK.Location = New System.Drawing.Point(586, 468)
		Me.ButtonOK.Name = "ButtonOK"
		Me.ButtonOK.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ButtonOK.Size = New System.Drawing.Size(78, 30)
		Me.ButtonOK.TabIndex = 1
		Me.ButtonOK.Text = "OK"
		Me.ButtonOK.UseVisualStyleBackColor = True
		'
		'ButtonCancel
		'
		Me.ButtonCancel.BackColor = System.Drawing.SystemColors.Control
		Me.ButtonCancel.Cursor = System.Windows.Forms.Cursors.Default
		Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.ButtonCancel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.ButtonCancel.Location = New System.Drawing.Point(672, 468)
		Me.ButtonCancel.Name = "ButtonCancel"
		Me.ButtonCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ButtonCancel.Size = New System.Drawing.Size(77, 30)
		Me.ButtonCancel.TabIndex = 0
		Me.ButtonCancel.Text = "ｷｬﾝｾﾙ"
		Me.ButtonCancel.UseVisualStyleBackColor = True
		'
		'GroupCoverItem
		'
		Me.GroupCoverItem.BackColor = System.Drawing.SystemColors.Control
		Me.GroupCoverItem.Controls.Add(Me.TextName)
		Me.GroupCoverItem.Controls.Add(Me.GridTitle)
		Me.GroupCoverItem.Controls.Add(Me.LabelTitle2)
		Me.GroupCoverItem.Controls.Add(Me.LabelTitle)
		Me.GroupCoverItem.Controls.Add(Me.LabelName)
		Me.GroupCoverItem.Controls.Add(Me.GroupFormat2)
		Me.GroupCoverItem.Controls.Add(Me.GroupFormat0)
		Me.GroupCoverItem.Controls.Add(Me.GroupFormat1)
		Me.GroupCoverItem.ForeColor = System.Drawing.SystemColors.ControlText
		Me.GroupCoverItem.Location = New System.Drawing.Point(313, 41)
		Me.GroupCoverItem.Name = "GroupCoverItem"
		Me.GroupCoverItem.Padding = New System.Windows.Forms.Padding(0)
		Me.GroupCoverItem.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.GroupCoverItem.Size = New System.Drawing.Size(418, 406)
		Me.GroupCoverItem.TabIndex = 15
		Me.GroupCoverItem.TabStop = False
		Me.GroupCoverItem.Text = "項目の詳細設定"
		'
		'TextName
		'
		Me.TextName.AcceptsReturn = True
		Me.TextName.BackColor = System.Drawing.SystemColors.Window
		Me.TextName.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.TextName.ForeColor = System.Drawing.SystemColors.WindowText
		Me.TextName.ImeMode = System.Windows.Forms.ImeMode.[On]
		Me.TextName.Location = New System.Drawing.Point(60, 24)
		Me.TextName.MaxLength = 0
		Me.TextName.Name = "TextName"
		Me.TextName.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.TextName.Size = New System.Drawing.Size(336, 19)
		Me.TextName.TabIndex = 16
		'
		'GridTitle
		'
		Me.GridTitle.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.None
		Me.GridTitle.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
		Me.GridTitle.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.Light3D
		Me.GridTitle.ColumnInfo = "3,1,0,0,0,90,Columns:"
		Me.GridTitle.ExtendLastCol = True
		Me.GridTitle.HighLight = C1.Win.C1FlexGrid.HighLightEnum.WithFocus
		Me.GridTitle.KeyActionEnter = C1.Win.C1FlexGrid.KeyActionEnum.None
		Me.GridTitle.Location = New System.Drawing.Point(23, 90)
		Me.GridTitle.Name = "GridTitle"
		Me.GridTitle.Rows.Count = 7
		Me.GridTitle.Rows.DefaultSize = 18
		Me.GridTitle.ScrollBars = System.Windows.Forms.ScrollBars.None
		Me.GridTitle.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Cell
		Me.GridTitle.Size = New System.Drawing.Size(375, 128)
		Me.GridTitle.TabIndex = 17
		'
		'LabelTitle2
		'
		Me.LabelTitle2.AutoSize = True
		Me.LabelTitle2.BackColor = System.Drawing.SystemColors.Control
		Me.LabelTitle2.Cursor = System.Windows.Forms.Cursors.Default
		Me.LabelTitle2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LabelTitle2.Location = New System.Drawing.Point(99, 61)
		Me.LabelTitle2.Name = "LabelTitle2"
		Me.LabelTitle2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LabelTitle2.Size = New System.Drawing.Size(275, 24)
		Me.LabelTitle2.TabIndex = 28
		Me.LabelTitle2.Text = "表紙や単票で表示される各書類のタイトルを編集します。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "入力しない場合は項目名が表示されま" &
	"す。"
		'
		'LabelTitle
		'
		Me.LabelTitle.AutoSize = True
		Me.LabelTitle.BackColor = System.Drawing.SystemColors.Control
		Me.LabelTitle.Cursor = System.Windows.Forms.Cursors.Default
		Me.LabelTitle.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LabelTitle.Location = New System.Drawing.Point(11, 61)
		Me.LabelTitle.Name = "LabelTitle"
		Me.LabelTitle.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LabelTitle.Size = New System.Drawing.Size(80, 12)
		Me.LabelTitle.TabIndex = 27
		Me.LabelTitle.Text = "タイトルの設定："
		'
		'LabelName
		'
		Me.LabelName.AutoSize = True
		Me.LabelName.BackColor = System.Drawing.SystemColors.Control
		Me.LabelName.Cursor = System.Windows.Forms.Cursors.Default
		Me.LabelName.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LabelName.Location = New System.Drawing.Point(11, 28)
		Me.LabelName.Name = "LabelName"
		Me.LabelName.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LabelName.Size = New System.Drawing.Size(47, 12)
		Me.LabelName.TabIndex = 26
		Me.LabelName.Text = "項目名："
		'
		'GroupFormat2
		'
		Me.GroupFormat2.BackColor = System.Drawing.SystemColors.Control
		Me.GroupFormat2.Controls.Add(Me.ButtonValueListAdd)
		Me.GroupFormat2.Controls.Add(Me.ButtonValueListDel)
		Me.GroupFormat2.Controls.Add(Me.GridValueList)
		Me.GroupFormat2.Controls.Add(Me.LabelValueLine)
		Me.GroupFormat2.Controls.Add(Me.LabelValueList)
		Me.GroupFormat2.Controls.Add(Me.numupValueLine)
		Me.GroupFormat2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.GroupFormat2.Location = New System.Drawing.Point(12, 226)
		Me.GroupFormat2.Name = "GroupFormat2"
		Me.GroupFormat2.Padding = New System.Windows.Forms.Padding(0)
		Me.GroupFormat2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.GroupFormat2.Size = New System.Drawing.Size(394, 169)
		Me.GroupFormat2.TabIndex = 18
		Me.GroupFormat2.TabStop = False
		Me.GroupFormat2.Text = "入力する値の設定"
		'
		'ButtonValueListAdd
		'
		Me.ButtonValueListAdd.BackColor = System.Drawing.SystemColors.Control
		Me.ButtonValueListAdd.Cursor = System.Windows.Forms.Cursors.Default
		Me.ButtonValueListAdd.ForeColor = System.Drawing.SystemColors.ControlText
		Me.ButtonValueListAdd.Location = New System.Drawing.Point(318, 62)
		Me.ButtonValueListAdd.Name = "ButtonValueListAdd"
		Me.ButtonValueListAdd.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ButtonValueListAdd.Size = New System.Drawing.Size(64, 27)
		Me.ButtonValueListAdd.TabIndex = 24
		Me.ButtonValueListAdd.Text = "追加"
		Me.ButtonValueListAdd.UseVisualStyleBackColor = True
		'
		'ButtonValueListDel
		'
		Me.ButtonValueListDel.BackColor = System.Drawing.SystemColors.Control
		Me.ButtonValueListDel.Cursor = System.Windows.Forms.Cursors.Default
		Me.ButtonValueListDel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.ButtonValueListDel.Location = New System.Drawing.Point(318, 99)
		Me.ButtonValueListDel.Name = "ButtonValueListDel"
		Me.ButtonValueListDel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ButtonValueListDel.Size = New System.Drawing.Size(64, 27)
		Me.ButtonValueListDel.TabIndex = 25
		Me.ButtonValueListDel.Text = "削除"
		Me.ButtonValueListDel.UseVisualStyleBackColor = True
		'
		'GridValueList
		'
		Me.GridValueList.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.None
		Me.GridValueList.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
		Me.GridValueList.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.Light3D
		Me.GridValueList.ColumnInfo = "1,0,0,0,0,90,Columns:"
		Me.GridValueList.ExtendLastCol = True
		Me.GridValueList.HighLight = C1.Win.C1FlexGrid.HighLightEnum.WithFocus
		Me.GridValueList.KeyActionEnter = C1.Win.C1FlexGrid.KeyActionEnum.None
		Me.GridValueList.Location = New System.Drawing.Point(10, 64)
		Me.GridValueList.Name = "GridValueList"
		Me.GridValueList.Rows.Count = 1
		Me.GridValueList.Rows.DefaultSize = 18
		Me.GridValueList.Rows.Fixed = 0
		Me.GridValueList.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
		Me.GridValueList.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Cell
		Me.GridValueList.Size = New System.Drawing.Size(303, 92)
		Me.GridValueList.TabIndex = 23
		Me.GridValueList.Tree.Style = C1.Win.C1FlexGrid.TreeStyleFlags.None
		'
		'LabelValueLine
		'
		Me.LabelValueLine.AutoSize = True
		Me.LabelValueLine.BackColor = System.Drawing.SystemColors.Control
		Me.LabelValueLine.Cursor = System.Windows.Forms.Cursors.Default
		Me.LabelValueLine.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LabelValueLine.Location = New System.Drawing.Point(10, 24)
		Me.LabelValueLine.Name = "LabelValueLine"
		Me.LabelValueLine.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LabelValueLine.Size = New System.Drawing.Size(59, 12)
		Me.LabelValueLine.TabIndex = 19
		Me.LabelValueLine.Text = "入力行数："
		'
		'LabelValueList
		'
		Me.LabelValueList.AutoSize = True
		Me.LabelValueList.BackColor = System.Drawing.SystemColors.Control
		Me.LabelValueList.Cursor = System.Windows.Forms.Cursors.Default
		Me.LabelValueList.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LabelValueList.Location = New System.Drawing.Point(10, 48)
		Me.LabelValueList.Name = "LabelValueList"
		Me.LabelValueList.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LabelValueList.Size = New System.Drawing.Size(59, 12)
		Me.LabelValueList.TabIndex = 22
		Me.LabelValueList.Text = "入力リスト："
		'
		'numupValueLine
		'
		Me.numupValueLine.Location = New System.Drawing.Point(75, 21)
		Me.numupValueLine.Name = "numupValueLine"
		Me.numupValueLine.Size = New System.Drawing.Size(57, 19)
		Me.numupValueLine.TabIndex = 26
		Me.numupValueLine.Value = New Decimal(New Integer() {1, 0, 0, 0})
		'
		'GroupFormat0
		'
		Me.GroupFormat0.BackColor = System.Drawing.SystemColors.Control
		Me.GroupFormat0.Controls.Add(Me.GridPriceFormat)
		Me.GroupFormat0.ForeColor = System.Drawing.SystemColors.ControlText
		Me.GroupFormat0.Location = New System.Drawing.Point(12, 226)
		Me.GroupFormat0.Name = "GroupFormat0"
		Me.GroupFormat0.Padding = New System.Windows.Forms.Padding(0)
		Me.GroupFormat0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.GroupFormat0.Size = New System.Drawing.Size(394, 169)
		Me.GroupFormat0.TabIndex = 31
		Me.GroupFormat0.TabStop = False
		Me.GroupFormat0.Text = "金額の書式設定"
		Me.GroupFormat0.Visible = False
		'
		'GridPriceFormat
		'
		Me.GridPriceFormat.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
		Me.GridPriceFormat.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.None
		Me.GridPriceFormat.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
		Me.GridPriceFormat.AutoResize = True
		Me.GridPriceFormat.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.Light3D
		Me.GridPriceFormat.ColumnInfo = "3,1,0,0,0,90,Columns:"
		Me.GridPriceFormat.ExtendLastCol = True
		Me.GridPriceFormat.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!)
		Me.GridPriceFormat.HighLight = C1.Win.C1FlexGrid.HighLightEnum.WithFocus
		Me.GridPriceFormat.Location = New System.Drawing.Point(10, 22)
		Me.GridPriceFormat.Name = "GridPriceFormat"
		Me.GridPriceFormat.Rows.Count = 6
		Me.GridPriceFormat.Rows.DefaultSize = 18
		Me.GridPriceFormat.ScrollBars = System.Windows.Forms.ScrollBars.None
		Me.GridPriceFormat.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Cell
		Me.GridPriceFormat.Size = New System.Drawing.Size(375, 95)
		Me.GridPriceFormat.StyleInfo = resources.GetString("GridPriceFormat.StyleInfo")
		Me.GridPriceFormat.TabIndex = 28
		'
		'GroupFormat1
		'
		Me.GroupFormat1.BackColor = System.Drawing.SystemColors.Control
		Me.GroupFormat1.Controls.Add(Me.TextTaxNoneWord)
		Me.GroupFormat1.Controls.Add(Me.GridTaxFormat)
		Me.GroupFormat1.Controls.Add(Me.LabelTaxFormat5)
		Me.GroupFormat1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.GroupFormat1.Location = New System.Drawing.Point(12, 226)
		Me.GroupFormat1.Name = "GroupFormat1"
		Me.GroupFormat1.Padding = New System.Windows.Forms.Padding(0)
		Me.GroupFormat1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.GroupFormat1.Size = New System.Drawing.Size(394, 169)
		Me.GroupFormat1.TabIndex = 30
		Me.GroupFormat1.TabStop = False
		Me.GroupFormat1.Text = "消費税の書式設定"
		Me.GroupFormat1.Visible = False
		'
		'TextTaxNoneWord
		'
		Me.TextTaxNoneWord.AcceptsReturn = True
		Me.TextTaxNoneWord.BackColor = System.Drawing.SystemColors.Window
		Me.TextTaxNoneWord.CausesValidation = False
		Me.TextTaxNoneWord.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.TextTaxNoneWord.ForeColor = System.Drawing.SystemColors.WindowText
		Me.TextTaxNoneWord.ImeMode = System.Windows.Forms.ImeMode.Hiragana
		Me.TextTaxNoneWord.Location = New System.Drawing.Point(79, 141)
		Me.TextTaxNoneWord.MaxLength = 0
		Me.TextTaxNoneWord.Name = "TextTaxNoneWord"
		Me.TextTaxNoneWord.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.TextTaxNoneWord.Size = New System.Drawing.Size(306, 19)
		Me.TextTaxNoneWord.TabIndex = 33
		Me.TextTaxNoneWord.Text = "( 消費税等含まず )"
		'
		'GridTaxFormat
		'
		Me.GridTaxFormat.AutoResize = True
		Me.GridTaxFormat.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.Light3D
		Me.GridTaxFormat.ColumnInfo = "3,1,0,0,0,90,Columns:"
		Me.GridTaxFormat.ExtendLastCol = True
		Me.GridTaxFormat.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!)
		Me.GridTaxFormat.HighLight = C1.Win.C1FlexGrid.HighLightEnum.WithFocus
		Me.GridTaxFormat.Location = New System.Drawing.Point(10, 22)
		Me.GridTaxFormat.Name = "GridTaxFormat"
		Me.GridTaxFormat.Rows.Count = 6
		Me.GridTaxFormat.Rows.DefaultSize = 18
		Me.GridTaxFormat.ScrollBars = System.Windows.Forms.ScrollBars.None
		Me.GridTaxFormat.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Cell
		Me.GridTaxFormat.Size = New System.Drawing.Size(375, 110)
		Me.GridTaxFormat.StyleInfo = resources.GetString("GridTaxFormat.StyleInfo")
		Me.GridTaxFormat.TabIndex = 31
		'
		'LabelTaxFormat5
		'
		Me.LabelTaxFormat5.AutoSize = True
		Me.LabelTaxFormat5.BackColor = System.Drawing.Color.Transparent
		Me.LabelTaxFormat5.Cursor = System.Windows.Forms.Cursors.Default
		Me.LabelTaxFormat5.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LabelTaxFormat5.Location = New System.Drawing.Point(10, 144)
		Me.LabelTaxFormat5.Name = "LabelTaxFormat5"
		Me.LabelTaxFormat5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LabelTaxFormat5.Size = New System.Drawing.Size(66, 12)
		Me.LabelTaxFormat5.TabIndex = 32
		Me.LabelTaxFormat5.Text = "消費税なし："
		'
		'GridContentA
		'
		Me.GridContentA.AllowEditing = False
		Me.GridContentA.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
		Me.GridContentA.AutoResize = True
		Me.GridContentA.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.Light3D
		Me.GridContentA.ColumnInfo = "1,1,0,0,0,90,Columns:"
		Me.GridContentA.ExtendLastCol = True
		Me.GridContentA.KeyActionEnter = C1.Win.C1FlexGrid.KeyActionEnum.None
		Me.GridContentA.Location = New System.Drawing.Point(8, 8)
		Me.GridContentA.Name = "GridContentA"
		Me.GridContentA.Rows.Count = 1
		Me.GridContentA.Rows.DefaultSize = 18
		Me.GridContentA.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
		Me.GridContentA.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Cell
		Me.GridContentA.Size = New System.Drawing.Size(275, 406)
		Me.GridContentA.TabIndex = 12
		'
		'GridFile
		'
		Me.GridFile.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.None
		Me.GridFile.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
		Me.GridFile.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.Light3D
		Me.GridFile.ColumnInfo = "10,1,0,0,0,90,Columns:"
		Me.GridFile.ExtendLastCol = True
		Me.GridFile.HighLight = C1.Win.C1FlexGrid.HighLightEnum.WithFocus
		Me.GridFile.KeyActionEnter = C1.Win.C1FlexGrid.KeyActionEnum.None
		Me.GridFile.Location = New System.Drawing.Point(20, 34)
		Me.GridFile.Name = "GridFile"
		Me.GridFile.Rows.DefaultSize = 18
		Me.GridFile.Rows.Fixed = 0
		Me.GridFile.ScrollBars = System.Windows.Forms.ScrollBars.None
		Me.GridFile.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Cell
		Me.GridFile.Size = New System.Drawing.Size(697, 162)
		Me.GridFile.TabIndex = 13
		'
		'LabelFile
		'
		Me.LabelFile.BackColor = System.Drawing.Color.Transparent
		Me.LabelFile.Cursor = System.Windows.Forms.Cursors.Default
		Me.LabelFile.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LabelFile.Location = New System.Drawing.Point(8, 14)
		Me.LabelFile.Name = "LabelFile"
		Me.LabelFile.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LabelFile.Size = New System.Drawing.Size(95, 19)
		Me.LabelFile.TabIndex = 14
		Me.LabelFile.Text = "書類名の設定："
		'
		'ButtonExMove1
		'
		Me.ButtonExMove1.BackColor = System.Drawing.SystemColors.Control
		Me.ButtonExMove1.Cursor = System.Windows.Forms.Cursors.Default
		Me.ButtonExMove1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.ButtonExMove1.Location = New System.Drawing.Point(207, 144)
		Me.ButtonExMove1.Name = "ButtonExMove1"
		Me.ButtonExMove1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ButtonExMove1.Size = New System.Drawing.Size(78, 32)
		Me.ButtonExMove1.TabIndex = 7
		Me.ButtonExMove1.Text = "並替 下へ"
		Me.ButtonExMove1.UseVisualStyleBackColor = True
		'
		'ButtonExMove0
		'
		Me.ButtonExMove0.BackColor = System.Drawing.SystemColors.Control
		Me.ButtonExMove0.Cursor = System.Windows.Forms.Cursors.Default
		Me.ButtonExMove0.ForeColor = System.Drawing.SystemColors.ControlText
		Me.ButtonExMove0.Location = New System.Drawing.Point(207, 109)
		Me.ButtonExMove0.Name = "ButtonExMove0"
		Me.ButtonExMove0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ButtonExMove0.Size = New System.Drawing.Size(78, 33)
		Me.ButtonExMove0.TabIndex = 6
		Me.ButtonExMove0.Text = "並替 上へ"
		Me.ButtonExMove0.UseVisualStyleBackColor = True
		'
		'ButtonExDel
		'
		Me.ButtonExDel.BackColor = System.Drawing.SystemColors.Control
		Me.ButtonExDel.Cursor = System.Windows.Forms.Cursors.Default
		Me.ButtonExDel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.ButtonExDel.Location = New System.Drawing.Point(207, 47)
		Me.ButtonExDel.Name = "ButtonExDel"
		Me.ButtonExDel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ButtonExDel.Size = New System.Drawing.Size(78, 32)
		Me.ButtonExDel.TabIndex = 5
		Me.ButtonExDel.Text = "項目削除"
		Me.ButtonExDel.UseVisualStyleBackColor = True
		'
		'ButtonExAdd
		'
		Me.ButtonExAdd.BackColor = System.Drawing.SystemColors.Control
		Me.ButtonExAdd.Cursor = System.Windows.Forms.Cursors.Default
		Me.ButtonExAdd.ForeColor = System.Drawing.SystemColors.ControlText
		Me.ButtonExAdd.Location = New System.Drawing.Point(207, 12)
		Me.ButtonExAdd.Name = "ButtonExAdd"
		Me.ButtonExAdd.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ButtonExAdd.Size = New System.Drawing.Size(78, 31)
		Me.ButtonExAdd.TabIndex = 4
		Me.ButtonExAdd.Text = "項目追加"
		Me.ButtonExAdd.UseVisualStyleBackColor = True
		'
		'GridContentB
		'
		Me.GridContentB.AllowEditing = False
		Me.GridContentB.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
		Me.GridContentB.AutoResize = True
		Me.GridContentB.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.Light3D
		Me.GridContentB.ColumnInfo = "1,1,0,0,0,90,Columns:"
		Me.GridContentB.ExtendLastCol = True
		Me.GridContentB.KeyActionEnter = C1.Win.C1FlexGrid.KeyActionEnum.None
		Me.GridContentB.Location = New System.Drawing.Point(8, 8)
		Me.GridContentB.Name = "GridContentB"
		Me.GridContentB.Rows.Count = 1
		Me.GridContentB.Rows.DefaultSize = 18
		Me.GridContentB.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Cell
		Me.GridContentB.Size = New System.Drawing.Size(191, 406)
		Me.GridContentB.TabIndex = 8
		'
		'LabelExplain
		'
		Me.LabelExplain.BackColor = System.Drawing.SystemColors.Control
		Me.LabelExplain.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.LabelExplain.Cursor = System.Windows.Forms.Cursors.Default
		Me.LabelExplain.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LabelExplain.Location = New System.Drawing.Point(5, 468)
		Me.LabelExplain.Name = "LabelExplain"
		Me.LabelExplain.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LabelExplain.Size = New System.Drawing.Size(572, 30)
		Me.LabelExplain.TabIndex = 9
		Me.LabelExplain.Text = "標準：従来の$$$$$の表紙項目" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "拡張：ユーザが自由に追加、削除ができる項目"
		'
		'vstTab
		'
		Me.vstTab.Controls.Add(Me.TabpageName)
		Me.vstTab.Controls.Add(Me.TabpageNormal)
		Me.vstTab.Controls.Add(Me.TabpageExtend)
		Me.vstTab.Location = New System.Drawing.Point(4, 6)
		Me.vstTab.Name = "vstTab"
		Me.vstTab.SelectedIndex = 0
		Me.vstTab.Size = New System.Drawing.Size(744, 454)
		Me.vstTab.TabIndex = 16
		'
		'TabpageName
		'
		Me.TabpageName.BackColor = System.Drawing.SystemColors.Control
		Me.TabpageName.Controls.Add(Me.GridFile)
		Me.TabpageName.Controls.Add(Me.LabelFile)
		Me.TabpageName.Location = New System.Drawing.Point(4, 22)
		Me.TabpageName.Name = "TabpageName"
		Me.TabpageName.Padding = New System.Windows.Forms.Padding(3)
		Me.TabpageName.Size = New System.Drawing.Size(736, 428)
		Me.TabpageName.TabIndex = 0
		Me.TabpageName.Text = "書類名"
		'
		'TabpageNormal
		'
		Me.TabpageNormal.BackColor = System.Drawing.SystemColors.Control
		Me.TabpageNormal.Controls.Add(Me.GridContentA)
		Me.TabpageNormal.Location = New System.Drawing.Point(4, 22)
		Me.TabpageNormal.Name = "TabpageNormal"
		Me.TabpageNormal.Padding = New System.Windows.Forms.Padding(3)
		Me.TabpageNormal.Size = New System.Drawing.Size(736, 428)
		Me.TabpageNormal.TabIndex = 1
		Me.TabpageNormal.Text = "表紙項目（標準項目）"
		'
		'TabpageExtend
		'
		Me.TabpageExtend.BackColor = System.Drawing.SystemColors.Control
		Me.TabpageExtend.Controls.Add(Me.ButtonExMove1)
		Me.TabpageExtend.Controls.Add(Me.ButtonExMove0)
		Me.TabpageExtend.Controls.Add(Me.ButtonExDel)
		Me.TabpageExtend.Controls.Add(Me.ButtonExAdd)
		Me.TabpageExtend.Controls.Add(Me.GridContentB)
		Me.TabpageExtend.Location = New System.Drawing.Point(4, 22)
		Me.TabpageExtend.Name = "TabpageExtend"
		Me.TabpageExtend.Padding = New System.Windows.Forms.Padding(3)
		Me.TabpageExtend.Size = New System.Drawing.Size(736, 428)
		Me.TabpageExtend.TabIndex = 2
		Me.TabpageExtend.Text = "表紙項目（拡張項目）"
		'
		'DialogCoverEditItem
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.CancelButton = Me.ButtonCancel
		Me.ClientSize = New System.Drawing.Size(756, 504)
		Me.Text = "表紙項目編集"
		Me.ControlBox = False
		Me.Controls.Add(Me.ButtonOK)
		Me.Controls.Add(Me.ButtonCancel)
		Me.Controls.Add(Me.GroupCoverItem)
		Me.Controls.Add(Me.LabelExplain)
		Me.Controls.Add(Me.vstTab)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
		Me.Location = New System.Drawing.Point(14, 22)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "DialogCoverEditItem"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.GroupCoverItem.ResumeLayout(False)
		Me.GroupCoverItem.PerformLayout()
		CType(Me.GridTitle, System.ComponentModel.ISupportInitialize).EndInit()
		Me.GroupFormat2.ResumeLayout(False)
		Me.GroupFormat2.PerformLayout()
		CType(Me.GridValueList, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.numupValueLine, System.ComponentModel.ISupportInitialize).EndInit()
		Me.GroupFormat0.ResumeLayout(False)
		CType(Me.GridPriceFormat, System.ComponentModel.ISupportInitialize).EndInit()
		Me.GroupFormat1.ResumeLayout(False)
		Me.GroupFormat1.PerformLayout()
		CType(Me.GridTaxFormat, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.GridContentA, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.GridFile, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.GridContentB, System.ComponentModel.ISupportInitialize).EndInit()
		Me.vstTab.ResumeLayout(False)
		Me.TabpageName.ResumeLayout(False)
		Me.TabpageNormal.ResumeLayout(False)
		Me.TabpageExtend.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub
	Private WithEvents ButtonOK As System.Windows.Forms.Button
	Private WithEvents ButtonCancel As System.Windows.Forms.Button
	Private WithEvents ButtonValueListAdd As System.Windows.Forms.Button
	Private WithEvents ButtonValueListDel As System.Windows.Forms.Button
	Private WithEvents GridValueList As C1.Win.C1FlexGrid.C1FlexGrid
	Private WithEvents LabelValueLine As System.Windows.Forms.Label
	Private WithEvents LabelValueList As System.Windows.Forms.Label
	Private WithEvents GroupFormat2 As System.Windows.Forms.GroupBox
	Private WithEvents TextName As System.Windows.Forms.TextBox
	Private WithEvents GridTitle As C1.Win.C1FlexGrid.C1FlexGrid
	Private WithEvents LabelTitle2 As System.Windows.Forms.Label
	Private WithEvents LabelTitle As System.Windows.Forms.Label
	Private WithEvents LabelName As System.Windows.Forms.Label
	Private WithEvents GroupCoverItem As System.Windows.Forms.GroupBox
	Private WithEvents GridContentA As C1.Win.C1FlexGrid.C1FlexGrid
	Private WithEvents GridFile As C1.Win.C1FlexGrid.C1FlexGrid
	Private WithEvents LabelFile As System.Windows.Forms.Label
	Private WithEvents ButtonExMove1 As System.Windows.Forms.Button
	Private WithEvents ButtonExMove0 As System.Windows.Forms.Button
	Private WithEvents ButtonExDel As System.Windows.Forms.Button
	Private WithEvents ButtonExAdd As System.Windows.Forms.Button
	Private WithEvents GridContentB As C1.Win.C1FlexGrid.C1FlexGrid
	Private WithEvents LabelExplain As System.Windows.Forms.Label
	Private WithEvents vstTab As System.Windows.Forms.TabControl
	Private WithEvents TabpageName As System.Windows.Forms.TabPage
	Private WithEvents TabpageNormal As System.Windows.Forms.TabPage
	Private WithEvents TabpageExtend As System.Windows.Forms.TabPage
	Private WithEvents numupValueLine As System.Windows.Forms.NumericUpDown
	Private WithEvents hlp As System.Windows.Forms.HelpProvider
	Private WithEvents GroupFormat0 As System.Windows.Forms.GroupBox
	Private WithEvents GridPriceFormat As C1.Win.C1FlexGrid.C1FlexGrid
	Private WithEvents GroupFormat1 As System.Windows.Forms.GroupBox
	Private WithEvents TextTaxNoneWord As System.Windows.Forms.TextBox
	Private WithEvents GridTaxFormat As C1.Win.C1FlexGrid.C1FlexGrid
	Private WithEvents LabelTaxFormat5 As Label
End Class
