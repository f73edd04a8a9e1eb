<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormCombine2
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormCombine2))
        Me.cmdNext = New System.Windows.Forms.Button()
        Me.cmdBack = New System.Windows.Forms.Button()
        Me.lblLine = New System.Windows.Forms.Label()
        Me.lblStandard = New System.Windows.Forms.Label()
        Me.lblExplain1 = New System.Windows.Forms.Label()
        Me.cboStandard = New System.Windows.Forms.ComboBox()
        Me.gridData = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.cmdCancel = New System.Windows.Forms.Button()
        CType(Me.gridData, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdNext
        '
        Me.cmdNext.Location = New System.Drawing.Point(93, 292)
        Me.cmdNext.Name = "cmdNext"
        Me.cmdNext.Size = New System.Drawing.Size(75, 30)
        Me.cmdNext.TabIndex = 0
        Me.cmdNext.Text = "作成開始"
        Me.cmdNext.UseVisualStyleBackColor = True
        '
        'cmdBack
        '
        Me.cmdBack.Location = New System.Drawing.Point(12, 292)
        Me.cmdBack.Name = "cmdBack"
        Me.cmdBack.Size = New System.Drawing.Size(75, 30)
        Me.cmdBack.TabIndex = 1
        Me.cmdBack.Text = "戻る"
        Me.cmdBack.UseVisualStyleBackColor = True
        '
        'lblLine
        '
        Me.lblLine.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblLine.Location = New System.Drawing.Point(11, 280)
        Me.lblLine.Name = "lblLine"
        Me.lblLine.Size = New System.Drawing.Size(570, 1)
        Me.lblLine.TabIndex = 18
        '
        'lblStandard
        '
        Me.lblStandard.AutoSize = True
        Me.lblStandard.Location = New System.Drawing.Point(19, 46)
        Me.lblStandard.Name = "lblStandard"
        Me.lblStandard.Size = New System.Drawing.Size(145, 12)
        Me.lblStandard.TabIndex = 19
        Me.lblStandard.Text = "基本になる歩掛・経費データ："
        '
        'lblExplain1
        '
        Me.lblExplain1.AutoSize = True
        Me.lblExplain1.Location = New System.Drawing.Point(12, 20)
        Me.lblExplain1.Name = "lblExplain1"
        Me.lblExplain1.Size = New System.Drawing.Size(376, 12)
        Me.lblExplain1.TabIndex = 20
        Me.lblExplain1.Text = "基本になる歩掛・経費データを選択して、各データの取得元を設定してください。"
        '
        'cboStandard
        '
        Me.cboStandard.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboStandard.FormattingEnabled = True
        Me.cboStandard.Location = New System.Drawing.Point(170, 43)
        Me.cboStandard.Name = "cboStandard"
        Me.cboStandard.Size = New System.Drawing.Size(245, 20)
        Me.cboStandard.TabIndex = 21
        '
        'gridData
        '
        Me.gridData.ColumnInfo = "3,0,0,0,0,90,Columns:"
        Me.gridData.DrawMode = C1.Win.C1FlexGrid.DrawModeEnum.OwnerDraw
        Me.gridData.ExtendLastCol = True
        Me.gridData.HighLight = C1.Win.C1FlexGrid.HighLightEnum.WithFocus
        Me.gridData.Location = New System.Drawing.Point(21, 69)
        Me.gridData.Name = "gridData"
        Me.gridData.Rows.Count = 1
        Me.gridData.Rows.DefaultSize = 18
        Me.gridData.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Cell
        Me.gridData.Size = New System.Drawing.Size(549, 204)
        Me.gridData.StyleInfo = resources.GetString("gridData.StyleInfo")
        Me.gridData.TabIndex = 23
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(505, 292)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(75, 30)
        Me.cmdCancel.TabIndex = 26
        Me.cmdCancel.Text = "中止"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'FormCombine2
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(592, 334)
        Me.ControlBox = False
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.gridData)
        Me.Controls.Add(Me.cboStandard)
        Me.Controls.Add(Me.lblExplain1)
        Me.Controls.Add(Me.lblStandard)
        Me.Controls.Add(Me.lblLine)
        Me.Controls.Add(Me.cmdBack)
        Me.Controls.Add(Me.cmdNext)
        Me.Name = "FormCombine2"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "歩掛・経費データを組み合わせる"
        CType(Me.gridData, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents cmdNext As System.Windows.Forms.Button
    Friend WithEvents cmdBack As System.Windows.Forms.Button
    Friend WithEvents lblLine As System.Windows.Forms.Label
    Friend WithEvents lblStandard As System.Windows.Forms.Label
    Friend WithEvents lblExplain1 As System.Windows.Forms.Label
    Friend WithEvents cboStandard As System.Windows.Forms.ComboBox
    Friend WithEvents gridData As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
End Class
