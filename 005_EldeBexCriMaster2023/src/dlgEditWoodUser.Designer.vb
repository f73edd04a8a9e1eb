<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgEditWoodUser
#Region "Windows フォーム デザイナで生成されたコード "
	<System.Diagnostics.DebuggerNonUserCode()> _
	Public Sub New()
		MyBase.New()
		'この呼び出しは、Windows フォーム デザイナで必要です。
		InitializeComponent()
	End Sub
	'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
	<System.Diagnostics.DebuggerNonUserCode()> _
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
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
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.fra4 = New System.Windows.Forms.Panel()
        Me.txtBunrui35 = New System.Windows.Forms.TextBox()
        Me.txtBunrui34 = New System.Windows.Forms.TextBox()
        Me.txtBunrui33 = New System.Windows.Forms.TextBox()
        Me.txtBunrui32 = New System.Windows.Forms.TextBox()
        Me.txtBunrui31 = New System.Windows.Forms.TextBox()
        Me.txtBunrui30 = New System.Windows.Forms.TextBox()
        Me.txtBunrui29 = New System.Windows.Forms.TextBox()
        Me.txtBunrui28 = New System.Windows.Forms.TextBox()
        Me.txtBunrui27 = New System.Windows.Forms.TextBox()
        Me.txtBunruiTitle3 = New System.Windows.Forms.TextBox()
        Me._lblBunrui_35 = New System.Windows.Forms.Label()
        Me._lblBunrui_34 = New System.Windows.Forms.Label()
        Me._lblBunrui_33 = New System.Windows.Forms.Label()
        Me._lblBunrui_32 = New System.Windows.Forms.Label()
        Me._lblBunrui_31 = New System.Windows.Forms.Label()
        Me._lblBunrui_30 = New System.Windows.Forms.Label()
        Me._lblBunrui_29 = New System.Windows.Forms.Label()
        Me._lblBunrui_28 = New System.Windows.Forms.Label()
        Me._lblBunrui_27 = New System.Windows.Forms.Label()
        Me._lblBunruiTitle_3 = New System.Windows.Forms.Label()
        Me.vst = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.fra0 = New System.Windows.Forms.Panel()
        Me.txtTokusei0 = New System.Windows.Forms.TextBox()
        Me.txtTokusei1 = New System.Windows.Forms.TextBox()
        Me.txtTokusei2 = New System.Windows.Forms.TextBox()
        Me.txtTokusei3 = New System.Windows.Forms.TextBox()
        Me.txtTokusei4 = New System.Windows.Forms.TextBox()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.fra1 = New System.Windows.Forms.Panel()
        Me.txtBunruiTitle0 = New System.Windows.Forms.TextBox()
        Me.txtBunrui0 = New System.Windows.Forms.TextBox()
        Me.txtBunrui1 = New System.Windows.Forms.TextBox()
        Me.txtBunrui2 = New System.Windows.Forms.TextBox()
        Me.txtBunrui3 = New System.Windows.Forms.TextBox()
        Me.txtBunrui4 = New System.Windows.Forms.TextBox()
        Me.txtBunrui5 = New System.Windows.Forms.TextBox()
        Me.txtBunrui6 = New System.Windows.Forms.TextBox()
        Me.txtBunrui7 = New System.Windows.Forms.TextBox()
        Me.txtBunrui8 = New System.Windows.Forms.TextBox()
        Me._lblBunruiTitle_0 = New System.Windows.Forms.Label()
        Me._lblBunrui_0 = New System.Windows.Forms.Label()
        Me._lblBunrui_1 = New System.Windows.Forms.Label()
        Me._lblBunrui_2 = New System.Windows.Forms.Label()
        Me._lblBunrui_3 = New System.Windows.Forms.Label()
        Me._lblBunrui_4 = New System.Windows.Forms.Label()
        Me._lblBunrui_5 = New System.Windows.Forms.Label()
        Me._lblBunrui_6 = New System.Windows.Forms.Label()
        Me._lblBunrui_7 = New System.Windows.Forms.Label()
        Me._lblBunrui_8 = New System.Windows.Forms.Label()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.fra2 = New System.Windows.Forms.Panel()
        Me.txtBunrui17 = New System.Windows.Forms.TextBox()
        Me.txtBunrui16 = New System.Windows.Forms.TextBox()
        Me.txtBunrui15 = New System.Windows.Forms.TextBox()
        Me.txtBunrui14 = New System.Windows.Forms.TextBox()
        Me.txtBunrui13 = New System.Windows.Forms.TextBox()
        Me.txtBunrui12 = New System.Windows.Forms.TextBox()
        Me.txtBunrui11 = New System.Windows.Forms.TextBox()
        Me.txtBunrui10 = New System.Windows.Forms.TextBox()
        Me.txtBunrui9 = New System.Windows.Forms.TextBox()
        Me.txtBunruiTitle1 = New System.Windows.Forms.TextBox()
        Me._lblBunrui_17 = New System.Windows.Forms.Label()
        Me._lblBunrui_16 = New System.Windows.Forms.Label()
        Me._lblBunrui_15 = New System.Windows.Forms.Label()
        Me._lblBunrui_14 = New System.Windows.Forms.Label()
        Me._lblBunrui_13 = New System.Windows.Forms.Label()
        Me._lblBunrui_12 = New System.Windows.Forms.Label()
        Me._lblBunrui_11 = New System.Windows.Forms.Label()
        Me._lblBunrui_10 = New System.Windows.Forms.Label()
        Me._lblBunrui_9 = New System.Windows.Forms.Label()
        Me._lblBunruiTitle_1 = New System.Windows.Forms.Label()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.fra3 = New System.Windows.Forms.Panel()
        Me.txtBunrui26 = New System.Windows.Forms.TextBox()
        Me.txtBunrui25 = New System.Windows.Forms.TextBox()
        Me.txtBunrui24 = New System.Windows.Forms.TextBox()
        Me.txtBunrui23 = New System.Windows.Forms.TextBox()
        Me.txtBunrui22 = New System.Windows.Forms.TextBox()
        Me.txtBunrui21 = New System.Windows.Forms.TextBox()
        Me.txtBunrui20 = New System.Windows.Forms.TextBox()
        Me.txtBunrui19 = New System.Windows.Forms.TextBox()
        Me.txtBunrui18 = New System.Windows.Forms.TextBox()
        Me.txtBunruiTitle2 = New System.Windows.Forms.TextBox()
        Me._lblBunrui_26 = New System.Windows.Forms.Label()
        Me._lblBunrui_25 = New System.Windows.Forms.Label()
        Me._lblBunrui_24 = New System.Windows.Forms.Label()
        Me._lblBunrui_23 = New System.Windows.Forms.Label()
        Me._lblBunrui_22 = New System.Windows.Forms.Label()
        Me._lblBunrui_21 = New System.Windows.Forms.Label()
        Me._lblBunrui_20 = New System.Windows.Forms.Label()
        Me._lblBunrui_19 = New System.Windows.Forms.Label()
        Me._lblBunrui_18 = New System.Windows.Forms.Label()
        Me._lblBunruiTitle_2 = New System.Windows.Forms.Label()
        Me.TabPage5 = New System.Windows.Forms.TabPage()
        Me.TabPage6 = New System.Windows.Forms.TabPage()
        Me.fra5 = New System.Windows.Forms.Panel()
        Me.txtBunrui44 = New System.Windows.Forms.TextBox()
        Me.txtBunrui43 = New System.Windows.Forms.TextBox()
        Me.txtBunrui42 = New System.Windows.Forms.TextBox()
        Me.txtBunrui41 = New System.Windows.Forms.TextBox()
        Me.txtBunrui40 = New System.Windows.Forms.TextBox()
        Me.txtBunrui39 = New System.Windows.Forms.TextBox()
        Me.txtBunrui38 = New System.Windows.Forms.TextBox()
        Me.txtBunrui37 = New System.Windows.Forms.TextBox()
        Me.txtBunrui36 = New System.Windows.Forms.TextBox()
        Me.txtBunruiTitle4 = New System.Windows.Forms.TextBox()
        Me._lblBunrui_44 = New System.Windows.Forms.Label()
        Me._lblBunrui_43 = New System.Windows.Forms.Label()
        Me._lblBunrui_42 = New System.Windows.Forms.Label()
        Me._lblBunrui_41 = New System.Windows.Forms.Label()
        Me._lblBunrui_40 = New System.Windows.Forms.Label()
        Me._lblBunrui_39 = New System.Windows.Forms.Label()
        Me._lblBunrui_38 = New System.Windows.Forms.Label()
        Me._lblBunrui_37 = New System.Windows.Forms.Label()
        Me._lblBunrui_36 = New System.Windows.Forms.Label()
        Me._lblBunruiTitle_4 = New System.Windows.Forms.Label()
        Me.fra4.SuspendLayout()
        Me.vst.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.fra0.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.fra1.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.fra2.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.fra3.SuspendLayout()
        Me.TabPage5.SuspendLayout()
        Me.TabPage6.SuspendLayout()
        Me.fra5.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdOK
        '
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(296, 20)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(73, 25)
        Me.cmdOK.TabIndex = 0
        Me.cmdOK.Text = "O K"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(296, 56)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(73, 25)
        Me.cmdCancel.TabIndex = 1
        Me.cmdCancel.Text = "ｷｬﾝｾﾙ"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'fra4
        '
        Me.fra4.BackColor = System.Drawing.SystemColors.Control
        Me.fra4.Controls.Add(Me.txtBunrui35)
        Me.fra4.Controls.Add(Me.txtBunrui34)
        Me.fra4.Controls.Add(Me.txtBunrui33)
        Me.fra4.Controls.Add(Me.txtBunrui32)
        Me.fra4.Controls.Add(Me.txtBunrui31)
        Me.fra4.Controls.Add(Me.txtBunrui30)
        Me.fra4.Controls.Add(Me.txtBunrui29)
        Me.fra4.Controls.Add(Me.txtBunrui28)
        Me.fra4.Controls.Add(Me.txtBunrui27)
        Me.fra4.Controls.Add(Me.txtBunruiTitle3)
        Me.fra4.Controls.Add(Me._lblBunrui_35)
        Me.fra4.Controls.Add(Me._lblBunrui_34)
        Me.fra4.Controls.Add(Me._lblBunrui_33)
        Me.fra4.Controls.Add(Me._lblBunrui_32)
        Me.fra4.Controls.Add(Me._lblBunrui_31)
        Me.fra4.Controls.Add(Me._lblBunrui_30)
        Me.fra4.Controls.Add(Me._lblBunrui_29)
        Me.fra4.Controls.Add(Me._lblBunrui_28)
        Me.fra4.Controls.Add(Me._lblBunrui_27)
        Me.fra4.Controls.Add(Me._lblBunruiTitle_3)
        Me.fra4.Cursor = System.Windows.Forms.Cursors.Default
        Me.fra4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fra4.Location = New System.Drawing.Point(-1, -1)
        Me.fra4.Name = "fra4"
        Me.fra4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fra4.Size = New System.Drawing.Size(275, 245)
        Me.fra4.TabIndex = 69
        '
        'txtBunrui35
        '
        Me.txtBunrui35.AcceptsReturn = True
        Me.txtBunrui35.BackColor = System.Drawing.SystemColors.Window
        Me.txtBunrui35.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtBunrui35.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtBunrui35.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.txtBunrui35.Location = New System.Drawing.Point(50, 222)
        Me.txtBunrui35.MaxLength = 20
        Me.txtBunrui35.Name = "txtBunrui35"
        Me.txtBunrui35.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtBunrui35.Size = New System.Drawing.Size(197, 19)
        Me.txtBunrui35.TabIndex = 47
        '
        'txtBunrui34
        '
        Me.txtBunrui34.AcceptsReturn = True
        Me.txtBunrui34.BackColor = System.Drawing.SystemColors.Window
        Me.txtBunrui34.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtBunrui34.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtBunrui34.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.txtBunrui34.Location = New System.Drawing.Point(50, 198)
        Me.txtBunrui34.MaxLength = 20
        Me.txtBunrui34.Name = "txtBunrui34"
        Me.txtBunrui34.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtBunrui34.Size = New System.Drawing.Size(197, 19)
        Me.txtBunrui34.TabIndex = 46
        '
        'txtBunrui33
        '
        Me.txtBunrui33.AcceptsReturn = True
        Me.txtBunrui33.BackColor = System.Drawing.SystemColors.Window
        Me.txtBunrui33.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtBunrui33.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtBunrui33.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.txtBunrui33.Location = New System.Drawing.Point(50, 174)
        Me.txtBunrui33.MaxLength = 20
        Me.txtBunrui33.Name = "txtBunrui33"
        Me.txtBunrui33.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtBunrui33.Size = New System.Drawing.Size(197, 19)
        Me.txtBunrui33.TabIndex = 45
        '
        'txtBunrui32
        '
        Me.txtBunrui32.AcceptsReturn = True
        Me.txtBunrui32.BackColor = System.Drawing.SystemColors.Window
        Me.txtBunrui32.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtBunrui32.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtBunrui32.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.txtBunrui32.Location = New System.Drawing.Point(50, 150)
        Me.txtBunrui32.MaxLength = 20
        Me.txtBunrui32.Name = "txtBunrui32"
        Me.txtBunrui32.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtBunrui32.Size = New System.Drawing.Size(197, 19)
        Me.txtBunrui32.TabIndex = 44
        '
        'txtBunrui31
        '
        Me.txtBunrui31.AcceptsReturn = True
        Me.txtBunrui31.BackColor = System.Drawing.SystemColors.Window
        Me.txtBunrui31.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtBunrui31.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtBunrui31.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.txtBunrui31.Location = New System.Drawing.Point(50, 126)
        Me.txtBunrui31.MaxLength = 20
        Me.txtBunrui31.Name = "txtBunrui31"
        Me.txtBunrui31.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtBunrui31.Size = New System.Drawing.Size(197, 19)
        Me.txtBunrui31.TabIndex = 43
        '
        'txtBunrui30
        '
        Me.txtBunrui30.AcceptsReturn = True
        Me.txtBunrui30.BackColor = System.Drawing.SystemColors.Window
        Me.txtBunrui30.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtBunrui30.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtBunrui30.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.txtBunrui30.Location = New System.Drawing.Point(50, 102)
        Me.txtBunrui30.MaxLength = 20
        Me.txtBunrui30.Name = "txtBunrui30"
        Me.txtBunrui30.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtBunrui30.Size = New System.Drawing.Size(197, 19)
        Me.txtBunrui30.TabIndex = 42
        '
        'txtBunrui29
        '
        Me.txtBunrui29.AcceptsReturn = True
        Me.txtBunrui29.BackColor = System.Drawing.SystemColors.Window
        Me.txtBunrui29.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtBunrui29.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtBunrui29.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.txtBunrui29.Location = New System.Drawing.Point(50, 78)
        Me.txtBunrui29.MaxLength = 20
        Me.txtBunrui29.Name = "txtBunrui29"
        Me.txtBunrui29.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtBunrui29.Size = New System.Drawing.Size(197, 19)
        Me.txtBunrui29.TabIndex = 41
        '
        'txtBunrui28
        '
        Me.txtBunrui28.AcceptsReturn = True
        Me.txtBunrui28.BackColor = System.Drawing.SystemColors.Window
        Me.txtBunrui28.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtBunrui28.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtBunrui28.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.txtBunrui28.Location = New System.Drawing.Point(50, 54)
        Me.txtBunrui28.MaxLength = 20
        Me.txtBunrui28.Name = "txtBunrui28"
        Me.txtBunrui28.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtBunrui28.Size = New System.Drawing.Size(197, 19)
        Me.txtBunrui28.TabIndex = 40
        '
        'txtBunrui27
        '
        Me.txtBunrui27.AcceptsReturn = True
        Me.txtBunrui27.BackColor = System.Drawing.SystemColors.Window
        Me.txtBunrui27.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtBunrui27.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtBunrui27.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.txtBunrui27.Location = New System.Drawing.Point(50, 30)
        Me.txtBunrui27.MaxLength = 20
        Me.txtBunrui27.Name = "txtBunrui27"
        Me.txtBunrui27.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtBunrui27.Size = New System.Drawing.Size(197, 19)
        Me.txtBunrui27.TabIndex = 39
        '
        'txtBunruiTitle3
        '
        Me.txtBunruiTitle3.AcceptsReturn = True
        Me.txtBunruiTitle3.BackColor = System.Drawing.SystemColors.Window
        Me.txtBunruiTitle3.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtBunruiTitle3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtBunruiTitle3.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.txtBunruiTitle3.Location = New System.Drawing.Point(50, 6)
        Me.txtBunruiTitle3.MaxLength = 20
        Me.txtBunruiTitle3.Name = "txtBunruiTitle3"
        Me.txtBunruiTitle3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtBunruiTitle3.Size = New System.Drawing.Size(141, 19)
        Me.txtBunruiTitle3.TabIndex = 38
        '
        '_lblBunrui_35
        '
        Me._lblBunrui_35.AutoSize = True
        Me._lblBunrui_35.BackColor = System.Drawing.SystemColors.Control
        Me._lblBunrui_35.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblBunrui_35.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblBunrui_35.Location = New System.Drawing.Point(8, 225)
        Me._lblBunrui_35.Name = "_lblBunrui_35"
        Me._lblBunrui_35.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblBunrui_35.Size = New System.Drawing.Size(35, 12)
        Me._lblBunrui_35.TabIndex = 79
        Me._lblBunrui_35.Text = "ﾃﾞｰﾀ9"
        '
        '_lblBunrui_34
        '
        Me._lblBunrui_34.AutoSize = True
        Me._lblBunrui_34.BackColor = System.Drawing.SystemColors.Control
        Me._lblBunrui_34.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblBunrui_34.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblBunrui_34.Location = New System.Drawing.Point(8, 201)
        Me._lblBunrui_34.Name = "_lblBunrui_34"
        Me._lblBunrui_34.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblBunrui_34.Size = New System.Drawing.Size(35, 12)
        Me._lblBunrui_34.TabIndex = 78
        Me._lblBunrui_34.Text = "ﾃﾞｰﾀ8"
        '
        '_lblBunrui_33
        '
        Me._lblBunrui_33.AutoSize = True
        Me._lblBunrui_33.BackColor = System.Drawing.SystemColors.Control
        Me._lblBunrui_33.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblBunrui_33.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblBunrui_33.Location = New System.Drawing.Point(8, 177)
        Me._lblBunrui_33.Name = "_lblBunrui_33"
        Me._lblBunrui_33.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblBunrui_33.Size = New System.Drawing.Size(35, 12)
        Me._lblBunrui_33.TabIndex = 77
        Me._lblBunrui_33.Text = "ﾃﾞｰﾀ7"
        '
        '_lblBunrui_32
        '
        Me._lblBunrui_32.AutoSize = True
        Me._lblBunrui_32.BackColor = System.Drawing.SystemColors.Control
        Me._lblBunrui_32.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblBunrui_32.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblBunrui_32.Location = New System.Drawing.Point(8, 153)
        Me._lblBunrui_32.Name = "_lblBunrui_32"
        Me._lblBunrui_32.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblBunrui_32.Size = New System.Drawing.Size(35, 12)
        Me._lblBunrui_32.TabIndex = 76
        Me._lblBunrui_32.Text = "ﾃﾞｰﾀ6"
        '
        '_lblBunrui_31
        '
        Me._lblBunrui_31.AutoSize = True
        Me._lblBunrui_31.BackColor = System.Drawing.SystemColors.Control
        Me._lblBunrui_31.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblBunrui_31.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblBunrui_31.Location = New System.Drawing.Point(8, 129)
        Me._lblBunrui_31.Name = "_lblBunrui_31"
        Me._lblBunrui_31.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblBunrui_31.Size = New System.Drawing.Size(35, 12)
        Me._lblBunrui_31.TabIndex = 75
        Me._lblBunrui_31.Text = "ﾃﾞｰﾀ5"
        '
        '_lblBunrui_30
        '
        Me._lblBunrui_30.AutoSize = True
        Me._lblBunrui_30.BackColor = System.Drawing.SystemColors.Control
        Me._lblBunrui_30.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblBunrui_30.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblBunrui_30.Location = New System.Drawing.Point(8, 105)
        Me._lblBunrui_30.Name = "_lblBunrui_30"
        Me._lblBunrui_30.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblBunrui_30.Size = New System.Drawing.Size(35, 12)
        Me._lblBunrui_30.TabIndex = 74
        Me._lblBunrui_30.Text = "ﾃﾞｰﾀ4"
        '
        '_lblBunrui_29
        '
        Me._lblBunrui_29.AutoSize = True
        Me._lblBunrui_29.BackColor = System.Drawing.SystemColors.Control
        Me._lblBunrui_29.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblBunrui_29.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblBunrui_29.Location = New System.Drawing.Point(8, 81)
        Me._lblBunrui_29.Name = "_lblBunrui_29"
        Me._lblBunrui_29.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblBunrui_29.Size = New System.Drawing.Size(35, 12)
        Me._lblBunrui_29.TabIndex = 73
        Me._lblBunrui_29.Text = "ﾃﾞｰﾀ3"
        '
        '_lblBunrui_28
        '
        Me._lblBunrui_28.AutoSize = True
        Me._lblBunrui_28.BackColor = System.Drawing.SystemColors.Control
        Me._lblBunrui_28.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblBunrui_28.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblBunrui_28.Location = New System.Drawing.Point(8, 57)
        Me._lblBunrui_28.Name = "_lblBunrui_28"
        Me._lblBunrui_28.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblBunrui_28.Size = New System.Drawing.Size(35, 12)
        Me._lblBunrui_28.TabIndex = 72
        Me._lblBunrui_28.Text = "ﾃﾞｰﾀ2"
        '
        '_lblBunrui_27
        '
        Me._lblBunrui_27.AutoSize = True
        Me._lblBunrui_27.BackColor = System.Drawing.SystemColors.Control
        Me._lblBunrui_27.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblBunrui_27.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblBunrui_27.Location = New System.Drawing.Point(8, 33)
        Me._lblBunrui_27.Name = "_lblBunrui_27"
        Me._lblBunrui_27.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblBunrui_27.Size = New System.Drawing.Size(35, 12)
        Me._lblBunrui_27.TabIndex = 71
        Me._lblBunrui_27.Text = "ﾃﾞｰﾀ1"
        '
        '_lblBunruiTitle_3
        '
        Me._lblBunruiTitle_3.AutoSize = True
        Me._lblBunruiTitle_3.BackColor = System.Drawing.SystemColors.Control
        Me._lblBunruiTitle_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblBunruiTitle_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblBunruiTitle_3.Location = New System.Drawing.Point(8, 9)
        Me._lblBunruiTitle_3.Name = "_lblBunruiTitle_3"
        Me._lblBunruiTitle_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblBunruiTitle_3.Size = New System.Drawing.Size(41, 12)
        Me._lblBunruiTitle_3.TabIndex = 70
        Me._lblBunruiTitle_3.Text = "分類名"
        '
        'vst
        '
        Me.vst.Controls.Add(Me.TabPage1)
        Me.vst.Controls.Add(Me.TabPage2)
        Me.vst.Controls.Add(Me.TabPage3)
        Me.vst.Controls.Add(Me.TabPage4)
        Me.vst.Controls.Add(Me.TabPage5)
        Me.vst.Controls.Add(Me.TabPage6)
        Me.vst.Location = New System.Drawing.Point(5, 4)
        Me.vst.Name = "vst"
        Me.vst.SelectedIndex = 0
        Me.vst.Size = New System.Drawing.Size(281, 269)
        Me.vst.TabIndex = 114
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.fra0)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(273, 243)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "特性"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'fra0
        '
        Me.fra0.BackColor = System.Drawing.SystemColors.Control
        Me.fra0.Controls.Add(Me.txtTokusei0)
        Me.fra0.Controls.Add(Me.txtTokusei1)
        Me.fra0.Controls.Add(Me.txtTokusei2)
        Me.fra0.Controls.Add(Me.txtTokusei3)
        Me.fra0.Controls.Add(Me.txtTokusei4)
        Me.fra0.Cursor = System.Windows.Forms.Cursors.Default
        Me.fra0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fra0.Location = New System.Drawing.Point(-1, -1)
        Me.fra0.Name = "fra0"
        Me.fra0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fra0.Size = New System.Drawing.Size(275, 245)
        Me.fra0.TabIndex = 114
        '
        'txtTokusei0
        '
        Me.txtTokusei0.AcceptsReturn = True
        Me.txtTokusei0.BackColor = System.Drawing.SystemColors.Window
        Me.txtTokusei0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtTokusei0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtTokusei0.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.txtTokusei0.Location = New System.Drawing.Point(32, 18)
        Me.txtTokusei0.MaxLength = 0
        Me.txtTokusei0.Name = "txtTokusei0"
        Me.txtTokusei0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtTokusei0.Size = New System.Drawing.Size(197, 19)
        Me.txtTokusei0.TabIndex = 3
        '
        'txtTokusei1
        '
        Me.txtTokusei1.AcceptsReturn = True
        Me.txtTokusei1.BackColor = System.Drawing.SystemColors.Window
        Me.txtTokusei1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtTokusei1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtTokusei1.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.txtTokusei1.Location = New System.Drawing.Point(32, 66)
        Me.txtTokusei1.MaxLength = 0
        Me.txtTokusei1.Name = "txtTokusei1"
        Me.txtTokusei1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtTokusei1.Size = New System.Drawing.Size(197, 19)
        Me.txtTokusei1.TabIndex = 4
        '
        'txtTokusei2
        '
        Me.txtTokusei2.AcceptsReturn = True
        Me.txtTokusei2.BackColor = System.Drawing.SystemColors.Window
        Me.txtTokusei2.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtTokusei2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtTokusei2.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.txtTokusei2.Location = New System.Drawing.Point(32, 114)
        Me.txtTokusei2.MaxLength = 0
        Me.txtTokusei2.Name = "txtTokusei2"
        Me.txtTokusei2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtTokusei2.Size = New System.Drawing.Size(197, 19)
        Me.txtTokusei2.TabIndex = 5
        '
        'txtTokusei3
        '
        Me.txtTokusei3.AcceptsReturn = True
        Me.txtTokusei3.BackColor = System.Drawing.SystemColors.Window
        Me.txtTokusei3.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtTokusei3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtTokusei3.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.txtTokusei3.Location = New System.Drawing.Point(32, 162)
        Me.txtTokusei3.MaxLength = 0
        Me.txtTokusei3.Name = "txtTokusei3"
        Me.txtTokusei3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtTokusei3.Size = New System.Drawing.Size(197, 19)
        Me.txtTokusei3.TabIndex = 6
        '
        'txtTokusei4
        '
        Me.txtTokusei4.AcceptsReturn = True
        Me.txtTokusei4.BackColor = System.Drawing.SystemColors.Window
        Me.txtTokusei4.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtTokusei4.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtTokusei4.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.txtTokusei4.Location = New System.Drawing.Point(32, 210)
        Me.txtTokusei4.MaxLength = 0
        Me.txtTokusei4.Name = "txtTokusei4"
        Me.txtTokusei4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtTokusei4.Size = New System.Drawing.Size(197, 19)
        Me.txtTokusei4.TabIndex = 7
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.fra1)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(273, 243)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "分類1"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'fra1
        '
        Me.fra1.BackColor = System.Drawing.SystemColors.Control
        Me.fra1.Controls.Add(Me.txtBunruiTitle0)
        Me.fra1.Controls.Add(Me.txtBunrui0)
        Me.fra1.Controls.Add(Me.txtBunrui1)
        Me.fra1.Controls.Add(Me.txtBunrui2)
        Me.fra1.Controls.Add(Me.txtBunrui3)
        Me.fra1.Controls.Add(Me.txtBunrui4)
        Me.fra1.Controls.Add(Me.txtBunrui5)
        Me.fra1.Controls.Add(Me.txtBunrui6)
        Me.fra1.Controls.Add(Me.txtBunrui7)
        Me.fra1.Controls.Add(Me.txtBunrui8)
        Me.fra1.Controls.Add(Me._lblBunruiTitle_0)
        Me.fra1.Controls.Add(Me._lblBunrui_0)
        Me.fra1.Controls.Add(Me._lblBunrui_1)
        Me.fra1.Controls.Add(Me._lblBunrui_2)
        Me.fra1.Controls.Add(Me._lblBunrui_3)
        Me.fra1.Controls.Add(Me._lblBunrui_4)
        Me.fra1.Controls.Add(Me._lblBunrui_5)
        Me.fra1.Controls.Add(Me._lblBunrui_6)
        Me.fra1.Controls.Add(Me._lblBunrui_7)
        Me.fra1.Controls.Add(Me._lblBunrui_8)
        Me.fra1.Cursor = System.Windows.Forms.Cursors.Default
        Me.fra1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fra1.Location = New System.Drawing.Point(-1, -1)
        Me.fra1.Name = "fra1"
        Me.fra1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fra1.Size = New System.Drawing.Size(275, 245)
        Me.fra1.TabIndex = 103
        '
        'txtBunruiTitle0
        '
        Me.txtBunruiTitle0.AcceptsReturn = True
        Me.txtBunruiTitle0.BackColor = System.Drawing.SystemColors.Window
        Me.txtBunruiTitle0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtBunruiTitle0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtBunruiTitle0.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.txtBunruiTitle0.Location = New System.Drawing.Point(50, 6)
        Me.txtBunruiTitle0.MaxLength = 20
        Me.txtBunruiTitle0.Name = "txtBunruiTitle0"
        Me.txtBunruiTitle0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtBunruiTitle0.Size = New System.Drawing.Size(141, 19)
        Me.txtBunruiTitle0.TabIndex = 8
        '
        'txtBunrui0
        '
        Me.txtBunrui0.AcceptsReturn = True
        Me.txtBunrui0.BackColor = System.Drawing.SystemColors.Window
        Me.txtBunrui0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtBunrui0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtBunrui0.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.txtBunrui0.Location = New System.Drawing.Point(50, 30)
        Me.txtBunrui0.MaxLength = 20
        Me.txtBunrui0.Name = "txtBunrui0"
        Me.txtBunrui0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtBunrui0.Size = New System.Drawing.Size(197, 19)
        Me.txtBunrui0.TabIndex = 9
        '
        'txtBunrui1
        '
        Me.txtBunrui1.AcceptsReturn = True
        Me.txtBunrui1.BackColor = System.Drawing.SystemColors.Window
        Me.txtBunrui1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtBunrui1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtBunrui1.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.txtBunrui1.Location = New System.Drawing.Point(50, 54)
        Me.txtBunrui1.MaxLength = 20
        Me.txtBunrui1.Name = "txtBunrui1"
        Me.txtBunrui1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtBunrui1.Size = New System.Drawing.Size(197, 19)
        Me.txtBunrui1.TabIndex = 10
        '
        'txtBunrui2
        '
        Me.txtBunrui2.AcceptsReturn = True
        Me.txtBunrui2.BackColor = System.Drawing.SystemColors.Window
        Me.txtBunrui2.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtBunrui2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtBunrui2.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.txtBunrui2.Location = New System.Drawing.Point(50, 78)
        Me.txtBunrui2.MaxLength = 20
        Me.txtBunrui2.Name = "txtBunrui2"
        Me.txtBunrui2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtBunrui2.Size = New System.Drawing.Size(197, 19)
        Me.txtBunrui2.TabIndex = 11
        '
        'txtBunrui3
        '
        Me.txtBunrui3.AcceptsReturn = True
        Me.txtBunrui3.BackColor = System.Drawing.SystemColors.Window
        Me.txtBunrui3.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtBunrui3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtBunrui3.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.txtBunrui3.Location = New System.Drawing.Point(50, 102)
        Me.txtBunrui3.MaxLength = 20
        Me.txtBunrui3.Name = "txtBunrui3"
        Me.txtBunrui3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtBunrui3.Size = New System.Drawing.Size(197, 19)
        Me.txtBunrui3.TabIndex = 12
        '
        'txtBunrui4
        '
        Me.txtBunrui4.AcceptsReturn = True
        Me.txtBunrui4.BackColor = System.Drawing.SystemColors.Window
        Me.txtBunrui4.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtBunrui4.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtBunrui4.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.txtBunrui4.Location = New System.Drawing.Point(50, 126)
        Me.txtBunrui4.MaxLength = 20
        Me.txtBunrui4.Name = "txtBunrui4"
        Me.txtBunrui4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtBunrui4.Size = New System.Drawing.Size(197, 19)
        Me.txtBunrui4.TabIndex = 13
        '
        'txtBunrui5
        '
        Me.txtBunrui5.AcceptsReturn = True
        Me.txtBunrui5.BackColor = System.Drawing.SystemColors.Window
        Me.txtBunrui5.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtBunrui5.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtBunrui5.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.txtBunrui5.Location = New System.Drawing.Point(50, 150)
        Me.txtBunrui5.MaxLength = 20
        Me.txtBunrui5.Name = "txtBunrui5"
        Me.txtBunrui5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtBunrui5.Size = New System.Drawing.Size(197, 19)
        Me.txtBunrui5.TabIndex = 14
        '
        'txtBunrui6
        '
        Me.txtBunrui6.AcceptsReturn = True
        Me.txtBunrui6.BackColor = System.Drawing.SystemColors.Window
        Me.txtBunrui6.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtBunrui6.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtBunrui6.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.txtBunrui6.Location = New System.Drawing.Point(50, 174)
        Me.txtBunrui6.MaxLength = 20
        Me.txtBunrui6.Name = "txtBunrui6"
        Me.txtBunrui6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtBunrui6.Size = New System.Drawing.Size(197, 19)
        Me.txtBunrui6.TabIndex = 15
        '
        'txtBunrui7
        '
        Me.txtBunrui7.AcceptsReturn = True
        Me.txtBunrui7.BackColor = System.Drawing.SystemColors.Window
        Me.txtBunrui7.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtBunrui7.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtBunrui7.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.txtBunrui7.Location = New System.Drawing.Point(50, 198)
        Me.txtBunrui7.MaxLength = 20
        Me.txtBunrui7.Name = "txtBunrui7"
        Me.txtBunrui7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtBunrui7.Size = New System.Drawing.Size(197, 19)
        Me.txtBunrui7.TabIndex = 16
        '
        'txtBunrui8
        '
        Me.txtBunrui8.AcceptsReturn = True
        Me.txtBunrui8.BackColor = System.Drawing.SystemColors.Window
        Me.txtBunrui8.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtBunrui8.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtBunrui8.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.txtBunrui8.Location = New System.Drawing.Point(50, 222)
        Me.txtBunrui8.MaxLength = 20
        Me.txtBunrui8.Name = "txtBunrui8"
        Me.txtBunrui8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtBunrui8.Size = New System.Drawing.Size(197, 19)
        Me.txtBunrui8.TabIndex = 17
        '
        '_lblBunruiTitle_0
        '
        Me._lblBunruiTitle_0.AutoSize = True
        Me._lblBunruiTitle_0.BackColor = System.Drawing.SystemColors.Control
        Me._lblBunruiTitle_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblBunruiTitle_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblBunruiTitle_0.Location = New System.Drawing.Point(8, 9)
        Me._lblBunruiTitle_0.Name = "_lblBunruiTitle_0"
        Me._lblBunruiTitle_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblBunruiTitle_0.Size = New System.Drawing.Size(41, 12)
        Me._lblBunruiTitle_0.TabIndex = 112
        Me._lblBunruiTitle_0.Text = "分類名"
        '
        '_lblBunrui_0
        '
        Me._lblBunrui_0.AutoSize = True
        Me._lblBunrui_0.BackColor = System.Drawing.SystemColors.Control
        Me._lblBunrui_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblBunrui_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblBunrui_0.Location = New System.Drawing.Point(8, 33)
        Me._lblBunrui_0.Name = "_lblBunrui_0"
        Me._lblBunrui_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblBunrui_0.Size = New System.Drawing.Size(35, 12)
        Me._lblBunrui_0.TabIndex = 111
        Me._lblBunrui_0.Text = "ﾃﾞｰﾀ1"
        '
        '_lblBunrui_1
        '
        Me._lblBunrui_1.AutoSize = True
        Me._lblBunrui_1.BackColor = System.Drawing.SystemColors.Control
        Me._lblBunrui_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblBunrui_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblBunrui_1.Location = New System.Drawing.Point(8, 57)
        Me._lblBunrui_1.Name = "_lblBunrui_1"
        Me._lblBunrui_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblBunrui_1.Size = New System.Drawing.Size(35, 12)
        Me._lblBunrui_1.TabIndex = 110
        Me._lblBunrui_1.Text = "ﾃﾞｰﾀ2"
        '
        '_lblBunrui_2
        '
        Me._lblBunrui_2.AutoSize = True
        Me._lblBunrui_2.BackColor = System.Drawing.SystemColors.Control
        Me._lblBunrui_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblBunrui_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblBunrui_2.Location = New System.Drawing.Point(8, 81)
        Me._lblBunrui_2.Name = "_lblBunrui_2"
        Me._lblBunrui_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblBunrui_2.Size = New System.Drawing.Size(35, 12)
        Me._lblBunrui_2.TabIndex = 109
        Me._lblBunrui_2.Text = "ﾃﾞｰﾀ3"
        '
        '_lblBunrui_3
        '
        Me._lblBunrui_3.AutoSize = True
        Me._lblBunrui_3.BackColor = System.Drawing.SystemColors.Control
        Me._lblBunrui_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblBunrui_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblBunrui_3.Location = New System.Drawing.Point(8, 105)
        Me._lblBunrui_3.Name = "_lblBunrui_3"
        Me._lblBunrui_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblBunrui_3.Size = New System.Drawing.Size(35, 12)
        Me._lblBunrui_3.TabIndex = 108
        Me._lblBunrui_3.Text = "ﾃﾞｰﾀ4"
        '
        '_lblBunrui_4
        '
        Me._lblBunrui_4.AutoSize = True
        Me._lblBunrui_4.BackColor = System.Drawing.SystemColors.Control
        Me._lblBunrui_4.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblBunrui_4.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblBunrui_4.Location = New System.Drawing.Point(8, 129)
        Me._lblBunrui_4.Name = "_lblBunrui_4"
        Me._lblBunrui_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblBunrui_4.Size = New System.Drawing.Size(35, 12)
        Me._lblBunrui_4.TabIndex = 107
        Me._lblBunrui_4.Text = "ﾃﾞｰﾀ5"
        '
        '_lblBunrui_5
        '
        Me._lblBunrui_5.AutoSize = True
        Me._lblBunrui_5.BackColor = System.Drawing.SystemColors.Control
        Me._lblBunrui_5.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblBunrui_5.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblBunrui_5.Location = New System.Drawing.Point(8, 153)
        Me._lblBunrui_5.Name = "_lblBunrui_5"
        Me._lblBunrui_5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblBunrui_5.Size = New System.Drawing.Size(35, 12)
        Me._lblBunrui_5.TabIndex = 106
        Me._lblBunrui_5.Text = "ﾃﾞｰﾀ6"
        '
        '_lblBunrui_6
        '
        Me._lblBunrui_6.AutoSize = True
        Me._lblBunrui_6.BackColor = System.Drawing.SystemColors.Control
        Me._lblBunrui_6.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblBunrui_6.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblBunrui_6.Location = New System.Drawing.Point(8, 177)
        Me._lblBunrui_6.Name = "_lblBunrui_6"
        Me._lblBunrui_6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblBunrui_6.Size = New System.Drawing.Size(35, 12)
        Me._lblBunrui_6.TabIndex = 105
        Me._lblBunrui_6.Text = "ﾃﾞｰﾀ7"
        '
        '_lblBunrui_7
        '
        Me._lblBunrui_7.AutoSize = True
        Me._lblBunrui_7.BackColor = System.Drawing.SystemColors.Control
        Me._lblBunrui_7.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblBunrui_7.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblBunrui_7.Location = New System.Drawing.Point(8, 200)
        Me._lblBunrui_7.Name = "_lblBunrui_7"
        Me._lblBunrui_7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblBunrui_7.Size = New System.Drawing.Size(35, 12)
        Me._lblBunrui_7.TabIndex = 104
        Me._lblBunrui_7.Text = "ﾃﾞｰﾀ8"
        '
        '_lblBunrui_8
        '
        Me._lblBunrui_8.AutoSize = True
        Me._lblBunrui_8.BackColor = System.Drawing.SystemColors.Control
        Me._lblBunrui_8.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblBunrui_8.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblBunrui_8.Location = New System.Drawing.Point(8, 225)
        Me._lblBunrui_8.Name = "_lblBunrui_8"
        Me._lblBunrui_8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblBunrui_8.Size = New System.Drawing.Size(35, 12)
        Me._lblBunrui_8.TabIndex = 103
        Me._lblBunrui_8.Text = "ﾃﾞｰﾀ9"
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.fra2)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(273, 243)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "分類2"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'fra2
        '
        Me.fra2.BackColor = System.Drawing.SystemColors.Control
        Me.fra2.Controls.Add(Me.txtBunrui17)
        Me.fra2.Controls.Add(Me.txtBunrui16)
        Me.fra2.Controls.Add(Me.txtBunrui15)
        Me.fra2.Controls.Add(Me.txtBunrui14)
        Me.fra2.Controls.Add(Me.txtBunrui13)
        Me.fra2.Controls.Add(Me.txtBunrui12)
        Me.fra2.Controls.Add(Me.txtBunrui11)
        Me.fra2.Controls.Add(Me.txtBunrui10)
        Me.fra2.Controls.Add(Me.txtBunrui9)
        Me.fra2.Controls.Add(Me.txtBunruiTitle1)
        Me.fra2.Controls.Add(Me._lblBunrui_17)
        Me.fra2.Controls.Add(Me._lblBunrui_16)
        Me.fra2.Controls.Add(Me._lblBunrui_15)
        Me.fra2.Controls.Add(Me._lblBunrui_14)
        Me.fra2.Controls.Add(Me._lblBunrui_13)
        Me.fra2.Controls.Add(Me._lblBunrui_12)
        Me.fra2.Controls.Add(Me._lblBunrui_11)
        Me.fra2.Controls.Add(Me._lblBunrui_10)
        Me.fra2.Controls.Add(Me._lblBunrui_9)
        Me.fra2.Controls.Add(Me._lblBunruiTitle_1)
        Me.fra2.Cursor = System.Windows.Forms.Cursors.Default
        Me.fra2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fra2.Location = New System.Drawing.Point(-1, -1)
        Me.fra2.Name = "fra2"
        Me.fra2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fra2.Size = New System.Drawing.Size(275, 245)
        Me.fra2.TabIndex = 92
        '
        'txtBunrui17
        '
        Me.txtBunrui17.AcceptsReturn = True
        Me.txtBunrui17.BackColor = System.Drawing.SystemColors.Window
        Me.txtBunrui17.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtBunrui17.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtBunrui17.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.txtBunrui17.Location = New System.Drawing.Point(50, 222)
        Me.txtBunrui17.MaxLength = 20
        Me.txtBunrui17.Name = "txtBunrui17"
        Me.txtBunrui17.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtBunrui17.Size = New System.Drawing.Size(197, 19)
        Me.txtBunrui17.TabIndex = 27
        '
        'txtBunrui16
        '
        Me.txtBunrui16.AcceptsReturn = True
        Me.txtBunrui16.BackColor = System.Drawing.SystemColors.Window
        Me.txtBunrui16.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtBunrui16.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtBunrui16.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.txtBunrui16.Location = New System.Drawing.Point(50, 198)
        Me.txtBunrui16.MaxLength = 20
        Me.txtBunrui16.Name = "txtBunrui16"
        Me.txtBunrui16.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtBunrui16.Size = New System.Drawing.Size(197, 19)
        Me.txtBunrui16.TabIndex = 26
        '
        'txtBunrui15
        '
        Me.txtBunrui15.AcceptsReturn = True
        Me.txtBunrui15.BackColor = System.Drawing.SystemColors.Window
        Me.txtBunrui15.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtBunrui15.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtBunrui15.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.txtBunrui15.Location = New System.Drawing.Point(50, 174)
        Me.txtBunrui15.MaxLength = 20
        Me.txtBunrui15.Name = "txtBunrui15"
        Me.txtBunrui15.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtBunrui15.Size = New System.Drawing.Size(197, 19)
        Me.txtBunrui15.TabIndex = 25
        '
        'txtBunrui14
        '
        Me.txtBunrui14.AcceptsReturn = True
        Me.txtBunrui14.BackColor = System.Drawing.SystemColors.Window
        Me.txtBunrui14.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtBunrui14.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtBunrui14.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.txtBunrui14.Location = New System.Drawing.Point(50, 150)
        Me.txtBunrui14.MaxLength = 20
        Me.txtBunrui14.Name = "txtBunrui14"
        Me.txtBunrui14.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtBunrui14.Size = New System.Drawing.Size(197, 19)
        Me.txtBunrui14.TabIndex = 24
        '
        'txtBunrui13
        '
        Me.txtBunrui13.AcceptsReturn = True
        Me.txtBunrui13.BackColor = System.Drawing.SystemColors.Window
        Me.txtBunrui13.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtBunrui13.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtBunrui13.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.txtBunrui13.Location = New System.Drawing.Point(50, 126)
        Me.txtBunrui13.MaxLength = 20
        Me.txtBunrui13.Name = "txtBunrui13"
        Me.txtBunrui13.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtBunrui13.Size = New System.Drawing.Size(197, 19)
        Me.txtBunrui13.TabIndex = 23
        '
        'txtBunrui12
        '
        Me.txtBunrui12.AcceptsReturn = True
        Me.txtBunrui12.BackColor = System.Drawing.SystemColors.Window
        Me.txtBunrui12.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtBunrui12.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtBunrui12.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.txtBunrui12.Location = New System.Drawing.Point(50, 102)
        Me.txtBunrui12.MaxLength = 20
        Me.txtBunrui12.Name = "txtBunrui12"
        Me.txtBunrui12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtBunrui12.Size = New System.Drawing.Size(197, 19)
        Me.txtBunrui12.TabIndex = 22
        '
        'txtBunrui11
        '
        Me.txtBunrui11.AcceptsReturn = True
        Me.txtBunrui11.BackColor = System.Drawing.SystemColors.Window
        Me.txtBunrui11.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtBunrui11.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtBunrui11.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.txtBunrui11.Location = New System.Drawing.Point(50, 78)
        Me.txtBunrui11.MaxLength = 20
        Me.txtBunrui11.Name = "txtBunrui11"
        Me.txtBunrui11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtBunrui11.Size = New System.Drawing.Size(197, 19)
        Me.txtBunrui11.TabIndex = 21
        '
        'txtBunrui10
        '
        Me.txtBunrui10.AcceptsReturn = True
        Me.txtBunrui10.BackColor = System.Drawing.SystemColors.Window
        Me.txtBunrui10.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtBunrui10.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtBunrui10.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.txtBunrui10.Location = New System.Drawing.Point(50, 54)
        Me.txtBunrui10.MaxLength = 20
        Me.txtBunrui10.Name = "txtBunrui10"
        Me.txtBunrui10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtBunrui10.Size = New System.Drawing.Size(197, 19)
        Me.txtBunrui10.TabIndex = 20
        '
        'txtBunrui9
        '
        Me.txtBunrui9.AcceptsReturn = True
        Me.txtBunrui9.BackColor = System.Drawing.SystemColors.Window
        Me.txtBunrui9.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtBunrui9.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtBunrui9.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.txtBunrui9.Location = New System.Drawing.Point(50, 30)
        Me.txtBunrui9.MaxLength = 20
        Me.txtBunrui9.Name = "txtBunrui9"
        Me.txtBunrui9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtBunrui9.Size = New System.Drawing.Size(197, 19)
        Me.txtBunrui9.TabIndex = 19
        '
        'txtBunruiTitle1
        '
        Me.txtBunruiTitle1.AcceptsReturn = True
        Me.txtBunruiTitle1.BackColor = System.Drawing.SystemColors.Window
        Me.txtBunruiTitle1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtBunruiTitle1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtBunruiTitle1.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.txtBunruiTitle1.Location = New System.Drawing.Point(50, 6)
        Me.txtBunruiTitle1.MaxLength = 20
        Me.txtBunruiTitle1.Name = "txtBunruiTitle1"
        Me.txtBunruiTitle1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtBunruiTitle1.Size = New System.Drawing.Size(141, 19)
        Me.txtBunruiTitle1.TabIndex = 18
        '
        '_lblBunrui_17
        '
        Me._lblBunrui_17.AutoSize = True
        Me._lblBunrui_17.BackColor = System.Drawing.SystemColors.Control
        Me._lblBunrui_17.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblBunrui_17.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblBunrui_17.Location = New System.Drawing.Point(8, 225)
        Me._lblBunrui_17.Name = "_lblBunrui_17"
        Me._lblBunrui_17.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblBunrui_17.Size = New System.Drawing.Size(35, 12)
        Me._lblBunrui_17.TabIndex = 101
        Me._lblBunrui_17.Text = "ﾃﾞｰﾀ9"
        '
        '_lblBunrui_16
        '
        Me._lblBunrui_16.AutoSize = True
        Me._lblBunrui_16.BackColor = System.Drawing.SystemColors.Control
        Me._lblBunrui_16.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblBunrui_16.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblBunrui_16.Location = New System.Drawing.Point(8, 200)
        Me._lblBunrui_16.Name = "_lblBunrui_16"
        Me._lblBunrui_16.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblBunrui_16.Size = New System.Drawing.Size(35, 12)
        Me._lblBunrui_16.TabIndex = 100
        Me._lblBunrui_16.Text = "ﾃﾞｰﾀ8"
        '
        '_lblBunrui_15
        '
        Me._lblBunrui_15.AutoSize = True
        Me._lblBunrui_15.BackColor = System.Drawing.SystemColors.Control
        Me._lblBunrui_15.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblBunrui_15.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblBunrui_15.Location = New System.Drawing.Point(8, 177)
        Me._lblBunrui_15.Name = "_lblBunrui_15"
        Me._lblBunrui_15.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblBunrui_15.Size = New System.Drawing.Size(35, 12)
        Me._lblBunrui_15.TabIndex = 99
        Me._lblBunrui_15.Text = "ﾃﾞｰﾀ7"
        '
        '_lblBunrui_14
        '
        Me._lblBunrui_14.AutoSize = True
        Me._lblBunrui_14.BackColor = System.Drawing.SystemColors.Control
        Me._lblBunrui_14.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblBunrui_14.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblBunrui_14.Location = New System.Drawing.Point(8, 153)
        Me._lblBunrui_14.Name = "_lblBunrui_14"
        Me._lblBunrui_14.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblBunrui_14.Size = New System.Drawing.Size(35, 12)
        Me._lblBunrui_14.TabIndex = 98
        Me._lblBunrui_14.Text = "ﾃﾞｰﾀ6"
        '
        '_lblBunrui_13
        '
        Me._lblBunrui_13.AutoSize = True
        Me._lblBunrui_13.BackColor = System.Drawing.SystemColors.Control
        Me._lblBunrui_13.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblBunrui_13.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblBunrui_13.Location = New System.Drawing.Point(8, 129)
        Me._lblBunrui_13.Name = "_lblBunrui_13"
        Me._lblBunrui_13.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblBunrui_13.Size = New System.Drawing.Size(35, 12)
        Me._lblBunrui_13.TabIndex = 97
        Me._lblBunrui_13.Text = "ﾃﾞｰﾀ5"
        '
        '_lblBunrui_12
        '
        Me._lblBunrui_12.AutoSize = True
        Me._lblBunrui_12.BackColor = System.Drawing.SystemColors.Control
        Me._lblBunrui_12.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblBunrui_12.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblBunrui_12.Location = New System.Drawing.Point(8, 105)
        Me._lblBunrui_12.Name = "_lblBunrui_12"
        Me._lblBunrui_12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblBunrui_12.Size = New System.Drawing.Size(35, 12)
        Me._lblBunrui_12.TabIndex = 96
        Me._lblBunrui_12.Text = "ﾃﾞｰﾀ4"
        '
        '_lblBunrui_11
        '
        Me._lblBunrui_11.AutoSize = True
        Me._lblBunrui_11.BackColor = System.Drawing.SystemColors.Control
        Me._lblBunrui_11.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblBunrui_11.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblBunrui_11.Location = New System.Drawing.Point(8, 81)
        Me._lblBunrui_11.Name = "_lblBunrui_11"
        Me._lblBunrui_11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblBunrui_11.Size = New System.Drawing.Size(35, 12)
        Me._lblBunrui_11.TabIndex = 95
        Me._lblBunrui_11.Text = "ﾃﾞｰﾀ3"
        '
        '_lblBunrui_10
        '
        Me._lblBunrui_10.AutoSize = True
        Me._lblBunrui_10.BackColor = System.Drawing.SystemColors.Control
        Me._lblBunrui_10.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblBunrui_10.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblBunrui_10.Location = New System.Drawing.Point(8, 57)
        Me._lblBunrui_10.Name = "_lblBunrui_10"
        Me._lblBunrui_10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblBunrui_10.Size = New System.Drawing.Size(35, 12)
        Me._lblBunrui_10.TabIndex = 94
        Me._lblBunrui_10.Text = "ﾃﾞｰﾀ2"
        '
        '_lblBunrui_9
        '
        Me._lblBunrui_9.AutoSize = True
        Me._lblBunrui_9.BackColor = System.Drawing.SystemColors.Control
        Me._lblBunrui_9.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblBunrui_9.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblBunrui_9.Location = New System.Drawing.Point(8, 33)
        Me._lblBunrui_9.Name = "_lblBunrui_9"
        Me._lblBunrui_9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblBunrui_9.Size = New System.Drawing.Size(35, 12)
        Me._lblBunrui_9.TabIndex = 93
        Me._lblBunrui_9.Text = "ﾃﾞｰﾀ1"
        '
        '_lblBunruiTitle_1
        '
        Me._lblBunruiTitle_1.AutoSize = True
        Me._lblBunruiTitle_1.BackColor = System.Drawing.SystemColors.Control
        Me._lblBunruiTitle_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblBunruiTitle_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblBunruiTitle_1.Location = New System.Drawing.Point(8, 9)
        Me._lblBunruiTitle_1.Name = "_lblBunruiTitle_1"
        Me._lblBunruiTitle_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblBunruiTitle_1.Size = New System.Drawing.Size(41, 12)
        Me._lblBunruiTitle_1.TabIndex = 92
        Me._lblBunruiTitle_1.Text = "分類名"
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.fra3)
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Size = New System.Drawing.Size(273, 243)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "分類3"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'fra3
        '
        Me.fra3.BackColor = System.Drawing.SystemColors.Control
        Me.fra3.Controls.Add(Me.txtBunrui26)
        Me.fra3.Controls.Add(Me.txtBunrui25)
        Me.fra3.Controls.Add(Me.txtBunrui24)
        Me.fra3.Controls.Add(Me.txtBunrui23)
        Me.fra3.Controls.Add(Me.txtBunrui22)
        Me.fra3.Controls.Add(Me.txtBunrui21)
        Me.fra3.Controls.Add(Me.txtBunrui20)
        Me.fra3.Controls.Add(Me.txtBunrui19)
        Me.fra3.Controls.Add(Me.txtBunrui18)
        Me.fra3.Controls.Add(Me.txtBunruiTitle2)
        Me.fra3.Controls.Add(Me._lblBunrui_26)
        Me.fra3.Controls.Add(Me._lblBunrui_25)
        Me.fra3.Controls.Add(Me._lblBunrui_24)
        Me.fra3.Controls.Add(Me._lblBunrui_23)
        Me.fra3.Controls.Add(Me._lblBunrui_22)
        Me.fra3.Controls.Add(Me._lblBunrui_21)
        Me.fra3.Controls.Add(Me._lblBunrui_20)
        Me.fra3.Controls.Add(Me._lblBunrui_19)
        Me.fra3.Controls.Add(Me._lblBunrui_18)
        Me.fra3.Controls.Add(Me._lblBunruiTitle_2)
        Me.fra3.Cursor = System.Windows.Forms.Cursors.Default
        Me.fra3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fra3.Location = New System.Drawing.Point(-1, -1)
        Me.fra3.Name = "fra3"
        Me.fra3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fra3.Size = New System.Drawing.Size(275, 245)
        Me.fra3.TabIndex = 81
        '
        'txtBunrui26
        '
        Me.txtBunrui26.AcceptsReturn = True
        Me.txtBunrui26.BackColor = System.Drawing.SystemColors.Window
        Me.txtBunrui26.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtBunrui26.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtBunrui26.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.txtBunrui26.Location = New System.Drawing.Point(50, 222)
        Me.txtBunrui26.MaxLength = 20
        Me.txtBunrui26.Name = "txtBunrui26"
        Me.txtBunrui26.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtBunrui26.Size = New System.Drawing.Size(197, 19)
        Me.txtBunrui26.TabIndex = 37
        '
        'txtBunrui25
        '
        Me.txtBunrui25.AcceptsReturn = True
        Me.txtBunrui25.BackColor = System.Drawing.SystemColors.Window
        Me.txtBunrui25.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtBunrui25.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtBunrui25.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.txtBunrui25.Location = New System.Drawing.Point(50, 198)
        Me.txtBunrui25.MaxLength = 20
        Me.txtBunrui25.Name = "txtBunrui25"
        Me.txtBunrui25.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtBunrui25.Size = New System.Drawing.Size(197, 19)
        Me.txtBunrui25.TabIndex = 36
        '
        'txtBunrui24
        '
        Me.txtBunrui24.AcceptsReturn = True
        Me.txtBunrui24.BackColor = System.Drawing.SystemColors.Window
        Me.txtBunrui24.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtBunrui24.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtBunrui24.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.txtBunrui24.Location = New System.Drawing.Point(50, 174)
        Me.txtBunrui24.MaxLength = 20
        Me.txtBunrui24.Name = "txtBunrui24"
        Me.txtBunrui24.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtBunrui24.Size = New System.Drawing.Size(197, 19)
        Me.txtBunrui24.TabIndex = 35
        '
        'txtBunrui23
        '
        Me.txtBunrui23.AcceptsReturn = True
        Me.txtBunrui23.BackColor = System.Drawing.SystemColors.Window
        Me.txtBunrui23.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtBunrui23.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtBunrui23.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.txtBunrui23.Location = New System.Drawing.Point(50, 150)
        Me.txtBunrui23.MaxLength = 20
        Me.txtBunrui23.Name = "txtBunrui23"
        Me.txtBunrui23.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtBunrui23.Size = New System.Drawing.Size(197, 19)
        Me.txtBunrui23.TabIndex = 34
        '
        'txtBunrui22
        '
        Me.txtBunrui22.AcceptsReturn = True
        Me.txtBunrui22.BackColor = System.Drawing.SystemColors.Window
        Me.txtBunrui22.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtBunrui22.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtBunrui22.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.txtBunrui22.Location = New System.Drawing.Point(50, 126)
        Me.txtBunrui22.MaxLength = 20
        Me.txtBunrui22.Name = "txtBunrui22"
        Me.txtBunrui22.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtBunrui22.Size = New System.Drawing.Size(197, 19)
        Me.txtBunrui22.TabIndex = 33
        '
        'txtBunrui21
        '
        Me.txtBunrui21.AcceptsReturn = True
        Me.txtBunrui21.BackColor = System.Drawing.SystemColors.Window
        Me.txtBunrui21.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtBunrui21.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtBunrui21.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.txtBunrui21.Location = New System.Drawing.Point(50, 102)
        Me.txtBunrui21.MaxLength = 20
        Me.txtBunrui21.Name = "txtBunrui21"
        Me.txtBunrui21.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtBunrui21.Size = New System.Drawing.Size(197, 19)
        Me.txtBunrui21.TabIndex = 32
        '
        'txtBunrui20
        '
        Me.txtBunrui20.AcceptsReturn = True
        Me.txtBunrui20.BackColor = System.Drawing.SystemColors.Window
        Me.txtBunrui20.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtBunrui20.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtBunrui20.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.txtBunrui20.Location = New System.Drawing.Point(50, 78)
        Me.txtBunrui20.MaxLength = 20
        Me.txtBunrui20.Name = "txtBunrui20"
        Me.txtBunrui20.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtBunrui20.Size = New System.Drawing.Size(197, 19)
        Me.txtBunrui20.TabIndex = 31
        '
        'txtBunrui19
        '
        Me.txtBunrui19.AcceptsReturn = True
        Me.txtBunrui19.BackColor = System.Drawing.SystemColors.Window
        Me.txtBunrui19.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtBunrui19.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtBunrui19.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.txtBunrui19.Location = New System.Drawing.Point(50, 54)
        Me.txtBunrui19.MaxLength = 20
        Me.txtBunrui19.Name = "txtBunrui19"
        Me.txtBunrui19.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtBunrui19.Size = New System.Drawing.Size(197, 19)
        Me.txtBunrui19.TabIndex = 30
        '
        'txtBunrui18
        '
        Me.txtBunrui18.AcceptsReturn = True
        Me.txtBunrui18.BackColor = System.Drawing.SystemColors.Window
        Me.txtBunrui18.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtBunrui18.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtBunrui18.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.txtBunrui18.Location = New System.Drawing.Point(50, 30)
        Me.txtBunrui18.MaxLength = 20
        Me.txtBunrui18.Name = "txtBunrui18"
        Me.txtBunrui18.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtBunrui18.Size = New System.Drawing.Size(197, 19)
        Me.txtBunrui18.TabIndex = 29
        '
        'txtBunruiTitle2
        '
        Me.txtBunruiTitle2.AcceptsReturn = True
        Me.txtBunruiTitle2.BackColor = System.Drawing.SystemColors.Window
        Me.txtBunruiTitle2.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtBunruiTitle2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtBunruiTitle2.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.txtBunruiTitle2.Location = New System.Drawing.Point(50, 6)
        Me.txtBunruiTitle2.MaxLength = 20
        Me.txtBunruiTitle2.Name = "txtBunruiTitle2"
        Me.txtBunruiTitle2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtBunruiTitle2.Size = New System.Drawing.Size(141, 19)
        Me.txtBunruiTitle2.TabIndex = 28
        '
        '_lblBunrui_26
        '
        Me._lblBunrui_26.AutoSize = True
        Me._lblBunrui_26.BackColor = System.Drawing.SystemColors.Control
        Me._lblBunrui_26.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblBunrui_26.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblBunrui_26.Location = New System.Drawing.Point(8, 225)
        Me._lblBunrui_26.Name = "_lblBunrui_26"
        Me._lblBunrui_26.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblBunrui_26.Size = New System.Drawing.Size(35, 12)
        Me._lblBunrui_26.TabIndex = 90
        Me._lblBunrui_26.Text = "ﾃﾞｰﾀ9"
        '
        '_lblBunrui_25
        '
        Me._lblBunrui_25.AutoSize = True
        Me._lblBunrui_25.BackColor = System.Drawing.SystemColors.Control
        Me._lblBunrui_25.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblBunrui_25.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblBunrui_25.Location = New System.Drawing.Point(8, 201)
        Me._lblBunrui_25.Name = "_lblBunrui_25"
        Me._lblBunrui_25.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblBunrui_25.Size = New System.Drawing.Size(35, 12)
        Me._lblBunrui_25.TabIndex = 89
        Me._lblBunrui_25.Text = "ﾃﾞｰﾀ8"
        '
        '_lblBunrui_24
        '
        Me._lblBunrui_24.AutoSize = True
        Me._lblBunrui_24.BackColor = System.Drawing.SystemColors.Control
        Me._lblBunrui_24.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblBunrui_24.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblBunrui_24.Location = New System.Drawing.Point(8, 177)
        Me._lblBunrui_24.Name = "_lblBunrui_24"
        Me._lblBunrui_24.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblBunrui_24.Size = New System.Drawing.Size(35, 12)
        Me._lblBunrui_24.TabIndex = 88
        Me._lblBunrui_24.Text = "ﾃﾞｰﾀ7"
        '
        '_lblBunrui_23
        '
        Me._lblBunrui_23.AutoSize = True
        Me._lblBunrui_23.BackColor = System.Drawing.SystemColors.Control
        Me._lblBunrui_23.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblBunrui_23.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblBunrui_23.Location = New System.Drawing.Point(8, 153)
        Me._lblBunrui_23.Name = "_lblBunrui_23"
        Me._lblBunrui_23.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblBunrui_23.Size = New System.Drawing.Size(35, 12)
        Me._lblBunrui_23.TabIndex = 87
        Me._lblBunrui_23.Text = "ﾃﾞｰﾀ6"
        '
        '_lblBunrui_22
        '
        Me._lblBunrui_22.AutoSize = True
        Me._lblBunrui_22.BackColor = System.Drawing.SystemColors.Control
        Me._lblBunrui_22.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblBunrui_22.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblBunrui_22.Location = New System.Drawing.Point(8, 129)
        Me._lblBunrui_22.Name = "_lblBunrui_22"
        Me._lblBunrui_22.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblBunrui_22.Size = New System.Drawing.Size(35, 12)
        Me._lblBunrui_22.TabIndex = 86
        Me._lblBunrui_22.Text = "ﾃﾞｰﾀ5"
        '
        '_lblBunrui_21
        '
        Me._lblBunrui_21.AutoSize = True
        Me._lblBunrui_21.BackColor = System.Drawing.SystemColors.Control
        Me._lblBunrui_21.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblBunrui_21.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblBunrui_21.Location = New System.Drawing.Point(8, 105)
        Me._lblBunrui_21.Name = "_lblBunrui_21"
        Me._lblBunrui_21.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblBunrui_21.Size = New System.Drawing.Size(35, 12)
        Me._lblBunrui_21.TabIndex = 85
        Me._lblBunrui_21.Text = "ﾃﾞｰﾀ4"
        '
        '_lblBunrui_20
        '
        Me._lblBunrui_20.AutoSize = True
        Me._lblBunrui_20.BackColor = System.Drawing.SystemColors.Control
        Me._lblBunrui_20.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblBunrui_20.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblBunrui_20.Location = New System.Drawing.Point(8, 81)
        Me._lblBunrui_20.Name = "_lblBunrui_20"
        Me._lblBunrui_20.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblBunrui_20.Size = New System.Drawing.Size(35, 12)
        Me._lblBunrui_20.TabIndex = 84
        Me._lblBunrui_20.Text = "ﾃﾞｰﾀ3"
        '
        '_lblBunrui_19
        '
        Me._lblBunrui_19.AutoSize = True
        Me._lblBunrui_19.BackColor = System.Drawing.SystemColors.Control
        Me._lblBunrui_19.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblBunrui_19.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblBunrui_19.Location = New System.Drawing.Point(8, 57)
        Me._lblBunrui_19.Name = "_lblBunrui_19"
        Me._lblBunrui_19.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblBunrui_19.Size = New System.Drawing.Size(35, 12)
        Me._lblBunrui_19.TabIndex = 83
        Me._lblBunrui_19.Text = "ﾃﾞｰﾀ2"
        '
        '_lblBunrui_18
        '
        Me._lblBunrui_18.AutoSize = True
        Me._lblBunrui_18.BackColor = System.Drawing.SystemColors.Control
        Me._lblBunrui_18.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblBunrui_18.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblBunrui_18.Location = New System.Drawing.Point(8, 33)
        Me._lblBunrui_18.Name = "_lblBunrui_18"
        Me._lblBunrui_18.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblBunrui_18.Size = New System.Drawing.Size(35, 12)
        Me._lblBunrui_18.TabIndex = 82
        Me._lblBunrui_18.Text = "ﾃﾞｰﾀ1"
        '
        '_lblBunruiTitle_2
        '
        Me._lblBunruiTitle_2.AutoSize = True
        Me._lblBunruiTitle_2.BackColor = System.Drawing.SystemColors.Control
        Me._lblBunruiTitle_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblBunruiTitle_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblBunruiTitle_2.Location = New System.Drawing.Point(8, 9)
        Me._lblBunruiTitle_2.Name = "_lblBunruiTitle_2"
        Me._lblBunruiTitle_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblBunruiTitle_2.Size = New System.Drawing.Size(41, 12)
        Me._lblBunruiTitle_2.TabIndex = 81
        Me._lblBunruiTitle_2.Text = "分類名"
        '
        'TabPage5
        '
        Me.TabPage5.Controls.Add(Me.fra4)
        Me.TabPage5.Location = New System.Drawing.Point(4, 22)
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.Size = New System.Drawing.Size(273, 243)
        Me.TabPage5.TabIndex = 4
        Me.TabPage5.Text = "分類4"
        Me.TabPage5.UseVisualStyleBackColor = True
        '
        'TabPage6
        '
        Me.TabPage6.Controls.Add(Me.fra5)
        Me.TabPage6.Location = New System.Drawing.Point(4, 22)
        Me.TabPage6.Name = "TabPage6"
        Me.TabPage6.Size = New System.Drawing.Size(273, 243)
        Me.TabPage6.TabIndex = 5
        Me.TabPage6.Text = "分類5"
        Me.TabPage6.UseVisualStyleBackColor = True
        '
        'fra5
        '
        Me.fra5.BackColor = System.Drawing.SystemColors.Control
        Me.fra5.Controls.Add(Me.txtBunrui44)
        Me.fra5.Controls.Add(Me.txtBunrui43)
        Me.fra5.Controls.Add(Me.txtBunrui42)
        Me.fra5.Controls.Add(Me.txtBunrui41)
        Me.fra5.Controls.Add(Me.txtBunrui40)
        Me.fra5.Controls.Add(Me.txtBunrui39)
        Me.fra5.Controls.Add(Me.txtBunrui38)
        Me.fra5.Controls.Add(Me.txtBunrui37)
        Me.fra5.Controls.Add(Me.txtBunrui36)
        Me.fra5.Controls.Add(Me.txtBunruiTitle4)
        Me.fra5.Controls.Add(Me._lblBunrui_44)
        Me.fra5.Controls.Add(Me._lblBunrui_43)
        Me.fra5.Controls.Add(Me._lblBunrui_42)
        Me.fra5.Controls.Add(Me._lblBunrui_41)
        Me.fra5.Controls.Add(Me._lblBunrui_40)
        Me.fra5.Controls.Add(Me._lblBunrui_39)
        Me.fra5.Controls.Add(Me._lblBunrui_38)
        Me.fra5.Controls.Add(Me._lblBunrui_37)
        Me.fra5.Controls.Add(Me._lblBunrui_36)
        Me.fra5.Controls.Add(Me._lblBunruiTitle_4)
        Me.fra5.Cursor = System.Windows.Forms.Cursors.Default
        Me.fra5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fra5.Location = New System.Drawing.Point(-1, -1)
        Me.fra5.Name = "fra5"
        Me.fra5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fra5.Size = New System.Drawing.Size(275, 245)
        Me.fra5.TabIndex = 60
        '
        'txtBunrui44
        '
        Me.txtBunrui44.AcceptsReturn = True
        Me.txtBunrui44.BackColor = System.Drawing.SystemColors.Window
        Me.txtBunrui44.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtBunrui44.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtBunrui44.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.txtBunrui44.Location = New System.Drawing.Point(50, 222)
        Me.txtBunrui44.MaxLength = 20
        Me.txtBunrui44.Name = "txtBunrui44"
        Me.txtBunrui44.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtBunrui44.Size = New System.Drawing.Size(197, 19)
        Me.txtBunrui44.TabIndex = 57
        '
        'txtBunrui43
        '
        Me.txtBunrui43.AcceptsReturn = True
        Me.txtBunrui43.BackColor = System.Drawing.SystemColors.Window
        Me.txtBunrui43.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtBunrui43.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtBunrui43.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.txtBunrui43.Location = New System.Drawing.Point(50, 198)
        Me.txtBunrui43.MaxLength = 20
        Me.txtBunrui43.Name = "txtBunrui43"
        Me.txtBunrui43.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtBunrui43.Size = New System.Drawing.Size(197, 19)
        Me.txtBunrui43.TabIndex = 56
        '
        'txtBunrui42
        '
        Me.txtBunrui42.AcceptsReturn = True
        Me.txtBunrui42.BackColor = System.Drawing.SystemColors.Window
        Me.txtBunrui42.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtBunrui42.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtBunrui42.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.txtBunrui42.Location = New System.Drawing.Point(50, 174)
        Me.txtBunrui42.MaxLength = 20
        Me.txtBunrui42.Name = "txtBunrui42"
        Me.txtBunrui42.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtBunrui42.Size = New System.Drawing.Size(197, 19)
        Me.txtBunrui42.TabIndex = 55
        '
        'txtBunrui41
        '
        Me.txtBunrui41.AcceptsReturn = True
        Me.txtBunrui41.BackColor = System.Drawing.SystemColors.Window
        Me.txtBunrui41.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtBunrui41.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtBunrui41.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.txtBunrui41.Location = New System.Drawing.Point(50, 150)
        Me.txtBunrui41.MaxLength = 20
        Me.txtBunrui41.Name = "txtBunrui41"
        Me.txtBunrui41.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtBunrui41.Size = New System.Drawing.Size(197, 19)
        Me.txtBunrui41.TabIndex = 54
        '
        'txtBunrui40
        '
        Me.txtBunrui40.AcceptsReturn = True
        Me.txtBunrui40.BackColor = System.Drawing.SystemColors.Window
        Me.txtBunrui40.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtBunrui40.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtBunrui40.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.txtBunrui40.Location = New System.Drawing.Point(50, 126)
        Me.txtBunrui40.MaxLength = 20
        Me.txtBunrui40.Name = "txtBunrui40"
        Me.txtBunrui40.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtBunrui40.Size = New System.Drawing.Size(197, 19)
        Me.txtBunrui40.TabIndex = 53
        '
        'txtBunrui39
        '
        Me.txtBunrui39.AcceptsReturn = True
        Me.txtBunrui39.BackColor = System.Drawing.SystemColors.Window
        Me.txtBunrui39.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtBunrui39.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtBunrui39.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.txtBunrui39.Location = New System.Drawing.Point(50, 102)
        Me.txtBunrui39.MaxLength = 20
        Me.txtBunrui39.Name = "txtBunrui39"
        Me.txtBunrui39.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtBunrui39.Size = New System.Drawing.Size(197, 19)
        Me.txtBunrui39.TabIndex = 52
        '
        'txtBunrui38
        '
        Me.txtBunrui38.AcceptsReturn = True
        Me.txtBunrui38.BackColor = System.Drawing.SystemColors.Window
        Me.txtBunrui38.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtBunrui38.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtBunrui38.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.txtBunrui38.Location = New System.Drawing.Point(50, 78)
        Me.txtBunrui38.MaxLength = 20
        Me.txtBunrui38.Name = "txtBunrui38"
        Me.txtBunrui38.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtBunrui38.Size = New System.Drawing.Size(197, 19)
        Me.txtBunrui38.TabIndex = 51
        '
        'txtBunrui37
        '
        Me.txtBunrui37.AcceptsReturn = True
        Me.txtBunrui37.BackColor = System.Drawing.SystemColors.Window
        Me.txtBunrui37.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtBunrui37.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtBunrui37.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.txtBunrui37.Location = New System.Drawing.Point(50, 54)
        Me.txtBunrui37.MaxLength = 20
        Me.txtBunrui37.Name = "txtBunrui37"
        Me.txtBunrui37.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtBunrui37.Size = New System.Drawing.Size(197, 19)
        Me.txtBunrui37.TabIndex = 50
        '
        'txtBunrui36
        '
        Me.txtBunrui36.AcceptsReturn = True
        Me.txtBunrui36.BackColor = System.Drawing.SystemColors.Window
        Me.txtBunrui36.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtBunrui36.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtBunrui36.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.txtBunrui36.Location = New System.Drawing.Point(50, 30)
        Me.txtBunrui36.MaxLength = 20
        Me.txtBunrui36.Name = "txtBunrui36"
        Me.txtBunrui36.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtBunrui36.Size = New System.Drawing.Size(197, 19)
        Me.txtBunrui36.TabIndex = 49
        '
        'txtBunruiTitle4
        '
        Me.txtBunruiTitle4.AcceptsReturn = True
        Me.txtBunruiTitle4.BackColor = System.Drawing.SystemColors.Window
        Me.txtBunruiTitle4.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtBunruiTitle4.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtBunruiTitle4.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.txtBunruiTitle4.Location = New System.Drawing.Point(50, 6)
        Me.txtBunruiTitle4.MaxLength = 20
        Me.txtBunruiTitle4.Name = "txtBunruiTitle4"
        Me.txtBunruiTitle4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtBunruiTitle4.Size = New System.Drawing.Size(141, 19)
        Me.txtBunruiTitle4.TabIndex = 48
        '
        '_lblBunrui_44
        '
        Me._lblBunrui_44.AutoSize = True
        Me._lblBunrui_44.BackColor = System.Drawing.SystemColors.Control
        Me._lblBunrui_44.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblBunrui_44.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblBunrui_44.Location = New System.Drawing.Point(8, 225)
        Me._lblBunrui_44.Name = "_lblBunrui_44"
        Me._lblBunrui_44.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblBunrui_44.Size = New System.Drawing.Size(35, 12)
        Me._lblBunrui_44.TabIndex = 68
        Me._lblBunrui_44.Text = "ﾃﾞｰﾀ9"
        '
        '_lblBunrui_43
        '
        Me._lblBunrui_43.AutoSize = True
        Me._lblBunrui_43.BackColor = System.Drawing.SystemColors.Control
        Me._lblBunrui_43.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblBunrui_43.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblBunrui_43.Location = New System.Drawing.Point(8, 201)
        Me._lblBunrui_43.Name = "_lblBunrui_43"
        Me._lblBunrui_43.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblBunrui_43.Size = New System.Drawing.Size(35, 12)
        Me._lblBunrui_43.TabIndex = 67
        Me._lblBunrui_43.Text = "ﾃﾞｰﾀ8"
        '
        '_lblBunrui_42
        '
        Me._lblBunrui_42.AutoSize = True
        Me._lblBunrui_42.BackColor = System.Drawing.SystemColors.Control
        Me._lblBunrui_42.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblBunrui_42.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblBunrui_42.Location = New System.Drawing.Point(8, 177)
        Me._lblBunrui_42.Name = "_lblBunrui_42"
        Me._lblBunrui_42.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblBunrui_42.Size = New System.Drawing.Size(35, 12)
        Me._lblBunrui_42.TabIndex = 66
        Me._lblBunrui_42.Text = "ﾃﾞｰﾀ7"
        '
        '_lblBunrui_41
        '
        Me._lblBunrui_41.AutoSize = True
        Me._lblBunrui_41.BackColor = System.Drawing.SystemColors.Control
        Me._lblBunrui_41.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblBunrui_41.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblBunrui_41.Location = New System.Drawing.Point(8, 153)
        Me._lblBunrui_41.Name = "_lblBunrui_41"
        Me._lblBunrui_41.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblBunrui_41.Size = New System.Drawing.Size(35, 12)
        Me._lblBunrui_41.TabIndex = 65
        Me._lblBunrui_41.Text = "ﾃﾞｰﾀ6"
        '
        '_lblBunrui_40
        '
        Me._lblBunrui_40.AutoSize = True
        Me._lblBunrui_40.BackColor = System.Drawing.SystemColors.Control
        Me._lblBunrui_40.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblBunrui_40.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblBunrui_40.Location = New System.Drawing.Point(8, 129)
        Me._lblBunrui_40.Name = "_lblBunrui_40"
        Me._lblBunrui_40.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblBunrui_40.Size = New System.Drawing.Size(35, 12)
        Me._lblBunrui_40.TabIndex = 64
        Me._lblBunrui_40.Text = "ﾃﾞｰﾀ5"
        '
        '_lblBunrui_39
        '
        Me._lblBunrui_39.AutoSize = True
        Me._lblBunrui_39.BackColor = System.Drawing.SystemColors.Control
        Me._lblBunrui_39.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblBunrui_39.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblBunrui_39.Location = New System.Drawing.Point(8, 105)
        Me._lblBunrui_39.Name = "_lblBunrui_39"
        Me._lblBunrui_39.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblBunrui_39.Size = New System.Drawing.Size(35, 12)
        Me._lblBunrui_39.TabIndex = 63
        Me._lblBunrui_39.Text = "ﾃﾞｰﾀ4"
        '
        '_lblBunrui_38
        '
        Me._lblBunrui_38.AutoSize = True
        Me._lblBunrui_38.BackColor = System.Drawing.SystemColors.Control
        Me._lblBunrui_38.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblBunrui_38.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblBunrui_38.Location = New System.Drawing.Point(8, 81)
        Me._lblBunrui_38.Name = "_lblBunrui_38"
        Me._lblBunrui_38.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblBunrui_38.Size = New System.Drawing.Size(35, 12)
        Me._lblBunrui_38.TabIndex = 62
        Me._lblBunrui_38.Text = "ﾃﾞｰﾀ3"
        '
        '_lblBunrui_37
        '
        Me._lblBunrui_37.AutoSize = True
        Me._lblBunrui_37.BackColor = System.Drawing.SystemColors.Control
        Me._lblBunrui_37.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblBunrui_37.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblBunrui_37.Location = New System.Drawing.Point(8, 57)
        Me._lblBunrui_37.Name = "_lblBunrui_37"
        Me._lblBunrui_37.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblBunrui_37.Size = New System.Drawing.Size(35, 12)
        Me._lblBunrui_37.TabIndex = 61
        Me._lblBunrui_37.Text = "ﾃﾞｰﾀ2"
        '
        '_lblBunrui_36
        '
        Me._lblBunrui_36.AutoSize = True
        Me._lblBunrui_36.BackColor = System.Drawing.SystemColors.Control
        Me._lblBunrui_36.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblBunrui_36.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblBunrui_36.Location = New System.Drawing.Point(8, 33)
        Me._lblBunrui_36.Name = "_lblBunrui_36"
        Me._lblBunrui_36.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblBunrui_36.Size = New System.Drawing.Size(35, 12)
        Me._lblBunrui_36.TabIndex = 60
        Me._lblBunrui_36.Text = "ﾃﾞｰﾀ1"
        '
        '_lblBunruiTitle_4
        '
        Me._lblBunruiTitle_4.AutoSize = True
        Me._lblBunruiTitle_4.BackColor = System.Drawing.SystemColors.Control
        Me._lblBunruiTitle_4.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblBunruiTitle_4.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblBunruiTitle_4.Location = New System.Drawing.Point(8, 9)
        Me._lblBunruiTitle_4.Name = "_lblBunruiTitle_4"
        Me._lblBunruiTitle_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblBunruiTitle_4.Size = New System.Drawing.Size(41, 12)
        Me._lblBunruiTitle_4.TabIndex = 59
        Me._lblBunruiTitle_4.Text = "分類名"
        '
        'dlgEditWoodUser
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(376, 277)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.vst)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Location = New System.Drawing.Point(2, 28)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgEditWoodUser"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "ユーザー設定"
        Me.fra4.ResumeLayout(False)
        Me.fra4.PerformLayout()
        Me.vst.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.fra0.ResumeLayout(False)
        Me.fra0.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.fra1.ResumeLayout(False)
        Me.fra1.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.fra2.ResumeLayout(False)
        Me.fra2.PerformLayout()
        Me.TabPage4.ResumeLayout(False)
        Me.fra3.ResumeLayout(False)
        Me.fra3.PerformLayout()
        Me.TabPage5.ResumeLayout(False)
        Me.TabPage6.ResumeLayout(False)
        Me.fra5.ResumeLayout(False)
        Me.fra5.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents cmdOK As System.Windows.Forms.Button
    Private WithEvents cmdCancel As System.Windows.Forms.Button
    Private WithEvents txtBunrui35 As System.Windows.Forms.TextBox
    Private WithEvents txtBunrui34 As System.Windows.Forms.TextBox
    Private WithEvents txtBunrui33 As System.Windows.Forms.TextBox
    Private WithEvents txtBunrui32 As System.Windows.Forms.TextBox
    Private WithEvents txtBunrui31 As System.Windows.Forms.TextBox
    Private WithEvents txtBunrui30 As System.Windows.Forms.TextBox
    Private WithEvents txtBunrui29 As System.Windows.Forms.TextBox
    Private WithEvents txtBunrui28 As System.Windows.Forms.TextBox
    Private WithEvents txtBunrui27 As System.Windows.Forms.TextBox
    Private WithEvents txtBunruiTitle3 As System.Windows.Forms.TextBox
    Private WithEvents _lblBunrui_35 As System.Windows.Forms.Label
    Private WithEvents _lblBunrui_34 As System.Windows.Forms.Label
    Private WithEvents _lblBunrui_33 As System.Windows.Forms.Label
    Private WithEvents _lblBunrui_32 As System.Windows.Forms.Label
    Private WithEvents _lblBunrui_31 As System.Windows.Forms.Label
    Private WithEvents _lblBunrui_30 As System.Windows.Forms.Label
    Private WithEvents _lblBunrui_29 As System.Windows.Forms.Label
    Private WithEvents _lblBunrui_28 As System.Windows.Forms.Label
    Private WithEvents _lblBunrui_27 As System.Windows.Forms.Label
    Private WithEvents _lblBunruiTitle_3 As System.Windows.Forms.Label
    Private WithEvents fra4 As System.Windows.Forms.Panel
    Private WithEvents vst As System.Windows.Forms.TabControl
    Private WithEvents TabPage1 As System.Windows.Forms.TabPage
    Private WithEvents fra0 As System.Windows.Forms.Panel
    Private WithEvents txtTokusei0 As System.Windows.Forms.TextBox
    Private WithEvents txtTokusei1 As System.Windows.Forms.TextBox
    Private WithEvents txtTokusei2 As System.Windows.Forms.TextBox
    Private WithEvents txtTokusei3 As System.Windows.Forms.TextBox
    Private WithEvents txtTokusei4 As System.Windows.Forms.TextBox
    Private WithEvents TabPage2 As System.Windows.Forms.TabPage
    Private WithEvents fra1 As System.Windows.Forms.Panel
    Private WithEvents txtBunruiTitle0 As System.Windows.Forms.TextBox
    Private WithEvents txtBunrui0 As System.Windows.Forms.TextBox
    Private WithEvents txtBunrui1 As System.Windows.Forms.TextBox
    Private WithEvents txtBunrui2 As System.Windows.Forms.TextBox
    Private WithEvents txtBunrui3 As System.Windows.Forms.TextBox
    Private WithEvents txtBunrui4 As System.Windows.Forms.TextBox
    Private WithEvents txtBunrui5 As System.Windows.Forms.TextBox
    Private WithEvents txtBunrui6 As System.Windows.Forms.TextBox
    Private WithEvents txtBunrui7 As System.Windows.Forms.TextBox
    Private WithEvents txtBunrui8 As System.Windows.Forms.TextBox
    Private WithEvents _lblBunruiTitle_0 As System.Windows.Forms.Label
    Private WithEvents _lblBunrui_0 As System.Windows.Forms.Label
    Private WithEvents _lblBunrui_1 As System.Windows.Forms.Label
    Private WithEvents _lblBunrui_2 As System.Windows.Forms.Label
    Private WithEvents _lblBunrui_3 As System.Windows.Forms.Label
    Private WithEvents _lblBunrui_4 As System.Windows.Forms.Label
    Private WithEvents _lblBunrui_5 As System.Windows.Forms.Label
    Private WithEvents _lblBunrui_6 As System.Windows.Forms.Label
    Private WithEvents _lblBunrui_7 As System.Windows.Forms.Label
    Private WithEvents _lblBunrui_8 As System.Windows.Forms.Label
    Private WithEvents TabPage3 As System.Windows.Forms.TabPage
    Private WithEvents fra2 As System.Windows.Forms.Panel
    Private WithEvents txtBunrui17 As System.Windows.Forms.TextBox
    Private WithEvents txtBunrui16 As System.Windows.Forms.TextBox
    Private WithEvents txtBunrui15 As System.Windows.Forms.TextBox
    Private WithEvents txtBunrui14 As System.Windows.Forms.TextBox
    Private WithEvents txtBunrui13 As System.Windows.Forms.TextBox
    Private WithEvents txtBunrui12 As System.Windows.Forms.TextBox
    Private WithEvents txtBunrui11 As System.Windows.Forms.TextBox
    Private WithEvents txtBunrui10 As System.Windows.Forms.TextBox
    Private WithEvents txtBunrui9 As System.Windows.Forms.TextBox
    Private WithEvents txtBunruiTitle1 As System.Windows.Forms.TextBox
    Private WithEvents _lblBunrui_17 As System.Windows.Forms.Label
    Private WithEvents _lblBunrui_16 As System.Windows.Forms.Label
    Private WithEvents _lblBunrui_15 As System.Windows.Forms.Label
    Private WithEvents _lblBunrui_14 As System.Windows.Forms.Label
    Private WithEvents _lblBunrui_13 As System.Windows.Forms.Label
    Private WithEvents _lblBunrui_12 As System.Windows.Forms.Label
    Private WithEvents _lblBunrui_11 As System.Windows.Forms.Label
    Private WithEvents _lblBunrui_10 As System.Windows.Forms.Label
    Private WithEvents _lblBunrui_9 As System.Windows.Forms.Label
    Private WithEvents _lblBunruiTitle_1 As System.Windows.Forms.Label
    Private WithEvents TabPage4 As System.Windows.Forms.TabPage
    Private WithEvents fra3 As System.Windows.Forms.Panel
    Private WithEvents txtBunrui26 As System.Windows.Forms.TextBox
    Private WithEvents txtBunrui25 As System.Windows.Forms.TextBox
    Private WithEvents txtBunrui24 As System.Windows.Forms.TextBox
    Private WithEvents txtBunrui23 As System.Windows.Forms.TextBox
    Private WithEvents txtBunrui22 As System.Windows.Forms.TextBox
    Private WithEvents txtBunrui21 As System.Windows.Forms.TextBox
    Private WithEvents txtBunrui20 As System.Windows.Forms.TextBox
    Private WithEvents txtBunrui19 As System.Windows.Forms.TextBox
    Private WithEvents txtBunrui18 As System.Windows.Forms.TextBox
    Private WithEvents txtBunruiTitle2 As System.Windows.Forms.TextBox
    Private WithEvents _lblBunrui_26 As System.Windows.Forms.Label
    Private WithEvents _lblBunrui_25 As System.Windows.Forms.Label
    Private WithEvents _lblBunrui_24 As System.Windows.Forms.Label
    Private WithEvents _lblBunrui_23 As System.Windows.Forms.Label
    Private WithEvents _lblBunrui_22 As System.Windows.Forms.Label
    Private WithEvents _lblBunrui_21 As System.Windows.Forms.Label
    Private WithEvents _lblBunrui_20 As System.Windows.Forms.Label
    Private WithEvents _lblBunrui_19 As System.Windows.Forms.Label
    Private WithEvents _lblBunrui_18 As System.Windows.Forms.Label
    Private WithEvents _lblBunruiTitle_2 As System.Windows.Forms.Label
    Private WithEvents TabPage5 As System.Windows.Forms.TabPage
    Private WithEvents TabPage6 As System.Windows.Forms.TabPage
    Private WithEvents fra5 As System.Windows.Forms.Panel
    Private WithEvents txtBunrui44 As System.Windows.Forms.TextBox
    Private WithEvents txtBunrui43 As System.Windows.Forms.TextBox
    Private WithEvents txtBunrui42 As System.Windows.Forms.TextBox
    Private WithEvents txtBunrui41 As System.Windows.Forms.TextBox
    Private WithEvents txtBunrui40 As System.Windows.Forms.TextBox
    Private WithEvents txtBunrui39 As System.Windows.Forms.TextBox
    Private WithEvents txtBunrui38 As System.Windows.Forms.TextBox
    Private WithEvents txtBunrui37 As System.Windows.Forms.TextBox
    Private WithEvents txtBunrui36 As System.Windows.Forms.TextBox
    Private WithEvents txtBunruiTitle4 As System.Windows.Forms.TextBox
    Private WithEvents _lblBunrui_44 As System.Windows.Forms.Label
    Private WithEvents _lblBunrui_43 As System.Windows.Forms.Label
    Private WithEvents _lblBunrui_42 As System.Windows.Forms.Label
    Private WithEvents _lblBunrui_41 As System.Windows.Forms.Label
    Private WithEvents _lblBunrui_40 As System.Windows.Forms.Label
    Private WithEvents _lblBunrui_39 As System.Windows.Forms.Label
    Private WithEvents _lblBunrui_38 As System.Windows.Forms.Label
    Private WithEvents _lblBunrui_37 As System.Windows.Forms.Label
    Private WithEvents _lblBunrui_36 As System.Windows.Forms.Label
    Private WithEvents _lblBunruiTitle_4 As System.Windows.Forms.Label
#End Region
End Class
