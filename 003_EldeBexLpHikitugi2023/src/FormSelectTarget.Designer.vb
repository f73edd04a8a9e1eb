<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormSelectTarget
    Inherits System.Windows.Forms.Form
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
    Private WithEvents ListSource As System.Windows.Forms.ListBox
    Private WithEvents LabelSource As System.Windows.Forms.Label
    Private WithEvents ButtonOK As System.Windows.Forms.Button
    Private WithEvents ButtonCancel As System.Windows.Forms.Button
    'メモ: 次のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormSelectTarget))
        Me.ListSource = New System.Windows.Forms.ListBox()
        Me.LabelSource = New System.Windows.Forms.Label()
        Me.ButtonOK = New System.Windows.Forms.Button()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'ListSource
        '
        Me.ListSource.BackColor = System.Drawing.SystemColors.Window
        Me.ListSource.Cursor = System.Windows.Forms.Cursors.Default
        Me.ListSource.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ListSource.ItemHeight = 12
        Me.ListSource.Location = New System.Drawing.Point(12, 42)
        Me.ListSource.Name = "ListSource"
        Me.ListSource.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ListSource.Size = New System.Drawing.Size(205, 64)
        Me.ListSource.TabIndex = 12
        '
        'LabelSource
        '
        Me.LabelSource.AutoSize = True
        Me.LabelSource.BackColor = System.Drawing.Color.Transparent
        Me.LabelSource.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelSource.ForeColor = System.Drawing.SystemColors.WindowText
        Me.LabelSource.Location = New System.Drawing.Point(12, 9)
        Me.LabelSource.Name = "LabelSource"
        Me.LabelSource.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelSource.Size = New System.Drawing.Size(174, 24)
        Me.LabelSource.TabIndex = 13
        Me.LabelSource.Text = "引き継ぐ先が複数存在します。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "どちらに引き継ぐか選択してください。"
        '
        'ButtonOK
        '
        Me.ButtonOK.BackColor = System.Drawing.SystemColors.Control
        Me.ButtonOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.ButtonOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ButtonOK.Location = New System.Drawing.Point(51, 118)
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ButtonOK.Size = New System.Drawing.Size(80, 30)
        Me.ButtonOK.TabIndex = 1
        Me.ButtonOK.Tag = "BACK"
        Me.ButtonOK.Text = "OK"
        Me.ButtonOK.UseVisualStyleBackColor = True
        '
        'ButtonCancel
        '
        Me.ButtonCancel.BackColor = System.Drawing.SystemColors.Control
        Me.ButtonCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ButtonCancel.Location = New System.Drawing.Point(137, 118)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ButtonCancel.Size = New System.Drawing.Size(80, 30)
        Me.ButtonCancel.TabIndex = 2
        Me.ButtonCancel.Text = "キャンセル"
        Me.ButtonCancel.UseVisualStyleBackColor = True
        '
        'FormSelectTarget
        '
        Me.AcceptButton = Me.ButtonOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.ButtonCancel
        Me.ClientSize = New System.Drawing.Size(229, 161)
        Me.Text = "引き継ぎ先の選択"
        Me.ControlBox = False
        Me.Controls.Add(Me.ListSource)
        Me.Controls.Add(Me.ButtonOK)
        Me.Controls.Add(Me.LabelSource)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(2, 28)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormSelectTarget"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region
End Class
