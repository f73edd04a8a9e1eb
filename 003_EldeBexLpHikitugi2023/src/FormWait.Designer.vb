<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FormWait
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If components IsNot Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormWait))
        Me.Group1 = New System.Windows.Forms.GroupBox()
        Me.LabelMessage0b = New System.Windows.Forms.Label()
        Me.ImageInst = New System.Windows.Forms.PictureBox()
        Me.LabelMessage0 = New System.Windows.Forms.Label()
        Me.LabelTitle = New System.Windows.Forms.Label()
        Me.LabelMessage1 = New System.Windows.Forms.Label()
        Me.LabelObi1 = New System.Windows.Forms.Label()
        Me.LabelObi0 = New System.Windows.Forms.Label()
        Me.Group1.SuspendLayout()
        CType(Me.ImageInst, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Group1
        '
        Me.Group1.BackColor = System.Drawing.SystemColors.Control
        Me.Group1.Controls.Add(Me.LabelMessage0b)
        Me.Group1.Controls.Add(Me.ImageInst)
        Me.Group1.Controls.Add(Me.LabelMessage0)
        Me.Group1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Group1.Location = New System.Drawing.Point(12, 32)
        Me.Group1.Name = "Group1"
        Me.Group1.Padding = New System.Windows.Forms.Padding(0)
        Me.Group1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Group1.Size = New System.Drawing.Size(353, 73)
        Me.Group1.TabIndex = 5
        Me.Group1.TabStop = False
        '
        'LabelMessage0b
        '
        Me.LabelMessage0b.BackColor = System.Drawing.Color.Transparent
        Me.LabelMessage0b.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelMessage0b.ForeColor = System.Drawing.SystemColors.WindowText
        Me.LabelMessage0b.Location = New System.Drawing.Point(68, 49)
        Me.LabelMessage0b.Name = "LabelMessage0b"
        Me.LabelMessage0b.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelMessage0b.Size = New System.Drawing.Size(277, 17)
        Me.LabelMessage0b.TabIndex = 7
        '
        'ImageInst
        '
        Me.ImageInst.Cursor = System.Windows.Forms.Cursors.Default
        Me.ImageInst.Image = CType(resources.GetObject("ImageInst.Image"), System.Drawing.Image)
        Me.ImageInst.Location = New System.Drawing.Point(20, 28)
        Me.ImageInst.Name = "ImageInst"
        Me.ImageInst.Size = New System.Drawing.Size(32, 32)
        Me.ImageInst.TabIndex = 0
        Me.ImageInst.TabStop = False
        '
        'LabelMessage0
        '
        Me.LabelMessage0.BackColor = System.Drawing.Color.Transparent
        Me.LabelMessage0.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelMessage0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.LabelMessage0.Location = New System.Drawing.Point(68, 32)
        Me.LabelMessage0.Name = "LabelMessage0"
        Me.LabelMessage0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelMessage0.Size = New System.Drawing.Size(277, 17)
        Me.LabelMessage0.TabIndex = 6
        Me.LabelMessage0.Text = "$"
        '
        'LabelTitle
        '
        Me.LabelTitle.BackColor = System.Drawing.Color.Transparent
        Me.LabelTitle.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelTitle.ForeColor = System.Drawing.SystemColors.WindowText
        Me.LabelTitle.Location = New System.Drawing.Point(12, 12)
        Me.LabelTitle.Name = "LabelTitle"
        Me.LabelTitle.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelTitle.Size = New System.Drawing.Size(357, 25)
        Me.LabelTitle.TabIndex = 7
        Me.LabelTitle.Text = "しばらくお待ちください..."
        '
        'LabelMessage1
        '
        Me.LabelMessage1.BackColor = System.Drawing.Color.Transparent
        Me.LabelMessage1.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelMessage1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.LabelMessage1.Location = New System.Drawing.Point(12, 120)
        Me.LabelMessage1.Name = "LabelMessage1"
        Me.LabelMessage1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelMessage1.Size = New System.Drawing.Size(353, 17)
        Me.LabelMessage1.TabIndex = 4
        Me.LabelMessage1.Text = "$"
        '
        'LabelObi1
        '
        Me.LabelObi1.BackColor = System.Drawing.Color.Blue
        Me.LabelObi1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LabelObi1.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelObi1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelObi1.Location = New System.Drawing.Point(12, 144)
        Me.LabelObi1.Name = "LabelObi1"
        Me.LabelObi1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelObi1.Size = New System.Drawing.Size(49, 21)
        Me.LabelObi1.TabIndex = 2
        '
        'LabelObi0
        '
        Me.LabelObi0.BackColor = System.Drawing.SystemColors.Control
        Me.LabelObi0.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LabelObi0.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelObi0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelObi0.Location = New System.Drawing.Point(12, 144)
        Me.LabelObi0.Name = "LabelObi0"
        Me.LabelObi0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelObi0.Size = New System.Drawing.Size(353, 21)
        Me.LabelObi0.TabIndex = 3
        '
        'FormWait
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(378, 181)
        Me.Text = "データの引継・復元"
        Me.ControlBox = False
        Me.Controls.Add(Me.Group1)
        Me.Controls.Add(Me.LabelTitle)
        Me.Controls.Add(Me.LabelMessage1)
        Me.Controls.Add(Me.LabelObi1)
        Me.Controls.Add(Me.LabelObi0)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(2, 28)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormWait"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Group1.ResumeLayout(False)
        CType(Me.ImageInst, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Private WithEvents ImageInst As System.Windows.Forms.PictureBox
    Private WithEvents LabelMessage0 As System.Windows.Forms.Label
    Private WithEvents Group1 As System.Windows.Forms.GroupBox
    Private WithEvents LabelTitle As System.Windows.Forms.Label
    Private WithEvents LabelMessage1 As System.Windows.Forms.Label
    Private WithEvents LabelObi1 As System.Windows.Forms.Label
    Private WithEvents LabelObi0 As System.Windows.Forms.Label
    Private WithEvents LabelMessage0b As System.Windows.Forms.Label


End Class
