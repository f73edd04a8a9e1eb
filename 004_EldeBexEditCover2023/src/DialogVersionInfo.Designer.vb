<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DialogVersionInfo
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
	'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
	'Windows フォーム デザイナを使用して変更できます。  
	'コード エディタを使って変更しないでください。
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DialogVersionInfo))
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.lblUrl0 = New System.Windows.Forms.Label()
        Me.lblUrl1 = New System.Windows.Forms.Label()
        Me.lblInfo1 = New System.Windows.Forms.Label()
        Me.lblInfo2 = New System.Windows.Forms.Label()
        Me.lblInfo0 = New System.Windows.Forms.Label()
        Me.img = New System.Windows.Forms.PictureBox()
        Me.lblLine0 = New System.Windows.Forms.Label()
        Me.lblLine1 = New System.Windows.Forms.Label()
        CType(Me.img, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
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
        'lblUrl0
        '
        Me.lblUrl0.AutoSize = True
        Me.lblUrl0.BackColor = System.Drawing.Color.Transparent
        Me.lblUrl0.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblUrl0.ForeColor = System.Drawing.Color.Blue
        Me.lblUrl0.Location = New System.Drawing.Point(68, 79)
        Me.lblUrl0.Name = "lblUrl0"
        Me.lblUrl0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblUrl0.Size = New System.Drawing.Size(131, 12)
        Me.lblUrl0.TabIndex = 5
        Me.lblUrl0.Text = "https://www.sample-soft.example/"
        Me.lblUrl0.UseMnemonic = False
        '
        'lblUrl1
        '
        Me.lblUrl1.AutoSize = True
        Me.lblUrl1.BackColor = System.Drawing.Color.Transparent
        Me.lblUrl1.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblUrl1.ForeColor = System.Drawing.Color.Blue
        Me.lblUrl1.Location = New System.Drawing.Point(68, 98)
        Me.lblUrl1.Name = "lblUrl1"
        Me.lblUrl1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblUrl1.Size = New System.Drawing.Size(131, 12)
        Me.lblUrl1.TabIndex = 4
        Me.lblUrl1.Text = "mailto:info@sample-soft.example"
        Me.lblUrl1.UseMnemonic = False
        '
        'lblInfo1
        '
        Me.lblInfo1.BackColor = System.Drawing.SystemColors.Control
        Me.lblInfo1.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblInfo1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblInfo1.Location = New System.Drawing.Point(68, 36)
        Me.lblInfo1.Name = "lblInfo1"
        Me.lblInfo1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblInfo1.Size = New System.Drawing.Size(257, 13)
        Me.lblInfo1.TabIndex = 3
        Me.lblInfo1.Text = "for 見積ランド2023"
        '
        'lblInfo2
        '
        Me.lblInfo2.AutoSize = True
        Me.lblInfo2.BackColor = System.Drawing.SystemColors.Control
        Me.lblInfo2.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblInfo2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblInfo2.Location = New System.Drawing.Point(68, 55)
        Me.lblInfo2.Name = "lblInfo2"
        Me.lblInfo2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblInfo2.Size = New System.Drawing.Size(244, 12)
        Me.lblInfo2.TabIndex = 2
        Me.lblInfo2.Text = "(c) 1994-2023 ㈱サンプル商事 All rights reserved."
        '
        'lblInfo0
        '
        Me.lblInfo0.BackColor = System.Drawing.Color.Transparent
        Me.lblInfo0.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblInfo0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblInfo0.Location = New System.Drawing.Point(68, 16)
        Me.lblInfo0.Name = "lblInfo0"
        Me.lblInfo0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblInfo0.Size = New System.Drawing.Size(257, 13)
        Me.lblInfo0.TabIndex = 1
        Me.lblInfo0.Text = "$"
        '
        'img
        '
        Me.img.Cursor = System.Windows.Forms.Cursors.Default
        Me.img.Image = CType(resources.GetObject("img.Image"), System.Drawing.Image)
        Me.img.Location = New System.Drawing.Point(16, 16)
        Me.img.Name = "img"
        Me.img.Size = New System.Drawing.Size(32, 32)
        Me.img.TabIndex = 6
        Me.img.TabStop = False
        '
        'lblLine0
        '
        Me.lblLine0.BackColor = System.Drawing.SystemColors.ControlDark
        Me.lblLine0.Location = New System.Drawing.Point(14, 125)
        Me.lblLine0.Name = "lblLine0"
        Me.lblLine0.Size = New System.Drawing.Size(303, 1)
        Me.lblLine0.TabIndex = 8
        '
        'lblLine1
        '
        Me.lblLine1.BackColor = System.Drawing.SystemColors.Window
        Me.lblLine1.Location = New System.Drawing.Point(14, 126)
        Me.lblLine1.Name = "lblLine1"
        Me.lblLine1.Size = New System.Drawing.Size(303, 1)
        Me.lblLine1.TabIndex = 9
        '
        'DialogVersionInfo
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdOK
        Me.ClientSize = New System.Drawing.Size(327, 168)
        Me.Controls.Add(Me.lblLine1)
        Me.Controls.Add(Me.lblLine0)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.lblUrl0)
        Me.Controls.Add(Me.lblUrl1)
        Me.Controls.Add(Me.lblInfo1)
        Me.Controls.Add(Me.lblInfo2)
        Me.Controls.Add(Me.lblInfo0)
        Me.Controls.Add(Me.img)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Location = New System.Drawing.Point(2, 28)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DialogVersionInfo"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "$"
        CType(Me.img, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
	Private WithEvents cmdOK As System.Windows.Forms.Button
    Private WithEvents lblUrl0 As System.Windows.Forms.Label
    Private WithEvents lblUrl1 As System.Windows.Forms.Label
    Private WithEvents lblInfo1 As System.Windows.Forms.Label
    Private WithEvents lblInfo2 As System.Windows.Forms.Label
    Private WithEvents lblInfo0 As System.Windows.Forms.Label
    Private WithEvents img As System.Windows.Forms.PictureBox
    Private WithEvents lblLine1 As System.Windows.Forms.Label
    Private WithEvents lblLine0 As System.Windows.Forms.Label
#End Region
End Class
