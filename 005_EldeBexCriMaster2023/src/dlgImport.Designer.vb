<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgImport
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.cboSource9 = New System.Windows.Forms.ComboBox()
        Me.cboSource8 = New System.Windows.Forms.ComboBox()
        Me.cboSource7 = New System.Windows.Forms.ComboBox()
        Me.cboSource6 = New System.Windows.Forms.ComboBox()
        Me.cboSource5 = New System.Windows.Forms.ComboBox()
        Me.cboSource4 = New System.Windows.Forms.ComboBox()
        Me.cboSource3 = New System.Windows.Forms.ComboBox()
        Me.cboSource2 = New System.Windows.Forms.ComboBox()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdReference = New System.Windows.Forms.Button()
        Me.cboSource1 = New System.Windows.Forms.ComboBox()
        Me.cboSource0 = New System.Windows.Forms.ComboBox()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.lblInfo = New System.Windows.Forms.Label()
        Me.lblTarget9 = New System.Windows.Forms.Label()
        Me.lblArrow6 = New System.Windows.Forms.Label()
        Me.lblTarget8 = New System.Windows.Forms.Label()
        Me.lblArrow7 = New System.Windows.Forms.Label()
        Me.lblTarget7 = New System.Windows.Forms.Label()
        Me.lblArrow8 = New System.Windows.Forms.Label()
        Me.lblTarget6 = New System.Windows.Forms.Label()
        Me.lblArrow9 = New System.Windows.Forms.Label()
        Me.lblArrow5 = New System.Windows.Forms.Label()
        Me.lblTarget5 = New System.Windows.Forms.Label()
        Me.lblArrow4 = New System.Windows.Forms.Label()
        Me.lblTarget4 = New System.Windows.Forms.Label()
        Me.lblArrow3 = New System.Windows.Forms.Label()
        Me.lblTarget3 = New System.Windows.Forms.Label()
        Me.lblArrow2 = New System.Windows.Forms.Label()
        Me.lblTarget2 = New System.Windows.Forms.Label()
        Me.lblArrow1 = New System.Windows.Forms.Label()
        Me.lblArrow0 = New System.Windows.Forms.Label()
        Me.lblTarget1 = New System.Windows.Forms.Label()
        Me.lblTarget0 = New System.Windows.Forms.Label()
        Me.lbl2 = New System.Windows.Forms.Label()
        Me.lbl1 = New System.Windows.Forms.Label()
        Me.lblPathTarget = New System.Windows.Forms.Label()
        Me.lblPathSource = New System.Windows.Forms.Label()
        Me.ofd = New System.Windows.Forms.OpenFileDialog()
        Me.lblKind = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.hlp = New System.Windows.Forms.HelpProvider()
        Me.SuspendLayout()
        '
        'cboSource9
        '
        Me.cboSource9.BackColor = System.Drawing.SystemColors.Window
        Me.cboSource9.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboSource9.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSource9.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboSource9.Location = New System.Drawing.Point(8, 343)
        Me.cboSource9.Name = "cboSource9"
        Me.cboSource9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboSource9.Size = New System.Drawing.Size(237, 20)
        Me.cboSource9.TabIndex = 14
        '
        'cboSource8
        '
        Me.cboSource8.BackColor = System.Drawing.SystemColors.Window
        Me.cboSource8.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboSource8.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSource8.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboSource8.Location = New System.Drawing.Point(8, 316)
        Me.cboSource8.Name = "cboSource8"
        Me.cboSource8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboSource8.Size = New System.Drawing.Size(237, 20)
        Me.cboSource8.TabIndex = 13
        '
        'cboSource7
        '
        Me.cboSource7.BackColor = System.Drawing.SystemColors.Window
        Me.cboSource7.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboSource7.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSource7.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboSource7.Location = New System.Drawing.Point(8, 290)
        Me.cboSource7.Name = "cboSource7"
        Me.cboSource7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboSource7.Size = New System.Drawing.Size(237, 20)
        Me.cboSource7.TabIndex = 12
        '
        'cboSource6
        '
        Me.cboSource6.BackColor = System.Drawing.SystemColors.Window
        Me.cboSource6.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboSource6.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSource6.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboSource6.Location = New System.Drawing.Point(8, 263)
        Me.cboSource6.Name = "cboSource6"
        Me.cboSource6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboSource6.Size = New System.Drawing.Size(237, 20)
        Me.cboSource6.TabIndex = 11
        '
        'cboSource5
        '
        Me.cboSource5.BackColor = System.Drawing.SystemColors.Window
        Me.cboSource5.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboSource5.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSource5.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboSource5.Location = New System.Drawing.Point(8, 236)
        Me.cboSource5.Name = "cboSource5"
        Me.cboSource5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboSource5.Size = New System.Drawing.Size(237, 20)
        Me.cboSource5.TabIndex = 10
        '
        'cboSource4
        '
        Me.cboSource4.BackColor = System.Drawing.SystemColors.Window
        Me.cboSource4.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboSource4.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSource4.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboSource4.Location = New System.Drawing.Point(8, 210)
        Me.cboSource4.Name = "cboSource4"
        Me.cboSource4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboSource4.Size = New System.Drawing.Size(237, 20)
        Me.cboSource4.TabIndex = 9
        '
        'cboSource3
        '
        Me.cboSource3.BackColor = System.Drawing.SystemColors.Window
        Me.cboSource3.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboSource3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSource3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboSource3.Location = New System.Drawing.Point(8, 183)
        Me.cboSource3.Name = "cboSource3"
        Me.cboSource3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboSource3.Size = New System.Drawing.Size(237, 20)
        Me.cboSource3.TabIndex = 8
        '
        'cboSource2
        '
        Me.cboSource2.BackColor = System.Drawing.SystemColors.Window
        Me.cboSource2.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboSource2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSource2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboSource2.Location = New System.Drawing.Point(8, 156)
        Me.cboSource2.Name = "cboSource2"
        Me.cboSource2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboSource2.Size = New System.Drawing.Size(237, 20)
        Me.cboSource2.TabIndex = 7
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(439, 372)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(73, 25)
        Me.cmdCancel.TabIndex = 1
        Me.cmdCancel.Text = "ｷｬﾝｾﾙ"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdReference
        '
        Me.cmdReference.BackColor = System.Drawing.SystemColors.Control
        Me.cmdReference.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdReference.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdReference.Location = New System.Drawing.Point(200, 28)
        Me.cmdReference.Name = "cmdReference"
        Me.cmdReference.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdReference.Size = New System.Drawing.Size(45, 40)
        Me.cmdReference.TabIndex = 4
        Me.cmdReference.Text = "参照"
        Me.cmdReference.UseVisualStyleBackColor = True
        '
        'cboSource1
        '
        Me.cboSource1.BackColor = System.Drawing.SystemColors.Window
        Me.cboSource1.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboSource1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSource1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboSource1.Location = New System.Drawing.Point(8, 130)
        Me.cboSource1.Name = "cboSource1"
        Me.cboSource1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboSource1.Size = New System.Drawing.Size(237, 20)
        Me.cboSource1.TabIndex = 6
        '
        'cboSource0
        '
        Me.cboSource0.BackColor = System.Drawing.SystemColors.Window
        Me.cboSource0.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboSource0.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSource0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboSource0.Location = New System.Drawing.Point(8, 103)
        Me.cboSource0.Name = "cboSource0"
        Me.cboSource0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboSource0.Size = New System.Drawing.Size(237, 20)
        Me.cboSource0.TabIndex = 5
        '
        'cmdOK
        '
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(359, 372)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(73, 25)
        Me.cmdOK.TabIndex = 0
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'lblInfo
        '
        Me.lblInfo.BackColor = System.Drawing.SystemColors.Control
        Me.lblInfo.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblInfo.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblInfo.Location = New System.Drawing.Point(10, 380)
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblInfo.Size = New System.Drawing.Size(333, 13)
        Me.lblInfo.TabIndex = 37
        Me.lblInfo.Text = "$"
        '
        'lblTarget9
        '
        Me.lblTarget9.BackColor = System.Drawing.Color.Transparent
        Me.lblTarget9.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblTarget9.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblTarget9.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTarget9.Location = New System.Drawing.Point(272, 345)
        Me.lblTarget9.Name = "lblTarget9"
        Me.lblTarget9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblTarget9.Size = New System.Drawing.Size(237, 17)
        Me.lblTarget9.TabIndex = 26
        Me.lblTarget9.Text = "$"
        Me.lblTarget9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblArrow6
        '
        Me.lblArrow6.AutoSize = True
        Me.lblArrow6.BackColor = System.Drawing.Color.Transparent
        Me.lblArrow6.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblArrow6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblArrow6.Location = New System.Drawing.Point(250, 267)
        Me.lblArrow6.Name = "lblArrow6"
        Me.lblArrow6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblArrow6.Size = New System.Drawing.Size(17, 12)
        Me.lblArrow6.TabIndex = 33
        Me.lblArrow6.Text = "→"
        '
        'lblTarget8
        '
        Me.lblTarget8.BackColor = System.Drawing.Color.Transparent
        Me.lblTarget8.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblTarget8.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblTarget8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTarget8.Location = New System.Drawing.Point(272, 318)
        Me.lblTarget8.Name = "lblTarget8"
        Me.lblTarget8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblTarget8.Size = New System.Drawing.Size(237, 17)
        Me.lblTarget8.TabIndex = 25
        Me.lblTarget8.Text = "$"
        Me.lblTarget8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblArrow7
        '
        Me.lblArrow7.AutoSize = True
        Me.lblArrow7.BackColor = System.Drawing.Color.Transparent
        Me.lblArrow7.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblArrow7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblArrow7.Location = New System.Drawing.Point(250, 294)
        Me.lblArrow7.Name = "lblArrow7"
        Me.lblArrow7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblArrow7.Size = New System.Drawing.Size(17, 12)
        Me.lblArrow7.TabIndex = 34
        Me.lblArrow7.Text = "→"
        '
        'lblTarget7
        '
        Me.lblTarget7.BackColor = System.Drawing.Color.Transparent
        Me.lblTarget7.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblTarget7.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblTarget7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTarget7.Location = New System.Drawing.Point(272, 292)
        Me.lblTarget7.Name = "lblTarget7"
        Me.lblTarget7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblTarget7.Size = New System.Drawing.Size(237, 17)
        Me.lblTarget7.TabIndex = 24
        Me.lblTarget7.Text = "$"
        Me.lblTarget7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblArrow8
        '
        Me.lblArrow8.AutoSize = True
        Me.lblArrow8.BackColor = System.Drawing.Color.Transparent
        Me.lblArrow8.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblArrow8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblArrow8.Location = New System.Drawing.Point(250, 320)
        Me.lblArrow8.Name = "lblArrow8"
        Me.lblArrow8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblArrow8.Size = New System.Drawing.Size(17, 12)
        Me.lblArrow8.TabIndex = 35
        Me.lblArrow8.Text = "→"
        '
        'lblTarget6
        '
        Me.lblTarget6.BackColor = System.Drawing.Color.Transparent
        Me.lblTarget6.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblTarget6.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblTarget6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTarget6.Location = New System.Drawing.Point(272, 265)
        Me.lblTarget6.Name = "lblTarget6"
        Me.lblTarget6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblTarget6.Size = New System.Drawing.Size(237, 17)
        Me.lblTarget6.TabIndex = 23
        Me.lblTarget6.Text = "$"
        Me.lblTarget6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblArrow9
        '
        Me.lblArrow9.AutoSize = True
        Me.lblArrow9.BackColor = System.Drawing.Color.Transparent
        Me.lblArrow9.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblArrow9.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblArrow9.Location = New System.Drawing.Point(250, 347)
        Me.lblArrow9.Name = "lblArrow9"
        Me.lblArrow9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblArrow9.Size = New System.Drawing.Size(17, 12)
        Me.lblArrow9.TabIndex = 36
        Me.lblArrow9.Text = "→"
        '
        'lblArrow5
        '
        Me.lblArrow5.AutoSize = True
        Me.lblArrow5.BackColor = System.Drawing.Color.Transparent
        Me.lblArrow5.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblArrow5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblArrow5.Location = New System.Drawing.Point(250, 240)
        Me.lblArrow5.Name = "lblArrow5"
        Me.lblArrow5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblArrow5.Size = New System.Drawing.Size(17, 12)
        Me.lblArrow5.TabIndex = 32
        Me.lblArrow5.Text = "→"
        '
        'lblTarget5
        '
        Me.lblTarget5.BackColor = System.Drawing.Color.Transparent
        Me.lblTarget5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblTarget5.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblTarget5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTarget5.Location = New System.Drawing.Point(272, 238)
        Me.lblTarget5.Name = "lblTarget5"
        Me.lblTarget5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblTarget5.Size = New System.Drawing.Size(237, 17)
        Me.lblTarget5.TabIndex = 22
        Me.lblTarget5.Text = "$"
        Me.lblTarget5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblArrow4
        '
        Me.lblArrow4.AutoSize = True
        Me.lblArrow4.BackColor = System.Drawing.Color.Transparent
        Me.lblArrow4.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblArrow4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblArrow4.Location = New System.Drawing.Point(250, 214)
        Me.lblArrow4.Name = "lblArrow4"
        Me.lblArrow4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblArrow4.Size = New System.Drawing.Size(17, 12)
        Me.lblArrow4.TabIndex = 31
        Me.lblArrow4.Text = "→"
        '
        'lblTarget4
        '
        Me.lblTarget4.BackColor = System.Drawing.Color.Transparent
        Me.lblTarget4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblTarget4.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblTarget4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTarget4.Location = New System.Drawing.Point(272, 212)
        Me.lblTarget4.Name = "lblTarget4"
        Me.lblTarget4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblTarget4.Size = New System.Drawing.Size(237, 17)
        Me.lblTarget4.TabIndex = 21
        Me.lblTarget4.Text = "$"
        Me.lblTarget4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblArrow3
        '
        Me.lblArrow3.AutoSize = True
        Me.lblArrow3.BackColor = System.Drawing.Color.Transparent
        Me.lblArrow3.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblArrow3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblArrow3.Location = New System.Drawing.Point(250, 187)
        Me.lblArrow3.Name = "lblArrow3"
        Me.lblArrow3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblArrow3.Size = New System.Drawing.Size(17, 12)
        Me.lblArrow3.TabIndex = 30
        Me.lblArrow3.Text = "→"
        '
        'lblTarget3
        '
        Me.lblTarget3.BackColor = System.Drawing.Color.Transparent
        Me.lblTarget3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblTarget3.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblTarget3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTarget3.Location = New System.Drawing.Point(272, 185)
        Me.lblTarget3.Name = "lblTarget3"
        Me.lblTarget3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblTarget3.Size = New System.Drawing.Size(237, 17)
        Me.lblTarget3.TabIndex = 20
        Me.lblTarget3.Text = "$"
        Me.lblTarget3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblArrow2
        '
        Me.lblArrow2.AutoSize = True
        Me.lblArrow2.BackColor = System.Drawing.Color.Transparent
        Me.lblArrow2.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblArrow2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblArrow2.Location = New System.Drawing.Point(250, 160)
        Me.lblArrow2.Name = "lblArrow2"
        Me.lblArrow2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblArrow2.Size = New System.Drawing.Size(17, 12)
        Me.lblArrow2.TabIndex = 29
        Me.lblArrow2.Text = "→"
        '
        'lblTarget2
        '
        Me.lblTarget2.BackColor = System.Drawing.Color.Transparent
        Me.lblTarget2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblTarget2.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblTarget2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTarget2.Location = New System.Drawing.Point(272, 158)
        Me.lblTarget2.Name = "lblTarget2"
        Me.lblTarget2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblTarget2.Size = New System.Drawing.Size(237, 17)
        Me.lblTarget2.TabIndex = 19
        Me.lblTarget2.Text = "$"
        Me.lblTarget2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblArrow1
        '
        Me.lblArrow1.AutoSize = True
        Me.lblArrow1.BackColor = System.Drawing.Color.Transparent
        Me.lblArrow1.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblArrow1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblArrow1.Location = New System.Drawing.Point(250, 134)
        Me.lblArrow1.Name = "lblArrow1"
        Me.lblArrow1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblArrow1.Size = New System.Drawing.Size(17, 12)
        Me.lblArrow1.TabIndex = 28
        Me.lblArrow1.Text = "→"
        '
        'lblArrow0
        '
        Me.lblArrow0.AutoSize = True
        Me.lblArrow0.BackColor = System.Drawing.Color.Transparent
        Me.lblArrow0.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblArrow0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblArrow0.Location = New System.Drawing.Point(250, 107)
        Me.lblArrow0.Name = "lblArrow0"
        Me.lblArrow0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblArrow0.Size = New System.Drawing.Size(17, 12)
        Me.lblArrow0.TabIndex = 27
        Me.lblArrow0.Text = "→"
        '
        'lblTarget1
        '
        Me.lblTarget1.BackColor = System.Drawing.Color.Transparent
        Me.lblTarget1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblTarget1.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblTarget1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTarget1.Location = New System.Drawing.Point(272, 132)
        Me.lblTarget1.Name = "lblTarget1"
        Me.lblTarget1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblTarget1.Size = New System.Drawing.Size(237, 17)
        Me.lblTarget1.TabIndex = 18
        Me.lblTarget1.Text = "$"
        Me.lblTarget1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblTarget0
        '
        Me.lblTarget0.BackColor = System.Drawing.Color.Transparent
        Me.lblTarget0.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblTarget0.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblTarget0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTarget0.Location = New System.Drawing.Point(272, 105)
        Me.lblTarget0.Name = "lblTarget0"
        Me.lblTarget0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblTarget0.Size = New System.Drawing.Size(237, 17)
        Me.lblTarget0.TabIndex = 17
        Me.lblTarget0.Text = "$"
        Me.lblTarget0.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbl2
        '
        Me.lbl2.BackColor = System.Drawing.Color.Transparent
        Me.lbl2.Cursor = System.Windows.Forms.Cursors.Default
        Me.lbl2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbl2.Location = New System.Drawing.Point(272, 12)
        Me.lbl2.Name = "lbl2"
        Me.lbl2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbl2.Size = New System.Drawing.Size(141, 13)
        Me.lbl2.TabIndex = 15
        Me.lbl2.Text = "現在開いている単価："
        '
        'lbl1
        '
        Me.lbl1.BackColor = System.Drawing.Color.Transparent
        Me.lbl1.Cursor = System.Windows.Forms.Cursors.Default
        Me.lbl1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbl1.Location = New System.Drawing.Point(8, 12)
        Me.lbl1.Name = "lbl1"
        Me.lbl1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbl1.Size = New System.Drawing.Size(93, 13)
        Me.lbl1.TabIndex = 2
        Me.lbl1.Text = "外部単価："
        '
        'lblPathTarget
        '
        Me.lblPathTarget.BackColor = System.Drawing.Color.Transparent
        Me.lblPathTarget.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblPathTarget.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblPathTarget.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblPathTarget.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblPathTarget.Location = New System.Drawing.Point(272, 28)
        Me.lblPathTarget.Name = "lblPathTarget"
        Me.lblPathTarget.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblPathTarget.Size = New System.Drawing.Size(237, 40)
        Me.lblPathTarget.TabIndex = 16
        Me.lblPathTarget.Text = "$"
        '
        'lblPathSource
        '
        Me.lblPathSource.BackColor = System.Drawing.Color.Transparent
        Me.lblPathSource.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblPathSource.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblPathSource.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblPathSource.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblPathSource.Location = New System.Drawing.Point(8, 28)
        Me.lblPathSource.Name = "lblPathSource"
        Me.lblPathSource.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblPathSource.Size = New System.Drawing.Size(189, 40)
        Me.lblPathSource.TabIndex = 3
        Me.lblPathSource.Text = "$"
        '
        'ofd
        '
        Me.ofd.FileName = "OpenFileDialog1"
        '
        'lblKind
        '
        Me.lblKind.AutoSize = True
        Me.lblKind.Location = New System.Drawing.Point(8, 86)
        Me.lblKind.Name = "lblKind"
        Me.lblKind.Size = New System.Drawing.Size(81, 12)
        Me.lblKind.TabIndex = 38
        Me.lblKind.Text = "取り込むデータ："
        '
        'dlgImport
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(519, 407)
        Me.Controls.Add(Me.lblKind)
        Me.Controls.Add(Me.cboSource9)
        Me.Controls.Add(Me.cboSource8)
        Me.Controls.Add(Me.cboSource7)
        Me.Controls.Add(Me.cboSource6)
        Me.Controls.Add(Me.cboSource5)
        Me.Controls.Add(Me.cboSource4)
        Me.Controls.Add(Me.cboSource3)
        Me.Controls.Add(Me.cboSource2)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdReference)
        Me.Controls.Add(Me.cboSource1)
        Me.Controls.Add(Me.cboSource0)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.lblInfo)
        Me.Controls.Add(Me.lblTarget9)
        Me.Controls.Add(Me.lblArrow6)
        Me.Controls.Add(Me.lblTarget8)
        Me.Controls.Add(Me.lblArrow7)
        Me.Controls.Add(Me.lblTarget7)
        Me.Controls.Add(Me.lblArrow8)
        Me.Controls.Add(Me.lblTarget6)
        Me.Controls.Add(Me.lblArrow9)
        Me.Controls.Add(Me.lblArrow5)
        Me.Controls.Add(Me.lblTarget5)
        Me.Controls.Add(Me.lblArrow4)
        Me.Controls.Add(Me.lblTarget4)
        Me.Controls.Add(Me.lblArrow3)
        Me.Controls.Add(Me.lblTarget3)
        Me.Controls.Add(Me.lblArrow2)
        Me.Controls.Add(Me.lblTarget2)
        Me.Controls.Add(Me.lblArrow1)
        Me.Controls.Add(Me.lblArrow0)
        Me.Controls.Add(Me.lblTarget1)
        Me.Controls.Add(Me.lblTarget0)
        Me.Controls.Add(Me.lbl2)
        Me.Controls.Add(Me.lbl1)
        Me.Controls.Add(Me.lblPathTarget)
        Me.Controls.Add(Me.lblPathSource)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Location = New System.Drawing.Point(2, 32)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgImport"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "外部単価の取り込み"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents cboSource9 As System.Windows.Forms.ComboBox
    Private WithEvents cboSource8 As System.Windows.Forms.ComboBox
    Private WithEvents cboSource7 As System.Windows.Forms.ComboBox
    Private WithEvents cboSource6 As System.Windows.Forms.ComboBox
    Private WithEvents cboSource5 As System.Windows.Forms.ComboBox
    Private WithEvents cboSource4 As System.Windows.Forms.ComboBox
    Private WithEvents cboSource3 As System.Windows.Forms.ComboBox
    Private WithEvents cboSource2 As System.Windows.Forms.ComboBox
    Private WithEvents cmdCancel As System.Windows.Forms.Button
    Private WithEvents cmdReference As System.Windows.Forms.Button
    Private WithEvents cboSource1 As System.Windows.Forms.ComboBox
    Private WithEvents cboSource0 As System.Windows.Forms.ComboBox
    Private WithEvents cmdOK As System.Windows.Forms.Button
    Private WithEvents lblInfo As System.Windows.Forms.Label
    Private WithEvents lblTarget9 As System.Windows.Forms.Label
    Private WithEvents lblArrow6 As System.Windows.Forms.Label
    Private WithEvents lblTarget8 As System.Windows.Forms.Label
    Private WithEvents lblArrow7 As System.Windows.Forms.Label
    Private WithEvents lblTarget7 As System.Windows.Forms.Label
    Private WithEvents lblArrow8 As System.Windows.Forms.Label
    Private WithEvents lblTarget6 As System.Windows.Forms.Label
    Private WithEvents lblArrow9 As System.Windows.Forms.Label
    Private WithEvents lblArrow5 As System.Windows.Forms.Label
    Private WithEvents lblTarget5 As System.Windows.Forms.Label
    Private WithEvents lblArrow4 As System.Windows.Forms.Label
    Private WithEvents lblTarget4 As System.Windows.Forms.Label
    Private WithEvents lblArrow3 As System.Windows.Forms.Label
    Private WithEvents lblTarget3 As System.Windows.Forms.Label
    Private WithEvents lblArrow2 As System.Windows.Forms.Label
    Private WithEvents lblTarget2 As System.Windows.Forms.Label
    Private WithEvents lblArrow1 As System.Windows.Forms.Label
    Private WithEvents lblArrow0 As System.Windows.Forms.Label
    Private WithEvents lblTarget1 As System.Windows.Forms.Label
    Private WithEvents lblTarget0 As System.Windows.Forms.Label
    Private WithEvents lbl2 As System.Windows.Forms.Label
    Private WithEvents lbl1 As System.Windows.Forms.Label
    Private WithEvents lblPathTarget As System.Windows.Forms.Label
    Private WithEvents lblPathSource As System.Windows.Forms.Label
    Private WithEvents ofd As System.Windows.Forms.OpenFileDialog
    Private WithEvents lblKind As System.Windows.Forms.Label
    Private WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents hlp As System.Windows.Forms.HelpProvider
End Class
