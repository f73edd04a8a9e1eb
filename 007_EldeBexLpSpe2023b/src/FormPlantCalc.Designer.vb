<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormPlantCalc
#Region "Windows フォーム デザイナでサポートされているコード "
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
	Private WithEvents ToolTip1 As System.Windows.Forms.ToolTip
	Private WithEvents ComboConditionB0 As System.Windows.Forms.ComboBox
	Private WithEvents ComboConditionB1 As System.Windows.Forms.ComboBox
	Private WithEvents ComboConditionB2 As System.Windows.Forms.ComboBox
	Private WithEvents ComboConditionB3 As System.Windows.Forms.ComboBox
	Private WithEvents ComboConditionB4 As System.Windows.Forms.ComboBox
	Private WithEvents ComboConditionA4 As System.Windows.Forms.ComboBox
	Private WithEvents ComboConditionA3 As System.Windows.Forms.ComboBox
	Private WithEvents ComboConditionA2 As System.Windows.Forms.ComboBox
	Private WithEvents ComboConditionA1 As System.Windows.Forms.ComboBox
	Private WithEvents ComboConditionA0 As System.Windows.Forms.ComboBox
	Private WithEvents CheckCondition6 As System.Windows.Forms.CheckBox
	Private WithEvents CheckCondition7 As System.Windows.Forms.CheckBox
	Private WithEvents CheckCondition8 As System.Windows.Forms.CheckBox
	Private WithEvents CheckCondition3 As System.Windows.Forms.CheckBox
	Private WithEvents CheckCondition4 As System.Windows.Forms.CheckBox
	Private WithEvents CheckCondition5 As System.Windows.Forms.CheckBox
	Private WithEvents ButtonTekiyo As System.Windows.Forms.Button
	Private WithEvents CheckCondition2 As System.Windows.Forms.CheckBox
	Private WithEvents ButtonCancel As System.Windows.Forms.Button
	Private WithEvents CheckCondition1 As System.Windows.Forms.CheckBox
	Private WithEvents CheckCondition0 As System.Windows.Forms.CheckBox
	Private WithEvents ButtonOK As System.Windows.Forms.Button
	Private WithEvents LabelConditionB4 As System.Windows.Forms.Label
	Private WithEvents LabelConditionA4 As System.Windows.Forms.Label
	Private WithEvents LabelConditionB3 As System.Windows.Forms.Label
	Private WithEvents LabelConditionA3 As System.Windows.Forms.Label
	Private WithEvents LabelConditionB2 As System.Windows.Forms.Label
	Private WithEvents LabelConditionA2 As System.Windows.Forms.Label
	Private WithEvents LabelConditionB1 As System.Windows.Forms.Label
	Private WithEvents LabelConditionA1 As System.Windows.Forms.Label
	Private WithEvents LabelConditionB0 As System.Windows.Forms.Label
	Private WithEvents LabelConditionA0 As System.Windows.Forms.Label
	'注意: 以下のプロシージャは Windows フォーム デザイナで必要です。
	'変更するには、Windows フォーム デザイナを使用してください。
	'コード エディタを使って変更しないでください。
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.ComboConditionB0 = New System.Windows.Forms.ComboBox()
		Me.ComboConditionB1 = New System.Windows.Forms.ComboBox()
		Me.ComboConditionB2 = New System.Windows.Forms.ComboBox()
		Me.ComboConditionB3 = New System.Windows.Forms.ComboBox()
		Me.ComboConditionB4 = New System.Windows.Forms.ComboBox()
		Me.ComboConditionA4 = New System.Windows.Forms.ComboBox()
		Me.ComboConditionA3 = New System.Windows.Forms.ComboBox()
		Me.ComboConditionA2 = New System.Windows.Forms.ComboBox()
		Me.ComboConditionA1 = New System.Windows.Forms.ComboBox()
		Me.ComboConditionA0 = New System.Windows.Forms.ComboBox()
		Me.CheckCondition6 = New System.Windows.Forms.CheckBox()
		Me.CheckCondition7 = New System.Windows.Forms.CheckBox()
		Me.CheckCondition8 = New System.Windows.Forms.CheckBox()
		Me.CheckCondition3 = New System.Windows.Forms.CheckBox()
		Me.CheckCondition4 = New System.Windows.Forms.CheckBox()
		Me.CheckCondition5 = New System.Windows.Forms.CheckBox()
		Me.ButtonTekiyo = New System.Windows.Forms.Button()
		Me.CheckCondition2 = New System.Windows.Forms.CheckBox()
		Me.ButtonCancel = New System.Windows.Forms.Button()
		Me.CheckCondition1 = New System.Windows.Forms.CheckBox()
		Me.CheckCondition0 = New System.Windows.Forms.CheckBox()
		Me.ButtonOK = New System.Windows.Forms.Button()
		Me.LabelConditionB4 = New System.Windows.Forms.Label()
		Me.LabelConditionA4 = New System.Windows.Forms.Label()
		Me.LabelConditionB3 = New System.Windows.Forms.Label()
		Me.LabelConditionA3 = New System.Windows.Forms.Label()
		Me.LabelConditionB2 = New System.Windows.Forms.Label()
		Me.LabelConditionA2 = New System.Windows.Forms.Label()
		Me.LabelConditionB1 = New System.Windows.Forms.Label()
		Me.LabelConditionA1 = New System.Windows.Forms.Label()
		Me.LabelConditionB0 = New System.Windows.Forms.Label()
		Me.LabelConditionA0 = New System.Windows.Forms.Label()
		Me.SuspendLayout()
		'
		'ComboConditionB0
		'
		Me.ComboConditionB0.BackColor = System.Drawing.SystemColors.Window
		Me.ComboConditionB0.Cursor = System.Windows.Forms.Cursors.Default
		Me.ComboConditionB0.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.ComboConditionB0.ForeColor = System.Drawing.SystemColors.WindowText
		Me.ComboConditionB0.Location = New System.Drawing.Point(191, 23)
		Me.ComboConditionB0.Name = "ComboConditionB0"
		Me.ComboConditionB0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ComboConditionB0.Size = New System.Drawing.Size(132, 20)
		Me.ComboConditionB0.TabIndex = 31
		'
		'ComboConditionB1
		'
		Me.ComboConditionB1.BackColor = System.Drawing.SystemColors.Window
		Me.ComboConditionB1.Cursor = System.Windows.Forms.Cursors.Default
		Me.ComboConditionB1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.ComboConditionB1.ForeColor = System.Drawing.SystemColors.WindowText
		Me.ComboConditionB1.Location = New System.Drawing.Point(191, 65)
		Me.ComboConditionB1.Name = "ComboConditionB1"
		Me.ComboConditionB1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ComboConditionB1.Size = New System.Drawing.Size(132, 20)
		Me.ComboConditionB1.TabIndex = 30
		'
		'ComboConditionB2
		'
		Me.ComboConditionB2.BackColor = System.Drawing.SystemColors.Window
		Me.ComboConditionB2.Cursor = System.Windows.Forms.Cursors.Default
		Me.ComboConditionB2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.ComboConditionB2.ForeColor = System.Drawing.SystemColors.WindowText
		Me.ComboConditionB2.Location = New System.Drawing.Point(191, 107)
		Me.ComboConditionB2.Name = "ComboConditionB2"
		Me.ComboConditionB2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ComboConditionB2.Size = New System.Drawing.Size(132, 20)
		Me.ComboConditionB2.TabIndex = 29
		'
		'ComboConditionB3
		'
		Me.ComboConditionB3.BackColor = System.Drawing.SystemColors.Window
		Me.ComboConditionB3.Cursor = System.Windows.Forms.Cursors.Default
		Me.ComboConditionB3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.ComboConditionB3.ForeColor = System.Drawing.SystemColors.WindowText
		Me.ComboConditionB3.Location = New System.Drawing.Point(191, 149)
		Me.ComboConditionB3.Name = "ComboConditionB3"
		Me.ComboConditionB3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ComboConditionB3.Size = New System.Drawing.Size(132, 20)
		Me.ComboConditionB3.TabIndex = 28
		'
		'ComboConditionB4
		'
		Me.ComboConditionB4.BackColor = System.Drawing.SystemColors.Window
		Me.ComboConditionB4.Cursor = System.Windows.Forms.Cursors.Default
		Me.ComboConditionB4.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.ComboConditionB4.ForeColor = System.Drawing.SystemColors.WindowText
		Me.ComboConditionB4.Location = New System.Drawing.Point(191, 191)
		Me.ComboConditionB4.Name = "ComboConditionB4"
		Me.ComboConditionB4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ComboConditionB4.Size = New System.Drawing.Size(132, 20)
		Me.ComboConditionB4.TabIndex = 27
		'
		'ComboConditionA4
		'
		Me.ComboConditionA4.BackColor = System.Drawing.SystemColors.Window
		Me.ComboConditionA4.Cursor = System.Windows.Forms.Cursors.Default
		Me.ComboConditionA4.ForeColor = System.Drawing.SystemColors.WindowText
		Me.ComboConditionA4.Location = New System.Drawing.Point(191, 191)
		Me.ComboConditionA4.Name = "ComboConditionA4"
		Me.ComboConditionA4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ComboConditionA4.Size = New System.Drawing.Size(132, 20)
		Me.ComboConditionA4.TabIndex = 25
		Me.ComboConditionA4.Text = "Combo1"
		'
		'ComboConditionA3
		'
		Me.ComboConditionA3.BackColor = System.Drawing.SystemColors.Window
		Me.ComboConditionA3.Cursor = System.Windows.Forms.Cursors.Default
		Me.ComboConditionA3.ForeColor = System.Drawing.SystemColors.WindowText
		Me.ComboConditionA3.Location = New System.Drawing.Point(191, 149)
		Me.ComboConditionA3.Name = "ComboConditionA3"
		Me.ComboConditionA3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ComboConditionA3.Size = New System.Drawing.Size(132, 20)
		Me.ComboConditionA3.TabIndex = 22
		Me.ComboConditionA3.Text = "Combo1"
		'
		'ComboConditionA2
		'
		Me.ComboConditionA2.BackColor = System.Drawing.SystemColors.Window
		Me.ComboConditionA2.Cursor = System.Windows.Forms.Cursors.Default
		Me.ComboConditionA2.ForeColor = System.Drawing.SystemColors.WindowText
		Me.ComboConditionA2.Location = New System.Drawing.Point(191, 107)
		Me.ComboConditionA2.Name = "ComboConditionA2"
		Me.ComboConditionA2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ComboConditionA2.Size = New System.Drawing.Size(132, 20)
		Me.ComboConditionA2.TabIndex = 19
		Me.ComboConditionA2.Text = "Combo1"
		'
		'ComboConditionA1
		'
		Me.ComboConditionA1.BackColor = System.Drawing.SystemColors.Window
		Me.ComboConditionA1.Cursor = System.Windows.Forms.Cursors.Default
		Me.ComboConditionA1.ForeColor = System.Drawing.SystemColors.WindowText
		Me.ComboConditionA1.Location = New System.Drawing.Point(191, 65)
		Me.ComboConditionA1.Name = "ComboConditionA1"
		Me.ComboConditionA1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ComboConditionA1.Size = New System.Drawing.Size(132, 20)
		Me.ComboConditionA1.TabIndex = 16
		Me.ComboConditionA1.Text = "Combo1"
		'
		'ComboConditionA0
		'
		Me.ComboConditionA0.BackColor = System.Drawing.SystemColors.Window
		Me.ComboConditionA0.Cursor = System.Windows.Forms.Cursors.Default
		Me.ComboConditionA0.ForeColor = System.Drawing.SystemColors.WindowText
		Me.ComboConditionA0.Location = New System.Drawing.Point(191, 23)
		Me.ComboConditionA0.Name = "ComboConditionA0"
		Me.ComboConditionA0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ComboConditionA0.Size = New System.Drawing.Size(132, 20)
		Me.ComboConditionA0.TabIndex = 13
		Me.ComboConditionA0.Text = "CboJWd1"
		'
		'CheckCondition6
		'
		Me.CheckCondition6.BackColor = System.Drawing.SystemColors.Control
		Me.CheckCondition6.Cursor = System.Windows.Forms.Cursors.Default
		Me.CheckCondition6.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CheckCondition6.Location = New System.Drawing.Point(12, 152)
		Me.CheckCondition6.Name = "CheckCondition6"
		Me.CheckCondition6.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CheckCondition6.Size = New System.Drawing.Size(155, 16)
		Me.CheckCondition6.TabIndex = 11
		Me.CheckCondition6.Text = "時間的制約あり"
		Me.CheckCondition6.UseVisualStyleBackColor = True
		'
		'CheckCondition7
		'
		Me.CheckCondition7.BackColor = System.Drawing.SystemColors.Control
		Me.CheckCondition7.Cursor = System.Windows.Forms.Cursors.Default
		Me.CheckCondition7.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CheckCondition7.Location = New System.Drawing.Point(12, 176)
		Me.CheckCondition7.Name = "CheckCondition7"
		Me.CheckCondition7.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CheckCondition7.Size = New System.Drawing.Size(155, 16)
		Me.CheckCondition7.TabIndex = 10
		Me.CheckCondition7.Text = "夜間作業あり"
		Me.CheckCondition7.UseVisualStyleBackColor = True
		'
		'CheckCondition8
		'
		Me.CheckCondition8.BackColor = System.Drawing.SystemColors.Control
		Me.CheckCondition8.Cursor = System.Windows.Forms.Cursors.Default
		Me.CheckCondition8.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CheckCondition8.Location = New System.Drawing.Point(12, 200)
		Me.CheckCondition8.Name = "CheckCondition8"
		Me.CheckCondition8.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CheckCondition8.Size = New System.Drawing.Size(155, 16)
		Me.CheckCondition8.TabIndex = 9
		Me.CheckCondition8.Text = "土壌改良剤無"
		Me.CheckCondition8.UseVisualStyleBackColor = True
		'
		'CheckCondition3
		'
		Me.CheckCondition3.BackColor = System.Drawing.SystemColors.Control
		Me.CheckCondition3.Cursor = System.Windows.Forms.Cursors.Default
		Me.CheckCondition3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CheckCondition3.Location = New System.Drawing.Point(12, 80)
		Me.CheckCondition3.Name = "CheckCondition3"
		Me.CheckCondition3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CheckCondition3.Size = New System.Drawing.Size(155, 16)
		Me.CheckCondition3.TabIndex = 8
		Me.CheckCondition3.Text = "時間的制約あり"
		Me.CheckCondition3.UseVisualStyleBackColor = True
		'
		'CheckCondition4
		'
		Me.CheckCondition4.BackColor = System.Drawing.SystemColors.Control
		Me.CheckCondition4.Cursor = System.Windows.Forms.Cursors.Default
		Me.CheckCondition4.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CheckCondition4.Location = New System.Drawing.Point(12, 104)
		Me.CheckCondition4.Name = "CheckCondition4"
		Me.CheckCondition4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CheckCondition4.Size = New System.Drawing.Size(155, 16)
		Me.CheckCondition4.TabIndex = 7
		Me.CheckCondition4.Text = "夜間作業あり"
		Me.CheckCondition4.UseVisualStyleBackColor = True
		'
		'CheckCondition5
		'
		Me.CheckCondition5.BackColor = System.Drawing.SystemColors.Control
		Me.CheckCondition5.Cursor = System.Windows.Forms.Cursors.Default
		Me.CheckCondition5.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CheckCondition5.Location = New System.Drawing.Point(12, 128)
		Me.CheckCondition5.Name = "CheckCondition5"
		Me.CheckCondition5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CheckCondition5.Size = New System.Drawing.Size(155, 16)
		Me.CheckCondition5.TabIndex = 6
		Me.CheckCondition5.Text = "土壌改良剤無"
		Me.CheckCondition5.UseVisualStyleBackColor = True
		'
		'ButtonTekiyo
		'
		Me.ButtonTekiyo.BackColor = System.Drawing.SystemColors.Control
		Me.ButtonTekiyo.Cursor = System.Windows.Forms.Cursors.Default
		Me.ButtonTekiyo.ForeColor = System.Drawing.SystemColors.ControlText
		Me.ButtonTekiyo.Location = New System.Drawing.Point(377, 78)
		Me.ButtonTekiyo.Name = "ButtonTekiyo"
		Me.ButtonTekiyo.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ButtonTekiyo.Size = New System.Drawing.Size(81, 25)
		Me.ButtonTekiyo.TabIndex = 5
		Me.ButtonTekiyo.Text = "摘要範囲"
		Me.ButtonTekiyo.UseVisualStyleBackColor = True
		'
		'CheckCondition2
		'
		Me.CheckCondition2.BackColor = System.Drawing.SystemColors.Control
		Me.CheckCondition2.Cursor = System.Windows.Forms.Cursors.Default
		Me.CheckCondition2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CheckCondition2.Location = New System.Drawing.Point(12, 56)
		Me.CheckCondition2.Name = "CheckCondition2"
		Me.CheckCondition2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CheckCondition2.Size = New System.Drawing.Size(155, 16)
		Me.CheckCondition2.TabIndex = 4
		Me.CheckCondition2.Text = "土壌改良剤無"
		Me.CheckCondition2.UseVisualStyleBackColor = True
		'
		'ButtonCancel
		'
		Me.ButtonCancel.BackColor = System.Drawing.SystemColors.Control
		Me.ButtonCancel.Cursor = System.Windows.Forms.Cursors.Default
		Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.ButtonCancel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.ButtonCancel.Location = New System.Drawing.Point(377, 46)
		Me.ButtonCancel.Name = "ButtonCancel"
		Me.ButtonCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ButtonCancel.Size = New System.Drawing.Size(81, 25)
		Me.ButtonCancel.TabIndex = 3
		Me.ButtonCancel.Text = "ｷｬﾝｾﾙ"
		Me.ButtonCancel.UseVisualStyleBackColor = True
		'
		'CheckCondition1
		'
		Me.CheckCondition1.BackColor = System.Drawing.SystemColors.Control
		Me.CheckCondition1.Cursor = System.Windows.Forms.Cursors.Default
		Me.CheckCondition1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CheckCondition1.Location = New System.Drawing.Point(12, 32)
		Me.CheckCondition1.Name = "CheckCondition1"
		Me.CheckCondition1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CheckCondition1.Size = New System.Drawing.Size(155, 16)
		Me.CheckCondition1.TabIndex = 2
		Me.CheckCondition1.Text = "夜間作業あり"
		Me.CheckCondition1.UseVisualStyleBackColor = True
		'
		'CheckCondition0
		'
		Me.CheckCondition0.BackColor = System.Drawing.SystemColors.Control
		Me.CheckCondition0.Cursor = System.Windows.Forms.Cursors.Default
		Me.CheckCondition0.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CheckCondition0.Location = New System.Drawing.Point(12, 8)
		Me.CheckCondition0.Name = "CheckCondition0"
		Me.CheckCondition0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CheckCondition0.Size = New System.Drawing.Size(155, 16)
		Me.CheckCondition0.TabIndex = 1
		Me.CheckCondition0.Text = "時間的制約あり"
		Me.CheckCondition0.UseVisualStyleBackColor = True
		'
		'ButtonOK
		'
		Me.ButtonOK.BackColor = System.Drawing.SystemColors.Control
		Me.ButtonOK.Cursor = System.Windows.Forms.Cursors.Default
		Me.ButtonOK.ForeColor = System.Drawing.SystemColors.ControlText
		Me.ButtonOK.Location = New System.Drawing.Point(377, 15)
		Me.ButtonOK.Name = "ButtonOK"
		Me.ButtonOK.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ButtonOK.Size = New System.Drawing.Size(81, 25)
		Me.ButtonOK.TabIndex = 0
		Me.ButtonOK.Text = "OK"
		Me.ButtonOK.UseVisualStyleBackColor = True
		'
		'LabelConditionB4
		'
		Me.LabelConditionB4.AutoSize = True
		Me.LabelConditionB4.BackColor = System.Drawing.SystemColors.Control
		Me.LabelConditionB4.Cursor = System.Windows.Forms.Cursors.Default
		Me.LabelConditionB4.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LabelConditionB4.Location = New System.Drawing.Point(328, 194)
		Me.LabelConditionB4.Name = "LabelConditionB4"
		Me.LabelConditionB4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LabelConditionB4.Size = New System.Drawing.Size(38, 12)
		Me.LabelConditionB4.TabIndex = 26
		Me.LabelConditionB4.Text = "Label2"
		'
		'LabelConditionA4
		'
		Me.LabelConditionA4.AutoSize = True
		Me.LabelConditionA4.BackColor = System.Drawing.SystemColors.Control
		Me.LabelConditionA4.Cursor = System.Windows.Forms.Cursors.Default
		Me.LabelConditionA4.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LabelConditionA4.Location = New System.Drawing.Point(182, 176)
		Me.LabelConditionA4.Name = "LabelConditionA4"
		Me.LabelConditionA4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LabelConditionA4.Size = New System.Drawing.Size(38, 12)
		Me.LabelConditionA4.TabIndex = 24
		Me.LabelConditionA4.Text = "Label1"
		'
		'LabelConditionB3
		'
		Me.LabelConditionB3.AutoSize = True
		Me.LabelConditionB3.BackColor = System.Drawing.SystemColors.Control
		Me.LabelConditionB3.Cursor = System.Windows.Forms.Cursors.Default
		Me.LabelConditionB3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LabelConditionB3.Location = New System.Drawing.Point(328, 153)
		Me.LabelConditionB3.Name = "LabelConditionB3"
		Me.LabelConditionB3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LabelConditionB3.Size = New System.Drawing.Size(38, 12)
		Me.LabelConditionB3.TabIndex = 23
		Me.LabelConditionB3.Text = "Label2"
		'
		'LabelConditionA3
		'
		Me.LabelConditionA3.AutoSize = True
		Me.LabelConditionA3.BackColor = System.Drawing.SystemColors.Control
		Me.LabelConditionA3.Cursor = System.Windows.Forms.Cursors.Default
		Me.LabelConditionA3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LabelConditionA3.Location = New System.Drawing.Point(182, 134)
		Me.LabelConditionA3.Name = "LabelConditionA3"
		Me.LabelConditionA3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LabelConditionA3.Size = New System.Drawing.Size(38, 12)
		Me.LabelConditionA3.TabIndex = 21
		Me.LabelConditionA3.Text = "Label1"
		'
		'LabelConditionB2
		'
		Me.LabelConditionB2.AutoSize = True
		Me.LabelConditionB2.BackColor = System.Drawing.SystemColors.Control
		Me.LabelConditionB2.Cursor = System.Windows.Forms.Cursors.Default
		Me.LabelConditionB2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LabelConditionB2.Location = New System.Drawing.Point(328, 110)
		Me.LabelConditionB2.Name = "LabelConditionB2"
		Me.LabelConditionB2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LabelConditionB2.Size = New System.Drawing.Size(38, 12)
		Me.LabelConditionB2.TabIndex = 20
		Me.LabelConditionB2.Text = "Label2"
		'
		'LabelConditionA2
		'
		Me.LabelConditionA2.AutoSize = True
		Me.LabelConditionA2.BackColor = System.Drawing.SystemColors.Control
		Me.LabelConditionA2.Cursor = System.Windows.Forms.Cursors.Default
		Me.LabelConditionA2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LabelConditionA2.Location = New System.Drawing.Point(182, 92)
		Me.LabelConditionA2.Name = "LabelConditionA2"
		Me.LabelConditionA2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LabelConditionA2.Size = New System.Drawing.Size(38, 12)
		Me.LabelConditionA2.TabIndex = 18
		Me.LabelConditionA2.Text = "Label1"
		'
		'LabelConditionB1
		'
		Me.LabelConditionB1.AutoSize = True
		Me.LabelConditionB1.BackColor = System.Drawing.SystemColors.Control
		Me.LabelConditionB1.Cursor = System.Windows.Forms.Cursors.Default
		Me.LabelConditionB1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LabelConditionB1.Location = New System.Drawing.Point(328, 69)
		Me.LabelConditionB1.Name = "LabelConditionB1"
		Me.LabelConditionB1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LabelConditionB1.Size = New System.Drawing.Size(38, 12)
		Me.LabelConditionB1.TabIndex = 17
		Me.LabelConditionB1.Text = "Label2"
		'
		'LabelConditionA1
		'
		Me.LabelConditionA1.AutoSize = True
		Me.LabelConditionA1.BackColor = System.Drawing.SystemColors.Control
		Me.LabelConditionA1.Cursor = System.Windows.Forms.Cursors.Default
		Me.LabelConditionA1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LabelConditionA1.Location = New System.Drawing.Point(182, 50)
		Me.LabelConditionA1.Name = "LabelConditionA1"
		Me.LabelConditionA1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LabelConditionA1.Size = New System.Drawing.Size(38, 12)
		Me.LabelConditionA1.TabIndex = 15
		Me.LabelConditionA1.Text = "Label1"
		'
		'LabelConditionB0
		'
		Me.LabelConditionB0.AutoSize = True
		Me.LabelConditionB0.BackColor = System.Drawing.SystemColors.Control
		Me.LabelConditionB0.Cursor = System.Windows.Forms.Cursors.Default
		Me.LabelConditionB0.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LabelConditionB0.Location = New System.Drawing.Point(328, 26)
		Me.LabelConditionB0.Name = "LabelConditionB0"
		Me.LabelConditionB0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LabelConditionB0.Size = New System.Drawing.Size(38, 12)
		Me.LabelConditionB0.TabIndex = 14
		Me.LabelConditionB0.Text = "Label2"
		'
		'LabelConditionA0
		'
		Me.LabelConditionA0.AutoSize = True
		Me.LabelConditionA0.BackColor = System.Drawing.SystemColors.Control
		Me.LabelConditionA0.Cursor = System.Windows.Forms.Cursors.Default
		Me.LabelConditionA0.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LabelConditionA0.Location = New System.Drawing.Point(182, 8)
		Me.LabelConditionA0.Name = "LabelConditionA0"
		Me.LabelConditionA0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LabelConditionA0.Size = New System.Drawing.Size(38, 12)
		Me.LabelConditionA0.TabIndex = 12
		Me.LabelConditionA0.Text = "Label1"
		'
		'FormPlantCalc
		'
		Me.AcceptButton = Me.ButtonOK
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.CancelButton = Me.ButtonCancel
		Me.ClientSize = New System.Drawing.Size(473, 225)
		Me.ControlBox = False
		Me.Controls.Add(Me.ComboConditionB0)
		Me.Controls.Add(Me.ComboConditionB1)
		Me.Controls.Add(Me.ComboConditionB2)
		Me.Controls.Add(Me.ComboConditionB3)
		Me.Controls.Add(Me.ComboConditionB4)
		Me.Controls.Add(Me.ComboConditionA4)
		Me.Controls.Add(Me.ComboConditionA3)
		Me.Controls.Add(Me.ComboConditionA2)
		Me.Controls.Add(Me.ComboConditionA1)
		Me.Controls.Add(Me.ComboConditionA0)
		Me.Controls.Add(Me.CheckCondition6)
		Me.Controls.Add(Me.CheckCondition7)
		Me.Controls.Add(Me.CheckCondition8)
		Me.Controls.Add(Me.CheckCondition3)
		Me.Controls.Add(Me.CheckCondition4)
		Me.Controls.Add(Me.CheckCondition5)
		Me.Controls.Add(Me.ButtonTekiyo)
		Me.Controls.Add(Me.CheckCondition2)
		Me.Controls.Add(Me.ButtonCancel)
		Me.Controls.Add(Me.CheckCondition1)
		Me.Controls.Add(Me.CheckCondition0)
		Me.Controls.Add(Me.ButtonOK)
		Me.Controls.Add(Me.LabelConditionB4)
		Me.Controls.Add(Me.LabelConditionA4)
		Me.Controls.Add(Me.LabelConditionB3)
		Me.Controls.Add(Me.LabelConditionA3)
		Me.Controls.Add(Me.LabelConditionB2)
		Me.Controls.Add(Me.LabelConditionA2)
		Me.Controls.Add(Me.LabelConditionB1)
		Me.Controls.Add(Me.LabelConditionA1)
		Me.Controls.Add(Me.LabelConditionB0)
		Me.Controls.Add(Me.LabelConditionA0)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.Location = New System.Drawing.Point(26, 137)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "FormPlantCalc"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "公園植栽(市場単価)"
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
#End Region 
End Class
