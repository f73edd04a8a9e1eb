<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormTargetFile1
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not (components Is Nothing) Then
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormTargetFile1))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.chkKousyu = New System.Windows.Forms.CheckBox()
        Me.chkExp = New System.Windows.Forms.CheckBox()
        Me.chkSet = New System.Windows.Forms.CheckBox()
        Me.chkCov = New System.Windows.Forms.CheckBox()
        Me.chkVal = New System.Windows.Forms.CheckBox()
        Me.chkPlantManure = New System.Windows.Forms.CheckBox()
        Me.chkCri = New System.Windows.Forms.CheckBox()
        Me.cmdMove1 = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdMove0 = New System.Windows.Forms.Button()
        Me.chkFind = New System.Windows.Forms.CheckBox()
        Me.chkPlantBugakari = New System.Windows.Forms.CheckBox()
        Me.lblMsg = New System.Windows.Forms.Label()
        Me.lbl = New System.Windows.Forms.Label()
        Me.lblLine1 = New System.Windows.Forms.Label()
        Me.lblLine0 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'chkKousyu
        '
        Me.chkKousyu.AutoSize = True
        Me.chkKousyu.BackColor = System.Drawing.SystemColors.Control
        Me.chkKousyu.Checked = True
        Me.chkKousyu.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkKousyu.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkKousyu.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkKousyu.Location = New System.Drawing.Point(38, 194)
        Me.chkKousyu.Name = "chkKousyu"
        Me.chkKousyu.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkKousyu.Size = New System.Drawing.Size(211, 16)
        Me.chkKousyu.TabIndex = 8
        Me.chkKousyu.Text = "工種名データ　（すべての工種名データ）"
        Me.chkKousyu.UseVisualStyleBackColor = True
        '
        'chkExp
        '
        Me.chkExp.AutoSize = True
        Me.chkExp.BackColor = System.Drawing.SystemColors.Control
        Me.chkExp.Checked = True
        Me.chkExp.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkExp.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkExp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkExp.Location = New System.Drawing.Point(38, 103)
        Me.chkExp.Name = "chkExp"
        Me.chkExp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkExp.Size = New System.Drawing.Size(366, 16)
        Me.chkExp.TabIndex = 4
        Me.chkExp.Text = "経費データ　（経費の用語、経費関連の設定、ユーザー設定等のデータ）"
        Me.chkExp.UseVisualStyleBackColor = True
        '
        'chkSet
        '
        Me.chkSet.AutoSize = True
        Me.chkSet.BackColor = System.Drawing.SystemColors.Control
        Me.chkSet.Checked = True
        Me.chkSet.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkSet.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkSet.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkSet.Location = New System.Drawing.Point(38, 126)
        Me.chkSet.Name = "chkSet"
        Me.chkSet.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkSet.Size = New System.Drawing.Size(393, 16)
        Me.chkSet.TabIndex = 5
        Me.chkSet.Text = "設定データ　（書類環境、代価単価環境、その他環境、宛先一覧等のデータ）"
        Me.chkSet.UseVisualStyleBackColor = True
        '
        'chkCov
        '
        Me.chkCov.AutoSize = True
        Me.chkCov.BackColor = System.Drawing.SystemColors.Control
        Me.chkCov.Checked = True
        Me.chkCov.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkCov.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkCov.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkCov.Location = New System.Drawing.Point(38, 80)
        Me.chkCov.Name = "chkCov"
        Me.chkCov.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkCov.Size = New System.Drawing.Size(226, 16)
        Me.chkCov.TabIndex = 3
        Me.chkCov.Text = "表紙データ　（印刷帳票のレイアウトデータ）"
        Me.chkCov.UseVisualStyleBackColor = True
        '
        'chkVal
        '
        Me.chkVal.AutoSize = True
        Me.chkVal.BackColor = System.Drawing.SystemColors.Control
        Me.chkVal.Checked = True
        Me.chkVal.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkVal.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkVal.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkVal.Location = New System.Drawing.Point(38, 171)
        Me.chkVal.Name = "chkVal"
        Me.chkVal.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkVal.Size = New System.Drawing.Size(270, 16)
        Me.chkVal.TabIndex = 7
        Me.chkVal.Text = "代価データ　（ユーザーが追加・変更した代価データ）"
        Me.chkVal.UseVisualStyleBackColor = True
        '
        'chkPlantManure
        '
        Me.chkPlantManure.AutoSize = True
        Me.chkPlantManure.BackColor = System.Drawing.SystemColors.Control
        Me.chkPlantManure.Checked = True
        Me.chkPlantManure.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkPlantManure.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkPlantManure.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkPlantManure.Location = New System.Drawing.Point(38, 240)
        Me.chkPlantManure.Name = "chkPlantManure"
        Me.chkPlantManure.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkPlantManure.Size = New System.Drawing.Size(248, 16)
        Me.chkPlantManure.TabIndex = 10
        Me.chkPlantManure.Text = "改良材データ　（すべての改良材パターンデータ）"
        Me.chkPlantManure.UseVisualStyleBackColor = True
        '
        'chkCri
        '
        Me.chkCri.AutoSize = True
        Me.chkCri.BackColor = System.Drawing.SystemColors.Control
        Me.chkCri.Checked = True
        Me.chkCri.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkCri.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkCri.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkCri.Location = New System.Drawing.Point(38, 149)
        Me.chkCri.Name = "chkCri"
        Me.chkCri.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkCri.Size = New System.Drawing.Size(270, 16)
        Me.chkCri.TabIndex = 6
        Me.chkCri.Text = "単価データ　（ユーザーが追加・変更した単価データ）"
        Me.chkCri.UseVisualStyleBackColor = True
        '
        'cmdMove1
        '
        Me.cmdMove1.BackColor = System.Drawing.SystemColors.Control
        Me.cmdMove1.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdMove1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdMove1.Location = New System.Drawing.Point(128, 308)
        Me.cmdMove1.Name = "cmdMove1"
        Me.cmdMove1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdMove1.Size = New System.Drawing.Size(80, 30)
        Me.cmdMove1.TabIndex = 0
        Me.cmdMove1.Tag = "NEXT"
        Me.cmdMove1.Text = "$"
        Me.cmdMove1.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(360, 308)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(80, 30)
        Me.cmdCancel.TabIndex = 2
        Me.cmdCancel.Text = "中止(&C)"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdMove0
        '
        Me.cmdMove0.BackColor = System.Drawing.SystemColors.Control
        Me.cmdMove0.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdMove0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdMove0.Location = New System.Drawing.Point(28, 308)
        Me.cmdMove0.Name = "cmdMove0"
        Me.cmdMove0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdMove0.Size = New System.Drawing.Size(80, 30)
        Me.cmdMove0.TabIndex = 1
        Me.cmdMove0.Tag = "BACK"
        Me.cmdMove0.Text = "戻る(&B)"
        Me.cmdMove0.UseVisualStyleBackColor = True
        '
        'chkFind
        '
        Me.chkFind.AutoSize = True
        Me.chkFind.BackColor = System.Drawing.SystemColors.Control
        Me.chkFind.Checked = True
        Me.chkFind.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkFind.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkFind.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkFind.Location = New System.Drawing.Point(38, 217)
        Me.chkFind.Name = "chkFind"
        Me.chkFind.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkFind.Size = New System.Drawing.Size(342, 16)
        Me.chkFind.TabIndex = 9
        Me.chkFind.Text = "関連語句データ　（ユーザーが追加・変更した検索関連語句データ）"
        Me.chkFind.UseVisualStyleBackColor = True
        '
        'chkPlantBugakari
        '
        Me.chkPlantBugakari.AutoSize = True
        Me.chkPlantBugakari.BackColor = System.Drawing.SystemColors.Control
        Me.chkPlantBugakari.Checked = True
        Me.chkPlantBugakari.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkPlantBugakari.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkPlantBugakari.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkPlantBugakari.Location = New System.Drawing.Point(38, 262)
        Me.chkPlantBugakari.Name = "chkPlantBugakari"
        Me.chkPlantBugakari.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkPlantBugakari.Size = New System.Drawing.Size(284, 16)
        Me.chkPlantBugakari.TabIndex = 11
        Me.chkPlantBugakari.Text = "植栽歩掛表データ　（植栽歩掛表のユーザ設定データ）"
        Me.chkPlantBugakari.UseVisualStyleBackColor = True
        '
        'lblMsg
        '
        Me.lblMsg.AutoSize = True
        Me.lblMsg.BackColor = System.Drawing.Color.Transparent
        Me.lblMsg.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblMsg.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblMsg.Location = New System.Drawing.Point(28, 40)
        Me.lblMsg.Name = "lblMsg"
        Me.lblMsg.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblMsg.Size = New System.Drawing.Size(335, 24)
        Me.lblMsg.TabIndex = 13
        Me.lblMsg.Text = "引き継ぎたいデータにチェックをつけてください。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "引き継がれたデータは□年度フォルダ内のデータベースに保存され" & _
    "ます。"
        '
        'lbl
        '
        Me.lbl.AutoSize = True
        Me.lbl.BackColor = System.Drawing.Color.Transparent
        Me.lbl.Cursor = System.Windows.Forms.Cursors.Default
        Me.lbl.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lbl.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbl.Location = New System.Drawing.Point(12, 12)
        Me.lbl.Name = "lbl"
        Me.lbl.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbl.Size = New System.Drawing.Size(106, 12)
        Me.lbl.TabIndex = 12
        Me.lbl.Text = "引継データの選択"
        '
        'lblLine1
        '
        Me.lblLine1.BackColor = System.Drawing.Color.White
        Me.lblLine1.Location = New System.Drawing.Point(16, 297)
        Me.lblLine1.Name = "lblLine1"
        Me.lblLine1.Size = New System.Drawing.Size(436, 1)
        Me.lblLine1.TabIndex = 31
        '
        'lblLine0
        '
        Me.lblLine0.BackColor = System.Drawing.SystemColors.ControlDark
        Me.lblLine0.Location = New System.Drawing.Point(16, 296)
        Me.lblLine0.Name = "lblLine0"
        Me.lblLine0.Size = New System.Drawing.Size(436, 1)
        Me.lblLine0.TabIndex = 30
        '
        'FormTargetFile1
        '
        Me.AcceptButton = Me.cmdMove1
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(470, 350)
        Me.Controls.Add(Me.lblLine1)
        Me.Controls.Add(Me.lblLine0)
        Me.Controls.Add(Me.chkKousyu)
        Me.Controls.Add(Me.chkExp)
        Me.Controls.Add(Me.chkSet)
        Me.Controls.Add(Me.chkCov)
        Me.Controls.Add(Me.chkVal)
        Me.Controls.Add(Me.chkPlantManure)
        Me.Controls.Add(Me.chkCri)
        Me.Controls.Add(Me.cmdMove1)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdMove0)
        Me.Controls.Add(Me.chkFind)
        Me.Controls.Add(Me.chkPlantBugakari)
        Me.Controls.Add(Me.lblMsg)
        Me.Controls.Add(Me.lbl)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(2, 28)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormTargetFile1"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "データの引き継ぎ"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents lblLine1 As System.Windows.Forms.Label
    Private WithEvents lblLine0 As System.Windows.Forms.Label
    Private WithEvents ToolTip1 As ToolTip
    Private WithEvents chkKousyu As CheckBox
    Private WithEvents chkExp As CheckBox
    Private WithEvents chkSet As CheckBox
    Private WithEvents chkCov As CheckBox
    Private WithEvents chkVal As CheckBox
    Private WithEvents chkPlantManure As CheckBox
    Private WithEvents chkCri As CheckBox
    Private WithEvents cmdMove1 As Button
    Private WithEvents cmdCancel As Button
    Private WithEvents cmdMove0 As Button
    Private WithEvents chkFind As CheckBox
    Private WithEvents chkPlantBugakari As CheckBox
    Private WithEvents lblMsg As Label
    Private WithEvents lbl As Label
End Class
