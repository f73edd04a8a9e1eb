<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DialogVersion
#Region "Windows フォーム デザイナで必要です。"
    Inherits System.Windows.Forms.Form


    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DialogVersion))
        Me.LabelLine2 = New System.Windows.Forms.Label()
        Me.ButtonOK = New System.Windows.Forms.Button()
        Me.LabelUrl0 = New System.Windows.Forms.Label()
        Me.LabelUrl1 = New System.Windows.Forms.Label()
        Me.ImageIcon = New System.Windows.Forms.PictureBox()
        Me.LabelName2 = New System.Windows.Forms.Label()
        Me.LabelName3 = New System.Windows.Forms.Label()
        Me.LabelName1 = New System.Windows.Forms.Label()
        Me.LabelCopyright3A = New System.Windows.Forms.Label()
        Me.LabelCopyright3 = New System.Windows.Forms.Label()
        Me.LabelCopyright2 = New System.Windows.Forms.Label()
        Me.LabelCopyright1 = New System.Windows.Forms.Label()
        Me.LabelLine1 = New System.Windows.Forms.Label()
        CType(Me.ImageIcon, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LabelLine2
        '
        Me.LabelLine2.BackColor = System.Drawing.SystemColors.ControlDark
        Me.LabelLine2.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelLine2.ForeColor = System.Drawing.Color.Blue
        Me.LabelLine2.Location = New System.Drawing.Point(15, 203)
        Me.LabelLine2.Name = "LabelLine2"
        Me.LabelLine2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelLine2.Size = New System.Drawing.Size(380, 1)
        Me.LabelLine2.TabIndex = 5
        Me.LabelLine2.UseMnemonic = False
        '
        'ButtonOK
        '
        Me.ButtonOK.BackColor = System.Drawing.SystemColors.Control
        Me.ButtonOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.ButtonOK.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ButtonOK.Location = New System.Drawing.Point(328, 213)
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ButtonOK.Size = New System.Drawing.Size(67, 25)
        Me.ButtonOK.TabIndex = 0
        Me.ButtonOK.Text = "OK"
        Me.ButtonOK.UseVisualStyleBackColor = True
        '
        'LabelUrl0
        '
        Me.LabelUrl0.AutoSize = True
        Me.LabelUrl0.BackColor = System.Drawing.Color.Transparent
        Me.LabelUrl0.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelUrl0.ForeColor = System.Drawing.Color.Blue
        Me.LabelUrl0.Location = New System.Drawing.Point(68, 79)
        Me.LabelUrl0.Name = "LabelUrl0"
        Me.LabelUrl0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelUrl0.Size = New System.Drawing.Size(137, 12)
        Me.LabelUrl0.TabIndex = 5
        Me.LabelUrl0.Text = "https://www.sample-corp.example/"
        Me.LabelUrl0.UseMnemonic = False
        '
        'LabelUrl1
        '
        Me.LabelUrl1.AutoSize = True
        Me.LabelUrl1.BackColor = System.Drawing.Color.Transparent
        Me.LabelUrl1.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelUrl1.ForeColor = System.Drawing.Color.Blue
        Me.LabelUrl1.Location = New System.Drawing.Point(219, 79)
        Me.LabelUrl1.Name = "LabelUrl1"
        Me.LabelUrl1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelUrl1.Size = New System.Drawing.Size(131, 12)
        Me.LabelUrl1.TabIndex = 4
        Me.LabelUrl1.Text = "mailto:info@sample-corp.example"
        Me.LabelUrl1.UseMnemonic = False
        '
        'ImageIcon
        '
        Me.ImageIcon.Cursor = System.Windows.Forms.Cursors.Default
        Me.ImageIcon.Enabled = False
        Me.ImageIcon.Image = CType(resources.GetObject("ImageIcon.Image"), System.Drawing.Image)
        Me.ImageIcon.Location = New System.Drawing.Point(16, 16)
        Me.ImageIcon.Name = "ImageIcon"
        Me.ImageIcon.Size = New System.Drawing.Size(32, 32)
        Me.ImageIcon.TabIndex = 6
        Me.ImageIcon.TabStop = False
        '
        'LabelName2
        '
        Me.LabelName2.BackColor = System.Drawing.SystemColors.Control
        Me.LabelName2.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelName2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelName2.Location = New System.Drawing.Point(68, 36)
        Me.LabelName2.Name = "LabelName2"
        Me.LabelName2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelName2.Size = New System.Drawing.Size(257, 13)
        Me.LabelName2.TabIndex = 3
        Me.LabelName2.Text = "for 見積ランド????"
        '
        'LabelName3
        '
        Me.LabelName3.BackColor = System.Drawing.SystemColors.Control
        Me.LabelName3.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelName3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelName3.Location = New System.Drawing.Point(68, 55)
        Me.LabelName3.Name = "LabelName3"
        Me.LabelName3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelName3.Size = New System.Drawing.Size(217, 13)
        Me.LabelName3.TabIndex = 2
        Me.LabelName3.Text = "Copyright (C) 1994-$ ㈱サンプル企画"
        '
        'LabelName1
        '
        Me.LabelName1.BackColor = System.Drawing.Color.Transparent
        Me.LabelName1.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelName1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelName1.Location = New System.Drawing.Point(68, 16)
        Me.LabelName1.Name = "LabelName1"
        Me.LabelName1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelName1.Size = New System.Drawing.Size(257, 13)
        Me.LabelName1.TabIndex = 1
        Me.LabelName1.Text = "$"
        '
        'LabelCopyright3A
        '
        Me.LabelCopyright3A.AutoSize = True
        Me.LabelCopyright3A.BackColor = System.Drawing.SystemColors.Control
        Me.LabelCopyright3A.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelCopyright3A.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelCopyright3A.Location = New System.Drawing.Point(29, 169)
        Me.LabelCopyright3A.Name = "LabelCopyright3A"
        Me.LabelCopyright3A.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelCopyright3A.Size = New System.Drawing.Size(178, 24)
        Me.LabelCopyright3A.TabIndex = 20
        Me.LabelCopyright3A.Text = "ComponentOne" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Copyright (C) 200" &
    "4 GrapeCity inc."
        '
        'LabelCopyright3
        '
        Me.LabelCopyright3.AutoSize = True
        Me.LabelCopyright3.BackColor = System.Drawing.SystemColors.Control
        Me.LabelCopyright3.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelCopyright3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelCopyright3.Location = New System.Drawing.Point(15, 153)
        Me.LabelCopyright3.Name = "LabelCopyright3"
        Me.LabelCopyright3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelCopyright3.Size = New System.Drawing.Size(362, 12)
        Me.LabelCopyright3.TabIndex = 19
        Me.LabelCopyright3.Text = "・グレープシティ株式会社の著作物であるComponentOneを使用しています。"
        '
        'LabelCopyright2
        '
        Me.LabelCopyright2.AutoSize = True
        Me.LabelCopyright2.BackColor = System.Drawing.SystemColors.Control
        Me.LabelCopyright2.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelCopyright2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelCopyright2.Location = New System.Drawing.Point(15, 135)
        Me.LabelCopyright2.Name = "LabelCopyright2"
        Me.LabelCopyright2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelCopyright2.Size = New System.Drawing.Size(386, 12)
        Me.LabelCopyright2.TabIndex = 18
        Me.LabelCopyright2.Text = "・一般財団法人 建設物価調査会の著作物である単価データを使用しています。"
        '
        'LabelCopyright1
        '
        Me.LabelCopyright1.AutoSize = True
        Me.LabelCopyright1.BackColor = System.Drawing.SystemColors.Control
        Me.LabelCopyright1.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelCopyright1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelCopyright1.Location = New System.Drawing.Point(15, 117)
        Me.LabelCopyright1.Name = "LabelCopyright1"
        Me.LabelCopyright1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelCopyright1.Size = New System.Drawing.Size(362, 12)
        Me.LabelCopyright1.TabIndex = 17
        Me.LabelCopyright1.Text = "・一般財団法人 経済調査会の著作物である単価データを使用しています。"
        '
        'LabelLine1
        '
        Me.LabelLine1.BackColor = System.Drawing.SystemColors.ControlDark
        Me.LabelLine1.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelLine1.ForeColor = System.Drawing.Color.Blue
        Me.LabelLine1.Location = New System.Drawing.Point(15, 107)
        Me.LabelLine1.Name = "LabelLine1"
        Me.LabelLine1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelLine1.Size = New System.Drawing.Size(380, 1)
        Me.LabelLine1.TabIndex = 21
        Me.LabelLine1.UseMnemonic = False
        '
        'dlgVersion
        '
        Me.AcceptButton = Me.ButtonOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.ButtonOK
        Me.ClientSize = New System.Drawing.Size(410, 248)
        Me.Controls.Add(Me.LabelLine1)
        Me.Controls.Add(Me.LabelCopyright3A)
        Me.Controls.Add(Me.LabelCopyright3)
        Me.Controls.Add(Me.LabelCopyright2)
        Me.Controls.Add(Me.LabelCopyright1)
        Me.Controls.Add(Me.LabelLine2)
        Me.Controls.Add(Me.ButtonOK)
        Me.Controls.Add(Me.LabelUrl0)
        Me.Controls.Add(Me.LabelUrl1)
        Me.Controls.Add(Me.ImageIcon)
        Me.Controls.Add(Me.LabelName2)
        Me.Controls.Add(Me.LabelName3)
        Me.Controls.Add(Me.LabelName1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Location = New System.Drawing.Point(2, 28)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DialogVersion"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "$"
        CType(Me.ImageIcon, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout

End Sub
    Private WithEvents ButtonOK As System.Windows.Forms.Button
    Private WithEvents LabelUrl0 As System.Windows.Forms.Label
    Private WithEvents LabelUrl1 As System.Windows.Forms.Label
    Private WithEvents ImageIcon As System.Windows.Forms.PictureBox
    Private WithEvents LabelName2 As System.Windows.Forms.Label
    Private WithEvents LabelName3 As System.Windows.Forms.Label
    Private WithEvents LabelName1 As System.Windows.Forms.Label
    Private WithEvents LabelLine2 As System.Windows.Forms.Label
    Private WithEvents LabelCopyright3A As System.Windows.Forms.Label
    Private WithEvents LabelCopyright3 As System.Windows.Forms.Label
    Private WithEvents LabelCopyright2 As System.Windows.Forms.Label
    Private WithEvents LabelCopyright1 As System.Windows.Forms.Label
    Private WithEvents LabelLine1 As System.Windows.Forms.Label
#End Region
End Class
