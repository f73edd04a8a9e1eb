<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FormAskAnalyzePage
    Inherits System.Windows.Forms.Form
#Region "Windows フォーム デザイナで生成されたコード "

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub
    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer
    Friend ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents txtEnd As System.Windows.Forms.TextBox
    Friend WithEvents txtBegin As System.Windows.Forms.TextBox
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents _lbl3_1 As System.Windows.Forms.Label
    Friend WithEvents _lbl2_1 As System.Windows.Forms.Label
    Friend WithEvents _lbl3_0 As System.Windows.Forms.Label
    Friend WithEvents _lbl2_0 As System.Windows.Forms.Label
    Friend WithEvents lbl As System.Windows.Forms.Label
    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
        Me.txtEnd = New System.Windows.Forms.TextBox()
        Me.txtBegin = New System.Windows.Forms.TextBox()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me._lbl3_1 = New System.Windows.Forms.Label()
        Me._lbl2_1 = New System.Windows.Forms.Label()
        Me._lbl3_0 = New System.Windows.Forms.Label()
        Me._lbl2_0 = New System.Windows.Forms.Label()
        Me.lbl = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'txtEnd
        '
        Me.txtEnd.AcceptsReturn = True
        Me.txtEnd.BackColor = System.Drawing.SystemColors.Window
        Me.txtEnd.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtEnd.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtEnd.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtEnd.Location = New System.Drawing.Point(109, 81)
        Me.txtEnd.MaxLength = 0
        Me.txtEnd.Name = "txtEnd"
        Me.txtEnd.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtEnd.Size = New System.Drawing.Size(50, 19)
        Me.txtEnd.TabIndex = 1
        Me.txtEnd.Text = "1"
        '
        'txtBegin
        '
        Me.txtBegin.AcceptsReturn = True
        Me.txtBegin.BackColor = System.Drawing.SystemColors.Window
        Me.txtBegin.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtBegin.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtBegin.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtBegin.Location = New System.Drawing.Point(109, 49)
        Me.txtBegin.MaxLength = 0
        Me.txtBegin.Name = "txtBegin"
        Me.txtBegin.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtBegin.Size = New System.Drawing.Size(50, 19)
        Me.txtBegin.TabIndex = 0
        Me.txtBegin.Text = "1"
        '
        'cmdOK
        '
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(126, 128)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(96, 29)
        Me.cmdOK.TabIndex = 2
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        '_lbl3_1
        '
        Me._lbl3_1.AutoSize = True
        Me._lbl3_1.BackColor = System.Drawing.SystemColors.Control
        Me._lbl3_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._lbl3_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lbl3_1.Location = New System.Drawing.Point(168, 86)
        Me._lbl3_1.Name = "_lbl3_1"
        Me._lbl3_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lbl3_1.Size = New System.Drawing.Size(35, 12)
        Me._lbl3_1.TabIndex = 7
        Me._lbl3_1.Text = "ページ"
        '
        '_lbl2_1
        '
        Me._lbl2_1.AutoSize = True
        Me._lbl2_1.BackColor = System.Drawing.SystemColors.Control
        Me._lbl2_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._lbl2_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lbl2_1.Location = New System.Drawing.Point(29, 86)
        Me._lbl2_1.Name = "_lbl2_1"
        Me._lbl2_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lbl2_1.Size = New System.Drawing.Size(59, 12)
        Me._lbl2_1.TabIndex = 6
        Me._lbl2_1.Text = "終了ページ"
        '
        '_lbl3_0
        '
        Me._lbl3_0.AutoSize = True
        Me._lbl3_0.BackColor = System.Drawing.SystemColors.Control
        Me._lbl3_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._lbl3_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lbl3_0.Location = New System.Drawing.Point(167, 54)
        Me._lbl3_0.Name = "_lbl3_0"
        Me._lbl3_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lbl3_0.Size = New System.Drawing.Size(35, 12)
        Me._lbl3_0.TabIndex = 5
        Me._lbl3_0.Text = "ページ"
        '
        '_lbl2_0
        '
        Me._lbl2_0.AutoSize = True
        Me._lbl2_0.BackColor = System.Drawing.SystemColors.Control
        Me._lbl2_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._lbl2_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lbl2_0.Location = New System.Drawing.Point(29, 54)
        Me._lbl2_0.Name = "_lbl2_0"
        Me._lbl2_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lbl2_0.Size = New System.Drawing.Size(59, 12)
        Me._lbl2_0.TabIndex = 4
        Me._lbl2_0.Text = "開始ページ"
        '
        'lbl
        '
        Me.lbl.AutoSize = True
        Me.lbl.BackColor = System.Drawing.SystemColors.Control
        Me.lbl.Cursor = System.Windows.Forms.Cursors.Default
        Me.lbl.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbl.Location = New System.Drawing.Point(21, 19)
        Me.lbl.Name = "lbl"
        Me.lbl.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbl.Size = New System.Drawing.Size(164, 12)
        Me.lbl.TabIndex = 3
        Me.lbl.Text = "解析する範囲を設定してください。"
        '
        'frmAskAnalyzePage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(233, 166)
        Me.Text = "解析範囲設定"
        Me.ControlBox = False
        Me.Controls.Add(Me.txtEnd)
        Me.Controls.Add(Me.txtBegin)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me._lbl3_1)
        Me.Controls.Add(Me._lbl2_1)
        Me.Controls.Add(Me._lbl3_0)
        Me.Controls.Add(Me._lbl2_0)
        Me.Controls.Add(Me.lbl)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Location = New System.Drawing.Point(3, 24)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAskAnalyzePage"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region
End Class
