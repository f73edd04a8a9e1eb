<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UserTextBox
    Inherits System.Windows.Forms.UserControl

    'UserControl は dispose をオーバーライドしてコンポーネントの一覧をクリーンアップします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.cmdHide = New System.Windows.Forms.Button()
        Me.txt2 = New System.Windows.Forms.TextBox()
        Me.txt1 = New System.Windows.Forms.TextBox()
        Me.txt0 = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'cmdHide
        '
        Me.cmdHide.BackColor = System.Drawing.SystemColors.Control
        Me.cmdHide.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdHide.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdHide.Location = New System.Drawing.Point(166, 44)
        Me.cmdHide.Name = "cmdHide"
        Me.cmdHide.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdHide.Size = New System.Drawing.Size(24, 26)
        Me.cmdHide.TabIndex = 3
        Me.cmdHide.Text = "×"
        Me.cmdHide.UseVisualStyleBackColor = True
        Me.cmdHide.Visible = False
        '
        'txt2
        '
        Me.txt2.AcceptsReturn = True
        Me.txt2.BackColor = System.Drawing.SystemColors.Window
        Me.txt2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txt2.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txt2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txt2.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.txt2.Location = New System.Drawing.Point(0, 24)
        Me.txt2.MaxLength = 0
        Me.txt2.Multiline = True
        Me.txt2.Name = "txt2"
        Me.txt2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txt2.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txt2.Size = New System.Drawing.Size(135, 47)
        Me.txt2.TabIndex = 2
        '
        'txt1
        '
        Me.txt1.AcceptsReturn = True
        Me.txt1.BackColor = System.Drawing.SystemColors.Window
        Me.txt1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txt1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txt1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txt1.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.txt1.Location = New System.Drawing.Point(120, 0)
        Me.txt1.MaxLength = 0
        Me.txt1.Name = "txt1"
        Me.txt1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txt1.Size = New System.Drawing.Size(117, 19)
        Me.txt1.TabIndex = 1
        '
        'txt0
        '
        Me.txt0.AcceptsReturn = True
        Me.txt0.BackColor = System.Drawing.SystemColors.Window
        Me.txt0.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txt0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txt0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txt0.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.txt0.Location = New System.Drawing.Point(0, 0)
        Me.txt0.MaxLength = 0
        Me.txt0.Name = "txt0"
        Me.txt0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txt0.Size = New System.Drawing.Size(117, 19)
        Me.txt0.TabIndex = 0
        '
        'UserTextBox
        '
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.Controls.Add(Me.cmdHide)
        Me.Controls.Add(Me.txt2)
        Me.Controls.Add(Me.txt1)
        Me.Controls.Add(Me.txt0)
        Me.Name = "UserTextBox"
        Me.Size = New System.Drawing.Size(238, 86)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents cmdHide As System.Windows.Forms.Button
    Private WithEvents txt2 As System.Windows.Forms.TextBox
    Private WithEvents txt1 As System.Windows.Forms.TextBox
    Private WithEvents txt0 As System.Windows.Forms.TextBox

End Class
