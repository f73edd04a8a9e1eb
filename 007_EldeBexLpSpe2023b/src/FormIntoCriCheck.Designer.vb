<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormIntoCriCheck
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

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.GridCriSelected = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.LabelTitle = New System.Windows.Forms.Label()
        Me.RadioSelected = New System.Windows.Forms.RadioButton()
        Me.LabelSelected = New System.Windows.Forms.Label()
        Me.LabelSelectedCri = New System.Windows.Forms.Label()
        Me.LabelEditedCri = New System.Windows.Forms.Label()
        Me.LabelEdited = New System.Windows.Forms.Label()
        Me.RadioEdited = New System.Windows.Forms.RadioButton()
        Me.GridCriEdited = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.ButtonOK = New System.Windows.Forms.Button()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        CType(Me.GridCriSelected, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridCriEdited, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GridCriSelected
        '
        Me.GridCriSelected.AllowEditing = False
        Me.GridCriSelected.ColumnInfo = "5,0,0,20,300,-1,Columns:"
        Me.GridCriSelected.HighLight = C1.Win.C1FlexGrid.HighLightEnum.Never
        Me.GridCriSelected.Location = New System.Drawing.Point(35, 134)
        Me.GridCriSelected.Name = "GridCriSelected"
        Me.GridCriSelected.Rows.Count = 2
        Me.GridCriSelected.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.GridCriSelected.Size = New System.Drawing.Size(396, 41)
        Me.GridCriSelected.TabIndex = 4
        '
        'LabelTitle
        '
        Me.LabelTitle.AutoSize = True
        Me.LabelTitle.Location = New System.Drawing.Point(20, 20)
        Me.LabelTitle.Name = "LabelTitle"
        Me.LabelTitle.Size = New System.Drawing.Size(362, 24)
        Me.LabelTitle.TabIndex = 0
        Me.LabelTitle.Text = "歩掛内で使用できる単位は「　」に指定されています。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "選択した単価の単位との相違があり" &
    "ますので、対処方法を選択してください。"
        '
        'RadioSelected
        '
        Me.RadioSelected.AutoSize = True
        Me.RadioSelected.Location = New System.Drawing.Point(18, 61)
        Me.RadioSelected.Name = "RadioSelected"
        Me.RadioSelected.Size = New System.Drawing.Size(169, 16)
        Me.RadioSelected.TabIndex = 1
        Me.RadioSelected.Text = "選択した単価データを使用する"
        Me.RadioSelected.UseVisualStyleBackColor = True
        '
        'LabelSelected
        '
        Me.LabelSelected.AutoSize = True
        Me.LabelSelected.Location = New System.Drawing.Point(33, 82)
        Me.LabelSelected.Name = "LabelSelected"
        Me.LabelSelected.Size = New System.Drawing.Size(255, 24)
        Me.LabelSelected.TabIndex = 2
        Me.LabelSelected.Text = "「基」と「個」のように単位が変わっても" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "単価をそのまま利用できる場合はコチラを選択します。"
        '
        'LabelSelectedCri
        '
        Me.LabelSelectedCri.AutoSize = True
        Me.LabelSelectedCri.Location = New System.Drawing.Point(33, 119)
        Me.LabelSelectedCri.Name = "LabelSelectedCri"
        Me.LabelSelectedCri.Size = New System.Drawing.Size(105, 12)
        Me.LabelSelectedCri.TabIndex = 3
        Me.LabelSelectedCri.Text = "選択した単価データ："
        '
        'LabelEditedCri
        '
        Me.LabelEditedCri.AutoSize = True
        Me.LabelEditedCri.Location = New System.Drawing.Point(33, 254)
        Me.LabelEditedCri.Name = "LabelEditedCri"
        Me.LabelEditedCri.Size = New System.Drawing.Size(129, 12)
        Me.LabelEditedCri.TabIndex = 7
        Me.LabelEditedCri.Text = "単位変換した単価データ："
        '
        'LabelEdited
        '
        Me.LabelEdited.AutoSize = True
        Me.LabelEdited.Location = New System.Drawing.Point(33, 217)
        Me.LabelEdited.Name = "LabelEdited"
        Me.LabelEdited.Size = New System.Drawing.Size(268, 24)
        Me.LabelEdited.TabIndex = 6
        Me.LabelEdited.Text = "上記の選択した単価データを参考に" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "指定された単位「　」に変換した単価を設定してください。"
        '
        'RadioEdited
        '
        Me.RadioEdited.AutoSize = True
        Me.RadioEdited.Location = New System.Drawing.Point(18, 196)
        Me.RadioEdited.Name = "RadioEdited"
        Me.RadioEdited.Size = New System.Drawing.Size(193, 16)
        Me.RadioEdited.TabIndex = 5
        Me.RadioEdited.Text = "単位変換した単価データを使用する"
        Me.RadioEdited.UseVisualStyleBackColor = True
        '
        'GridCriEdited
        '
        Me.GridCriEdited.AllowEditing = False
        Me.GridCriEdited.ColumnInfo = "5,0,0,20,300,-1,Columns:"
        Me.GridCriEdited.HighLight = C1.Win.C1FlexGrid.HighLightEnum.Never
        Me.GridCriEdited.Location = New System.Drawing.Point(35, 269)
        Me.GridCriEdited.Name = "GridCriEdited"
        Me.GridCriEdited.Rows.Count = 2
        Me.GridCriEdited.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.GridCriEdited.Size = New System.Drawing.Size(396, 41)
        Me.GridCriEdited.TabIndex = 8
        '
        'ButtonOK
        '
        Me.ButtonOK.BackColor = System.Drawing.SystemColors.Control
        Me.ButtonOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.ButtonOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ButtonOK.Location = New System.Drawing.Point(262, 322)
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ButtonOK.Size = New System.Drawing.Size(81, 25)
        Me.ButtonOK.TabIndex = 9
        Me.ButtonOK.Text = "OK"
        Me.ButtonOK.UseVisualStyleBackColor = True
        '
        'ButtonCancel
        '
        Me.ButtonCancel.BackColor = System.Drawing.SystemColors.Control
        Me.ButtonCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ButtonCancel.Location = New System.Drawing.Point(350, 322)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ButtonCancel.Size = New System.Drawing.Size(81, 25)
        Me.ButtonCancel.TabIndex = 10
        Me.ButtonCancel.Text = "キャンセル"
        Me.ButtonCancel.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(321, 254)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(110, 12)
        Me.Label1.TabIndex = 11
        Me.Label1.Text = "（単価のみ変更可能）"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'FormIntoCriCheck
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(451, 363)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ButtonOK)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.LabelEditedCri)
        Me.Controls.Add(Me.LabelEdited)
        Me.Controls.Add(Me.RadioEdited)
        Me.Controls.Add(Me.GridCriEdited)
        Me.Controls.Add(Me.LabelSelectedCri)
        Me.Controls.Add(Me.LabelSelected)
        Me.Controls.Add(Me.RadioSelected)
        Me.Controls.Add(Me.LabelTitle)
        Me.Controls.Add(Me.GridCriSelected)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "FormIntoCriCheck"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "選択した単価データの確認"
        CType(Me.GridCriSelected, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridCriEdited, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents ButtonOK As System.Windows.Forms.Button
    Private WithEvents ButtonCancel As System.Windows.Forms.Button
    Private WithEvents GridCriSelected As C1.Win.C1FlexGrid.C1FlexGrid
    Private WithEvents LabelTitle As System.Windows.Forms.Label
    Private WithEvents RadioSelected As System.Windows.Forms.RadioButton
    Private WithEvents LabelSelected As System.Windows.Forms.Label
    Private WithEvents LabelSelectedCri As System.Windows.Forms.Label
    Private WithEvents LabelEditedCri As System.Windows.Forms.Label
    Private WithEvents LabelEdited As System.Windows.Forms.Label
    Private WithEvents RadioEdited As System.Windows.Forms.RadioButton
    Private WithEvents GridCriEdited As C1.Win.C1FlexGrid.C1FlexGrid
    Private WithEvents Label1 As Label
End Class
