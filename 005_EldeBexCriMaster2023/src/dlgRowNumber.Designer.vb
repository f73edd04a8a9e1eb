<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgRowNumber
	Inherits System.Windows.Forms.Form
#Region "Windows フォーム デザイナで生成されたコード "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'この呼び出しは Windows フォーム デザイナで必要です。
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
	Private WithEvents cmdCancel As System.Windows.Forms.Button
	Private WithEvents cmdOK As System.Windows.Forms.Button
	Private WithEvents opt1 As System.Windows.Forms.RadioButton
	Private WithEvents opt0 As System.Windows.Forms.RadioButton
	Private WithEvents lblTitle As System.Windows.Forms.Label
	Private WithEvents lbl As System.Windows.Forms.Label
	'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
	'Windows フォーム デザイナを使用して変更できます。  
	'コード エディタを使って変更しないでください。
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    Me.cmdOK = New System.Windows.Forms.Button()
    Me.cmdCancel = New System.Windows.Forms.Button()
    Me.opt1 = New System.Windows.Forms.RadioButton()
    Me.opt0 = New System.Windows.Forms.RadioButton()
    Me.lblTitle = New System.Windows.Forms.Label()
    Me.lbl = New System.Windows.Forms.Label()
    Me.SuspendLayout()
    '
    'cmdOK
    '
    Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
    Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
    Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
    Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
    Me.cmdOK.Location = New System.Drawing.Point(180, 36)
    Me.cmdOK.Name = "cmdOK"
    Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.cmdOK.Size = New System.Drawing.Size(73, 24)
    Me.cmdOK.TabIndex = 2
    Me.cmdOK.Text = "実行"
    Me.cmdOK.UseVisualStyleBackColor = True
    '
    'cmdCancel
    '
    Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
    Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
    Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
    Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
    Me.cmdCancel.Location = New System.Drawing.Point(180, 68)
    Me.cmdCancel.Name = "cmdCancel"
    Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.cmdCancel.Size = New System.Drawing.Size(73, 24)
    Me.cmdCancel.TabIndex = 3
    Me.cmdCancel.Text = "ｷｬﾝｾﾙ"
    Me.cmdCancel.UseVisualStyleBackColor = True
    '
    'opt1
    '
    Me.opt1.AutoSize = True
    Me.opt1.BackColor = System.Drawing.SystemColors.Control
    Me.opt1.Cursor = System.Windows.Forms.Cursors.Default
    Me.opt1.ForeColor = System.Drawing.SystemColors.ControlText
    Me.opt1.Location = New System.Drawing.Point(12, 64)
    Me.opt1.Name = "opt1"
    Me.opt1.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.opt1.Size = New System.Drawing.Size(100, 16)
    Me.opt1.TabIndex = 1
    Me.opt1.TabStop = True
    Me.opt1.Text = "全てNULLにする"
    Me.opt1.UseVisualStyleBackColor = True
    '
    'opt0
    '
    Me.opt0.AutoSize = True
    Me.opt0.BackColor = System.Drawing.SystemColors.Control
    Me.opt0.Checked = True
    Me.opt0.Cursor = System.Windows.Forms.Cursors.Default
    Me.opt0.ForeColor = System.Drawing.SystemColors.ControlText
    Me.opt0.Location = New System.Drawing.Point(12, 40)
    Me.opt0.Name = "opt0"
    Me.opt0.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.opt0.Size = New System.Drawing.Size(100, 16)
    Me.opt0.TabIndex = 0
    Me.opt0.TabStop = True
    Me.opt0.Text = "全て1,2,3...にする"
    Me.opt0.UseVisualStyleBackColor = True
    '
    'lblTitle
    '
    Me.lblTitle.AutoSize = True
    Me.lblTitle.BackColor = System.Drawing.Color.Transparent
    Me.lblTitle.Cursor = System.Windows.Forms.Cursors.Default
    Me.lblTitle.ForeColor = System.Drawing.SystemColors.ControlText
    Me.lblTitle.Location = New System.Drawing.Point(12, 12)
    Me.lblTitle.Name = "lblTitle"
    Me.lblTitle.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.lblTitle.Size = New System.Drawing.Size(121, 12)
    Me.lblTitle.TabIndex = 5
    Me.lblTitle.Text = "(スタッフモード専用機能)"
    '
    'lbl
    '
    Me.lbl.AutoSize = True
    Me.lbl.BackColor = System.Drawing.SystemColors.Control
    Me.lbl.Cursor = System.Windows.Forms.Cursors.Default
    Me.lbl.ForeColor = System.Drawing.SystemColors.ControlText
    Me.lbl.Location = New System.Drawing.Point(12, 92)
    Me.lbl.Name = "lbl"
    Me.lbl.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.lbl.Size = New System.Drawing.Size(11, 12)
    Me.lbl.TabIndex = 4
    Me.lbl.Text = "$"
    '
    'dlgRowNumber
    '
    Me.AcceptButton = Me.cmdOK
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.BackColor = System.Drawing.SystemColors.Control
    Me.CancelButton = Me.cmdCancel
    Me.ClientSize = New System.Drawing.Size(276, 119)
    Me.Text = "並順の設定 "
    Me.ControlBox = False
    Me.Controls.Add(Me.cmdCancel)
    Me.Controls.Add(Me.cmdOK)
    Me.Controls.Add(Me.opt1)
    Me.Controls.Add(Me.opt0)
    Me.Controls.Add(Me.lblTitle)
    Me.Controls.Add(Me.lbl)
    Me.Cursor = System.Windows.Forms.Cursors.Default
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
    Me.Location = New System.Drawing.Point(2, 28)
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "dlgRowNumber"
    Me.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.ShowInTaskbar = False
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub
#End Region
End Class
