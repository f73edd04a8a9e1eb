<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormTargetFile2
#Region "Windows フォーム デザイナで生成されたコード "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		InitializeComponent()
	End Sub
	'Form は dispose をオーバーライドしてコンポーネントリストをクリーンアップします。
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
	'コード エディタを使って変更しないで下さい。
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormTargetFile2))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdMove0 = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdMove1 = New System.Windows.Forms.Button()
        Me.chkAll = New System.Windows.Forms.CheckBox()
        Me.lblHelp = New System.Windows.Forms.Label()
        Me.img = New System.Windows.Forms.PictureBox()
        Me.lbl = New System.Windows.Forms.Label()
        Me.lblMsg = New System.Windows.Forms.Label()
        Me.lblLine1 = New System.Windows.Forms.Label()
        Me.lblLine0 = New System.Windows.Forms.Label()
        CType(Me.img, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdMove0
        '
        Me.cmdMove0.BackColor = System.Drawing.SystemColors.Control
        Me.cmdMove0.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdMove0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdMove0.Location = New System.Drawing.Point(28, 308)
        Me.cmdMove0.Name = "cmdMove0"
        Me.cmdMove0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdMove0.Size = New System.Drawing.Size(80, 30)
        Me.cmdMove0.TabIndex = 1
        Me.cmdMove0.Tag = "BACK"
        Me.cmdMove0.Text = "戻る(&B)"
        Me.cmdMove0.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(360, 308)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(80, 30)
        Me.cmdCancel.TabIndex = 2
        Me.cmdCancel.Text = "中止(&C)"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdMove1
        '
        Me.cmdMove1.BackColor = System.Drawing.SystemColors.Control
        Me.cmdMove1.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdMove1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdMove1.Location = New System.Drawing.Point(128, 308)
        Me.cmdMove1.Name = "cmdMove1"
        Me.cmdMove1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdMove1.Size = New System.Drawing.Size(80, 30)
        Me.cmdMove1.TabIndex = 0
        Me.cmdMove1.Tag = "NEXT"
        Me.cmdMove1.Text = "実行(&N)"
        Me.cmdMove1.UseVisualStyleBackColor = True
        '
        'chkAll
        '
        Me.chkAll.AutoSize = True
        Me.chkAll.BackColor = System.Drawing.SystemColors.Control
        Me.chkAll.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkAll.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkAll.Location = New System.Drawing.Point(28, 36)
        Me.chkAll.Name = "chkAll"
        Me.chkAll.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkAll.Size = New System.Drawing.Size(217, 16)
        Me.chkAll.TabIndex = 3
        Me.chkAll.Text = "見積ランド2005の全てのデータを引き継ぐ"
        Me.chkAll.UseVisualStyleBackColor = True
        '
        'lblHelp
        '
        Me.lblHelp.AutoSize = True
        Me.lblHelp.BackColor = System.Drawing.Color.Transparent
        Me.lblHelp.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblHelp.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblHelp.Location = New System.Drawing.Point(28, 112)
        Me.lblHelp.Name = "lblHelp"
        Me.lblHelp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblHelp.Size = New System.Drawing.Size(397, 36)
        Me.lblHelp.TabIndex = 6
        Me.lblHelp.Text = "見積ランド2006では、今年度データと前年度データのどちらを使用するか、" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "起動時に下図赤枠内で設定することができます。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "前年度を選択すると全て前年度のデータとなります" &
    "のでご利用の際はご注意ください。"
        '
        'img
        '
        Me.img.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.img.Cursor = System.Windows.Forms.Cursors.Default
        Me.img.Image = CType(resources.GetObject("img.Image"), System.Drawing.Image)
        Me.img.Location = New System.Drawing.Point(28, 156)
        Me.img.Name = "img"
        Me.img.Size = New System.Drawing.Size(172, 129)
        Me.img.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.img.TabIndex = 7
        Me.img.TabStop = False
        '
        'lbl
        '
        Me.lbl.BackColor = System.Drawing.Color.Transparent
        Me.lbl.Cursor = System.Windows.Forms.Cursors.Default
        Me.lbl.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lbl.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbl.Location = New System.Drawing.Point(12, 12)
        Me.lbl.Name = "lbl"
        Me.lbl.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbl.Size = New System.Drawing.Size(149, 17)
        Me.lbl.TabIndex = 5
        Me.lbl.Text = "前年度データの引き継ぎ"
        '
        'lblMsg
        '
        Me.lblMsg.AutoSize = True
        Me.lblMsg.BackColor = System.Drawing.Color.Transparent
        Me.lblMsg.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblMsg.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblMsg.Location = New System.Drawing.Point(28, 64)
        Me.lblMsg.Name = "lblMsg"
        Me.lblMsg.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblMsg.Size = New System.Drawing.Size(335, 36)
        Me.lblMsg.TabIndex = 4
        Me.lblMsg.Text = "見積ランド2005で使用していたデータベースをそのまま全て引き継ぎ、" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "使用していた環境を利用できるようにします。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "引き継がれたデータは□年度フォルダ内のデータベース" &
    "に保存されます。"
        '
        'lblLine1
        '
        Me.lblLine1.BackColor = System.Drawing.Color.White
        Me.lblLine1.Location = New System.Drawing.Point(12, 297)
        Me.lblLine1.Name = "lblLine1"
        Me.lblLine1.Size = New System.Drawing.Size(436, 1)
        Me.lblLine1.TabIndex = 33
        '
        'lblLine0
        '
        Me.lblLine0.BackColor = System.Drawing.SystemColors.ControlDark
        Me.lblLine0.Location = New System.Drawing.Point(12, 296)
        Me.lblLine0.Name = "lblLine0"
        Me.lblLine0.Size = New System.Drawing.Size(436, 1)
        Me.lblLine0.TabIndex = 32
        '
        'FormTargetFile2
        '
        Me.AcceptButton = Me.cmdMove1
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(470, 350)
        Me.Controls.Add(Me.lblLine1)
        Me.Controls.Add(Me.lblLine0)
        Me.Controls.Add(Me.cmdMove0)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdMove1)
        Me.Controls.Add(Me.chkAll)
        Me.Controls.Add(Me.lblHelp)
        Me.Controls.Add(Me.img)
        Me.Controls.Add(Me.lbl)
        Me.Controls.Add(Me.lblMsg)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(2, 28)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormTargetFile2"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "データの引き継ぎ"
        CType(Me.img, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents lblLine1 As System.Windows.Forms.Label
    Private WithEvents lblLine0 As System.Windows.Forms.Label
    Private WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Private WithEvents cmdMove0 As System.Windows.Forms.Button
    Private WithEvents cmdCancel As System.Windows.Forms.Button
    Private WithEvents cmdMove1 As System.Windows.Forms.Button
    Private WithEvents lblHelp As System.Windows.Forms.Label
    Private WithEvents img As System.Windows.Forms.PictureBox
    Private WithEvents lbl As System.Windows.Forms.Label
    Private WithEvents lblMsg As System.Windows.Forms.Label
    Private WithEvents chkAll As System.Windows.Forms.CheckBox
#End Region
End Class
