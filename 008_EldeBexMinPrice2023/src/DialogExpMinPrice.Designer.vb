<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DialogExpMinPrice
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DialogExpMinPrice))
        Me.fraExplain = New System.Windows.Forms.GroupBox()
        Me.gridExplain = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.cmdRule = New System.Windows.Forms.Button()
        Me._cboMit_1 = New System.Windows.Forms.ComboBox()
        Me._cboMit_0 = New System.Windows.Forms.ComboBox()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.grid = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me._lbl_2 = New System.Windows.Forms.Label()
        Me._lbl_1 = New System.Windows.Forms.Label()
        Me._lbl_0 = New System.Windows.Forms.Label()
        Me.lblRule = New System.Windows.Forms.Label()
        Me.HelpProv = New System.Windows.Forms.HelpProvider()
        Me.fraExplain.SuspendLayout()
        CType(Me.gridExplain, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'fraExplain
        '
        Me.fraExplain.BackColor = System.Drawing.SystemColors.Control
        Me.fraExplain.Controls.Add(Me.gridExplain)
        Me.fraExplain.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraExplain.Location = New System.Drawing.Point(11, 287)
        Me.fraExplain.Name = "fraExplain"
        Me.fraExplain.Padding = New System.Windows.Forms.Padding(0)
        Me.fraExplain.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraExplain.Size = New System.Drawing.Size(633, 250)
        Me.fraExplain.TabIndex = 9
        Me.fraExplain.TabStop = False
        Me.fraExplain.Text = "計算内容"
        '
        'gridExplain
        '
        Me.gridExplain.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.gridExplain.AllowEditing = False
        Me.gridExplain.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.None
        Me.gridExplain.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.gridExplain.ColumnInfo = "10,1,0,0,0,90,Columns:"
        Me.gridExplain.ExtendLastCol = True
        Me.gridExplain.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.gridExplain.HighLight = C1.Win.C1FlexGrid.HighLightEnum.WithFocus
        Me.gridExplain.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.gridExplain.KeyActionEnter = C1.Win.C1FlexGrid.KeyActionEnum.None
        Me.gridExplain.Location = New System.Drawing.Point(16, 23)
        Me.gridExplain.Name = "gridExplain"
        Me.gridExplain.Rows.Count = 3
        Me.gridExplain.Rows.DefaultSize = 18
        Me.gridExplain.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Cell
        Me.gridExplain.Size = New System.Drawing.Size(601, 213)
        Me.gridExplain.StyleInfo = resources.GetString("gridExplain.StyleInfo")
        Me.gridExplain.TabIndex = 4
        Me.gridExplain.Tree.Style = C1.Win.C1FlexGrid.TreeStyleFlags.None
        '
        'cmdRule
        '
        Me.cmdRule.BackColor = System.Drawing.SystemColors.Control
        Me.cmdRule.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdRule.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdRule.Location = New System.Drawing.Point(446, 12)
        Me.cmdRule.Name = "cmdRule"
        Me.cmdRule.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdRule.Size = New System.Drawing.Size(87, 22)
        Me.cmdRule.TabIndex = 0
        Me.cmdRule.Text = "基準選択"
        Me.cmdRule.UseVisualStyleBackColor = True
        '
        '_cboMit_1
        '
        Me._cboMit_1.BackColor = System.Drawing.SystemColors.Window
        Me._cboMit_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._cboMit_1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._cboMit_1.ForeColor = System.Drawing.SystemColors.WindowText
        Me._cboMit_1.Location = New System.Drawing.Point(397, 43)
        Me._cboMit_1.Name = "_cboMit_1"
        Me._cboMit_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cboMit_1.Size = New System.Drawing.Size(136, 20)
        Me._cboMit_1.TabIndex = 2
        '
        '_cboMit_0
        '
        Me._cboMit_0.BackColor = System.Drawing.SystemColors.Window
        Me._cboMit_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._cboMit_0.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._cboMit_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me._cboMit_0.Location = New System.Drawing.Point(149, 43)
        Me._cboMit_0.Name = "_cboMit_0"
        Me._cboMit_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cboMit_0.Size = New System.Drawing.Size(136, 20)
        Me._cboMit_0.TabIndex = 1
        '
        'cmdOK
        '
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(552, 12)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(94, 51)
        Me.cmdOK.TabIndex = 5
        Me.cmdOK.Text = "閉じる"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'grid
        '
        Me.grid.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.grid.AllowEditing = False
        Me.grid.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.None
        Me.grid.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.grid.ColumnInfo = "2,1,0,0,0,90,Columns:"
        Me.grid.ExtendLastCol = True
        Me.grid.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.grid.HighLight = C1.Win.C1FlexGrid.HighLightEnum.WithFocus
        Me.grid.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.grid.KeyActionEnter = C1.Win.C1FlexGrid.KeyActionEnum.None
        Me.grid.Location = New System.Drawing.Point(13, 78)
        Me.grid.Name = "grid"
        Me.grid.Rows.Count = 3
        Me.grid.Rows.DefaultSize = 18
        Me.grid.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Cell
        Me.grid.Size = New System.Drawing.Size(633, 198)
        Me.grid.StyleInfo = resources.GetString("grid.StyleInfo")
        Me.grid.TabIndex = 3
        Me.grid.Tree.Style = C1.Win.C1FlexGrid.TreeStyleFlags.None
        '
        '_lbl_2
        '
        Me._lbl_2.AutoSize = True
        Me._lbl_2.BackColor = System.Drawing.SystemColors.Control
        Me._lbl_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._lbl_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lbl_2.Location = New System.Drawing.Point(13, 18)
        Me._lbl_2.Name = "_lbl_2"
        Me._lbl_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lbl_2.Size = New System.Drawing.Size(65, 12)
        Me._lbl_2.TabIndex = 8
        Me._lbl_2.Text = "算出基準："
        '
        '_lbl_1
        '
        Me._lbl_1.AutoSize = True
        Me._lbl_1.BackColor = System.Drawing.SystemColors.Control
        Me._lbl_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._lbl_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lbl_1.Location = New System.Drawing.Point(311, 47)
        Me._lbl_1.Name = "_lbl_1"
        Me._lbl_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lbl_1.Size = New System.Drawing.Size(89, 12)
        Me._lbl_1.TabIndex = 7
        Me._lbl_1.Text = "入札用見積書："
        '
        '_lbl_0
        '
        Me._lbl_0.AutoSize = True
        Me._lbl_0.BackColor = System.Drawing.SystemColors.Control
        Me._lbl_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._lbl_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lbl_0.Location = New System.Drawing.Point(13, 47)
        Me._lbl_0.Name = "_lbl_0"
        Me._lbl_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lbl_0.Size = New System.Drawing.Size(137, 12)
        Me._lbl_0.TabIndex = 6
        Me._lbl_0.Text = "予定価格算出用見積書："
        '
        'lblRule
        '
        Me.lblRule.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblRule.Location = New System.Drawing.Point(75, 14)
        Me.lblRule.Name = "lblRule"
        Me.lblRule.Padding = New System.Windows.Forms.Padding(3)
        Me.lblRule.Size = New System.Drawing.Size(369, 20)
        Me.lblRule.TabIndex = 11
        Me.lblRule.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'DialogExpMinPrice
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdOK
        Me.ClientSize = New System.Drawing.Size(658, 549)
        Me.Controls.Add(Me.fraExplain)
        Me.Controls.Add(Me.cmdRule)
        Me.Controls.Add(Me._cboMit_1)
        Me.Controls.Add(Me._cboMit_0)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.grid)
        Me.Controls.Add(Me._lbl_1)
        Me.Controls.Add(Me._lbl_0)
        Me.Controls.Add(Me.lblRule)
        Me.Controls.Add(Me._lbl_2)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Location = New System.Drawing.Point(3, 22)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DialogExpMinPrice"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.HelpProv.SetShowHelp(Me, True)
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "低入札調査基準価格や最低制限価格などの基準価格の算出"
        Me.fraExplain.ResumeLayout(False)
        CType(Me.gridExplain, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents gridExplain As C1.Win.C1FlexGrid.C1FlexGrid
    Private WithEvents fraExplain As System.Windows.Forms.GroupBox
    Private WithEvents cmdRule As System.Windows.Forms.Button
    Private WithEvents _cboMit_1 As System.Windows.Forms.ComboBox
    Private WithEvents _cboMit_0 As System.Windows.Forms.ComboBox
    Private WithEvents cmdOK As System.Windows.Forms.Button
    Private WithEvents grid As C1.Win.C1FlexGrid.C1FlexGrid
    Private WithEvents _lbl_2 As System.Windows.Forms.Label
    Private WithEvents _lbl_1 As System.Windows.Forms.Label
    Private WithEvents _lbl_0 As System.Windows.Forms.Label
    Private WithEvents lblRule As System.Windows.Forms.Label
    Private WithEvents HelpProv As System.Windows.Forms.HelpProvider
End Class
