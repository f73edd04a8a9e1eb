<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgEditWood
	Inherits System.Windows.Forms.Form
#Region "Windows フォーム デザイナで生成されたコード "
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
	Private WithEvents cmdUserSetting As System.Windows.Forms.Button
	Private WithEvents cmdCancel As System.Windows.Forms.Button
	Private WithEvents cmdOK As System.Windows.Forms.Button
	Private WithEvents vst As System.Windows.Forms.TabControl
	Private WithEvents TabPage1 As System.Windows.Forms.TabPage
	Private WithEvents fra0 As System.Windows.Forms.Panel
	Private WithEvents grid As C1.Win.C1FlexGrid.C1FlexGrid
	Private WithEvents TabPage2 As System.Windows.Forms.TabPage
	Private WithEvents fra1 As System.Windows.Forms.Panel
	Private WithEvents _chkUser_0 As System.Windows.Forms.CheckBox
	Private WithEvents _chkUser_1 As System.Windows.Forms.CheckBox
	Private WithEvents _chkUser_2 As System.Windows.Forms.CheckBox
	Private WithEvents _chkUser_3 As System.Windows.Forms.CheckBox
	Private WithEvents _chkUser_4 As System.Windows.Forms.CheckBox
	Private WithEvents _cboUser_0 As System.Windows.Forms.ComboBox
	Private WithEvents _cboUser_1 As System.Windows.Forms.ComboBox
	Private WithEvents _cboUser_2 As System.Windows.Forms.ComboBox
	Private WithEvents _cboUser_3 As System.Windows.Forms.ComboBox
	Private WithEvents _cboUser_4 As System.Windows.Forms.ComboBox
	Private WithEvents _lblUser_0 As System.Windows.Forms.Label
	Private WithEvents _lblUser_1 As System.Windows.Forms.Label
	Private WithEvents _lblUser_2 As System.Windows.Forms.Label
	Private WithEvents _lblUser_3 As System.Windows.Forms.Label
	Private WithEvents _lblUser_4 As System.Windows.Forms.Label
	Private WithEvents TabPage3 As System.Windows.Forms.TabPage
	Private WithEvents fra2 As System.Windows.Forms.Panel
	Private WithEvents _txtBasic_2 As System.Windows.Forms.TextBox
	Private WithEvents _txtBasic_1 As System.Windows.Forms.TextBox
	Private WithEvents _txtBasic_0 As System.Windows.Forms.TextBox
	Private WithEvents fraBasic As System.Windows.Forms.GroupBox
	Private WithEvents _chkBasic_0 As System.Windows.Forms.CheckBox
	Private WithEvents _chkBasic_1 As System.Windows.Forms.CheckBox
	Private WithEvents _chkBasic_2 As System.Windows.Forms.CheckBox
	Private WithEvents _chkBasic_3 As System.Windows.Forms.CheckBox
	Private WithEvents _chkBasic_4 As System.Windows.Forms.CheckBox
	Private WithEvents _chkBasic_5 As System.Windows.Forms.CheckBox
	Private WithEvents _chkBasic_6 As System.Windows.Forms.CheckBox
	Private WithEvents _chkBasic_7 As System.Windows.Forms.CheckBox
	Private WithEvents _chkBasic_8 As System.Windows.Forms.CheckBox
	Private WithEvents _cboBasic_0 As System.Windows.Forms.ComboBox
	Private WithEvents _cboBasic_1 As System.Windows.Forms.ComboBox
	Private WithEvents _cboBasic_2 As System.Windows.Forms.ComboBox
	Private WithEvents _cboBasic_3 As System.Windows.Forms.ComboBox
	Private WithEvents _cboBasic_4 As System.Windows.Forms.ComboBox
	Private WithEvents _cboBasic_5 As System.Windows.Forms.ComboBox
	Private WithEvents _cboBasic_6 As System.Windows.Forms.ComboBox
	Private WithEvents _cboBasic_7 As System.Windows.Forms.ComboBox
	Private WithEvents _lbl_17 As System.Windows.Forms.Label
	Private WithEvents _lbl_16 As System.Windows.Forms.Label
	Private WithEvents _lbl_15 As System.Windows.Forms.Label
	Private WithEvents _lbl_14 As System.Windows.Forms.Label
	Private WithEvents _lblBasic_0 As System.Windows.Forms.Label
	Private WithEvents _lblBasic_1 As System.Windows.Forms.Label
	Private WithEvents _lbl_18 As System.Windows.Forms.Label
	Private WithEvents _lbl_19 As System.Windows.Forms.Label
	Private WithEvents _lbl_20 As System.Windows.Forms.Label
	Private WithEvents _lbl_21 As System.Windows.Forms.Label
	Private WithEvents _lbl_22 As System.Windows.Forms.Label
	Private WithEvents _lbl_23 As System.Windows.Forms.Label
	Private WithEvents _lbl_24 As System.Windows.Forms.Label
	Private WithEvents _lbl_25 As System.Windows.Forms.Label
	Private WithEvents _lbl_26 As System.Windows.Forms.Label
	Private WithEvents _lbl_27 As System.Windows.Forms.Label
	'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
	'Windows フォーム デザイナを使用して変更できます。  
	'コード エディタを使って変更しないでください。
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgEditWood))
        Me.cmdUserSetting = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.vst = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.fra0 = New System.Windows.Forms.Panel()
        Me.grid = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.fra1 = New System.Windows.Forms.Panel()
        Me._chkUser_0 = New System.Windows.Forms.CheckBox()
        Me._chkUser_1 = New System.Windows.Forms.CheckBox()
        Me._chkUser_2 = New System.Windows.Forms.CheckBox()
        Me._chkUser_3 = New System.Windows.Forms.CheckBox()
        Me._chkUser_4 = New System.Windows.Forms.CheckBox()
        Me._cboUser_0 = New System.Windows.Forms.ComboBox()
        Me._cboUser_1 = New System.Windows.Forms.ComboBox()
        Me._cboUser_2 = New System.Windows.Forms.ComboBox()
        Me._cboUser_3 = New System.Windows.Forms.ComboBox()
        Me._cboUser_4 = New System.Windows.Forms.ComboBox()
        Me._lblUser_0 = New System.Windows.Forms.Label()
        Me._lblUser_1 = New System.Windows.Forms.Label()
        Me._lblUser_2 = New System.Windows.Forms.Label()
        Me._lblUser_3 = New System.Windows.Forms.Label()
        Me._lblUser_4 = New System.Windows.Forms.Label()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.fra2 = New System.Windows.Forms.Panel()
        Me._txtBasic_2 = New System.Windows.Forms.TextBox()
        Me._txtBasic_1 = New System.Windows.Forms.TextBox()
        Me._txtBasic_0 = New System.Windows.Forms.TextBox()
        Me.fraBasic = New System.Windows.Forms.GroupBox()
        Me._chkBasic_0 = New System.Windows.Forms.CheckBox()
        Me._chkBasic_1 = New System.Windows.Forms.CheckBox()
        Me._chkBasic_2 = New System.Windows.Forms.CheckBox()
        Me._chkBasic_3 = New System.Windows.Forms.CheckBox()
        Me._chkBasic_4 = New System.Windows.Forms.CheckBox()
        Me._chkBasic_5 = New System.Windows.Forms.CheckBox()
        Me._chkBasic_6 = New System.Windows.Forms.CheckBox()
        Me._chkBasic_7 = New System.Windows.Forms.CheckBox()
        Me._chkBasic_8 = New System.Windows.Forms.CheckBox()
        Me._cboBasic_0 = New System.Windows.Forms.ComboBox()
        Me._cboBasic_1 = New System.Windows.Forms.ComboBox()
        Me._cboBasic_2 = New System.Windows.Forms.ComboBox()
        Me._cboBasic_3 = New System.Windows.Forms.ComboBox()
        Me._cboBasic_4 = New System.Windows.Forms.ComboBox()
        Me._cboBasic_5 = New System.Windows.Forms.ComboBox()
        Me._cboBasic_6 = New System.Windows.Forms.ComboBox()
        Me._cboBasic_7 = New System.Windows.Forms.ComboBox()
        Me._lbl_17 = New System.Windows.Forms.Label()
        Me._lbl_16 = New System.Windows.Forms.Label()
        Me._lbl_15 = New System.Windows.Forms.Label()
        Me._lbl_14 = New System.Windows.Forms.Label()
        Me._lblBasic_0 = New System.Windows.Forms.Label()
        Me._lblBasic_1 = New System.Windows.Forms.Label()
        Me._lbl_18 = New System.Windows.Forms.Label()
        Me._lbl_19 = New System.Windows.Forms.Label()
        Me._lbl_20 = New System.Windows.Forms.Label()
        Me._lbl_21 = New System.Windows.Forms.Label()
        Me._lbl_22 = New System.Windows.Forms.Label()
        Me._lbl_23 = New System.Windows.Forms.Label()
        Me._lbl_24 = New System.Windows.Forms.Label()
        Me._lbl_25 = New System.Windows.Forms.Label()
        Me._lbl_26 = New System.Windows.Forms.Label()
        Me._lbl_27 = New System.Windows.Forms.Label()
        Me.vst.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.fra0.SuspendLayout()
        CType(Me.grid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage2.SuspendLayout()
        Me.fra1.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.fra2.SuspendLayout()
        Me.fraBasic.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdUserSetting
        '
        Me.cmdUserSetting.BackColor = System.Drawing.SystemColors.Control
        Me.cmdUserSetting.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdUserSetting.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdUserSetting.Location = New System.Drawing.Point(388, 96)
        Me.cmdUserSetting.Name = "cmdUserSetting"
        Me.cmdUserSetting.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdUserSetting.Size = New System.Drawing.Size(73, 25)
        Me.cmdUserSetting.TabIndex = 2
        Me.cmdUserSetting.Text = "設定変更"
        Me.cmdUserSetting.UseVisualStyleBackColor = True
        Me.cmdUserSetting.Visible = False
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(388, 60)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(73, 25)
        Me.cmdCancel.TabIndex = 1
        Me.cmdCancel.Text = "ｷｬﾝｾﾙ"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(388, 24)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(73, 25)
        Me.cmdOK.TabIndex = 0
        Me.cmdOK.Text = "O K"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'vst
        '
        Me.vst.Controls.Add(Me.TabPage1)
        Me.vst.Controls.Add(Me.TabPage2)
        Me.vst.Controls.Add(Me.TabPage3)
        Me.vst.HotTrack = True
        Me.vst.Location = New System.Drawing.Point(4, 4)
        Me.vst.Name = "vst"
        Me.vst.SelectedIndex = 0
        Me.vst.Size = New System.Drawing.Size(375, 301)
        Me.vst.TabIndex = 45
        '
        'TabPage1
        '
        Me.TabPage1.BackColor = System.Drawing.Color.Transparent
        Me.TabPage1.Controls.Add(Me.fra0)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(367, 275)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "単価"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'fra0
        '
        Me.fra0.BackColor = System.Drawing.SystemColors.Control
        Me.fra0.Controls.Add(Me.grid)
        Me.fra0.Cursor = System.Windows.Forms.Cursors.Default
        Me.fra0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fra0.Location = New System.Drawing.Point(0, 0)
        Me.fra0.Name = "fra0"
        Me.fra0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fra0.Size = New System.Drawing.Size(368, 277)
        Me.fra0.TabIndex = 38
        '
        'grid
        '
        Me.grid.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.grid.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.None
        Me.grid.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.grid.ColumnInfo = "4,0,0,0,0,80,Columns:"
        Me.grid.ExtendLastCol = True
        Me.grid.Location = New System.Drawing.Point(13, 11)
        Me.grid.Name = "grid"
        Me.grid.Rows.DefaultSize = 16
        Me.grid.Rows.Fixed = 0
        Me.grid.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Cell
        Me.grid.Size = New System.Drawing.Size(349, 201)
        Me.grid.StyleInfo = resources.GetString("grid.StyleInfo")
        Me.grid.TabIndex = 4
        '
        'TabPage2
        '
        Me.TabPage2.BackColor = System.Drawing.Color.Transparent
        Me.TabPage2.Controls.Add(Me.fra1)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(367, 275)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "ユーザー設定"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'fra1
        '
        Me.fra1.AutoSize = True
        Me.fra1.BackColor = System.Drawing.SystemColors.Control
        Me.fra1.Controls.Add(Me._chkUser_0)
        Me.fra1.Controls.Add(Me._chkUser_1)
        Me.fra1.Controls.Add(Me._chkUser_2)
        Me.fra1.Controls.Add(Me._chkUser_3)
        Me.fra1.Controls.Add(Me._chkUser_4)
        Me.fra1.Controls.Add(Me._cboUser_0)
        Me.fra1.Controls.Add(Me._cboUser_1)
        Me.fra1.Controls.Add(Me._cboUser_2)
        Me.fra1.Controls.Add(Me._cboUser_3)
        Me.fra1.Controls.Add(Me._cboUser_4)
        Me.fra1.Controls.Add(Me._lblUser_0)
        Me.fra1.Controls.Add(Me._lblUser_1)
        Me.fra1.Controls.Add(Me._lblUser_2)
        Me.fra1.Controls.Add(Me._lblUser_3)
        Me.fra1.Controls.Add(Me._lblUser_4)
        Me.fra1.Cursor = System.Windows.Forms.Cursors.Default
        Me.fra1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fra1.Location = New System.Drawing.Point(0, 0)
        Me.fra1.Name = "fra1"
        Me.fra1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fra1.Size = New System.Drawing.Size(371, 279)
        Me.fra1.TabIndex = 39
        '
        '_chkUser_0
        '
        Me._chkUser_0.BackColor = System.Drawing.SystemColors.Control
        Me._chkUser_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkUser_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._chkUser_0.Location = New System.Drawing.Point(8, 11)
        Me._chkUser_0.Name = "_chkUser_0"
        Me._chkUser_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkUser_0.Size = New System.Drawing.Size(345, 17)
        Me._chkUser_0.TabIndex = 5
        Me._chkUser_0.UseVisualStyleBackColor = True
        '
        '_chkUser_1
        '
        Me._chkUser_1.BackColor = System.Drawing.SystemColors.Control
        Me._chkUser_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkUser_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._chkUser_1.Location = New System.Drawing.Point(8, 31)
        Me._chkUser_1.Name = "_chkUser_1"
        Me._chkUser_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkUser_1.Size = New System.Drawing.Size(345, 17)
        Me._chkUser_1.TabIndex = 6
        Me._chkUser_1.UseVisualStyleBackColor = True
        '
        '_chkUser_2
        '
        Me._chkUser_2.BackColor = System.Drawing.SystemColors.Control
        Me._chkUser_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkUser_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me._chkUser_2.Location = New System.Drawing.Point(8, 51)
        Me._chkUser_2.Name = "_chkUser_2"
        Me._chkUser_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkUser_2.Size = New System.Drawing.Size(345, 17)
        Me._chkUser_2.TabIndex = 7
        Me._chkUser_2.UseVisualStyleBackColor = True
        '
        '_chkUser_3
        '
        Me._chkUser_3.BackColor = System.Drawing.SystemColors.Control
        Me._chkUser_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkUser_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me._chkUser_3.Location = New System.Drawing.Point(8, 71)
        Me._chkUser_3.Name = "_chkUser_3"
        Me._chkUser_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkUser_3.Size = New System.Drawing.Size(345, 17)
        Me._chkUser_3.TabIndex = 8
        Me._chkUser_3.UseVisualStyleBackColor = True
        '
        '_chkUser_4
        '
        Me._chkUser_4.BackColor = System.Drawing.SystemColors.Control
        Me._chkUser_4.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkUser_4.ForeColor = System.Drawing.SystemColors.ControlText
        Me._chkUser_4.Location = New System.Drawing.Point(8, 91)
        Me._chkUser_4.Name = "_chkUser_4"
        Me._chkUser_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkUser_4.Size = New System.Drawing.Size(345, 17)
        Me._chkUser_4.TabIndex = 9
        Me._chkUser_4.UseVisualStyleBackColor = True
        '
        '_cboUser_0
        '
        Me._cboUser_0.BackColor = System.Drawing.SystemColors.Window
        Me._cboUser_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._cboUser_0.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._cboUser_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me._cboUser_0.Location = New System.Drawing.Point(4, 140)
        Me._cboUser_0.Name = "_cboUser_0"
        Me._cboUser_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cboUser_0.Size = New System.Drawing.Size(165, 20)
        Me._cboUser_0.TabIndex = 10
        '
        '_cboUser_1
        '
        Me._cboUser_1.BackColor = System.Drawing.SystemColors.Window
        Me._cboUser_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._cboUser_1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._cboUser_1.ForeColor = System.Drawing.SystemColors.WindowText
        Me._cboUser_1.Location = New System.Drawing.Point(4, 192)
        Me._cboUser_1.Name = "_cboUser_1"
        Me._cboUser_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cboUser_1.Size = New System.Drawing.Size(165, 20)
        Me._cboUser_1.TabIndex = 11
        '
        '_cboUser_2
        '
        Me._cboUser_2.BackColor = System.Drawing.SystemColors.Window
        Me._cboUser_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._cboUser_2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._cboUser_2.ForeColor = System.Drawing.SystemColors.WindowText
        Me._cboUser_2.Location = New System.Drawing.Point(4, 244)
        Me._cboUser_2.Name = "_cboUser_2"
        Me._cboUser_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cboUser_2.Size = New System.Drawing.Size(165, 20)
        Me._cboUser_2.TabIndex = 12
        '
        '_cboUser_3
        '
        Me._cboUser_3.BackColor = System.Drawing.SystemColors.Window
        Me._cboUser_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._cboUser_3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._cboUser_3.ForeColor = System.Drawing.SystemColors.WindowText
        Me._cboUser_3.Location = New System.Drawing.Point(188, 140)
        Me._cboUser_3.Name = "_cboUser_3"
        Me._cboUser_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cboUser_3.Size = New System.Drawing.Size(165, 20)
        Me._cboUser_3.TabIndex = 13
        '
        '_cboUser_4
        '
        Me._cboUser_4.BackColor = System.Drawing.SystemColors.Window
        Me._cboUser_4.Cursor = System.Windows.Forms.Cursors.Default
        Me._cboUser_4.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._cboUser_4.ForeColor = System.Drawing.SystemColors.WindowText
        Me._cboUser_4.Location = New System.Drawing.Point(188, 192)
        Me._cboUser_4.Name = "_cboUser_4"
        Me._cboUser_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cboUser_4.Size = New System.Drawing.Size(165, 20)
        Me._cboUser_4.TabIndex = 14
        '
        '_lblUser_0
        '
        Me._lblUser_0.BackColor = System.Drawing.SystemColors.Control
        Me._lblUser_0.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me._lblUser_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblUser_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblUser_0.Location = New System.Drawing.Point(4, 124)
        Me._lblUser_0.Name = "_lblUser_0"
        Me._lblUser_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblUser_0.Size = New System.Drawing.Size(165, 17)
        Me._lblUser_0.TabIndex = 43
        '
        '_lblUser_1
        '
        Me._lblUser_1.BackColor = System.Drawing.SystemColors.Control
        Me._lblUser_1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me._lblUser_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblUser_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblUser_1.Location = New System.Drawing.Point(4, 176)
        Me._lblUser_1.Name = "_lblUser_1"
        Me._lblUser_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblUser_1.Size = New System.Drawing.Size(165, 17)
        Me._lblUser_1.TabIndex = 42
        '
        '_lblUser_2
        '
        Me._lblUser_2.BackColor = System.Drawing.SystemColors.Control
        Me._lblUser_2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me._lblUser_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblUser_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblUser_2.Location = New System.Drawing.Point(4, 228)
        Me._lblUser_2.Name = "_lblUser_2"
        Me._lblUser_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblUser_2.Size = New System.Drawing.Size(165, 17)
        Me._lblUser_2.TabIndex = 41
        '
        '_lblUser_3
        '
        Me._lblUser_3.BackColor = System.Drawing.SystemColors.Control
        Me._lblUser_3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me._lblUser_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblUser_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblUser_3.Location = New System.Drawing.Point(188, 124)
        Me._lblUser_3.Name = "_lblUser_3"
        Me._lblUser_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblUser_3.Size = New System.Drawing.Size(165, 17)
        Me._lblUser_3.TabIndex = 40
        '
        '_lblUser_4
        '
        Me._lblUser_4.BackColor = System.Drawing.SystemColors.Control
        Me._lblUser_4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me._lblUser_4.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblUser_4.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblUser_4.Location = New System.Drawing.Point(188, 176)
        Me._lblUser_4.Name = "_lblUser_4"
        Me._lblUser_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblUser_4.Size = New System.Drawing.Size(165, 17)
        Me._lblUser_4.TabIndex = 39
        '
        'TabPage3
        '
        Me.TabPage3.BackColor = System.Drawing.Color.Black
        Me.TabPage3.Controls.Add(Me.fra2)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(367, 275)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "基本設定"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'fra2
        '
        Me.fra2.AutoSize = True
        Me.fra2.BackColor = System.Drawing.SystemColors.Control
        Me.fra2.Controls.Add(Me._txtBasic_2)
        Me.fra2.Controls.Add(Me._txtBasic_1)
        Me.fra2.Controls.Add(Me._txtBasic_0)
        Me.fra2.Controls.Add(Me.fraBasic)
        Me.fra2.Controls.Add(Me._cboBasic_0)
        Me.fra2.Controls.Add(Me._cboBasic_1)
        Me.fra2.Controls.Add(Me._cboBasic_2)
        Me.fra2.Controls.Add(Me._cboBasic_3)
        Me.fra2.Controls.Add(Me._cboBasic_4)
        Me.fra2.Controls.Add(Me._cboBasic_5)
        Me.fra2.Controls.Add(Me._cboBasic_6)
        Me.fra2.Controls.Add(Me._cboBasic_7)
        Me.fra2.Controls.Add(Me._lbl_17)
        Me.fra2.Controls.Add(Me._lbl_16)
        Me.fra2.Controls.Add(Me._lbl_15)
        Me.fra2.Controls.Add(Me._lbl_14)
        Me.fra2.Controls.Add(Me._lblBasic_0)
        Me.fra2.Controls.Add(Me._lblBasic_1)
        Me.fra2.Controls.Add(Me._lbl_18)
        Me.fra2.Controls.Add(Me._lbl_19)
        Me.fra2.Controls.Add(Me._lbl_20)
        Me.fra2.Controls.Add(Me._lbl_21)
        Me.fra2.Controls.Add(Me._lbl_22)
        Me.fra2.Controls.Add(Me._lbl_23)
        Me.fra2.Controls.Add(Me._lbl_24)
        Me.fra2.Controls.Add(Me._lbl_25)
        Me.fra2.Controls.Add(Me._lbl_26)
        Me.fra2.Controls.Add(Me._lbl_27)
        Me.fra2.Cursor = System.Windows.Forms.Cursors.Default
        Me.fra2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fra2.Location = New System.Drawing.Point(0, 0)
        Me.fra2.Name = "fra2"
        Me.fra2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fra2.Size = New System.Drawing.Size(368, 277)
        Me.fra2.TabIndex = 45
        '
        '_txtBasic_2
        '
        Me._txtBasic_2.AcceptsReturn = True
        Me._txtBasic_2.BackColor = System.Drawing.SystemColors.Window
        Me._txtBasic_2.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtBasic_2.ForeColor = System.Drawing.SystemColors.WindowText
        Me._txtBasic_2.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me._txtBasic_2.Location = New System.Drawing.Point(300, 8)
        Me._txtBasic_2.MaxLength = 5
        Me._txtBasic_2.Name = "_txtBasic_2"
        Me._txtBasic_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtBasic_2.Size = New System.Drawing.Size(41, 19)
        Me._txtBasic_2.TabIndex = 17
        Me._txtBasic_2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        '_txtBasic_1
        '
        Me._txtBasic_1.AcceptsReturn = True
        Me._txtBasic_1.BackColor = System.Drawing.SystemColors.Window
        Me._txtBasic_1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtBasic_1.ForeColor = System.Drawing.SystemColors.WindowText
        Me._txtBasic_1.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me._txtBasic_1.Location = New System.Drawing.Point(184, 8)
        Me._txtBasic_1.MaxLength = 5
        Me._txtBasic_1.Name = "_txtBasic_1"
        Me._txtBasic_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtBasic_1.Size = New System.Drawing.Size(41, 19)
        Me._txtBasic_1.TabIndex = 16
        Me._txtBasic_1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        '_txtBasic_0
        '
        Me._txtBasic_0.AcceptsReturn = True
        Me._txtBasic_0.BackColor = System.Drawing.SystemColors.Window
        Me._txtBasic_0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtBasic_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me._txtBasic_0.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me._txtBasic_0.Location = New System.Drawing.Point(84, 8)
        Me._txtBasic_0.MaxLength = 5
        Me._txtBasic_0.Name = "_txtBasic_0"
        Me._txtBasic_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtBasic_0.Size = New System.Drawing.Size(41, 19)
        Me._txtBasic_0.TabIndex = 15
        Me._txtBasic_0.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'fraBasic
        '
        Me.fraBasic.BackColor = System.Drawing.SystemColors.Control
        Me.fraBasic.Controls.Add(Me._chkBasic_0)
        Me.fraBasic.Controls.Add(Me._chkBasic_1)
        Me.fraBasic.Controls.Add(Me._chkBasic_2)
        Me.fraBasic.Controls.Add(Me._chkBasic_3)
        Me.fraBasic.Controls.Add(Me._chkBasic_4)
        Me.fraBasic.Controls.Add(Me._chkBasic_5)
        Me.fraBasic.Controls.Add(Me._chkBasic_6)
        Me.fraBasic.Controls.Add(Me._chkBasic_7)
        Me.fraBasic.Controls.Add(Me._chkBasic_8)
        Me.fraBasic.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraBasic.Location = New System.Drawing.Point(14, 168)
        Me.fraBasic.Name = "fraBasic"
        Me.fraBasic.Padding = New System.Windows.Forms.Padding(0)
        Me.fraBasic.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraBasic.Size = New System.Drawing.Size(343, 103)
        Me.fraBasic.TabIndex = 45
        Me.fraBasic.TabStop = False
        Me.fraBasic.Text = "特性"
        '
        '_chkBasic_0
        '
        Me._chkBasic_0.AutoSize = True
        Me._chkBasic_0.BackColor = System.Drawing.SystemColors.Control
        Me._chkBasic_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkBasic_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._chkBasic_0.Location = New System.Drawing.Point(10, 19)
        Me._chkBasic_0.Name = "_chkBasic_0"
        Me._chkBasic_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkBasic_0.Size = New System.Drawing.Size(15, 14)
        Me._chkBasic_0.TabIndex = 28
        Me._chkBasic_0.UseVisualStyleBackColor = True
        '
        '_chkBasic_1
        '
        Me._chkBasic_1.AutoSize = True
        Me._chkBasic_1.BackColor = System.Drawing.SystemColors.Control
        Me._chkBasic_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkBasic_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._chkBasic_1.Location = New System.Drawing.Point(178, 19)
        Me._chkBasic_1.Name = "_chkBasic_1"
        Me._chkBasic_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkBasic_1.Size = New System.Drawing.Size(15, 14)
        Me._chkBasic_1.TabIndex = 29
        Me._chkBasic_1.UseVisualStyleBackColor = True
        '
        '_chkBasic_2
        '
        Me._chkBasic_2.AutoSize = True
        Me._chkBasic_2.BackColor = System.Drawing.SystemColors.Control
        Me._chkBasic_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkBasic_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me._chkBasic_2.Location = New System.Drawing.Point(10, 35)
        Me._chkBasic_2.Name = "_chkBasic_2"
        Me._chkBasic_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkBasic_2.Size = New System.Drawing.Size(15, 14)
        Me._chkBasic_2.TabIndex = 30
        Me._chkBasic_2.UseVisualStyleBackColor = True
        '
        '_chkBasic_3
        '
        Me._chkBasic_3.AutoSize = True
        Me._chkBasic_3.BackColor = System.Drawing.SystemColors.Control
        Me._chkBasic_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkBasic_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me._chkBasic_3.Location = New System.Drawing.Point(178, 35)
        Me._chkBasic_3.Name = "_chkBasic_3"
        Me._chkBasic_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkBasic_3.Size = New System.Drawing.Size(15, 14)
        Me._chkBasic_3.TabIndex = 31
        Me._chkBasic_3.UseVisualStyleBackColor = True
        '
        '_chkBasic_4
        '
        Me._chkBasic_4.AutoSize = True
        Me._chkBasic_4.BackColor = System.Drawing.SystemColors.Control
        Me._chkBasic_4.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkBasic_4.ForeColor = System.Drawing.SystemColors.ControlText
        Me._chkBasic_4.Location = New System.Drawing.Point(10, 51)
        Me._chkBasic_4.Name = "_chkBasic_4"
        Me._chkBasic_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkBasic_4.Size = New System.Drawing.Size(15, 14)
        Me._chkBasic_4.TabIndex = 32
        Me._chkBasic_4.UseVisualStyleBackColor = True
        '
        '_chkBasic_5
        '
        Me._chkBasic_5.AutoSize = True
        Me._chkBasic_5.BackColor = System.Drawing.SystemColors.Control
        Me._chkBasic_5.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkBasic_5.ForeColor = System.Drawing.SystemColors.ControlText
        Me._chkBasic_5.Location = New System.Drawing.Point(178, 51)
        Me._chkBasic_5.Name = "_chkBasic_5"
        Me._chkBasic_5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkBasic_5.Size = New System.Drawing.Size(15, 14)
        Me._chkBasic_5.TabIndex = 33
        Me._chkBasic_5.UseVisualStyleBackColor = True
        '
        '_chkBasic_6
        '
        Me._chkBasic_6.AutoSize = True
        Me._chkBasic_6.BackColor = System.Drawing.SystemColors.Control
        Me._chkBasic_6.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkBasic_6.ForeColor = System.Drawing.SystemColors.ControlText
        Me._chkBasic_6.Location = New System.Drawing.Point(10, 67)
        Me._chkBasic_6.Name = "_chkBasic_6"
        Me._chkBasic_6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkBasic_6.Size = New System.Drawing.Size(15, 14)
        Me._chkBasic_6.TabIndex = 34
        Me._chkBasic_6.UseVisualStyleBackColor = True
        '
        '_chkBasic_7
        '
        Me._chkBasic_7.AutoSize = True
        Me._chkBasic_7.BackColor = System.Drawing.SystemColors.Control
        Me._chkBasic_7.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkBasic_7.ForeColor = System.Drawing.SystemColors.ControlText
        Me._chkBasic_7.Location = New System.Drawing.Point(178, 67)
        Me._chkBasic_7.Name = "_chkBasic_7"
        Me._chkBasic_7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkBasic_7.Size = New System.Drawing.Size(15, 14)
        Me._chkBasic_7.TabIndex = 35
        Me._chkBasic_7.UseVisualStyleBackColor = True
        '
        '_chkBasic_8
        '
        Me._chkBasic_8.AutoSize = True
        Me._chkBasic_8.BackColor = System.Drawing.SystemColors.Control
        Me._chkBasic_8.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkBasic_8.ForeColor = System.Drawing.SystemColors.ControlText
        Me._chkBasic_8.Location = New System.Drawing.Point(10, 83)
        Me._chkBasic_8.Name = "_chkBasic_8"
        Me._chkBasic_8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkBasic_8.Size = New System.Drawing.Size(15, 14)
        Me._chkBasic_8.TabIndex = 36
        Me._chkBasic_8.UseVisualStyleBackColor = True
        '
        '_cboBasic_0
        '
        Me._cboBasic_0.BackColor = System.Drawing.SystemColors.Window
        Me._cboBasic_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._cboBasic_0.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._cboBasic_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me._cboBasic_0.Location = New System.Drawing.Point(60, 36)
        Me._cboBasic_0.Name = "_cboBasic_0"
        Me._cboBasic_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cboBasic_0.Size = New System.Drawing.Size(121, 20)
        Me._cboBasic_0.TabIndex = 18
        '
        '_cboBasic_1
        '
        Me._cboBasic_1.BackColor = System.Drawing.SystemColors.Window
        Me._cboBasic_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._cboBasic_1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._cboBasic_1.ForeColor = System.Drawing.SystemColors.WindowText
        Me._cboBasic_1.Location = New System.Drawing.Point(236, 36)
        Me._cboBasic_1.Name = "_cboBasic_1"
        Me._cboBasic_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cboBasic_1.Size = New System.Drawing.Size(121, 20)
        Me._cboBasic_1.TabIndex = 19
        '
        '_cboBasic_2
        '
        Me._cboBasic_2.BackColor = System.Drawing.SystemColors.Window
        Me._cboBasic_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._cboBasic_2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._cboBasic_2.ForeColor = System.Drawing.SystemColors.WindowText
        Me._cboBasic_2.Location = New System.Drawing.Point(60, 60)
        Me._cboBasic_2.Name = "_cboBasic_2"
        Me._cboBasic_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cboBasic_2.Size = New System.Drawing.Size(121, 20)
        Me._cboBasic_2.TabIndex = 20
        '
        '_cboBasic_3
        '
        Me._cboBasic_3.BackColor = System.Drawing.SystemColors.Window
        Me._cboBasic_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._cboBasic_3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._cboBasic_3.ForeColor = System.Drawing.SystemColors.WindowText
        Me._cboBasic_3.Location = New System.Drawing.Point(236, 60)
        Me._cboBasic_3.Name = "_cboBasic_3"
        Me._cboBasic_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cboBasic_3.Size = New System.Drawing.Size(121, 20)
        Me._cboBasic_3.TabIndex = 21
        '
        '_cboBasic_4
        '
        Me._cboBasic_4.BackColor = System.Drawing.SystemColors.Window
        Me._cboBasic_4.Cursor = System.Windows.Forms.Cursors.Default
        Me._cboBasic_4.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._cboBasic_4.ForeColor = System.Drawing.SystemColors.WindowText
        Me._cboBasic_4.Location = New System.Drawing.Point(60, 84)
        Me._cboBasic_4.Name = "_cboBasic_4"
        Me._cboBasic_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cboBasic_4.Size = New System.Drawing.Size(121, 20)
        Me._cboBasic_4.TabIndex = 22
        '
        '_cboBasic_5
        '
        Me._cboBasic_5.BackColor = System.Drawing.SystemColors.Window
        Me._cboBasic_5.Cursor = System.Windows.Forms.Cursors.Default
        Me._cboBasic_5.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._cboBasic_5.ForeColor = System.Drawing.SystemColors.WindowText
        Me._cboBasic_5.Location = New System.Drawing.Point(236, 84)
        Me._cboBasic_5.Name = "_cboBasic_5"
        Me._cboBasic_5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cboBasic_5.Size = New System.Drawing.Size(121, 20)
        Me._cboBasic_5.TabIndex = 23
        '
        '_cboBasic_6
        '
        Me._cboBasic_6.BackColor = System.Drawing.SystemColors.Window
        Me._cboBasic_6.Cursor = System.Windows.Forms.Cursors.Default
        Me._cboBasic_6.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._cboBasic_6.ForeColor = System.Drawing.SystemColors.WindowText
        Me._cboBasic_6.Location = New System.Drawing.Point(60, 108)
        Me._cboBasic_6.Name = "_cboBasic_6"
        Me._cboBasic_6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cboBasic_6.Size = New System.Drawing.Size(121, 20)
        Me._cboBasic_6.TabIndex = 24
        '
        '_cboBasic_7
        '
        Me._cboBasic_7.BackColor = System.Drawing.SystemColors.Window
        Me._cboBasic_7.Cursor = System.Windows.Forms.Cursors.Default
        Me._cboBasic_7.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._cboBasic_7.ForeColor = System.Drawing.SystemColors.WindowText
        Me._cboBasic_7.Location = New System.Drawing.Point(236, 108)
        Me._cboBasic_7.Name = "_cboBasic_7"
        Me._cboBasic_7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cboBasic_7.Size = New System.Drawing.Size(121, 20)
        Me._cboBasic_7.TabIndex = 25
        '
        '_lbl_17
        '
        Me._lbl_17.BackColor = System.Drawing.SystemColors.Control
        Me._lbl_17.Cursor = System.Windows.Forms.Cursors.Default
        Me._lbl_17.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lbl_17.Location = New System.Drawing.Point(284, 10)
        Me._lbl_17.Name = "_lbl_17"
        Me._lbl_17.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lbl_17.Size = New System.Drawing.Size(17, 13)
        Me._lbl_17.TabIndex = 59
        Me._lbl_17.Text = "Ｗ"
        '
        '_lbl_16
        '
        Me._lbl_16.BackColor = System.Drawing.SystemColors.Control
        Me._lbl_16.Cursor = System.Windows.Forms.Cursors.Default
        Me._lbl_16.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lbl_16.Location = New System.Drawing.Point(172, 11)
        Me._lbl_16.Name = "_lbl_16"
        Me._lbl_16.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lbl_16.Size = New System.Drawing.Size(17, 17)
        Me._lbl_16.TabIndex = 58
        Me._lbl_16.Text = "Ｃ"
        '
        '_lbl_15
        '
        Me._lbl_15.BackColor = System.Drawing.SystemColors.Control
        Me._lbl_15.Cursor = System.Windows.Forms.Cursors.Default
        Me._lbl_15.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lbl_15.Location = New System.Drawing.Point(72, 11)
        Me._lbl_15.Name = "_lbl_15"
        Me._lbl_15.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lbl_15.Size = New System.Drawing.Size(13, 17)
        Me._lbl_15.TabIndex = 57
        Me._lbl_15.Text = "Ｈ"
        '
        '_lbl_14
        '
        Me._lbl_14.BackColor = System.Drawing.SystemColors.Control
        Me._lbl_14.Cursor = System.Windows.Forms.Cursors.Default
        Me._lbl_14.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lbl_14.Location = New System.Drawing.Point(32, 10)
        Me._lbl_14.Name = "_lbl_14"
        Me._lbl_14.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lbl_14.Size = New System.Drawing.Size(29, 13)
        Me._lbl_14.TabIndex = 56
        Me._lbl_14.Text = "規格"
        '
        '_lblBasic_0
        '
        Me._lblBasic_0.BackColor = System.Drawing.SystemColors.Window
        Me._lblBasic_0.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me._lblBasic_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblBasic_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblBasic_0.Location = New System.Drawing.Point(60, 132)
        Me._lblBasic_0.Name = "_lblBasic_0"
        Me._lblBasic_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblBasic_0.Size = New System.Drawing.Size(121, 33)
        Me._lblBasic_0.TabIndex = 26
        '
        '_lblBasic_1
        '
        Me._lblBasic_1.BackColor = System.Drawing.SystemColors.Window
        Me._lblBasic_1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me._lblBasic_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblBasic_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblBasic_1.Location = New System.Drawing.Point(236, 132)
        Me._lblBasic_1.Name = "_lblBasic_1"
        Me._lblBasic_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblBasic_1.Size = New System.Drawing.Size(121, 33)
        Me._lblBasic_1.TabIndex = 27
        '
        '_lbl_18
        '
        Me._lbl_18.BackColor = System.Drawing.SystemColors.Control
        Me._lbl_18.Cursor = System.Windows.Forms.Cursors.Default
        Me._lbl_18.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lbl_18.Location = New System.Drawing.Point(3, 40)
        Me._lbl_18.Name = "_lbl_18"
        Me._lbl_18.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lbl_18.Size = New System.Drawing.Size(53, 17)
        Me._lbl_18.TabIndex = 55
        Me._lbl_18.Text = "性状"
        Me._lbl_18.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        '_lbl_19
        '
        Me._lbl_19.BackColor = System.Drawing.SystemColors.Control
        Me._lbl_19.Cursor = System.Windows.Forms.Cursors.Default
        Me._lbl_19.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lbl_19.Location = New System.Drawing.Point(188, 40)
        Me._lbl_19.Name = "_lbl_19"
        Me._lbl_19.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lbl_19.Size = New System.Drawing.Size(44, 17)
        Me._lbl_19.TabIndex = 54
        Me._lbl_19.Text = "形状"
        Me._lbl_19.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        '_lbl_20
        '
        Me._lbl_20.BackColor = System.Drawing.SystemColors.Control
        Me._lbl_20.Cursor = System.Windows.Forms.Cursors.Default
        Me._lbl_20.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lbl_20.Location = New System.Drawing.Point(3, 64)
        Me._lbl_20.Name = "_lbl_20"
        Me._lbl_20.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lbl_20.Size = New System.Drawing.Size(53, 17)
        Me._lbl_20.TabIndex = 53
        Me._lbl_20.Text = "生育地"
        Me._lbl_20.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        '_lbl_21
        '
        Me._lbl_21.BackColor = System.Drawing.SystemColors.Control
        Me._lbl_21.Cursor = System.Windows.Forms.Cursors.Default
        Me._lbl_21.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lbl_21.Location = New System.Drawing.Point(188, 64)
        Me._lbl_21.Name = "_lbl_21"
        Me._lbl_21.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lbl_21.Size = New System.Drawing.Size(44, 17)
        Me._lbl_21.TabIndex = 52
        Me._lbl_21.Text = "光特性"
        Me._lbl_21.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        '_lbl_22
        '
        Me._lbl_22.BackColor = System.Drawing.SystemColors.Control
        Me._lbl_22.Cursor = System.Windows.Forms.Cursors.Default
        Me._lbl_22.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lbl_22.Location = New System.Drawing.Point(3, 88)
        Me._lbl_22.Name = "_lbl_22"
        Me._lbl_22.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lbl_22.Size = New System.Drawing.Size(53, 17)
        Me._lbl_22.TabIndex = 51
        Me._lbl_22.Text = "用途"
        Me._lbl_22.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        '_lbl_23
        '
        Me._lbl_23.BackColor = System.Drawing.SystemColors.Control
        Me._lbl_23.Cursor = System.Windows.Forms.Cursors.Default
        Me._lbl_23.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lbl_23.Location = New System.Drawing.Point(188, 88)
        Me._lbl_23.Name = "_lbl_23"
        Me._lbl_23.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lbl_23.Size = New System.Drawing.Size(44, 17)
        Me._lbl_23.TabIndex = 50
        Me._lbl_23.Text = "実の色"
        Me._lbl_23.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        '_lbl_24
        '
        Me._lbl_24.BackColor = System.Drawing.SystemColors.Control
        Me._lbl_24.Cursor = System.Windows.Forms.Cursors.Default
        Me._lbl_24.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lbl_24.Location = New System.Drawing.Point(3, 112)
        Me._lbl_24.Name = "_lbl_24"
        Me._lbl_24.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lbl_24.Size = New System.Drawing.Size(53, 17)
        Me._lbl_24.TabIndex = 49
        Me._lbl_24.Text = "実観賞期"
        Me._lbl_24.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        '_lbl_25
        '
        Me._lbl_25.BackColor = System.Drawing.SystemColors.Control
        Me._lbl_25.Cursor = System.Windows.Forms.Cursors.Default
        Me._lbl_25.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lbl_25.Location = New System.Drawing.Point(188, 112)
        Me._lbl_25.Name = "_lbl_25"
        Me._lbl_25.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lbl_25.Size = New System.Drawing.Size(44, 17)
        Me._lbl_25.TabIndex = 48
        Me._lbl_25.Text = "紅葉"
        Me._lbl_25.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        '_lbl_26
        '
        Me._lbl_26.BackColor = System.Drawing.SystemColors.Control
        Me._lbl_26.Cursor = System.Windows.Forms.Cursors.Default
        Me._lbl_26.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lbl_26.Location = New System.Drawing.Point(3, 132)
        Me._lbl_26.Name = "_lbl_26"
        Me._lbl_26.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lbl_26.Size = New System.Drawing.Size(53, 17)
        Me._lbl_26.TabIndex = 47
        Me._lbl_26.Text = "開花期"
        Me._lbl_26.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        '_lbl_27
        '
        Me._lbl_27.BackColor = System.Drawing.SystemColors.Control
        Me._lbl_27.Cursor = System.Windows.Forms.Cursors.Default
        Me._lbl_27.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lbl_27.Location = New System.Drawing.Point(188, 136)
        Me._lbl_27.Name = "_lbl_27"
        Me._lbl_27.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lbl_27.Size = New System.Drawing.Size(44, 17)
        Me._lbl_27.TabIndex = 46
        Me._lbl_27.Text = "花の色"
        Me._lbl_27.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'dlgEditWood
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(474, 308)
        Me.Controls.Add(Me.vst)
        Me.Controls.Add(Me.cmdUserSetting)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Location = New System.Drawing.Point(2, 28)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgEditWood"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "樹木単価"
        Me.vst.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.fra0.ResumeLayout(False)
        CType(Me.grid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.fra1.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        Me.fra2.ResumeLayout(False)
        Me.fra2.PerformLayout()
        Me.fraBasic.ResumeLayout(False)
        Me.fraBasic.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
#End Region
End Class
