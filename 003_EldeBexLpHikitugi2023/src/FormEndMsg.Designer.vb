<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormEndMsg
#Region "Windows フォーム デザイナによって生成されたコード "

	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'この呼び出しは Windows フォーム デザイナで必要です。
		InitializeComponent()
		Call InitializeForm()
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

	'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
	'Windows フォーム デザイナを使用して変更できます。  
	'コード エディタを使って変更しないでください。
	Private WithEvents lblLine1 As System.Windows.Forms.Label
	Private WithEvents lblLine0 As System.Windows.Forms.Label
	Private WithEvents ToolTip1 As System.Windows.Forms.ToolTip
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormEndMsg))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.fra = New System.Windows.Forms.GroupBox()
        Me.opt0 = New System.Windows.Forms.RadioButton()
        Me.opt1 = New System.Windows.Forms.RadioButton()
        Me.opt2 = New System.Windows.Forms.RadioButton()
        Me.cmdOk = New System.Windows.Forms.Button()
        Me.lblVal1 = New System.Windows.Forms.Label()
        Me.lblCri1 = New System.Windows.Forms.Label()
        Me.lblCri0 = New System.Windows.Forms.Label()
        Me.img = New System.Windows.Forms.PictureBox()
        Me.lblVal0 = New System.Windows.Forms.Label()
        Me.lblMsg = New System.Windows.Forms.Label()
        Me.lblLine1 = New System.Windows.Forms.Label()
        Me.lblLine0 = New System.Windows.Forms.Label()
        Me.fra.SuspendLayout()
        CType(Me.img, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'fra
        '
        Me.fra.BackColor = System.Drawing.SystemColors.Control
        Me.fra.Controls.Add(Me.opt0)
        Me.fra.Controls.Add(Me.opt1)
        Me.fra.Controls.Add(Me.opt2)
        Me.fra.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fra.Location = New System.Drawing.Point(12, 36)
        Me.fra.Name = "fra"
        Me.fra.Padding = New System.Windows.Forms.Padding(0)
        Me.fra.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fra.Size = New System.Drawing.Size(353, 85)
        Me.fra.TabIndex = 5
        Me.fra.TabStop = False
        Me.fra.Text = "終了後の処理"
        '
        'opt0
        '
        Me.opt0.AutoSize = True
        Me.opt0.BackColor = System.Drawing.SystemColors.Control
        Me.opt0.Cursor = System.Windows.Forms.Cursors.Default
        Me.opt0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.opt0.Location = New System.Drawing.Point(20, 20)
        Me.opt0.Name = "opt0"
        Me.opt0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.opt0.Size = New System.Drawing.Size(105, 16)
        Me.opt0.TabIndex = 1
        Me.opt0.Text = "$####を起動する"
        Me.opt0.UseVisualStyleBackColor = True
        '
        'opt1
        '
        Me.opt1.AutoSize = True
        Me.opt1.BackColor = System.Drawing.SystemColors.Control
        Me.opt1.Cursor = System.Windows.Forms.Cursors.Default
        Me.opt1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.opt1.Location = New System.Drawing.Point(20, 40)
        Me.opt1.Name = "opt1"
        Me.opt1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.opt1.Size = New System.Drawing.Size(123, 16)
        Me.opt1.TabIndex = 2
        Me.opt1.TabStop = True
        Me.opt1.Text = "単価管理を起動する"
        Me.opt1.UseVisualStyleBackColor = True
        '
        'opt2
        '
        Me.opt2.AutoSize = True
        Me.opt2.BackColor = System.Drawing.SystemColors.Control
        Me.opt2.Checked = True
        Me.opt2.Cursor = System.Windows.Forms.Cursors.Default
        Me.opt2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.opt2.Location = New System.Drawing.Point(20, 60)
        Me.opt2.Name = "opt2"
        Me.opt2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.opt2.Size = New System.Drawing.Size(97, 16)
        Me.opt2.TabIndex = 3
        Me.opt2.TabStop = True
        Me.opt2.Text = "何も起動しない"
        Me.opt2.UseVisualStyleBackColor = True
        '
        'cmdOk
        '
        Me.cmdOk.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOk.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOk.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdOk.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOk.Location = New System.Drawing.Point(284, 298)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOk.Size = New System.Drawing.Size(80, 25)
        Me.cmdOk.TabIndex = 0
        Me.cmdOk.Text = "OK"
        Me.cmdOk.UseVisualStyleBackColor = True
        '
        'lblVal1
        '
        Me.lblVal1.BackColor = System.Drawing.Color.Transparent
        Me.lblVal1.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblVal1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblVal1.Location = New System.Drawing.Point(65, 228)
        Me.lblVal1.Name = "lblVal1"
        Me.lblVal1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblVal1.Size = New System.Drawing.Size(299, 48)
        Me.lblVal1.TabIndex = 9
        Me.lblVal1.Text = "目次「ﾕｰｻﾞｰ設定」に追加・変更した代価データは、" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "そのまま目次「ﾕｰｻﾞｰ設定」に引き継がれますが、" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "それ以外の目次に追加・変更した代価データは、" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "目次「見積ランド####」に登録されます。"
        '
        'lblCri1
        '
        Me.lblCri1.BackColor = System.Drawing.Color.Transparent
        Me.lblCri1.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCri1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCri1.Location = New System.Drawing.Point(65, 152)
        Me.lblCri1.Name = "lblCri1"
        Me.lblCri1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCri1.Size = New System.Drawing.Size(292, 48)
        Me.lblCri1.TabIndex = 8
        Me.lblCri1.Text = "引継元の次の価格は自動的に引継がれました。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "　単価3,4,5,6,7,8,9,10" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "上記以外の価格を引継ぐ場合は" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "単価管理で引継ぎ処理を行ってくだ" &
    "さい｡"
        '
        'lblCri0
        '
        Me.lblCri0.BackColor = System.Drawing.Color.Transparent
        Me.lblCri0.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCri0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCri0.Location = New System.Drawing.Point(52, 136)
        Me.lblCri0.Name = "lblCri0"
        Me.lblCri0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCri0.Size = New System.Drawing.Size(277, 16)
        Me.lblCri0.TabIndex = 7
        Me.lblCri0.Text = "※単価データの引き継ぎについて"
        '
        'img
        '
        Me.img.Cursor = System.Windows.Forms.Cursors.Default
        Me.img.Image = CType(resources.GetObject("img.Image"), System.Drawing.Image)
        Me.img.Location = New System.Drawing.Point(12, 134)
        Me.img.Name = "img"
        Me.img.Size = New System.Drawing.Size(32, 32)
        Me.img.TabIndex = 10
        Me.img.TabStop = False
        '
        'lblVal0
        '
        Me.lblVal0.BackColor = System.Drawing.Color.Transparent
        Me.lblVal0.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblVal0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblVal0.Location = New System.Drawing.Point(52, 211)
        Me.lblVal0.Name = "lblVal0"
        Me.lblVal0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblVal0.Size = New System.Drawing.Size(277, 12)
        Me.lblVal0.TabIndex = 6
        Me.lblVal0.Text = "※代価データの引き継ぎについて"
        '
        'lblMsg
        '
        Me.lblMsg.AutoSize = True
        Me.lblMsg.BackColor = System.Drawing.Color.Transparent
        Me.lblMsg.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblMsg.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblMsg.Location = New System.Drawing.Point(12, 12)
        Me.lblMsg.Name = "lblMsg"
        Me.lblMsg.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblMsg.Size = New System.Drawing.Size(11, 12)
        Me.lblMsg.TabIndex = 4
        Me.lblMsg.Text = "$"
        '
        'lblLine1
        '
        Me.lblLine1.BackColor = System.Drawing.Color.White
        Me.lblLine1.Location = New System.Drawing.Point(12, 286)
        Me.lblLine1.Name = "lblLine1"
        Me.lblLine1.Size = New System.Drawing.Size(352, 1)
        Me.lblLine1.TabIndex = 27
        '
        'lblLine0
        '
        Me.lblLine0.BackColor = System.Drawing.SystemColors.ControlDark
        Me.lblLine0.Location = New System.Drawing.Point(12, 285)
        Me.lblLine0.Name = "lblLine0"
        Me.lblLine0.Size = New System.Drawing.Size(352, 1)
        Me.lblLine0.TabIndex = 26
        '
        'dlgEndMsg
        '
        Me.AcceptButton = Me.cmdOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdOk
        Me.ClientSize = New System.Drawing.Size(377, 337)
        Me.Text = "データの引継・復元"
        Me.ControlBox = False
        Me.Controls.Add(Me.lblLine1)
        Me.Controls.Add(Me.lblLine0)
        Me.Controls.Add(Me.fra)
        Me.Controls.Add(Me.cmdOk)
        Me.Controls.Add(Me.lblVal1)
        Me.Controls.Add(Me.lblCri1)
        Me.Controls.Add(Me.lblCri0)
        Me.Controls.Add(Me.img)
        Me.Controls.Add(Me.lblVal0)
        Me.Controls.Add(Me.lblMsg)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Location = New System.Drawing.Point(2, 28)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgEndMsg"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.fra.ResumeLayout(False)
        Me.fra.PerformLayout()
        CType(Me.img, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents opt1 As System.Windows.Forms.RadioButton
    Private WithEvents opt2 As System.Windows.Forms.RadioButton
    Private WithEvents fra As System.Windows.Forms.GroupBox
    Private WithEvents cmdOk As System.Windows.Forms.Button
    Private WithEvents lblVal1 As System.Windows.Forms.Label
    Private WithEvents lblCri1 As System.Windows.Forms.Label
    Private WithEvents lblCri0 As System.Windows.Forms.Label
    Private WithEvents img As System.Windows.Forms.PictureBox
    Private WithEvents lblVal0 As System.Windows.Forms.Label
    Private WithEvents lblMsg As System.Windows.Forms.Label
    Private WithEvents opt0 As RadioButton
#End Region
End Class
