<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DialogExpCalcTouki
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not (components Is Nothing) Then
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
		Me.HelpProv = New System.Windows.Forms.HelpProvider
		Me.GroupMethod = New System.Windows.Forms.GroupBox
		Me.RadioSummer = New System.Windows.Forms.RadioButton
		Me.RadioEmergency = New System.Windows.Forms.RadioButton
		Me.RadioWinter = New System.Windows.Forms.RadioButton
		Me.RadioNone = New System.Windows.Forms.RadioButton
		Me.ButtonCancel = New System.Windows.Forms.Button
		Me.ButtonOK = New System.Windows.Forms.Button
		Me.GroupSummer = New System.Windows.Forms.GroupBox
		Me.LabelSummerMA = New System.Windows.Forms.Label
		Me.LabelSummerKA = New System.Windows.Forms.Label
		Me.TextSummerK = New System.Windows.Forms.TextBox
		Me.TextSummerM = New System.Windows.Forms.TextBox
		Me.LabelSummerM = New System.Windows.Forms.Label
		Me.LabelSummerLine2 = New System.Windows.Forms.Label
		Me.LabelSummerLine1 = New System.Windows.Forms.Label
		Me.TextSummerHosei = New System.Windows.Forms.TextBox
		Me.LabelSummerRate = New System.Windows.Forms.Label
		Me.LabelSummerHoseiFormula = New System.Windows.Forms.Label
		Me.LabelSummerK = New System.Windows.Forms.Label
		Me.LabelSummerKeisu = New System.Windows.Forms.Label
		Me.LabelSummerHoseiA = New System.Windows.Forms.Label
		Me.LabelSummerHosei = New System.Windows.Forms.Label
		Me.GroupWinter = New System.Windows.Forms.GroupBox
		Me.ComboWinterTiku = New System.Windows.Forms.ComboBox
		Me.LabelWinterTiku = New System.Windows.Forms.Label
		Me.LabelWinterLine2 = New System.Windows.Forms.Label
		Me.LabelWinterLine1 = New System.Windows.Forms.Label
		Me.DataPickWinterKikanB = New System.Windows.Forms.DateTimePicker
		Me.DataPickWinterKikanA = New System.Windows.Forms.DateTimePicker
		Me.ComboWinterKubun = New System.Windows.Forms.ComboBox
		Me.TextWinterHosei = New System.Windows.Forms.TextBox
		Me.LabelWinterRate = New System.Windows.Forms.Label
		Me.LabelWinterKikanA = New System.Windows.Forms.Label
		Me.LabelWinterHoseiFormula = New System.Windows.Forms.Label
		Me.LabelWinterKubun = New System.Windows.Forms.Label
		Me.LabelWinterKikan = New System.Windows.Forms.Label
		Me.LabelWinterKeisu = New System.Windows.Forms.Label
		Me.LabelWinterHoseiA = New System.Windows.Forms.Label
		Me.LabelWinterHosei = New System.Windows.Forms.Label
		Me.GroupMethod.SuspendLayout()
		Me.GroupSummer.SuspendLayout()
		Me.GroupWinter.SuspendLayout()
		Me.SuspendLayout()
		'
		'GroupMethod
		'
		Me.GroupMethod.BackColor = System.Drawing.SystemColors.Control
		Me.GroupMethod.Controls.Add(Me.RadioSummer)
		Me.GroupMethod.Controls.Add(Me.RadioEmergency)
		Me.GroupMethod.Controls.Add(Me.RadioWinter)
		Me.GroupMethod.Controls.Add(Me.RadioNone)
		Me.GroupMethod.ForeColor = System.Drawing.SystemColors.ControlText
		Me.GroupMethod.Location = New System.Drawing.Point(8, 8)
		Me.GroupMethod.Name = "GroupMethod"
		Me.GroupMethod.Padding = New System.Windows.Forms.Padding(0)
		Me.GroupMethod.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.GroupMethod.Size = New System.Drawing.Size(425, 122)
		Me.GroupMethod.TabIndex = 25
		Me.GroupMethod.TabStop = False
		Me.GroupMethod.Text = "補正方法の選択"
		'
		'RadioSummer
		'
		Me.RadioSummer.AutoSize = True
		Me.RadioSummer.BackColor = System.Drawing.SystemColors.Control
		Me.RadioSummer.Cursor = System.Windows.Forms.Cursors.Default
		Me.RadioSummer.ForeColor = System.Drawing.SystemColors.ControlText
		Me.RadioSummer.Location = New System.Drawing.Point(16, 93)
		Me.RadioSummer.Name = "RadioSummer"
		Me.RadioSummer.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.RadioSummer.Size = New System.Drawing.Size(83, 16)
		Me.RadioSummer.TabIndex = 5
		Me.RadioSummer.TabStop = True
		Me.RadioSummer.Text = "熱中症対策"
		Me.RadioSummer.UseVisualStyleBackColor = True
		'
		'RadioEmergency
		'
		Me.RadioEmergency.AutoSize = True
		Me.RadioEmergency.BackColor = System.Drawing.SystemColors.Control
		Me.RadioEmergency.Cursor = System.Windows.Forms.Cursors.Default
		Me.RadioEmergency.ForeColor = System.Drawing.SystemColors.ControlText
		Me.RadioEmergency.Location = New System.Drawing.Point(16, 70)
		Me.RadioEmergency.Name = "RadioEmergency"
		Me.RadioEmergency.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.RadioEmergency.Size = New System.Drawing.Size(71, 16)
		Me.RadioEmergency.TabIndex = 4
		Me.RadioEmergency.TabStop = True
		Me.RadioEmergency.Text = "緊急工事"
		Me.RadioEmergency.UseVisualStyleBackColor = True
		'
		'RadioWinter
		'
		Me.RadioWinter.AutoSize = True
		Me.RadioWinter.BackColor = System.Drawing.SystemColors.Control
		Me.RadioWinter.Cursor = System.Windows.Forms.Cursors.Default
		Me.RadioWinter.ForeColor = System.Drawing.SystemColors.ControlText
		Me.RadioWinter.Location = New System.Drawing.Point(16, 47)
		Me.RadioWinter.Name = "RadioWinter"
		Me.RadioWinter.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.RadioWinter.Size = New System.Drawing.Size(71, 16)
		Me.RadioWinter.TabIndex = 3
		Me.RadioWinter.TabStop = True
		Me.RadioWinter.Text = "冬季補正"
		Me.RadioWinter.UseVisualStyleBackColor = True
		'
		'RadioNone
		'
		Me.RadioNone.AutoSize = True
		Me.RadioNone.BackColor = System.Drawing.SystemColors.Control
		Me.RadioNone.Cursor = System.Windows.Forms.Cursors.Default
		Me.RadioNone.ForeColor = System.Drawing.SystemColors.ControlText
		Me.RadioNone.Location = New System.Drawing.Point(16, 24)
		Me.RadioNone.Name = "RadioNone"
		Me.RadioNone.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.RadioNone.Size = New System.Drawing.Size(66, 16)
		Me.RadioNone.TabIndex = 2
		Me.RadioNone.TabStop = True
		Me.RadioNone.Text = "補正なし"
		Me.RadioNone.UseVisualStyleBackColor = True
		'
		'ButtonCancel
		'
		Me.ButtonCancel.BackColor = System.Drawing.SystemColors.Control
		Me.ButtonCancel.CausesValidation = False
		Me.ButtonCancel.Cursor = System.Windows.Forms.Cursors.Default
		Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.ButtonCancel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.ButtonCancel.Location = New System.Drawing.Point(448, 48)
		Me.ButtonCancel.Name = "ButtonCancel"
		Me.ButtonCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ButtonCancel.Size = New System.Drawing.Size(94, 24)
		Me.ButtonCancel.TabIndex = 1
		Me.ButtonCancel.Text = "ｷｬﾝｾﾙ"
		Me.ButtonCancel.UseVisualStyleBackColor = True
		'
		'ButtonOK
		'
		Me.ButtonOK.BackColor = System.Drawing.SystemColors.Control
		Me.ButtonOK.CausesValidation = False
		Me.ButtonOK.Cursor = System.Windows.Forms.Cursors.Default
		Me.ButtonOK.ForeColor = System.Drawing.SystemColors.ControlText
		Me.ButtonOK.Location = New System.Drawing.Point(448, 16)
		Me.ButtonOK.Name = "ButtonOK"
		Me.ButtonOK.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ButtonOK.Size = New System.Drawing.Size(94, 24)
		Me.ButtonOK.TabIndex = 0
		Me.ButtonOK.Text = "OK"
		Me.ButtonOK.UseVisualStyleBackColor = True
		'
		'GroupSummer
		'
		Me.GroupSummer.BackColor = System.Drawing.SystemColors.Control
		Me.GroupSummer.Controls.Add(Me.LabelSummerMA)
		Me.GroupSummer.Controls.Add(Me.LabelSummerKA)
		Me.GroupSummer.Controls.Add(Me.TextSummerK)
		Me.GroupSummer.Controls.Add(Me.TextSummerM)
		Me.GroupSummer.Controls.Add(Me.LabelSummerM)
		Me.GroupSummer.Controls.Add(Me.LabelSummerLine2)
		Me.GroupSummer.Controls.Add(Me.LabelSummerLine1)
		Me.GroupSummer.Controls.Add(Me.TextSummerHosei)
		Me.GroupSummer.Controls.Add(Me.LabelSummerRate)
		Me.GroupSummer.Controls.Add(Me.LabelSummerHoseiFormula)
		Me.GroupSummer.Controls.Add(Me.LabelSummerK)
		Me.GroupSummer.Controls.Add(Me.LabelSummerKeisu)
		Me.GroupSummer.Controls.Add(Me.LabelSummerHoseiA)
		Me.GroupSummer.Controls.Add(Me.LabelSummerHosei)
		Me.GroupSummer.ForeColor = System.Drawing.SystemColors.ControlText
		Me.GroupSummer.Location = New System.Drawing.Point(8, 139)
		Me.GroupSummer.Name = "GroupSummer"
		Me.GroupSummer.Padding = New System.Windows.Forms.Padding(0)
		Me.GroupSummer.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.GroupSummer.Size = New System.Drawing.Size(537, 171)
		Me.GroupSummer.TabIndex = 26
		Me.GroupSummer.TabStop = False
		Me.GroupSummer.Text = "熱中症対策"
		'
		'LabelSummerMA
		'
		Me.LabelSummerMA.AutoSize = True
		Me.LabelSummerMA.BackColor = System.Drawing.SystemColors.Control
		Me.LabelSummerMA.Cursor = System.Windows.Forms.Cursors.Default
		Me.LabelSummerMA.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LabelSummerMA.Location = New System.Drawing.Point(486, 50)
		Me.LabelSummerMA.Name = "LabelSummerMA"
		Me.LabelSummerMA.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LabelSummerMA.Size = New System.Drawing.Size(17, 12)
		Me.LabelSummerMA.TabIndex = 26
		Me.LabelSummerMA.Text = "日"
		Me.LabelSummerMA.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'LabelSummerKA
		'
		Me.LabelSummerKA.AutoSize = True
		Me.LabelSummerKA.BackColor = System.Drawing.SystemColors.Control
		Me.LabelSummerKA.Cursor = System.Windows.Forms.Cursors.Default
		Me.LabelSummerKA.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LabelSummerKA.Location = New System.Drawing.Point(486, 79)
		Me.LabelSummerKA.Name = "LabelSummerKA"
		Me.LabelSummerKA.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LabelSummerKA.Size = New System.Drawing.Size(17, 12)
		Me.LabelSummerKA.TabIndex = 0
		Me.LabelSummerKA.Text = "日"
		Me.LabelSummerKA.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'TextSummerK
		'
		Me.TextSummerK.AcceptsReturn = True
		Me.TextSummerK.BackColor = System.Drawing.SystemColors.Window
		Me.TextSummerK.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.TextSummerK.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.TextSummerK.ForeColor = System.Drawing.SystemColors.WindowText
		Me.TextSummerK.ImeMode = System.Windows.Forms.ImeMode.Disable
		Me.TextSummerK.Location = New System.Drawing.Point(439, 76)
		Me.TextSummerK.MaxLength = 4
		Me.TextSummerK.Name = "TextSummerK"
		Me.TextSummerK.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.TextSummerK.Size = New System.Drawing.Size(41, 19)
		Me.TextSummerK.TabIndex = 2
		Me.TextSummerK.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'TextSummerM
		'
		Me.TextSummerM.AcceptsReturn = True
		Me.TextSummerM.BackColor = System.Drawing.SystemColors.Window
		Me.TextSummerM.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.TextSummerM.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.TextSummerM.ForeColor = System.Drawing.SystemColors.WindowText
		Me.TextSummerM.ImeMode = System.Windows.Forms.ImeMode.Disable
		Me.TextSummerM.Location = New System.Drawing.Point(439, 47)
		Me.TextSummerM.MaxLength = 4
		Me.TextSummerM.Name = "TextSummerM"
		Me.TextSummerM.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.TextSummerM.Size = New System.Drawing.Size(41, 19)
		Me.TextSummerM.TabIndex = 1
		Me.TextSummerM.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'LabelSummerM
		'
		Me.LabelSummerM.AutoSize = True
		Me.LabelSummerM.BackColor = System.Drawing.SystemColors.Control
		Me.LabelSummerM.Cursor = System.Windows.Forms.Cursors.Default
		Me.LabelSummerM.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LabelSummerM.Location = New System.Drawing.Point(234, 50)
		Me.LabelSummerM.Name = "LabelSummerM"
		Me.LabelSummerM.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LabelSummerM.Size = New System.Drawing.Size(199, 12)
		Me.LabelSummerM.TabIndex = 14
		Me.LabelSummerM.Text = "真夏日（日最高気温が30度以上の日）："
		Me.LabelSummerM.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'LabelSummerLine2
		'
		Me.LabelSummerLine2.BackColor = System.Drawing.SystemColors.Window
		Me.LabelSummerLine2.Location = New System.Drawing.Point(214, 15)
		Me.LabelSummerLine2.Name = "LabelSummerLine2"
		Me.LabelSummerLine2.Size = New System.Drawing.Size(1, 151)
		Me.LabelSummerLine2.TabIndex = 23
		'
		'LabelSummerLine1
		'
		Me.LabelSummerLine1.BackColor = System.Drawing.SystemColors.ActiveBorder
		Me.LabelSummerLine1.Location = New System.Drawing.Point(213, 14)
		Me.LabelSummerLine1.Name = "LabelSummerLine1"
		Me.LabelSummerLine1.Size = New System.Drawing.Size(1, 151)
		Me.LabelSummerLine1.TabIndex = 22
		'
		'TextSummerHosei
		'
		Me.TextSummerHosei.AcceptsReturn = True
		Me.TextSummerHosei.BackColor = System.Drawing.SystemColors.Window
		Me.TextSummerHosei.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.TextSummerHosei.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.TextSummerHosei.ForeColor = System.Drawing.SystemColors.WindowText
		Me.TextSummerHosei.ImeMode = System.Windows.Forms.ImeMode.Disable
		Me.TextSummerHosei.Location = New System.Drawing.Point(80, 21)
		Me.TextSummerHosei.MaxLength = 4
		Me.TextSummerHosei.Name = "TextSummerHosei"
		Me.TextSummerHosei.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.TextSummerHosei.Size = New System.Drawing.Size(41, 19)
		Me.TextSummerHosei.TabIndex = 0
		Me.TextSummerHosei.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'LabelSummerRate
		'
		Me.LabelSummerRate.AutoSize = True
		Me.LabelSummerRate.BackColor = System.Drawing.SystemColors.Control
		Me.LabelSummerRate.Cursor = System.Windows.Forms.Cursors.Default
		Me.LabelSummerRate.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LabelSummerRate.Location = New System.Drawing.Point(224, 24)
		Me.LabelSummerRate.Name = "LabelSummerRate"
		Me.LabelSummerRate.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LabelSummerRate.Size = New System.Drawing.Size(153, 12)
		Me.LabelSummerRate.TabIndex = 19
		Me.LabelSummerRate.Text = "真夏日率 ＝ 真夏日 ÷ 工期"
		'
		'LabelSummerHoseiFormula
		'
		Me.LabelSummerHoseiFormula.AutoSize = True
		Me.LabelSummerHoseiFormula.BackColor = System.Drawing.SystemColors.Control
		Me.LabelSummerHoseiFormula.Cursor = System.Windows.Forms.Cursors.Default
		Me.LabelSummerHoseiFormula.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LabelSummerHoseiFormula.Location = New System.Drawing.Point(16, 56)
		Me.LabelSummerHoseiFormula.Name = "LabelSummerHoseiFormula"
		Me.LabelSummerHoseiFormula.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LabelSummerHoseiFormula.Size = New System.Drawing.Size(165, 12)
		Me.LabelSummerHoseiFormula.TabIndex = 17
		Me.LabelSummerHoseiFormula.Text = "補正値 ＝真夏日率×補正係数"
		'
		'LabelSummerK
		'
		Me.LabelSummerK.AutoSize = True
		Me.LabelSummerK.BackColor = System.Drawing.SystemColors.Control
		Me.LabelSummerK.Cursor = System.Windows.Forms.Cursors.Default
		Me.LabelSummerK.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LabelSummerK.Location = New System.Drawing.Point(234, 79)
		Me.LabelSummerK.Name = "LabelSummerK"
		Me.LabelSummerK.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LabelSummerK.Size = New System.Drawing.Size(199, 12)
		Me.LabelSummerK.TabIndex = 15
		Me.LabelSummerK.Text = "工期（準備・後片け期間を含めた工期）："
		Me.LabelSummerK.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'LabelSummerKeisu
		'
		Me.LabelSummerKeisu.AutoSize = True
		Me.LabelSummerKeisu.BackColor = System.Drawing.SystemColors.Control
		Me.LabelSummerKeisu.Cursor = System.Windows.Forms.Cursors.Default
		Me.LabelSummerKeisu.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LabelSummerKeisu.Location = New System.Drawing.Point(224, 115)
		Me.LabelSummerKeisu.Name = "LabelSummerKeisu"
		Me.LabelSummerKeisu.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LabelSummerKeisu.Size = New System.Drawing.Size(69, 12)
		Me.LabelSummerKeisu.TabIndex = 13
		Me.LabelSummerKeisu.Text = "補正係数 ＝"
		'
		'LabelSummerHoseiA
		'
		Me.LabelSummerHoseiA.AutoSize = True
		Me.LabelSummerHoseiA.BackColor = System.Drawing.SystemColors.Control
		Me.LabelSummerHoseiA.Cursor = System.Windows.Forms.Cursors.Default
		Me.LabelSummerHoseiA.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LabelSummerHoseiA.Location = New System.Drawing.Point(128, 24)
		Me.LabelSummerHoseiA.Name = "LabelSummerHoseiA"
		Me.LabelSummerHoseiA.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LabelSummerHoseiA.Size = New System.Drawing.Size(17, 12)
		Me.LabelSummerHoseiA.TabIndex = 12
		Me.LabelSummerHoseiA.Text = "％"
		'
		'LabelSummerHosei
		'
		Me.LabelSummerHosei.AutoSize = True
		Me.LabelSummerHosei.BackColor = System.Drawing.SystemColors.Control
		Me.LabelSummerHosei.Cursor = System.Windows.Forms.Cursors.Default
		Me.LabelSummerHosei.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LabelSummerHosei.Location = New System.Drawing.Point(16, 24)
		Me.LabelSummerHosei.Name = "LabelSummerHosei"
		Me.LabelSummerHosei.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LabelSummerHosei.Size = New System.Drawing.Size(47, 12)
		Me.LabelSummerHosei.TabIndex = 11
		Me.LabelSummerHosei.Text = "補正値："
		Me.LabelSummerHosei.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'GroupWinter
		'
		Me.GroupWinter.BackColor = System.Drawing.SystemColors.Control
		Me.GroupWinter.Controls.Add(Me.ComboWinterTiku)
		Me.GroupWinter.Controls.Add(Me.LabelWinterTiku)
		Me.GroupWinter.Controls.Add(Me.LabelWinterLine2)
		Me.GroupWinter.Controls.Add(Me.LabelWinterLine1)
		Me.GroupWinter.Controls.Add(Me.DataPickWinterKikanB)
		Me.GroupWinter.Controls.Add(Me.DataPickWinterKikanA)
		Me.GroupWinter.Controls.Add(Me.ComboWinterKubun)
		Me.GroupWinter.Controls.Add(Me.TextWinterHosei)
		Me.GroupWinter.Controls.Add(Me.LabelWinterRate)
		Me.GroupWinter.Controls.Add(Me.LabelWinterKikanA)
		Me.GroupWinter.Controls.Add(Me.LabelWinterHoseiFormula)
		Me.GroupWinter.Controls.Add(Me.LabelWinterKubun)
		Me.GroupWinter.Controls.Add(Me.LabelWinterKikan)
		Me.GroupWinter.Controls.Add(Me.LabelWinterKeisu)
		Me.GroupWinter.Controls.Add(Me.LabelWinterHoseiA)
		Me.GroupWinter.Controls.Add(Me.LabelWinterHosei)
		Me.GroupWinter.ForeColor = System.Drawing.SystemColors.ControlText
		Me.GroupWinter.Location = New System.Drawing.Point(8, 139)
		Me.GroupWinter.Name = "GroupWinter"
		Me.GroupWinter.Padding = New System.Windows.Forms.Padding(0)
		Me.GroupWinter.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.GroupWinter.Size = New System.Drawing.Size(537, 171)
		Me.GroupWinter.TabIndex = 24
		Me.GroupWinter.TabStop = False
		Me.GroupWinter.Text = " 冬季補正 "
		'
		'ComboWinterTiku
		'
		Me.ComboWinterTiku.BackColor = System.Drawing.SystemColors.Window
		Me.ComboWinterTiku.Cursor = System.Windows.Forms.Cursors.Default
		Me.ComboWinterTiku.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.ComboWinterTiku.ForeColor = System.Drawing.SystemColors.WindowText
		Me.ComboWinterTiku.Location = New System.Drawing.Point(312, 47)
		Me.ComboWinterTiku.Name = "ComboWinterTiku"
		Me.ComboWinterTiku.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ComboWinterTiku.Size = New System.Drawing.Size(209, 20)
		Me.ComboWinterTiku.TabIndex = 1
		'
		'LabelWinterTiku
		'
		Me.LabelWinterTiku.AutoSize = True
		Me.LabelWinterTiku.BackColor = System.Drawing.SystemColors.Control
		Me.LabelWinterTiku.Cursor = System.Windows.Forms.Cursors.Default
		Me.LabelWinterTiku.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LabelWinterTiku.Location = New System.Drawing.Point(234, 50)
		Me.LabelWinterTiku.Name = "LabelWinterTiku"
		Me.LabelWinterTiku.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LabelWinterTiku.Size = New System.Drawing.Size(59, 12)
		Me.LabelWinterTiku.TabIndex = 14
		Me.LabelWinterTiku.Text = "運用地域："
		Me.LabelWinterTiku.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'LabelWinterLine2
		'
		Me.LabelWinterLine2.BackColor = System.Drawing.SystemColors.Window
		Me.LabelWinterLine2.Location = New System.Drawing.Point(214, 15)
		Me.LabelWinterLine2.Name = "LabelWinterLine2"
		Me.LabelWinterLine2.Size = New System.Drawing.Size(1, 151)
		Me.LabelWinterLine2.TabIndex = 23
		'
		'LabelWinterLine1
		'
		Me.LabelWinterLine1.BackColor = System.Drawing.SystemColors.ActiveBorder
		Me.LabelWinterLine1.Location = New System.Drawing.Point(213, 14)
		Me.LabelWinterLine1.Name = "LabelWinterLine1"
		Me.LabelWinterLine1.Size = New System.Drawing.Size(1, 151)
		Me.LabelWinterLine1.TabIndex = 22
		'
		'DataPickWinterKikanB
		'
		Me.DataPickWinterKikanB.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
		Me.DataPickWinterKikanB.Location = New System.Drawing.Point(432, 77)
		Me.DataPickWinterKikanB.Name = "DataPickWinterKikanB"
		Me.DataPickWinterKikanB.Size = New System.Drawing.Size(89, 19)
		Me.DataPickWinterKikanB.TabIndex = 3
		'
		'DataPickWinterKikanA
		'
		Me.DataPickWinterKikanA.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
		Me.DataPickWinterKikanA.Location = New System.Drawing.Point(312, 77)
		Me.DataPickWinterKikanA.Name = "DataPickWinterKikanA"
		Me.DataPickWinterKikanA.Size = New System.Drawing.Size(89, 19)
		Me.DataPickWinterKikanA.TabIndex = 2
		'
		'ComboWinterKubun
		'
		Me.ComboWinterKubun.BackColor = System.Drawing.SystemColors.Window
		Me.ComboWinterKubun.Cursor = System.Windows.Forms.Cursors.Default
		Me.ComboWinterKubun.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.ComboWinterKubun.ForeColor = System.Drawing.SystemColors.WindowText
		Me.ComboWinterKubun.Location = New System.Drawing.Point(401, 136)
		Me.ComboWinterKubun.Name = "ComboWinterKubun"
		Me.ComboWinterKubun.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ComboWinterKubun.Size = New System.Drawing.Size(120, 20)
		Me.ComboWinterKubun.TabIndex = 4
		'
		'TextWinterHosei
		'
		Me.TextWinterHosei.AcceptsReturn = True
		Me.TextWinterHosei.BackColor = System.Drawing.SystemColors.Window
		Me.TextWinterHosei.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.TextWinterHosei.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.TextWinterHosei.ForeColor = System.Drawing.SystemColors.WindowText
		Me.TextWinterHosei.ImeMode = System.Windows.Forms.ImeMode.Disable
		Me.TextWinterHosei.Location = New System.Drawing.Point(80, 21)
		Me.TextWinterHosei.MaxLength = 4
		Me.TextWinterHosei.Name = "TextWinterHosei"
		Me.TextWinterHosei.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.TextWinterHosei.Size = New System.Drawing.Size(41, 19)
		Me.TextWinterHosei.TabIndex = 0
		Me.TextWinterHosei.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'LabelWinterRate
		'
		Me.LabelWinterRate.AutoSize = True
		Me.LabelWinterRate.BackColor = System.Drawing.SystemColors.Control
		Me.LabelWinterRate.Cursor = System.Windows.Forms.Cursors.Default
		Me.LabelWinterRate.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LabelWinterRate.Location = New System.Drawing.Point(224, 24)
		Me.LabelWinterRate.Name = "LabelWinterRate"
		Me.LabelWinterRate.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LabelWinterRate.Size = New System.Drawing.Size(65, 12)
		Me.LabelWinterRate.TabIndex = 19
		Me.LabelWinterRate.Text = "冬 季 率 ＝"
		'
		'LabelWinterKikanA
		'
		Me.LabelWinterKikanA.AutoSize = True
		Me.LabelWinterKikanA.BackColor = System.Drawing.SystemColors.Control
		Me.LabelWinterKikanA.Cursor = System.Windows.Forms.Cursors.Default
		Me.LabelWinterKikanA.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LabelWinterKikanA.Location = New System.Drawing.Point(408, 80)
		Me.LabelWinterKikanA.Name = "LabelWinterKikanA"
		Me.LabelWinterKikanA.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LabelWinterKikanA.Size = New System.Drawing.Size(17, 12)
		Me.LabelWinterKikanA.TabIndex = 18
		Me.LabelWinterKikanA.Text = "～"
		'
		'LabelWinterHoseiFormula
		'
		Me.LabelWinterHoseiFormula.AutoSize = True
		Me.LabelWinterHoseiFormula.BackColor = System.Drawing.SystemColors.Control
		Me.LabelWinterHoseiFormula.Cursor = System.Windows.Forms.Cursors.Default
		Me.LabelWinterHoseiFormula.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LabelWinterHoseiFormula.Location = New System.Drawing.Point(16, 56)
		Me.LabelWinterHoseiFormula.Name = "LabelWinterHoseiFormula"
		Me.LabelWinterHoseiFormula.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LabelWinterHoseiFormula.Size = New System.Drawing.Size(149, 12)
		Me.LabelWinterHoseiFormula.TabIndex = 17
		Me.LabelWinterHoseiFormula.Text = "補正率＝冬季率×補正係数"
		'
		'LabelWinterKubun
		'
		Me.LabelWinterKubun.AutoSize = True
		Me.LabelWinterKubun.BackColor = System.Drawing.SystemColors.Control
		Me.LabelWinterKubun.Cursor = System.Windows.Forms.Cursors.Default
		Me.LabelWinterKubun.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LabelWinterKubun.Location = New System.Drawing.Point(234, 139)
		Me.LabelWinterKubun.Name = "LabelWinterKubun"
		Me.LabelWinterKubun.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LabelWinterKubun.Size = New System.Drawing.Size(117, 12)
		Me.LabelWinterKubun.TabIndex = 16
		Me.LabelWinterKubun.Text = "積雪寒冷地域の区分："
		Me.LabelWinterKubun.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'LabelWinterKikan
		'
		Me.LabelWinterKikan.AutoSize = True
		Me.LabelWinterKikan.BackColor = System.Drawing.SystemColors.Control
		Me.LabelWinterKikan.Cursor = System.Windows.Forms.Cursors.Default
		Me.LabelWinterKikan.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LabelWinterKikan.Location = New System.Drawing.Point(234, 79)
		Me.LabelWinterKikan.Name = "LabelWinterKikan"
		Me.LabelWinterKikan.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LabelWinterKikan.Size = New System.Drawing.Size(51, 12)
		Me.LabelWinterKikan.TabIndex = 15
		Me.LabelWinterKikan.Text = "工    期："
		Me.LabelWinterKikan.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'LabelWinterKeisu
		'
		Me.LabelWinterKeisu.AutoSize = True
		Me.LabelWinterKeisu.BackColor = System.Drawing.SystemColors.Control
		Me.LabelWinterKeisu.Cursor = System.Windows.Forms.Cursors.Default
		Me.LabelWinterKeisu.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LabelWinterKeisu.Location = New System.Drawing.Point(224, 115)
		Me.LabelWinterKeisu.Name = "LabelWinterKeisu"
		Me.LabelWinterKeisu.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LabelWinterKeisu.Size = New System.Drawing.Size(69, 12)
		Me.LabelWinterKeisu.TabIndex = 13
		Me.LabelWinterKeisu.Text = "補正係数 ＝"
		'
		'LabelWinterHoseiA
		'
		Me.LabelWinterHoseiA.AutoSize = True
		Me.LabelWinterHoseiA.BackColor = System.Drawing.SystemColors.Control
		Me.LabelWinterHoseiA.Cursor = System.Windows.Forms.Cursors.Default
		Me.LabelWinterHoseiA.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LabelWinterHoseiA.Location = New System.Drawing.Point(128, 24)
		Me.LabelWinterHoseiA.Name = "LabelWinterHoseiA"
		Me.LabelWinterHoseiA.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LabelWinterHoseiA.Size = New System.Drawing.Size(17, 12)
		Me.LabelWinterHoseiA.TabIndex = 12
		Me.LabelWinterHoseiA.Text = "％"
		'
		'LabelWinterHosei
		'
		Me.LabelWinterHosei.AutoSize = True
		Me.LabelWinterHosei.BackColor = System.Drawing.SystemColors.Control
		Me.LabelWinterHosei.Cursor = System.Windows.Forms.Cursors.Default
		Me.LabelWinterHosei.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LabelWinterHosei.Location = New System.Drawing.Point(16, 24)
		Me.LabelWinterHosei.Name = "LabelWinterHosei"
		Me.LabelWinterHosei.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LabelWinterHosei.Size = New System.Drawing.Size(47, 12)
		Me.LabelWinterHosei.TabIndex = 11
		Me.LabelWinterHosei.Text = "補正率："
		Me.LabelWinterHosei.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'DialogExpCalcTouki
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(551, 319)
		Me.Controls.Add(Me.GroupMethod)
		Me.Controls.Add(Me.ButtonCancel)
		Me.Controls.Add(Me.ButtonOK)
		Me.Controls.Add(Me.GroupSummer)
		Me.Controls.Add(Me.GroupWinter)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("MS UI Gothic", 9.0!)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Location = New System.Drawing.Point(3, 22)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "DialogExpCalcTouki"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.HelpProv.SetShowHelp(Me, True)
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "施工時期、工事期間などによる補正"
		Me.GroupMethod.ResumeLayout(False)
		Me.GroupMethod.PerformLayout()
		Me.GroupSummer.ResumeLayout(False)
		Me.GroupSummer.PerformLayout()
		Me.GroupWinter.ResumeLayout(False)
		Me.GroupWinter.PerformLayout()
		Me.ResumeLayout(False)

	End Sub
	Friend WithEvents HelpProv As System.Windows.Forms.HelpProvider
	Friend WithEvents GroupMethod As System.Windows.Forms.GroupBox
	Friend WithEvents RadioSummer As System.Windows.Forms.RadioButton
	Friend WithEvents RadioEmergency As System.Windows.Forms.RadioButton
	Friend WithEvents RadioWinter As System.Windows.Forms.RadioButton
	Friend WithEvents RadioNone As System.Windows.Forms.RadioButton
	Private WithEvents ButtonCancel As System.Windows.Forms.Button
	Private WithEvents ButtonOK As System.Windows.Forms.Button
	Private WithEvents GroupSummer As System.Windows.Forms.GroupBox
	Private WithEvents LabelSummerMA As System.Windows.Forms.Label
	Private WithEvents LabelSummerKA As System.Windows.Forms.Label
	Friend WithEvents TextSummerK As System.Windows.Forms.TextBox
	Friend WithEvents TextSummerM As System.Windows.Forms.TextBox
	Private WithEvents LabelSummerM As System.Windows.Forms.Label
	Private WithEvents LabelSummerLine2 As System.Windows.Forms.Label
	Private WithEvents LabelSummerLine1 As System.Windows.Forms.Label
	Friend WithEvents TextSummerHosei As System.Windows.Forms.TextBox
	Private WithEvents LabelSummerRate As System.Windows.Forms.Label
	Private WithEvents LabelSummerHoseiFormula As System.Windows.Forms.Label
	Private WithEvents LabelSummerK As System.Windows.Forms.Label
	Private WithEvents LabelSummerKeisu As System.Windows.Forms.Label
	Private WithEvents LabelSummerHoseiA As System.Windows.Forms.Label
	Private WithEvents LabelSummerHosei As System.Windows.Forms.Label
	Private WithEvents GroupWinter As System.Windows.Forms.GroupBox
	Friend WithEvents ComboWinterTiku As System.Windows.Forms.ComboBox
	Private WithEvents LabelWinterTiku As System.Windows.Forms.Label
	Private WithEvents LabelWinterLine2 As System.Windows.Forms.Label
	Private WithEvents LabelWinterLine1 As System.Windows.Forms.Label
	Friend WithEvents DataPickWinterKikanB As System.Windows.Forms.DateTimePicker
	Friend WithEvents DataPickWinterKikanA As System.Windows.Forms.DateTimePicker
	Friend WithEvents ComboWinterKubun As System.Windows.Forms.ComboBox
	Friend WithEvents TextWinterHosei As System.Windows.Forms.TextBox
	Private WithEvents LabelWinterRate As System.Windows.Forms.Label
	Private WithEvents LabelWinterKikanA As System.Windows.Forms.Label
	Private WithEvents LabelWinterHoseiFormula As System.Windows.Forms.Label
	Private WithEvents LabelWinterKubun As System.Windows.Forms.Label
	Private WithEvents LabelWinterKikan As System.Windows.Forms.Label
	Private WithEvents LabelWinterKeisu As System.Windows.Forms.Label
	Private WithEvents LabelWinterHoseiA As System.Windows.Forms.Label
	Private WithEvents LabelWinterHosei As System.Windows.Forms.Label
End Class
