<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormMenu
#Region "Windows フォーム デザイナで生成されたコード "
    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
        MyBase.New()
        'この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()
    End Sub
    'フォームは、コンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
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
    Private WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Private WithEvents cmdMove0 As System.Windows.Forms.Button
    Private WithEvents cmdMove1 As System.Windows.Forms.Button
    Private WithEvents lblMove0 As System.Windows.Forms.Label
    Private WithEvents lblMove1 As System.Windows.Forms.Label
    Private WithEvents fra As System.Windows.Forms.GroupBox
    Private WithEvents cmdCancel As System.Windows.Forms.Button
    Private WithEvents lbl As System.Windows.Forms.Label

    'メモ: 次のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormMenu))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.fra = New System.Windows.Forms.GroupBox()
        Me.cmdMove0 = New System.Windows.Forms.Button()
        Me.cmdMove1 = New System.Windows.Forms.Button()
        Me.lblMove0 = New System.Windows.Forms.Label()
        Me.lblMove1 = New System.Windows.Forms.Label()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.lbl = New System.Windows.Forms.Label()
        Me.fra.SuspendLayout()
        Me.SuspendLayout()
        '
        'fra
        '
        Me.fra.BackColor = System.Drawing.SystemColors.Control
        Me.fra.Controls.Add(Me.cmdMove0)
        Me.fra.Controls.Add(Me.cmdMove1)
        Me.fra.Controls.Add(Me.lblMove0)
        Me.fra.Controls.Add(Me.lblMove1)
        Me.fra.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fra.Location = New System.Drawing.Point(32, 44)
        Me.fra.Name = "fra"
        Me.fra.Padding = New System.Windows.Forms.Padding(0)
        Me.fra.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fra.Size = New System.Drawing.Size(406, 221)
        Me.fra.TabIndex = 4
        Me.fra.TabStop = False
        '
        'cmdMove0
        '
        Me.cmdMove0.BackColor = System.Drawing.SystemColors.Control
        Me.cmdMove0.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdMove0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdMove0.Location = New System.Drawing.Point(64, 56)
        Me.cmdMove0.Name = "cmdMove0"
        Me.cmdMove0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdMove0.Size = New System.Drawing.Size(277, 41)
        Me.cmdMove0.TabIndex = 0
        Me.cmdMove0.Tag = "HIKITUGI"
        Me.cmdMove0.Text = "見積ランド2000～2005のデータを引き継ぐ..."
        Me.cmdMove0.UseVisualStyleBackColor = True
        '
        'cmdMove1
        '
        Me.cmdMove1.BackColor = System.Drawing.SystemColors.Control
        Me.cmdMove1.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdMove1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdMove1.Location = New System.Drawing.Point(64, 152)
        Me.cmdMove1.Name = "cmdMove1"
        Me.cmdMove1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdMove1.Size = New System.Drawing.Size(277, 41)
        Me.cmdMove1.TabIndex = 1
        Me.cmdMove1.Tag = "FUKUGEN"
        Me.cmdMove1.Text = "見積ランド2006のデータを復元する..."
        Me.cmdMove1.UseVisualStyleBackColor = True
        '
        'lblMove0
        '
        Me.lblMove0.AutoSize = True
        Me.lblMove0.BackColor = System.Drawing.Color.Transparent
        Me.lblMove0.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblMove0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblMove0.Location = New System.Drawing.Point(64, 24)
        Me.lblMove0.Name = "lblMove0"
        Me.lblMove0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblMove0.Size = New System.Drawing.Size(264, 24)
        Me.lblMove0.TabIndex = 6
        Me.lblMove0.Text = "見積ランド2006のデータに旧バージョンで作成した" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "データ(表紙・設定・経費・単価・代価)を引き継ぎます。"
        '
        'lblMove1
        '
        Me.lblMove1.AutoSize = True
        Me.lblMove1.BackColor = System.Drawing.Color.Transparent
        Me.lblMove1.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblMove1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblMove1.Location = New System.Drawing.Point(64, 120)
        Me.lblMove1.Name = "lblMove1"
        Me.lblMove1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblMove1.Size = New System.Drawing.Size(202, 24)
        Me.lblMove1.TabIndex = 5
        Me.lblMove1.Text = "上書インストール時に自動的に作成された" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "バックアップデータを復元します。"
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(96, 284)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(277, 41)
        Me.cmdCancel.TabIndex = 2
        Me.cmdCancel.Text = "終了"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'lbl
        '
        Me.lbl.AutoSize = True
        Me.lbl.BackColor = System.Drawing.Color.Transparent
        Me.lbl.Cursor = System.Windows.Forms.Cursors.Default
        Me.lbl.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lbl.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbl.Location = New System.Drawing.Point(76, 12)
        Me.lbl.Name = "lbl"
        Me.lbl.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbl.Size = New System.Drawing.Size(281, 12)
        Me.lbl.TabIndex = 3
        Me.lbl.Text = "データ(表紙・設定・経費・単価・代価)の引継・復元"
        Me.lbl.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'FormMenu
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(470, 350)
        Me.Controls.Add(Me.fra)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.lbl)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(2, 28)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormMenu"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "データの引継・復元"
        Me.fra.ResumeLayout(False)
        Me.fra.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region
End Class
