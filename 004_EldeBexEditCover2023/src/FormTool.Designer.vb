<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormTool
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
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
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormTool))
		Me.cmdViewUndo = New System.Windows.Forms.Button()
		Me.txtStyleName = New System.Windows.Forms.TextBox()
		Me.opt2 = New System.Windows.Forms.RadioButton()
		Me.opt8 = New System.Windows.Forms.RadioButton()
		Me.opt7 = New System.Windows.Forms.RadioButton()
		Me.opt6 = New System.Windows.Forms.RadioButton()
		Me.opt5 = New System.Windows.Forms.RadioButton()
		Me.opt4 = New System.Windows.Forms.RadioButton()
		Me.opt3 = New System.Windows.Forms.RadioButton()
		Me.opt1 = New System.Windows.Forms.RadioButton()
		Me.opt0 = New System.Windows.Forms.RadioButton()
		Me.lblStyleInfo = New System.Windows.Forms.Label()
		Me.lblName = New System.Windows.Forms.Label()
		Me.lblInfo = New System.Windows.Forms.Label()
		Me.lbl = New System.Windows.Forms.Label()
		Me.hlp = New System.Windows.Forms.HelpProvider()
		Me.lblLineSep = New System.Windows.Forms.Label()
		Me.SuspendLayout()
		'
		'cmdViewUndo
		'
		Me.cmdViewUndo.BackColor = System.Drawing.SystemColors.Control
		Me.cmdViewUndo.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdViewUndo.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdViewUndo.Location = New System.Drawing.Point(92, 84)
		Me.cmdViewUndo.Name = "cmdViewUndo"
		Me.cmdViewUndo.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdViewUndo.Size = New System.Drawing.Size(139, 26)
		Me.cmdViewUndo.TabIndex = 14
		Me.cmdViewUndo.Text = "UndoBoard表示"
		Me.cmdViewUndo.UseVisualStyleBackColor = True
		'
		'txtStyleName
		'
		Me.txtStyleName.AcceptsReturn = True
		Me.txtStyleName.BackColor = System.Drawing.SystemColors.Window
		Me.txtStyleName.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtStyleName.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtStyleName.ImeMode = System.Windows.Forms.ImeMode.[On]
		Me.txtStyleName.Location = New System.Drawing.Point(67, 21)
		Me.txtStyleName.MaxLength = 50
		Me.txtStyleName.Name = "txtStyleName"
		Me.txtStyleName.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtStyleName.Size = New System.Drawing.Size(168, 19)
		Me.txtStyleName.TabIndex = 12
		'
		'opt2
		'
		Me.opt2.Appearance = System.Windows.Forms.Appearance.Button
		Me.opt2.BackColor = System.Drawing.SystemColors.Control
		Me.opt2.Cursor = System.Windows.Forms.Cursors.Default
		Me.opt2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.opt2.Image = CType(resources.GetObject("opt2.Image"), System.Drawing.Image)
		Me.opt2.Location = New System.Drawing.Point(56, 54)
		Me.opt2.Name = "opt2"
		Me.opt2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.opt2.Size = New System.Drawing.Size(25, 25)
		Me.opt2.TabIndex = 2
		Me.opt2.TabStop = True
		Me.opt2.Tag = "2"
		Me.opt2.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.opt2.UseVisualStyleBackColor = True
		'
		'opt8
		'
		Me.opt8.Appearance = System.Windows.Forms.Appearance.Button
		Me.opt8.BackColor = System.Drawing.SystemColors.Control
		Me.opt8.Cursor = System.Windows.Forms.Cursors.Default
		Me.opt8.ForeColor = System.Drawing.SystemColors.ControlText
		Me.opt8.Image = CType(resources.GetObject("opt8.Image"), System.Drawing.Image)
		Me.opt8.Location = New System.Drawing.Point(206, 54)
		Me.opt8.Name = "opt8"
		Me.opt8.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.opt8.Size = New System.Drawing.Size(25, 25)
		Me.opt8.TabIndex = 8
		Me.opt8.TabStop = True
		Me.opt8.Tag = "8"
		Me.opt8.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.opt8.UseVisualStyleBackColor = True
		Me.opt8.Visible = False
		'
		'opt7
		'
		Me.opt7.Appearance = System.Windows.Forms.Appearance.Button
		Me.opt7.BackColor = System.Drawing.SystemColors.Control
		Me.opt7.Cursor = System.Windows.Forms.Cursors.Default
		Me.opt7.ForeColor = System.Drawing.SystemColors.ControlText
		Me.opt7.Image = CType(resources.GetObject("opt7.Image"), System.Drawing.Image)
		Me.opt7.Location = New System.Drawing.Point(181, 54)
		Me.opt7.Name = "opt7"
		Me.opt7.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.opt7.Size = New System.Drawing.Size(25, 25)
		Me.opt7.TabIndex = 7
		Me.opt7.TabStop = True
		Me.opt7.Tag = "7"
		Me.opt7.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.opt7.UseVisualStyleBackColor = True
		Me.opt7.Visible = False
		'
		'opt6
		'
		Me.opt6.Appearance = System.Windows.Forms.Appearance.Button
		Me.opt6.BackColor = System.Drawing.SystemColors.Control
		Me.opt6.Cursor = System.Windows.Forms.Cursors.Default
		Me.opt6.ForeColor = System.Drawing.SystemColors.ControlText
		Me.opt6.Image = CType(resources.GetObject("opt6.Image"), System.Drawing.Image)
		Me.opt6.Location = New System.Drawing.Point(156, 54)
		Me.opt6.Name = "opt6"
		Me.opt6.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.opt6.Size = New System.Drawing.Size(25, 25)
		Me.opt6.TabIndex = 6
		Me.opt6.TabStop = True
		Me.opt6.Tag = "6"
		Me.opt6.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.opt6.UseVisualStyleBackColor = True
		Me.opt6.Visible = False
		'
		'opt5
		'
		Me.opt5.Appearance = System.Windows.Forms.Appearance.Button
		Me.opt5.BackColor = System.Drawing.SystemColors.Control
		Me.opt5.Cursor = System.Windows.Forms.Cursors.Default
		Me.opt5.ForeColor = System.Drawing.SystemColors.ControlText
		Me.opt5.Image = CType(resources.GetObject("opt5.Image"), System.Drawing.Image)
		Me.opt5.Location = New System.Drawing.Point(131, 54)
		Me.opt5.Name = "opt5"
		Me.opt5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.opt5.Size = New System.Drawing.Size(25, 25)
		Me.opt5.TabIndex = 5
		Me.opt5.TabStop = True
		Me.opt5.Tag = "5"
		Me.opt5.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.opt5.UseVisualStyleBackColor = True
		'
		'opt4
		'
		Me.opt4.Appearance = System.Windows.Forms.Appearance.Button
		Me.opt4.BackColor = System.Drawing.SystemColors.Control
		Me.opt4.Cursor = System.Windows.Forms.Cursors.Default
		Me.opt4.ForeColor = System.Drawing.SystemColors.ControlText
		Me.opt4.Image = CType(resources.GetObject("opt4.Image"), System.Drawing.Image)
		Me.opt4.Location = New System.Drawing.Point(106, 54)
		Me.opt4.Name = "opt4"
		Me.opt4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.opt4.Size = New System.Drawing.Size(25, 25)
		Me.opt4.TabIndex = 4
		Me.opt4.TabStop = True
		Me.opt4.Tag = "4"
		Me.opt4.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.opt4.UseVisualStyleBackColor = True
		'
		'opt3
		'
		Me.opt3.Appearance = System.Windows.Forms.Appearance.Button
		Me.opt3.BackColor = System.Drawing.SystemColors.Control
		Me.opt3.Cursor = System.Windows.Forms.Cursors.Default
		Me.opt3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.opt3.Image = CType(resources.GetObject("opt3.Image"), System.Drawing.Image)
		Me.opt3.Location = New System.Drawing.Point(81, 54)
		Me.opt3.Name = "opt3"
		Me.opt3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.opt3.Size = New System.Drawing.Size(25, 25)
		Me.opt3.TabIndex = 3
		Me.opt3.TabStop = True
		Me.opt3.Tag = "3"
		Me.opt3.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.opt3.UseVisualStyleBackColor = True
		'
		'opt1
		'
		Me.opt1.Appearance = System.Windows.Forms.Appearance.Button
		Me.opt1.BackColor = System.Drawing.SystemColors.Control
		Me.opt1.Cursor = System.Windows.Forms.Cursors.Default
		Me.opt1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.opt1.Image = CType(resources.GetObject("opt1.Image"), System.Drawing.Image)
		Me.opt1.Location = New System.Drawing.Point(31, 54)
		Me.opt1.Name = "opt1"
		Me.opt1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.opt1.Size = New System.Drawing.Size(25, 25)
		Me.opt1.TabIndex = 1
		Me.opt1.TabStop = True
		Me.opt1.Tag = "1"
		Me.opt1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.opt1.UseVisualStyleBackColor = True
		'
		'opt0
		'
		Me.opt0.Appearance = System.Windows.Forms.Appearance.Button
		Me.opt0.BackColor = System.Drawing.SystemColors.Control
		Me.opt0.Cursor = System.Windows.Forms.Cursors.Default
		Me.opt0.ForeColor = System.Drawing.SystemColors.ControlText
		Me.opt0.Image = CType(resources.GetObject("opt0.Image"), System.Drawing.Image)
		Me.opt0.Location = New System.Drawing.Point(7, 54)
		Me.opt0.Name = "opt0"
		Me.opt0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.opt0.Size = New System.Drawing.Size(25, 25)
		Me.opt0.TabIndex = 0
		Me.opt0.TabStop = True
		Me.opt0.Tag = "0"
		Me.opt0.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.opt0.UseVisualStyleBackColor = True
		'
		'lblStyleInfo
		'
		Me.lblStyleInfo.AutoSize = True
		Me.lblStyleInfo.BackColor = System.Drawing.SystemColors.Control
		Me.lblStyleInfo.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblStyleInfo.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblStyleInfo.Location = New System.Drawing.Point(67, 5)
		Me.lblStyleInfo.Name = "lblStyleInfo"
		Me.lblStyleInfo.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblStyleInfo.Size = New System.Drawing.Size(0, 12)
		Me.lblStyleInfo.TabIndex = 13
		'
		'lblName
		'
		Me.lblName.AutoSize = True
		Me.lblName.BackColor = System.Drawing.SystemColors.Control
		Me.lblName.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblName.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblName.Location = New System.Drawing.Point(7, 23)
		Me.lblName.Name = "lblName"
		Me.lblName.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblName.Size = New System.Drawing.Size(59, 12)
		Me.lblName.TabIndex = 11
		Me.lblName.Text = "書式名称："
		'
		'lblInfo
		'
		Me.lblInfo.AutoSize = True
		Me.lblInfo.BackColor = System.Drawing.SystemColors.Control
		Me.lblInfo.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblInfo.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblInfo.Location = New System.Drawing.Point(7, 5)
		Me.lblInfo.Name = "lblInfo"
		Me.lblInfo.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblInfo.Size = New System.Drawing.Size(59, 12)
		Me.lblInfo.TabIndex = 10
		Me.lblInfo.Text = "書式情報："
		'
		'lbl
		'
		Me.lbl.BackColor = System.Drawing.SystemColors.Control
		Me.lbl.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.lbl.Cursor = System.Windows.Forms.Cursors.Default
		Me.lbl.ForeColor = System.Drawing.SystemColors.WindowText
		Me.lbl.Location = New System.Drawing.Point(7, 83)
		Me.lbl.Name = "lbl"
		Me.lbl.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lbl.Size = New System.Drawing.Size(219, 28)
		Me.lbl.TabIndex = 9
		'
		'lblLineSep
		'
		Me.lblLineSep.BackColor = System.Drawing.SystemColors.WindowText
		Me.lblLineSep.Location = New System.Drawing.Point(1, 46)
		Me.lblLineSep.Name = "lblLineSep"
		Me.lblLineSep.Size = New System.Drawing.Size(283, 1)
		Me.lblLineSep.TabIndex = 16
		'
		'FormTool
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.AutoSize = True
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(242, 116)
		Me.ControlBox = False
		Me.Controls.Add(Me.lblLineSep)
		Me.Controls.Add(Me.cmdViewUndo)
		Me.Controls.Add(Me.txtStyleName)
		Me.Controls.Add(Me.opt2)
		Me.Controls.Add(Me.opt8)
		Me.Controls.Add(Me.opt7)
		Me.Controls.Add(Me.opt6)
		Me.Controls.Add(Me.opt5)
		Me.Controls.Add(Me.opt4)
		Me.Controls.Add(Me.opt3)
		Me.Controls.Add(Me.opt1)
		Me.Controls.Add(Me.opt0)
		Me.Controls.Add(Me.lblStyleInfo)
		Me.Controls.Add(Me.lblName)
		Me.Controls.Add(Me.lblInfo)
		Me.Controls.Add(Me.lbl)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.KeyPreview = True
		Me.Location = New System.Drawing.Point(3, 25)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "FormTool"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
		Me.Text = "書式情報 と 項目の追加"
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
	Public WithEvents cmdViewUndo As System.Windows.Forms.Button
	Public WithEvents txtStyleName As System.Windows.Forms.TextBox
	Public WithEvents lblStyleInfo As System.Windows.Forms.Label
	Public WithEvents lblName As System.Windows.Forms.Label
	Public WithEvents lblInfo As System.Windows.Forms.Label
    Public WithEvents lbl As System.Windows.Forms.Label
    Friend WithEvents hlp As System.Windows.Forms.HelpProvider
    Private WithEvents lblLineSep As System.Windows.Forms.Label
    Friend WithEvents opt2 As System.Windows.Forms.RadioButton
    Friend WithEvents opt8 As System.Windows.Forms.RadioButton
    Friend WithEvents opt7 As System.Windows.Forms.RadioButton
    Friend WithEvents opt6 As System.Windows.Forms.RadioButton
    Friend WithEvents opt5 As System.Windows.Forms.RadioButton
    Friend WithEvents opt4 As System.Windows.Forms.RadioButton
    Friend WithEvents opt3 As System.Windows.Forms.RadioButton
    Friend WithEvents opt1 As System.Windows.Forms.RadioButton
    Friend WithEvents opt0 As System.Windows.Forms.RadioButton
End Class
