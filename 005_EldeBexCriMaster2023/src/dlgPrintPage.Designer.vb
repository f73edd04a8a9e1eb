<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgPrintPage
#Region "Windows フォーム デザイナで生成されたコード "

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
	Private components As System.ComponentModel.IContainer 'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
	'Windows フォーム デザイナを使用して変更できます。  
	'コード エディタを使って変更しないでください。
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.cmdCancel = New System.Windows.Forms.Button
		Me.cmdOK = New System.Windows.Forms.Button
		Me.opt1 = New System.Windows.Forms.RadioButton
		Me.opt0 = New System.Windows.Forms.RadioButton
		Me.SuspendLayout()
		'
		'cmdCancel
		'
		Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
		Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdCancel.Location = New System.Drawing.Point(252, 44)
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdCancel.Size = New System.Drawing.Size(73, 25)
		Me.cmdCancel.TabIndex = 3
		Me.cmdCancel.Text = "ｷｬﾝｾﾙ"
		Me.cmdCancel.UseVisualStyleBackColor = True
		'
		'cmdOK
		'
		Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
		Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
		Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdOK.Location = New System.Drawing.Point(252, 12)
		Me.cmdOK.Name = "cmdOK"
		Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdOK.Size = New System.Drawing.Size(73, 25)
		Me.cmdOK.TabIndex = 2
		Me.cmdOK.Text = "O K"
		Me.cmdOK.UseVisualStyleBackColor = True
		'
		'opt1
		'
		Me.opt1.AutoSize = True
		Me.opt1.BackColor = System.Drawing.SystemColors.Control
		Me.opt1.Cursor = System.Windows.Forms.Cursors.Default
		Me.opt1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.opt1.Location = New System.Drawing.Point(12, 32)
		Me.opt1.Name = "opt1"
		Me.opt1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.opt1.Size = New System.Drawing.Size(136, 16)
		Me.opt1.TabIndex = 1
		Me.opt1.TabStop = True
		Me.opt1.Text = "全てのページを印刷する"
		Me.opt1.UseVisualStyleBackColor = True
		'
		'opt0
		'
		Me.opt0.AutoSize = True
		Me.opt0.BackColor = System.Drawing.SystemColors.Control
		Me.opt0.Checked = True
		Me.opt0.Cursor = System.Windows.Forms.Cursors.Default
		Me.opt0.ForeColor = System.Drawing.SystemColors.ControlText
		Me.opt0.Location = New System.Drawing.Point(12, 12)
		Me.opt0.Name = "opt0"
		Me.opt0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.opt0.Size = New System.Drawing.Size(141, 16)
		Me.opt0.TabIndex = 0
		Me.opt0.TabStop = True
		Me.opt0.Text = "現在ページのみ印刷する"
		Me.opt0.UseVisualStyleBackColor = True
		'
		'dlgPrintPage
		'
		Me.AcceptButton = Me.cmdOK
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.CancelButton = Me.cmdCancel
		Me.ClientSize = New System.Drawing.Size(332, 82)
		Me.ControlBox = False
		Me.Controls.Add(Me.cmdCancel)
		Me.Controls.Add(Me.cmdOK)
		Me.Controls.Add(Me.opt1)
		Me.Controls.Add(Me.opt0)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Location = New System.Drawing.Point(2, 28)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "dlgPrintPage"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "印刷"
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
	Private WithEvents cmdCancel As System.Windows.Forms.Button
	Private WithEvents cmdOK As System.Windows.Forms.Button
	Private WithEvents opt1 As System.Windows.Forms.RadioButton
	Private WithEvents opt0 As System.Windows.Forms.RadioButton
#End Region
End Class
