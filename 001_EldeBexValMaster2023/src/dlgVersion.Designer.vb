<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgVersion
#Region "Windows フォーム デザイナで生成されたコード "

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
	Private WithEvents cmdOK As System.Windows.Forms.Button
	Private WithEvents lblLin As System.Windows.Forms.Label
	Private WithEvents _lblUrl_0 As System.Windows.Forms.Label
	Private WithEvents _lblUrl_1 As System.Windows.Forms.Label
	Private WithEvents img As System.Windows.Forms.PictureBox
	Private WithEvents _lbl_1 As System.Windows.Forms.Label
	Private WithEvents _lbl_2 As System.Windows.Forms.Label
	Private WithEvents _lbl_0 As System.Windows.Forms.Label
	'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
	'Windows フォーム デザイナを使用して変更できます。
	'コード エディタを使って変更しないでください。
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgVersion))
        Me.lblLin = New System.Windows.Forms.Label()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me._lblUrl_0 = New System.Windows.Forms.Label()
        Me._lblUrl_1 = New System.Windows.Forms.Label()
        Me.img = New System.Windows.Forms.PictureBox()
        Me._lbl_1 = New System.Windows.Forms.Label()
        Me._lbl_2 = New System.Windows.Forms.Label()
        Me._lbl_0 = New System.Windows.Forms.Label()
        CType(Me.img, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblLin
        '
        Me.lblLin.BackColor = System.Drawing.Color.Black
        Me.lblLin.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblLin.ForeColor = System.Drawing.Color.Blue
        Me.lblLin.Location = New System.Drawing.Point(14, 125)
        Me.lblLin.Name = "lblLin"
        Me.lblLin.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLin.Size = New System.Drawing.Size(303, 1)
        Me.lblLin.TabIndex = 5
        Me.lblLin.UseMnemonic = False
        '
        'cmdOK
        '
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(249, 135)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(67, 25)
        Me.cmdOK.TabIndex = 0
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        '_lblUrl_0
        '
        Me._lblUrl_0.AutoSize = True
        Me._lblUrl_0.BackColor = System.Drawing.Color.Transparent
        Me._lblUrl_0.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._lblUrl_0.ForeColor = System.Drawing.Color.Blue
        Me._lblUrl_0.Location = New System.Drawing.Point(68, 79)
        Me._lblUrl_0.Name = "_lblUrl_0"
        Me._lblUrl_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblUrl_0.Size = New System.Drawing.Size(131, 12)
        Me._lblUrl_0.TabIndex = 5
        Me._lblUrl_0.Text = "https://www.sample-vendor.example/"
        Me._lblUrl_0.UseMnemonic = False
        '
        '_lblUrl_1
        '
        Me._lblUrl_1.AutoSize = True
        Me._lblUrl_1.BackColor = System.Drawing.Color.Transparent
        Me._lblUrl_1.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._lblUrl_1.ForeColor = System.Drawing.Color.Blue
        Me._lblUrl_1.Location = New System.Drawing.Point(68, 98)
        Me._lblUrl_1.Name = "_lblUrl_1"
        Me._lblUrl_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblUrl_1.Size = New System.Drawing.Size(131, 12)
        Me._lblUrl_1.TabIndex = 4
        Me._lblUrl_1.Text = "mailto:info@sample-vendor.example"
        Me._lblUrl_1.UseMnemonic = False
        '
        'img
        '
        Me.img.Cursor = System.Windows.Forms.Cursors.Default
        Me.img.Enabled = False
        Me.img.Image = CType(resources.GetObject("img.Image"), System.Drawing.Image)
        Me.img.Location = New System.Drawing.Point(16, 16)
        Me.img.Name = "img"
        Me.img.Size = New System.Drawing.Size(32, 32)
        Me.img.TabIndex = 6
        Me.img.TabStop = False
        '
        '_lbl_1
        '
        Me._lbl_1.AutoSize = True
        Me._lbl_1.BackColor = System.Drawing.SystemColors.Control
        Me._lbl_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._lbl_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lbl_1.Location = New System.Drawing.Point(68, 35)
        Me._lbl_1.Name = "_lbl_1"
        Me._lbl_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lbl_1.Size = New System.Drawing.Size(97, 12)
        Me._lbl_1.TabIndex = 3
        Me._lbl_1.Text = "for 見積ランド2023"
        '
        '_lbl_2
        '
        Me._lbl_2.AutoSize = True
        Me._lbl_2.BackColor = System.Drawing.SystemColors.Control
        Me._lbl_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._lbl_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lbl_2.Location = New System.Drawing.Point(68, 55)
        Me._lbl_2.Name = "_lbl_2"
        Me._lbl_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lbl_2.Size = New System.Drawing.Size(244, 12)
        Me._lbl_2.TabIndex = 2
        Me._lbl_2.Text = "(c) 1994-2023 ㈱サンプル企画 All rights reserved."
        '
        '_lbl_0
        '
        Me._lbl_0.AutoSize = True
        Me._lbl_0.BackColor = System.Drawing.Color.Transparent
        Me._lbl_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._lbl_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lbl_0.Location = New System.Drawing.Point(68, 16)
        Me._lbl_0.Name = "_lbl_0"
        Me._lbl_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lbl_0.Size = New System.Drawing.Size(11, 12)
        Me._lbl_0.TabIndex = 1
        Me._lbl_0.Text = "$"
        '
        'dlgVersion
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdOK
        Me.ClientSize = New System.Drawing.Size(327, 168)
        Me.Controls.Add(Me.lblLin)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me._lblUrl_0)
        Me.Controls.Add(Me._lblUrl_1)
        Me.Controls.Add(Me.img)
        Me.Controls.Add(Me._lbl_1)
        Me.Controls.Add(Me._lbl_2)
        Me.Controls.Add(Me._lbl_0)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Location = New System.Drawing.Point(2, 28)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgVersion"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "$"
        CType(Me.img, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region
End Class
