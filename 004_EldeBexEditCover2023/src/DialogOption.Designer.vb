<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DialogOption
#Region "Windows フォーム デザイナで生成されたコード "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'この呼び出しは Windows フォーム デザイナで必要です。
		InitializeComponent()
	End Sub
	'Windows フォームは Dispose をオーバーライドしてコンポーネント一覧をクリーンアップします。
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
	'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
	'Windows フォーム デザイナを使用して変更できます。  
	'コード エディタを使って変更しないでください。
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.fra4 = New System.Windows.Forms.GroupBox
        Me.cmdClearBackPic = New System.Windows.Forms.Button
        Me.cmdLoadBackPic = New System.Windows.Forms.Button
        Me.lbl8 = New System.Windows.Forms.Label
        Me.fra2 = New System.Windows.Forms.GroupBox
        Me.cmdLoadMituFile = New System.Windows.Forms.Button
        Me.cmdEditItem = New System.Windows.Forms.Button
        Me.fra3 = New System.Windows.Forms.GroupBox
        Me.optShowTextMode1 = New System.Windows.Forms.RadioButton
        Me.optShowTextMode0 = New System.Windows.Forms.RadioButton
        Me.lbl7 = New System.Windows.Forms.Label
        Me.lbl6 = New System.Windows.Forms.Label
        Me.fra1 = New System.Windows.Forms.GroupBox
        Me.cmdColor1 = New System.Windows.Forms.Button
        Me.cmdColor3 = New System.Windows.Forms.Button
        Me.chkItemBorder = New System.Windows.Forms.CheckBox
        Me.cmdColor0 = New System.Windows.Forms.Button
        Me.cmdColor2 = New System.Windows.Forms.Button
        Me.cmdColor4 = New System.Windows.Forms.Button
        Me.cboFont = New System.Windows.Forms.ComboBox
        Me.lbl5 = New System.Windows.Forms.Label
        Me.lbl4 = New System.Windows.Forms.Label
        Me.lbl3 = New System.Windows.Forms.Label
        Me.lbl2 = New System.Windows.Forms.Label
        Me.lbl0 = New System.Windows.Forms.Label
        Me.lbl1 = New System.Windows.Forms.Label
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.fra0 = New System.Windows.Forms.GroupBox
        Me.chkShowGrid = New System.Windows.Forms.CheckBox
        Me.chkDragUnit = New System.Windows.Forms.CheckBox
        Me.txtDragUnit = New System.Windows.Forms.TextBox
        Me.lblGridA = New System.Windows.Forms.Label
        Me.lblGridB = New System.Windows.Forms.Label
        Me.hlp = New System.Windows.Forms.HelpProvider
        Me.fra4.SuspendLayout()
        Me.fra2.SuspendLayout()
        Me.fra3.SuspendLayout()
        Me.fra1.SuspendLayout()
        Me.fra0.SuspendLayout()
        Me.SuspendLayout()
        '
        'fra4
        '
        Me.fra4.BackColor = System.Drawing.SystemColors.Control
        Me.fra4.Controls.Add(Me.cmdClearBackPic)
        Me.fra4.Controls.Add(Me.cmdLoadBackPic)
        Me.fra4.Controls.Add(Me.lbl8)
        Me.fra4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fra4.Location = New System.Drawing.Point(320, 201)
        Me.fra4.Name = "fra4"
        Me.fra4.Padding = New System.Windows.Forms.Padding(0)
        Me.fra4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fra4.Size = New System.Drawing.Size(332, 95)
        Me.fra4.TabIndex = 29
        Me.fra4.TabStop = False
        Me.fra4.Text = "背景画像"
        '
        'cmdClearBackPic
        '
        Me.cmdClearBackPic.BackColor = System.Drawing.SystemColors.Control
        Me.cmdClearBackPic.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdClearBackPic.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdClearBackPic.Location = New System.Drawing.Point(246, 54)
        Me.cmdClearBackPic.Name = "cmdClearBackPic"
        Me.cmdClearBackPic.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdClearBackPic.Size = New System.Drawing.Size(72, 26)
        Me.cmdClearBackPic.TabIndex = 31
        Me.cmdClearBackPic.Text = "消去"
        Me.cmdClearBackPic.UseVisualStyleBackColor = True
        '
        'cmdLoadBackPic
        '
        Me.cmdLoadBackPic.BackColor = System.Drawing.SystemColors.Control
        Me.cmdLoadBackPic.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdLoadBackPic.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdLoadBackPic.Location = New System.Drawing.Point(246, 19)
        Me.cmdLoadBackPic.Name = "cmdLoadBackPic"
        Me.cmdLoadBackPic.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdLoadBackPic.Size = New System.Drawing.Size(72, 26)
        Me.cmdLoadBackPic.TabIndex = 30
        Me.cmdLoadBackPic.Text = "呼出"
        Me.cmdLoadBackPic.UseVisualStyleBackColor = True
        '
        'lbl8
        '
        Me.lbl8.AutoSize = True
        Me.lbl8.BackColor = System.Drawing.SystemColors.Control
        Me.lbl8.Cursor = System.Windows.Forms.Cursors.Default
        Me.lbl8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbl8.Location = New System.Drawing.Point(19, 25)
        Me.lbl8.Name = "lbl8"
        Me.lbl8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbl8.Size = New System.Drawing.Size(189, 48)
        Me.lbl8.TabIndex = 32
        Me.lbl8.Text = "表紙の参考画像を背景に表示します。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "※背景画像は印刷されません。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "※背景画像は編集ができませ" & _
            "ん。"
        '
        'fra2
        '
        Me.fra2.BackColor = System.Drawing.SystemColors.Control
        Me.fra2.Controls.Add(Me.cmdLoadMituFile)
        Me.fra2.Controls.Add(Me.cmdEditItem)
        Me.fra2.Controls.Add(Me.fra3)
        Me.fra2.Controls.Add(Me.lbl7)
        Me.fra2.Controls.Add(Me.lbl6)
        Me.fra2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fra2.Location = New System.Drawing.Point(319, 8)
        Me.fra2.Name = "fra2"
        Me.fra2.Padding = New System.Windows.Forms.Padding(0)
        Me.fra2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fra2.Size = New System.Drawing.Size(332, 180)
        Me.fra2.TabIndex = 16
        Me.fra2.TabStop = False
        Me.fra2.Text = "$$$$$の表紙データ"
        '
        'cmdLoadMituFile
        '
        Me.cmdLoadMituFile.BackColor = System.Drawing.SystemColors.Control
        Me.cmdLoadMituFile.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdLoadMituFile.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdLoadMituFile.Location = New System.Drawing.Point(17, 142)
        Me.cmdLoadMituFile.Name = "cmdLoadMituFile"
        Me.cmdLoadMituFile.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdLoadMituFile.Size = New System.Drawing.Size(106, 26)
        Me.cmdLoadMituFile.TabIndex = 26
        Me.cmdLoadMituFile.Text = "【値】の呼出"
        Me.cmdLoadMituFile.UseVisualStyleBackColor = True
        '
        'cmdEditItem
        '
        Me.cmdEditItem.BackColor = System.Drawing.SystemColors.Control
        Me.cmdEditItem.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdEditItem.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdEditItem.Location = New System.Drawing.Point(17, 108)
        Me.cmdEditItem.Name = "cmdEditItem"
        Me.cmdEditItem.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdEditItem.Size = New System.Drawing.Size(106, 26)
        Me.cmdEditItem.TabIndex = 25
        Me.cmdEditItem.Text = "【題】の編集"
        Me.cmdEditItem.UseVisualStyleBackColor = True
        '
        'fra3
        '
        Me.fra3.BackColor = System.Drawing.SystemColors.Control
        Me.fra3.Controls.Add(Me.optShowTextMode1)
        Me.fra3.Controls.Add(Me.optShowTextMode0)
        Me.fra3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fra3.Location = New System.Drawing.Point(10, 19)
        Me.fra3.Name = "fra3"
        Me.fra3.Padding = New System.Windows.Forms.Padding(0)
        Me.fra3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fra3.Size = New System.Drawing.Size(312, 77)
        Me.fra3.TabIndex = 22
        Me.fra3.TabStop = False
        Me.fra3.Text = "表示方法"
        '
        'optShowTextMode1
        '
        Me.optShowTextMode1.AutoSize = True
        Me.optShowTextMode1.BackColor = System.Drawing.SystemColors.Control
        Me.optShowTextMode1.Cursor = System.Windows.Forms.Cursors.Default
        Me.optShowTextMode1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optShowTextMode1.Location = New System.Drawing.Point(17, 48)
        Me.optShowTextMode1.Name = "optShowTextMode1"
        Me.optShowTextMode1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optShowTextMode1.Size = New System.Drawing.Size(230, 16)
        Me.optShowTextMode1.TabIndex = 24
        Me.optShowTextMode1.TabStop = True
        Me.optShowTextMode1.Text = "項目名を表示   　表示例： 《書類名【題】》"
        Me.optShowTextMode1.UseVisualStyleBackColor = True
        '
        'optShowTextMode0
        '
        Me.optShowTextMode0.AutoSize = True
        Me.optShowTextMode0.BackColor = System.Drawing.SystemColors.Control
        Me.optShowTextMode0.Cursor = System.Windows.Forms.Cursors.Default
        Me.optShowTextMode0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optShowTextMode0.Location = New System.Drawing.Point(17, 24)
        Me.optShowTextMode0.Name = "optShowTextMode0"
        Me.optShowTextMode0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optShowTextMode0.Size = New System.Drawing.Size(210, 16)
        Me.optShowTextMode0.TabIndex = 23
        Me.optShowTextMode0.TabStop = True
        Me.optShowTextMode0.Text = "データを表示   　表示例：　御見積書　"
        Me.optShowTextMode0.UseVisualStyleBackColor = True
        '
        'lbl7
        '
        Me.lbl7.AutoSize = True
        Me.lbl7.BackColor = System.Drawing.SystemColors.Control
        Me.lbl7.Cursor = System.Windows.Forms.Cursors.Default
        Me.lbl7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbl7.Location = New System.Drawing.Point(129, 143)
        Me.lbl7.Name = "lbl7"
        Me.lbl7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbl7.Size = New System.Drawing.Size(177, 24)
        Me.lbl7.TabIndex = 28
        Me.lbl7.Text = "見積書ファイルを開き、" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "表紙に入力したデータを呼出します。"
        '
        'lbl6
        '
        Me.lbl6.AutoSize = True
        Me.lbl6.BackColor = System.Drawing.SystemColors.Control
        Me.lbl6.Cursor = System.Windows.Forms.Cursors.Default
        Me.lbl6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbl6.Location = New System.Drawing.Point(129, 115)
        Me.lbl6.Name = "lbl6"
        Me.lbl6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbl6.Size = New System.Drawing.Size(178, 12)
        Me.lbl6.TabIndex = 27
        Me.lbl6.Text = "全書式で共通の表題を編集します。"
        '
        'fra1
        '
        Me.fra1.BackColor = System.Drawing.SystemColors.Control
        Me.fra1.Controls.Add(Me.cmdColor1)
        Me.fra1.Controls.Add(Me.cmdColor3)
        Me.fra1.Controls.Add(Me.chkItemBorder)
        Me.fra1.Controls.Add(Me.cmdColor0)
        Me.fra1.Controls.Add(Me.cmdColor2)
        Me.fra1.Controls.Add(Me.cmdColor4)
        Me.fra1.Controls.Add(Me.cboFont)
        Me.fra1.Controls.Add(Me.lbl5)
        Me.fra1.Controls.Add(Me.lbl4)
        Me.fra1.Controls.Add(Me.lbl3)
        Me.fra1.Controls.Add(Me.lbl2)
        Me.fra1.Controls.Add(Me.lbl0)
        Me.fra1.Controls.Add(Me.lbl1)
        Me.fra1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fra1.Location = New System.Drawing.Point(9, 122)
        Me.fra1.Name = "fra1"
        Me.fra1.Padding = New System.Windows.Forms.Padding(0)
        Me.fra1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fra1.Size = New System.Drawing.Size(298, 175)
        Me.fra1.TabIndex = 8
        Me.fra1.TabStop = False
        Me.fra1.Text = "項目の色表示"
        '
        'cmdColor1
        '
        Me.cmdColor1.BackColor = System.Drawing.SystemColors.Control
        Me.cmdColor1.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdColor1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdColor1.Location = New System.Drawing.Point(17, 47)
        Me.cmdColor1.Name = "cmdColor1"
        Me.cmdColor1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdColor1.Size = New System.Drawing.Size(60, 21)
        Me.cmdColor1.TabIndex = 11
        Me.cmdColor1.UseVisualStyleBackColor = True
        '
        'cmdColor3
        '
        Me.cmdColor3.BackColor = System.Drawing.SystemColors.Control
        Me.cmdColor3.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdColor3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdColor3.Location = New System.Drawing.Point(17, 97)
        Me.cmdColor3.Name = "cmdColor3"
        Me.cmdColor3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdColor3.Size = New System.Drawing.Size(60, 21)
        Me.cmdColor3.TabIndex = 6
        Me.cmdColor3.UseVisualStyleBackColor = True
        '
        'chkItemBorder
        '
        Me.chkItemBorder.AutoSize = True
        Me.chkItemBorder.BackColor = System.Drawing.SystemColors.Control
        Me.chkItemBorder.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkItemBorder.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkItemBorder.Location = New System.Drawing.Point(18, 150)
        Me.chkItemBorder.Name = "chkItemBorder"
        Me.chkItemBorder.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkItemBorder.Size = New System.Drawing.Size(106, 16)
        Me.chkItemBorder.TabIndex = 2
        Me.chkItemBorder.Text = "項目に枠をつける"
        Me.chkItemBorder.UseVisualStyleBackColor = True
        '
        'cmdColor0
        '
        Me.cmdColor0.BackColor = System.Drawing.SystemColors.Control
        Me.cmdColor0.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdColor0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdColor0.Location = New System.Drawing.Point(17, 22)
        Me.cmdColor0.Name = "cmdColor0"
        Me.cmdColor0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdColor0.Size = New System.Drawing.Size(60, 21)
        Me.cmdColor0.TabIndex = 4
        Me.cmdColor0.UseVisualStyleBackColor = True
        '
        'cmdColor2
        '
        Me.cmdColor2.BackColor = System.Drawing.SystemColors.Control
        Me.cmdColor2.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdColor2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdColor2.Location = New System.Drawing.Point(17, 72)
        Me.cmdColor2.Name = "cmdColor2"
        Me.cmdColor2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdColor2.Size = New System.Drawing.Size(60, 21)
        Me.cmdColor2.TabIndex = 5
        Me.cmdColor2.UseVisualStyleBackColor = True
        '
        'cmdColor4
        '
        Me.cmdColor4.BackColor = System.Drawing.SystemColors.Control
        Me.cmdColor4.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdColor4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdColor4.Location = New System.Drawing.Point(17, 122)
        Me.cmdColor4.Name = "cmdColor4"
        Me.cmdColor4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdColor4.Size = New System.Drawing.Size(60, 21)
        Me.cmdColor4.TabIndex = 7
        Me.cmdColor4.UseVisualStyleBackColor = True
        '
        'cboFont
        '
        Me.cboFont.BackColor = System.Drawing.SystemColors.Window
        Me.cboFont.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboFont.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboFont.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboFont.Location = New System.Drawing.Point(247, 161)
        Me.cboFont.Name = "cboFont"
        Me.cboFont.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboFont.Size = New System.Drawing.Size(177, 20)
        Me.cboFont.TabIndex = 3
        Me.cboFont.Visible = False
        '
        'lbl5
        '
        Me.lbl5.AutoSize = True
        Me.lbl5.BackColor = System.Drawing.SystemColors.Control
        Me.lbl5.Cursor = System.Windows.Forms.Cursors.Default
        Me.lbl5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbl5.Location = New System.Drawing.Point(87, 126)
        Me.lbl5.Name = "lbl5"
        Me.lbl5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbl5.Size = New System.Drawing.Size(41, 12)
        Me.lbl5.TabIndex = 15
        Me.lbl5.Text = "テキスト"
        '
        'lbl4
        '
        Me.lbl4.AutoSize = True
        Me.lbl4.BackColor = System.Drawing.SystemColors.Control
        Me.lbl4.Cursor = System.Windows.Forms.Cursors.Default
        Me.lbl4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbl4.Location = New System.Drawing.Point(88, 101)
        Me.lbl4.Name = "lbl4"
        Me.lbl4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbl4.Size = New System.Drawing.Size(149, 12)
        Me.lbl4.TabIndex = 14
        Me.lbl4.Text = "$$$$$の表紙データ 【題＋値】"
        '
        'lbl3
        '
        Me.lbl3.AutoSize = True
        Me.lbl3.BackColor = System.Drawing.SystemColors.Control
        Me.lbl3.Cursor = System.Windows.Forms.Cursors.Default
        Me.lbl3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbl3.Location = New System.Drawing.Point(88, 76)
        Me.lbl3.Name = "lbl3"
        Me.lbl3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbl3.Size = New System.Drawing.Size(125, 12)
        Me.lbl3.TabIndex = 13
        Me.lbl3.Text = "$$$$$の表紙データ 【値】"
        '
        'lbl2
        '
        Me.lbl2.AutoSize = True
        Me.lbl2.BackColor = System.Drawing.SystemColors.Control
        Me.lbl2.Cursor = System.Windows.Forms.Cursors.Default
        Me.lbl2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbl2.Location = New System.Drawing.Point(88, 52)
        Me.lbl2.Name = "lbl2"
        Me.lbl2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbl2.Size = New System.Drawing.Size(125, 12)
        Me.lbl2.TabIndex = 12
        Me.lbl2.Text = "$$$$$の表紙データ 【題】"
        '
        'lbl0
        '
        Me.lbl0.AutoSize = True
        Me.lbl0.BackColor = System.Drawing.SystemColors.Control
        Me.lbl0.Cursor = System.Windows.Forms.Cursors.Default
        Me.lbl0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbl0.Location = New System.Drawing.Point(149, 165)
        Me.lbl0.Name = "lbl0"
        Me.lbl0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbl0.Size = New System.Drawing.Size(90, 12)
        Me.lbl0.TabIndex = 10
        Me.lbl0.Text = "既定のフォント名："
        Me.lbl0.Visible = False
        '
        'lbl1
        '
        Me.lbl1.AutoSize = True
        Me.lbl1.BackColor = System.Drawing.SystemColors.Control
        Me.lbl1.Cursor = System.Windows.Forms.Cursors.Default
        Me.lbl1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbl1.Location = New System.Drawing.Point(87, 28)
        Me.lbl1.Name = "lbl1"
        Me.lbl1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbl1.Size = New System.Drawing.Size(29, 12)
        Me.lbl1.TabIndex = 9
        Me.lbl1.Text = "背景"
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(574, 308)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(78, 30)
        Me.cmdCancel.TabIndex = 1
        Me.cmdCancel.Text = "キャンセル"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(492, 308)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(78, 30)
        Me.cmdOK.TabIndex = 0
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'fra0
        '
        Me.fra0.BackColor = System.Drawing.SystemColors.Control
        Me.fra0.Controls.Add(Me.chkShowGrid)
        Me.fra0.Controls.Add(Me.chkDragUnit)
        Me.fra0.Controls.Add(Me.txtDragUnit)
        Me.fra0.Controls.Add(Me.lblGridA)
        Me.fra0.Controls.Add(Me.lblGridB)
        Me.fra0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fra0.Location = New System.Drawing.Point(9, 8)
        Me.fra0.Name = "fra0"
        Me.fra0.Padding = New System.Windows.Forms.Padding(0)
        Me.fra0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fra0.Size = New System.Drawing.Size(298, 104)
        Me.fra0.TabIndex = 17
        Me.fra0.TabStop = False
        Me.fra0.Text = "グリッド"
        '
        'chkShowGrid
        '
        Me.chkShowGrid.AutoSize = True
        Me.chkShowGrid.BackColor = System.Drawing.SystemColors.Control
        Me.chkShowGrid.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkShowGrid.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkShowGrid.Location = New System.Drawing.Point(18, 52)
        Me.chkShowGrid.Name = "chkShowGrid"
        Me.chkShowGrid.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkShowGrid.Size = New System.Drawing.Size(90, 16)
        Me.chkShowGrid.TabIndex = 33
        Me.chkShowGrid.Text = "グリッドの表示"
        Me.chkShowGrid.UseVisualStyleBackColor = True
        '
        'chkDragUnit
        '
        Me.chkDragUnit.AutoSize = True
        Me.chkDragUnit.BackColor = System.Drawing.SystemColors.Control
        Me.chkDragUnit.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkDragUnit.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkDragUnit.Location = New System.Drawing.Point(18, 76)
        Me.chkDragUnit.Name = "chkDragUnit"
        Me.chkDragUnit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkDragUnit.Size = New System.Drawing.Size(139, 16)
        Me.chkDragUnit.TabIndex = 19
        Me.chkDragUnit.Text = "項目をグリッドに合わせる"
        Me.chkDragUnit.UseVisualStyleBackColor = True
        '
        'txtDragUnit
        '
        Me.txtDragUnit.AcceptsReturn = True
        Me.txtDragUnit.BackColor = System.Drawing.SystemColors.Window
        Me.txtDragUnit.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtDragUnit.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtDragUnit.ImeMode = System.Windows.Forms.ImeMode.[Off]
        Me.txtDragUnit.Location = New System.Drawing.Point(102, 24)
        Me.txtDragUnit.MaxLength = 2
        Me.txtDragUnit.Name = "txtDragUnit"
        Me.txtDragUnit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtDragUnit.Size = New System.Drawing.Size(41, 19)
        Me.txtDragUnit.TabIndex = 18
        Me.txtDragUnit.Text = "10"
        Me.txtDragUnit.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblGridA
        '
        Me.lblGridA.AutoSize = True
        Me.lblGridA.BackColor = System.Drawing.SystemColors.Control
        Me.lblGridA.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblGridA.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblGridA.Location = New System.Drawing.Point(18, 26)
        Me.lblGridA.Name = "lblGridA"
        Me.lblGridA.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblGridA.Size = New System.Drawing.Size(77, 12)
        Me.lblGridA.TabIndex = 21
        Me.lblGridA.Text = "グリッドの間隔："
        '
        'lblGridB
        '
        Me.lblGridB.AutoSize = True
        Me.lblGridB.BackColor = System.Drawing.SystemColors.Control
        Me.lblGridB.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblGridB.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblGridB.Location = New System.Drawing.Point(148, 26)
        Me.lblGridB.Name = "lblGridB"
        Me.lblGridB.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblGridB.Size = New System.Drawing.Size(17, 12)
        Me.lblGridB.TabIndex = 20
        Me.lblGridB.Text = "㎜"
        '
        'DialogOption
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(665, 348)
        Me.ControlBox = False
        Me.Controls.Add(Me.fra4)
        Me.Controls.Add(Me.fra2)
        Me.Controls.Add(Me.fra1)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.fra0)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Location = New System.Drawing.Point(-2, 22)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DialogOption"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "オプション"
        Me.fra4.ResumeLayout(False)
        Me.fra4.PerformLayout()
        Me.fra2.ResumeLayout(False)
        Me.fra2.PerformLayout()
        Me.fra3.ResumeLayout(False)
        Me.fra3.PerformLayout()
        Me.fra1.ResumeLayout(False)
        Me.fra1.PerformLayout()
        Me.fra0.ResumeLayout(False)
        Me.fra0.PerformLayout()
        Me.ResumeLayout(False)

	End Sub
	Private WithEvents cmdClearBackPic As System.Windows.Forms.Button
	Private WithEvents cmdLoadBackPic As System.Windows.Forms.Button
	Private WithEvents lbl8 As System.Windows.Forms.Label
	Private WithEvents fra4 As System.Windows.Forms.GroupBox
	Private WithEvents cmdLoadMituFile As System.Windows.Forms.Button
	Private WithEvents cmdEditItem As System.Windows.Forms.Button
	Private WithEvents optShowTextMode1 As System.Windows.Forms.RadioButton
	Private WithEvents optShowTextMode0 As System.Windows.Forms.RadioButton
	Private WithEvents fra3 As System.Windows.Forms.GroupBox
	Private WithEvents lbl7 As System.Windows.Forms.Label
	Private WithEvents lbl6 As System.Windows.Forms.Label
	Private WithEvents fra2 As System.Windows.Forms.GroupBox
	Private WithEvents cmdColor1 As System.Windows.Forms.Button
	Private WithEvents cmdColor3 As System.Windows.Forms.Button
	Private WithEvents chkItemBorder As System.Windows.Forms.CheckBox
	Private WithEvents cmdColor0 As System.Windows.Forms.Button
	Private WithEvents cmdColor2 As System.Windows.Forms.Button
	Private WithEvents cmdColor4 As System.Windows.Forms.Button
	Private WithEvents cboFont As System.Windows.Forms.ComboBox
	Private WithEvents lbl5 As System.Windows.Forms.Label
	Private WithEvents lbl4 As System.Windows.Forms.Label
	Private WithEvents lbl3 As System.Windows.Forms.Label
	Private WithEvents lbl2 As System.Windows.Forms.Label
	Private WithEvents lbl0 As System.Windows.Forms.Label
	Private WithEvents lbl1 As System.Windows.Forms.Label
	Private WithEvents fra1 As System.Windows.Forms.GroupBox
	Private WithEvents cmdCancel As System.Windows.Forms.Button
	Private WithEvents cmdOK As System.Windows.Forms.Button
	Private WithEvents chkShowGrid As System.Windows.Forms.CheckBox
	Private WithEvents chkDragUnit As System.Windows.Forms.CheckBox
	Private WithEvents txtDragUnit As System.Windows.Forms.TextBox
	Private WithEvents lblGridA As System.Windows.Forms.Label
	Private WithEvents lblGridB As System.Windows.Forms.Label
	Private WithEvents fra0 As System.Windows.Forms.GroupBox
	Private WithEvents hlp As System.Windows.Forms.HelpProvider
#End Region
End Class
