<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormTargetDir
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormTargetDir))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.PanelHikitugi = New System.Windows.Forms.Panel()
        Me.PanelServer = New System.Windows.Forms.Panel()
        Me.CheckServer = New System.Windows.Forms.CheckBox()
        Me.LabelServerDir = New System.Windows.Forms.Label()
        Me.ListHikitugi = New System.Windows.Forms.ListBox()
        Me.ButtonDir = New System.Windows.Forms.Button()
        Me.LabelHikitugi = New System.Windows.Forms.Label()
        Me.LabelDir = New System.Windows.Forms.Label()
        Me.LabelDirTitle = New System.Windows.Forms.Label()
        Me.LabelHikitugiTitle = New System.Windows.Forms.Label()
        Me.LabelMsg = New System.Windows.Forms.Label()
        Me.ButtonSelectTarget = New System.Windows.Forms.Button()
        Me.PanelFukugen = New System.Windows.Forms.Panel()
        Me.ListFukugen = New System.Windows.Forms.ListBox()
        Me.LabelFukugen = New System.Windows.Forms.Label()
        Me.Label0 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.ButtonMove0 = New System.Windows.Forms.Button()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.ButtonMove1 = New System.Windows.Forms.Button()
        Me.LabelLine1 = New System.Windows.Forms.Label()
        Me.LabelLine0 = New System.Windows.Forms.Label()
        Me.PanelHikitugi.SuspendLayout()
        Me.PanelServer.SuspendLayout()
        Me.PanelFukugen.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelHikitugi
        '
        Me.PanelHikitugi.BackColor = System.Drawing.SystemColors.Control
        Me.PanelHikitugi.Controls.Add(Me.PanelServer)
        Me.PanelHikitugi.Controls.Add(Me.ListHikitugi)
        Me.PanelHikitugi.Controls.Add(Me.ButtonDir)
        Me.PanelHikitugi.Controls.Add(Me.LabelHikitugi)
        Me.PanelHikitugi.Controls.Add(Me.LabelDir)
        Me.PanelHikitugi.Controls.Add(Me.LabelDirTitle)
        Me.PanelHikitugi.Controls.Add(Me.LabelHikitugiTitle)
        Me.PanelHikitugi.Controls.Add(Me.LabelMsg)
        Me.PanelHikitugi.Cursor = System.Windows.Forms.Cursors.Default
        Me.PanelHikitugi.ForeColor = System.Drawing.SystemColors.ControlText
        Me.PanelHikitugi.Location = New System.Drawing.Point(12, 12)
        Me.PanelHikitugi.Name = "PanelHikitugi"
        Me.PanelHikitugi.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.PanelHikitugi.Size = New System.Drawing.Size(434, 273)
        Me.PanelHikitugi.TabIndex = 3
        Me.PanelHikitugi.Text = "1"
        '
        'PanelServer
        '
        Me.PanelServer.Controls.Add(Me.CheckServer)
        Me.PanelServer.Controls.Add(Me.LabelServerDir)
        Me.PanelServer.Location = New System.Drawing.Point(16, 116)
        Me.PanelServer.Name = "PanelServer"
        Me.PanelServer.Size = New System.Drawing.Size(409, 44)
        Me.PanelServer.TabIndex = 14
        '
        'CheckServer
        '
        Me.CheckServer.AutoSize = True
        Me.CheckServer.Location = New System.Drawing.Point(0, 0)
        Me.CheckServer.Name = "CheckServer"
        Me.CheckServer.Size = New System.Drawing.Size(352, 16)
        Me.CheckServer.TabIndex = 14
        Me.CheckServer.Text = "サーバー機のデータを引き継ぐ （単価データ、代価データ、経費データ）"
        Me.CheckServer.UseVisualStyleBackColor = True
        '
        'LabelServerDir
        '
        Me.LabelServerDir.BackColor = System.Drawing.SystemColors.Control
        Me.LabelServerDir.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LabelServerDir.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelServerDir.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelServerDir.Location = New System.Drawing.Point(0, 21)
        Me.LabelServerDir.Name = "LabelServerDir"
        Me.LabelServerDir.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelServerDir.Size = New System.Drawing.Size(365, 20)
        Me.LabelServerDir.TabIndex = 13
        Me.LabelServerDir.Text = "C:\VelmeMex\Land####\File\□年度\"
        '
        'ListHikitugi
        '
        Me.ListHikitugi.BackColor = System.Drawing.SystemColors.Window
        Me.ListHikitugi.Cursor = System.Windows.Forms.Cursors.Default
        Me.ListHikitugi.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ListHikitugi.ItemHeight = 12
        Me.ListHikitugi.Location = New System.Drawing.Point(16, 188)
        Me.ListHikitugi.Name = "ListHikitugi"
        Me.ListHikitugi.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ListHikitugi.Size = New System.Drawing.Size(185, 64)
        Me.ListHikitugi.TabIndex = 12
        '
        'ButtonDir
        '
        Me.ButtonDir.BackColor = System.Drawing.SystemColors.Control
        Me.ButtonDir.Cursor = System.Windows.Forms.Cursors.Default
        Me.ButtonDir.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ButtonDir.Location = New System.Drawing.Point(384, 79)
        Me.ButtonDir.Name = "ButtonDir"
        Me.ButtonDir.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ButtonDir.Size = New System.Drawing.Size(41, 26)
        Me.ButtonDir.TabIndex = 9
        Me.ButtonDir.Text = "..."
        Me.ButtonDir.UseVisualStyleBackColor = True
        '
        'LabelHikitugi
        '
        Me.LabelHikitugi.AutoSize = True
        Me.LabelHikitugi.BackColor = System.Drawing.Color.Transparent
        Me.LabelHikitugi.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelHikitugi.ForeColor = System.Drawing.SystemColors.WindowText
        Me.LabelHikitugi.Location = New System.Drawing.Point(16, 172)
        Me.LabelHikitugi.Name = "LabelHikitugi"
        Me.LabelHikitugi.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelHikitugi.Size = New System.Drawing.Size(363, 12)
        Me.LabelHikitugi.TabIndex = 13
        Me.LabelHikitugi.Text = "旧バージョンのデータが複数存在します。どちらを引き継ぐか選択してください。"
        '
        'LabelDir
        '
        Me.LabelDir.BackColor = System.Drawing.SystemColors.Control
        Me.LabelDir.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LabelDir.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelDir.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelDir.Location = New System.Drawing.Point(16, 83)
        Me.LabelDir.Name = "LabelDir"
        Me.LabelDir.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelDir.Size = New System.Drawing.Size(365, 20)
        Me.LabelDir.TabIndex = 11
        Me.LabelDir.Text = "C:\VelmeMex\Land####\File\□年度\"
        '
        'LabelDirTitle
        '
        Me.LabelDirTitle.AutoSize = True
        Me.LabelDirTitle.BackColor = System.Drawing.Color.Transparent
        Me.LabelDirTitle.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelDirTitle.ForeColor = System.Drawing.SystemColors.WindowText
        Me.LabelDirTitle.Location = New System.Drawing.Point(16, 67)
        Me.LabelDirTitle.Name = "LabelDirTitle"
        Me.LabelDirTitle.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelDirTitle.Size = New System.Drawing.Size(191, 12)
        Me.LabelDirTitle.TabIndex = 10
        Me.LabelDirTitle.Text = "旧バージョンのフォルダを指定してください"
        '
        'LabelHikitugiTitle
        '
        Me.LabelHikitugiTitle.BackColor = System.Drawing.Color.Transparent
        Me.LabelHikitugiTitle.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelHikitugiTitle.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelHikitugiTitle.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelHikitugiTitle.Location = New System.Drawing.Point(0, 0)
        Me.LabelHikitugiTitle.Name = "LabelHikitugiTitle"
        Me.LabelHikitugiTitle.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelHikitugiTitle.Size = New System.Drawing.Size(149, 17)
        Me.LabelHikitugiTitle.TabIndex = 5
        Me.LabelHikitugiTitle.Text = "引継元の選択"
        '
        'LabelMsg
        '
        Me.LabelMsg.AutoSize = True
        Me.LabelMsg.BackColor = System.Drawing.Color.Transparent
        Me.LabelMsg.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelMsg.ForeColor = System.Drawing.SystemColors.WindowText
        Me.LabelMsg.Location = New System.Drawing.Point(16, 28)
        Me.LabelMsg.Name = "LabelMsg"
        Me.LabelMsg.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelMsg.Size = New System.Drawing.Size(321, 24)
        Me.LabelMsg.TabIndex = 4
        Me.LabelMsg.Text = "旧バージョン(見積ランド2000～####)から" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "表紙・設定・経費・単価・代価の各データを引き継ぐことができます。"
        '
        'ButtonSelectTarget
        '
        Me.ButtonSelectTarget.BackColor = System.Drawing.SystemColors.Control
        Me.ButtonSelectTarget.Cursor = System.Windows.Forms.Cursors.Default
        Me.ButtonSelectTarget.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ButtonSelectTarget.Location = New System.Drawing.Point(233, 308)
        Me.ButtonSelectTarget.Name = "ButtonSelectTarget"
        Me.ButtonSelectTarget.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ButtonSelectTarget.Size = New System.Drawing.Size(116, 30)
        Me.ButtonSelectTarget.TabIndex = 30
        Me.ButtonSelectTarget.Tag = "NEXT"
        Me.ButtonSelectTarget.Text = "引き継ぎ先の選択"
        Me.ButtonSelectTarget.UseVisualStyleBackColor = True
        '
        'PanelFukugen
        '
        Me.PanelFukugen.BackColor = System.Drawing.SystemColors.Control
        Me.PanelFukugen.Controls.Add(Me.ListFukugen)
        Me.PanelFukugen.Controls.Add(Me.LabelFukugen)
        Me.PanelFukugen.Controls.Add(Me.Label0)
        Me.PanelFukugen.Controls.Add(Me.Label3)
        Me.PanelFukugen.Cursor = System.Windows.Forms.Cursors.Default
        Me.PanelFukugen.ForeColor = System.Drawing.SystemColors.ControlText
        Me.PanelFukugen.Location = New System.Drawing.Point(12, 12)
        Me.PanelFukugen.Name = "PanelFukugen"
        Me.PanelFukugen.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.PanelFukugen.Size = New System.Drawing.Size(434, 253)
        Me.PanelFukugen.TabIndex = 6
        '
        'ListFukugen
        '
        Me.ListFukugen.BackColor = System.Drawing.SystemColors.Window
        Me.ListFukugen.Cursor = System.Windows.Forms.Cursors.Default
        Me.ListFukugen.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ListFukugen.ItemHeight = 12
        Me.ListFukugen.Location = New System.Drawing.Point(20, 96)
        Me.ListFukugen.Name = "ListFukugen"
        Me.ListFukugen.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ListFukugen.Size = New System.Drawing.Size(185, 64)
        Me.ListFukugen.TabIndex = 14
        '
        'LabelFukugen
        '
        Me.LabelFukugen.AutoSize = True
        Me.LabelFukugen.BackColor = System.Drawing.Color.Transparent
        Me.LabelFukugen.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelFukugen.ForeColor = System.Drawing.SystemColors.WindowText
        Me.LabelFukugen.Location = New System.Drawing.Point(20, 80)
        Me.LabelFukugen.Name = "LabelFukugen"
        Me.LabelFukugen.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelFukugen.Size = New System.Drawing.Size(344, 12)
        Me.LabelFukugen.TabIndex = 15
        Me.LabelFukugen.Text = "復元元のデータが複数存在します。どちらを復元するか選択してください。"
        '
        'Label0
        '
        Me.Label0.BackColor = System.Drawing.Color.Transparent
        Me.Label0.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label0.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label0.Location = New System.Drawing.Point(0, 0)
        Me.Label0.Name = "Label0"
        Me.Label0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label0.Size = New System.Drawing.Size(149, 17)
        Me.Label0.TabIndex = 8
        Me.Label0.Text = "復元元の選択"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label3.Location = New System.Drawing.Point(20, 28)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(345, 36)
        Me.Label3.TabIndex = 7
        Me.Label3.Text = "インストールする際、既存の表紙・設定・経費・単価・代価の各データは、" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "自動的にバックアップが作成されます。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "バックアップされたデータを復元します。"
        '
        'ButtonMove0
        '
        Me.ButtonMove0.BackColor = System.Drawing.SystemColors.Control
        Me.ButtonMove0.Cursor = System.Windows.Forms.Cursors.Default
        Me.ButtonMove0.Enabled = False
        Me.ButtonMove0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ButtonMove0.Location = New System.Drawing.Point(28, 308)
        Me.ButtonMove0.Name = "ButtonMove0"
        Me.ButtonMove0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ButtonMove0.Size = New System.Drawing.Size(80, 30)
        Me.ButtonMove0.TabIndex = 1
        Me.ButtonMove0.Tag = "BACK"
        Me.ButtonMove0.Text = "戻る(&B)"
        Me.ButtonMove0.UseVisualStyleBackColor = True
        '
        'ButtonCancel
        '
        Me.ButtonCancel.BackColor = System.Drawing.SystemColors.Control
        Me.ButtonCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ButtonCancel.Location = New System.Drawing.Point(360, 308)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ButtonCancel.Size = New System.Drawing.Size(80, 30)
        Me.ButtonCancel.TabIndex = 2
        Me.ButtonCancel.Text = "中止(&C)"
        Me.ButtonCancel.UseVisualStyleBackColor = True
        '
        'ButtonMove1
        '
        Me.ButtonMove1.BackColor = System.Drawing.SystemColors.Control
        Me.ButtonMove1.Cursor = System.Windows.Forms.Cursors.Default
        Me.ButtonMove1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ButtonMove1.Location = New System.Drawing.Point(128, 308)
        Me.ButtonMove1.Name = "ButtonMove1"
        Me.ButtonMove1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ButtonMove1.Size = New System.Drawing.Size(80, 30)
        Me.ButtonMove1.TabIndex = 0
        Me.ButtonMove1.Tag = "NEXT"
        Me.ButtonMove1.Text = "$"
        Me.ButtonMove1.UseVisualStyleBackColor = True
        '
        'LabelLine1
        '
        Me.LabelLine1.BackColor = System.Drawing.Color.White
        Me.LabelLine1.Location = New System.Drawing.Point(16, 297)
        Me.LabelLine1.Name = "LabelLine1"
        Me.LabelLine1.Size = New System.Drawing.Size(436, 1)
        Me.LabelLine1.TabIndex = 29
        '
        'LabelLine0
        '
        Me.LabelLine0.BackColor = System.Drawing.SystemColors.ControlDark
        Me.LabelLine0.Location = New System.Drawing.Point(16, 296)
        Me.LabelLine0.Name = "LabelLine0"
        Me.LabelLine0.Size = New System.Drawing.Size(436, 1)
        Me.LabelLine0.TabIndex = 28
        '
        'FormTargetDir
        '
        Me.AcceptButton = Me.ButtonMove1
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.ButtonCancel
        Me.ClientSize = New System.Drawing.Size(470, 350)
        Me.Controls.Add(Me.PanelHikitugi)
        Me.Controls.Add(Me.ButtonSelectTarget)
        Me.Controls.Add(Me.LabelLine1)
        Me.Controls.Add(Me.LabelLine0)
        Me.Controls.Add(Me.ButtonMove0)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.ButtonMove1)
        Me.Controls.Add(Me.PanelFukugen)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(2, 28)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormTargetDir"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "1"
        Me.PanelHikitugi.ResumeLayout(False)
        Me.PanelHikitugi.PerformLayout()
        Me.PanelServer.ResumeLayout(False)
        Me.PanelServer.PerformLayout()
        Me.PanelFukugen.ResumeLayout(False)
        Me.PanelFukugen.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents LabelLine1 As System.Windows.Forms.Label
    Private WithEvents LabelLine0 As System.Windows.Forms.Label
    Private WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Private WithEvents ListHikitugi As System.Windows.Forms.ListBox
    Private WithEvents ButtonDir As System.Windows.Forms.Button
    Private WithEvents LabelHikitugi As System.Windows.Forms.Label
    Private WithEvents LabelDir As System.Windows.Forms.Label
    Private WithEvents LabelDirTitle As System.Windows.Forms.Label
    Private WithEvents LabelHikitugiTitle As System.Windows.Forms.Label
    Private WithEvents LabelMsg As System.Windows.Forms.Label
    Private WithEvents PanelHikitugi As System.Windows.Forms.Panel
    Private WithEvents ListFukugen As System.Windows.Forms.ListBox
    Private WithEvents LabelFukugen As System.Windows.Forms.Label
    Private WithEvents Label0 As System.Windows.Forms.Label
    Private WithEvents Label3 As System.Windows.Forms.Label
    Private WithEvents PanelFukugen As System.Windows.Forms.Panel
    Private WithEvents ButtonMove0 As System.Windows.Forms.Button
    Private WithEvents ButtonCancel As System.Windows.Forms.Button
    Private WithEvents ButtonMove1 As System.Windows.Forms.Button
    Private WithEvents ButtonSelectTarget As Button
    Friend WithEvents PanelServer As Panel
    Friend WithEvents CheckServer As CheckBox
    Private WithEvents LabelServerDir As Label
End Class
