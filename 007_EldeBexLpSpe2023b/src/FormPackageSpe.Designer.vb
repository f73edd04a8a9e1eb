<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormPackageSpe
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ButtonOK = New System.Windows.Forms.Button()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.lblBookCondition = New System.Windows.Forms.Label()
        Me.ButtonShowBeforeVal = New System.Windows.Forms.Button()
        Me.picScrollBase = New System.Windows.Forms.Panel()
        Me.lblSanko = New System.Windows.Forms.Label()
        Me.lblLine = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        '
        'ButtonOK
        '
        Me.ButtonOK.BackColor = System.Drawing.SystemColors.Control
        Me.ButtonOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.ButtonOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ButtonOK.Location = New System.Drawing.Point(159, 240)
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ButtonOK.Size = New System.Drawing.Size(81, 25)
        Me.ButtonOK.TabIndex = 2
        Me.ButtonOK.Text = "OK"
        Me.ButtonOK.UseVisualStyleBackColor = True
        '
        'ButtonCancel
        '
        Me.ButtonCancel.BackColor = System.Drawing.SystemColors.Control
        Me.ButtonCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ButtonCancel.Location = New System.Drawing.Point(247, 240)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ButtonCancel.Size = New System.Drawing.Size(81, 25)
        Me.ButtonCancel.TabIndex = 3
        Me.ButtonCancel.Text = "キャンセル"
        Me.ButtonCancel.UseVisualStyleBackColor = True
        '
        'lblBookCondition
        '
        Me.lblBookCondition.AutoSize = True
        Me.lblBookCondition.Location = New System.Drawing.Point(12, 240)
        Me.lblBookCondition.Name = "lblBookCondition"
        Me.lblBookCondition.Size = New System.Drawing.Size(91, 12)
        Me.lblBookCondition.TabIndex = 4
        Me.lblBookCondition.Text = "lblBookCondition"
        Me.lblBookCondition.Visible = False
        '
        'ButtonShowBeforeVal
        '
        Me.ButtonShowBeforeVal.AutoSize = True
        Me.ButtonShowBeforeVal.BackColor = System.Drawing.SystemColors.Control
        Me.ButtonShowBeforeVal.Cursor = System.Windows.Forms.Cursors.Default
        Me.ButtonShowBeforeVal.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ButtonShowBeforeVal.Location = New System.Drawing.Point(116, 209)
        Me.ButtonShowBeforeVal.Name = "ButtonShowBeforeVal"
        Me.ButtonShowBeforeVal.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ButtonShowBeforeVal.Size = New System.Drawing.Size(212, 25)
        Me.ButtonShowBeforeVal.TabIndex = 5
        Me.ButtonShowBeforeVal.Text = "上書き前の代価表を表示（参考情報）"
        Me.ButtonShowBeforeVal.UseVisualStyleBackColor = True
        '
        'picScrollBase
        '
        Me.picScrollBase.Location = New System.Drawing.Point(0, 0)
        Me.picScrollBase.Name = "picScrollBase"
        Me.picScrollBase.Size = New System.Drawing.Size(328, 203)
        Me.picScrollBase.TabIndex = 6
        '
        'lblSanko
        '
        Me.lblSanko.AutoSize = True
        Me.lblSanko.Location = New System.Drawing.Point(12, 225)
        Me.lblSanko.Name = "lblSanko"
        Me.lblSanko.Size = New System.Drawing.Size(205, 12)
        Me.lblSanko.TabIndex = 7
        Me.lblSanko.Text = "設計書に記載されていた条件（参考情報）"
        Me.lblSanko.Visible = False
        '
        'lblLine
        '
        Me.lblLine.BackColor = System.Drawing.SystemColors.ControlDark
        Me.lblLine.Location = New System.Drawing.Point(12, 210)
        Me.lblLine.Name = "lblLine"
        Me.lblLine.Size = New System.Drawing.Size(57, 1)
        Me.lblLine.TabIndex = 8
        Me.lblLine.Visible = False
        '
        'FormPackageSpe
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.ButtonCancel
        Me.ClientSize = New System.Drawing.Size(340, 277)
        Me.Controls.Add(Me.lblLine)
        Me.Controls.Add(Me.picScrollBase)
        Me.Controls.Add(Me.ButtonShowBeforeVal)
        Me.Controls.Add(Me.lblBookCondition)
        Me.Controls.Add(Me.ButtonOK)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.lblSanko)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormPackageSpe"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "施工パッケージ型"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Private WithEvents ButtonOK As System.Windows.Forms.Button
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents lblBookCondition As System.Windows.Forms.Label
    Private WithEvents ButtonShowBeforeVal As System.Windows.Forms.Button
    Friend WithEvents picScrollBase As System.Windows.Forms.Panel
    Private WithEvents lblSanko As Label
    Private WithEvents lblLine As Label
    Friend WithEvents ToolTip1 As ToolTip
End Class
