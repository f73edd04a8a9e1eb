<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgPrintSet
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

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgPrintSet))
        Me.cboCriBase = New System.Windows.Forms.ComboBox()
        Me.cmdPrintSetting = New System.Windows.Forms.Button()
        Me.cmdPrint0 = New System.Windows.Forms.Button()
        Me.cmdPrint1 = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.fra0 = New System.Windows.Forms.GroupBox()
        Me.chkColor = New System.Windows.Forms.CheckBox()
        Me.chkPage = New System.Windows.Forms.CheckBox()
        Me.fra2 = New System.Windows.Forms.GroupBox()
        Me.optSizeA4 = New System.Windows.Forms.RadioButton()
        Me.optSizeB5 = New System.Windows.Forms.RadioButton()
        Me.fra1 = New System.Windows.Forms.GroupBox()
        Me.optOrientationYoko = New System.Windows.Forms.RadioButton()
        Me.optOrientationTate = New System.Windows.Forms.RadioButton()
        Me.grid = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.lblWait1 = New System.Windows.Forms.Label()
        Me.lblWait0 = New System.Windows.Forms.Label()
        Me.gridPrice = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lbl0 = New System.Windows.Forms.Label()
        Me.lbl1 = New System.Windows.Forms.Label()
        Me.lblPrinter = New System.Windows.Forms.Label()
        Me.hlp = New System.Windows.Forms.HelpProvider()
        Me.cmdSaveCSV = New System.Windows.Forms.Button()
        Me.fra0.SuspendLayout()
        Me.fra2.SuspendLayout()
        Me.fra1.SuspendLayout()
        CType(Me.grid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grid.SuspendLayout()
        CType(Me.gridPrice, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cboCriBase
        '
        Me.cboCriBase.BackColor = System.Drawing.SystemColors.Window
        Me.cboCriBase.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboCriBase.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboCriBase.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboCriBase.Location = New System.Drawing.Point(256, 48)
        Me.cboCriBase.Name = "cboCriBase"
        Me.cboCriBase.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboCriBase.Size = New System.Drawing.Size(165, 20)
        Me.cboCriBase.TabIndex = 2
        '
        'cmdPrintSetting
        '
        Me.cmdPrintSetting.BackColor = System.Drawing.SystemColors.Control
        Me.cmdPrintSetting.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdPrintSetting.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdPrintSetting.Location = New System.Drawing.Point(432, 384)
        Me.cmdPrintSetting.Name = "cmdPrintSetting"
        Me.cmdPrintSetting.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdPrintSetting.Size = New System.Drawing.Size(89, 25)
        Me.cmdPrintSetting.TabIndex = 14
        Me.cmdPrintSetting.Text = "プリンタ(&S)..."
        Me.cmdPrintSetting.UseVisualStyleBackColor = True
        '
        'cmdPrint0
        '
        Me.cmdPrint0.BackColor = System.Drawing.SystemColors.Control
        Me.cmdPrint0.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdPrint0.Enabled = False
        Me.cmdPrint0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdPrint0.Location = New System.Drawing.Point(432, 48)
        Me.cmdPrint0.Name = "cmdPrint0"
        Me.cmdPrint0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdPrint0.Size = New System.Drawing.Size(89, 25)
        Me.cmdPrint0.TabIndex = 11
        Me.cmdPrint0.Text = "印刷(&P)"
        Me.cmdPrint0.UseVisualStyleBackColor = True
        '
        'cmdPrint1
        '
        Me.cmdPrint1.BackColor = System.Drawing.SystemColors.Control
        Me.cmdPrint1.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdPrint1.Enabled = False
        Me.cmdPrint1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdPrint1.Location = New System.Drawing.Point(432, 80)
        Me.cmdPrint1.Name = "cmdPrint1"
        Me.cmdPrint1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdPrint1.Size = New System.Drawing.Size(89, 25)
        Me.cmdPrint1.TabIndex = 12
        Me.cmdPrint1.Text = "プレビュー(&V)"
        Me.cmdPrint1.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(432, 112)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(89, 25)
        Me.cmdCancel.TabIndex = 13
        Me.cmdCancel.Text = "キャンセル"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'fra0
        '
        Me.fra0.BackColor = System.Drawing.SystemColors.Control
        Me.fra0.Controls.Add(Me.chkColor)
        Me.fra0.Controls.Add(Me.chkPage)
        Me.fra0.Controls.Add(Me.fra2)
        Me.fra0.Controls.Add(Me.fra1)
        Me.fra0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fra0.Location = New System.Drawing.Point(256, 218)
        Me.fra0.Name = "fra0"
        Me.fra0.Padding = New System.Windows.Forms.Padding(0)
        Me.fra0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fra0.Size = New System.Drawing.Size(165, 191)
        Me.fra0.TabIndex = 15
        Me.fra0.TabStop = False
        Me.fra0.Text = "印刷設定"
        '
        'chkColor
        '
        Me.chkColor.AutoSize = True
        Me.chkColor.BackColor = System.Drawing.SystemColors.Control
        Me.chkColor.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkColor.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkColor.Location = New System.Drawing.Point(12, 162)
        Me.chkColor.Name = "chkColor"
        Me.chkColor.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkColor.Size = New System.Drawing.Size(134, 16)
        Me.chkColor.TabIndex = 10
        Me.chkColor.Text = "表示単価を色分けする"
        Me.chkColor.UseVisualStyleBackColor = True
        '
        'chkPage
        '
        Me.chkPage.AutoSize = True
        Me.chkPage.BackColor = System.Drawing.SystemColors.Control
        Me.chkPage.Checked = True
        Me.chkPage.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkPage.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkPage.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkPage.Location = New System.Drawing.Point(12, 137)
        Me.chkPage.Name = "chkPage"
        Me.chkPage.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkPage.Size = New System.Drawing.Size(130, 16)
        Me.chkPage.TabIndex = 9
        Me.chkPage.Text = "ページ番号を表示する"
        Me.chkPage.UseVisualStyleBackColor = True
        '
        'fra2
        '
        Me.fra2.BackColor = System.Drawing.SystemColors.Control
        Me.fra2.Controls.Add(Me.optSizeA4)
        Me.fra2.Controls.Add(Me.optSizeB5)
        Me.fra2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fra2.Location = New System.Drawing.Point(8, 76)
        Me.fra2.Name = "fra2"
        Me.fra2.Padding = New System.Windows.Forms.Padding(0)
        Me.fra2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fra2.Size = New System.Drawing.Size(149, 45)
        Me.fra2.TabIndex = 19
        Me.fra2.TabStop = False
        Me.fra2.Text = "用紙サイズ"
        '
        'optSizeA4
        '
        Me.optSizeA4.AutoSize = True
        Me.optSizeA4.BackColor = System.Drawing.SystemColors.Control
        Me.optSizeA4.Checked = True
        Me.optSizeA4.Cursor = System.Windows.Forms.Cursors.Default
        Me.optSizeA4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optSizeA4.Location = New System.Drawing.Point(16, 20)
        Me.optSizeA4.Name = "optSizeA4"
        Me.optSizeA4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optSizeA4.Size = New System.Drawing.Size(40, 16)
        Me.optSizeA4.TabIndex = 7
        Me.optSizeA4.TabStop = True
        Me.optSizeA4.Text = "Ａ４"
        Me.optSizeA4.UseVisualStyleBackColor = True
        '
        'optSizeB5
        '
        Me.optSizeB5.AutoSize = True
        Me.optSizeB5.BackColor = System.Drawing.SystemColors.Control
        Me.optSizeB5.Cursor = System.Windows.Forms.Cursors.Default
        Me.optSizeB5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optSizeB5.Location = New System.Drawing.Point(84, 20)
        Me.optSizeB5.Name = "optSizeB5"
        Me.optSizeB5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optSizeB5.Size = New System.Drawing.Size(40, 16)
        Me.optSizeB5.TabIndex = 8
        Me.optSizeB5.TabStop = True
        Me.optSizeB5.Text = "Ｂ５"
        Me.optSizeB5.UseVisualStyleBackColor = True
        '
        'fra1
        '
        Me.fra1.BackColor = System.Drawing.SystemColors.Control
        Me.fra1.Controls.Add(Me.optOrientationYoko)
        Me.fra1.Controls.Add(Me.optOrientationTate)
        Me.fra1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fra1.Location = New System.Drawing.Point(8, 18)
        Me.fra1.Name = "fra1"
        Me.fra1.Padding = New System.Windows.Forms.Padding(0)
        Me.fra1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fra1.Size = New System.Drawing.Size(149, 45)
        Me.fra1.TabIndex = 4
        Me.fra1.TabStop = False
        Me.fra1.Text = "用紙方向"
        '
        'optOrientationYoko
        '
        Me.optOrientationYoko.AutoSize = True
        Me.optOrientationYoko.BackColor = System.Drawing.SystemColors.Control
        Me.optOrientationYoko.Checked = True
        Me.optOrientationYoko.Cursor = System.Windows.Forms.Cursors.Default
        Me.optOrientationYoko.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optOrientationYoko.Location = New System.Drawing.Point(16, 20)
        Me.optOrientationYoko.Name = "optOrientationYoko"
        Me.optOrientationYoko.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optOrientationYoko.Size = New System.Drawing.Size(35, 16)
        Me.optOrientationYoko.TabIndex = 5
        Me.optOrientationYoko.TabStop = True
        Me.optOrientationYoko.Text = "横"
        Me.optOrientationYoko.UseVisualStyleBackColor = True
        '
        'optOrientationTate
        '
        Me.optOrientationTate.AutoSize = True
        Me.optOrientationTate.BackColor = System.Drawing.SystemColors.Control
        Me.optOrientationTate.Cursor = System.Windows.Forms.Cursors.Default
        Me.optOrientationTate.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optOrientationTate.Location = New System.Drawing.Point(80, 20)
        Me.optOrientationTate.Name = "optOrientationTate"
        Me.optOrientationTate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optOrientationTate.Size = New System.Drawing.Size(35, 16)
        Me.optOrientationTate.TabIndex = 6
        Me.optOrientationTate.TabStop = True
        Me.optOrientationTate.Text = "縦"
        Me.optOrientationTate.UseVisualStyleBackColor = True
        '
        'grid
        '
        Me.grid.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.grid.AllowEditing = False
        Me.grid.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.grid.ColumnInfo = "5,3,0,0,0,80,Columns:"
        Me.grid.Controls.Add(Me.lblWait1)
        Me.grid.Controls.Add(Me.lblWait0)
        Me.grid.ExtendLastCol = True
        Me.grid.HighLight = C1.Win.C1FlexGrid.HighLightEnum.Never
        Me.grid.Location = New System.Drawing.Point(8, 48)
        Me.grid.Name = "grid"
        Me.grid.Rows.Count = 1
        Me.grid.Rows.DefaultSize = 16
        Me.grid.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Cell
        Me.grid.Size = New System.Drawing.Size(241, 361)
        Me.grid.StyleInfo = resources.GetString("grid.StyleInfo")
        Me.grid.TabIndex = 0
        Me.grid.Tree.Column = 4
        Me.grid.Tree.Style = CType((C1.Win.C1FlexGrid.TreeStyleFlags.Simple Or C1.Win.C1FlexGrid.TreeStyleFlags.Leaf), C1.Win.C1FlexGrid.TreeStyleFlags)
        '
        'lblWait1
        '
        Me.lblWait1.BackColor = System.Drawing.SystemColors.Window
        Me.lblWait1.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblWait1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblWait1.Location = New System.Drawing.Point(4, 44)
        Me.lblWait1.Name = "lblWait1"
        Me.lblWait1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblWait1.Size = New System.Drawing.Size(225, 37)
        Me.lblWait1.TabIndex = 1
        '
        'lblWait0
        '
        Me.lblWait0.BackColor = System.Drawing.SystemColors.Window
        Me.lblWait0.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblWait0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblWait0.Location = New System.Drawing.Point(4, 24)
        Me.lblWait0.Name = "lblWait0"
        Me.lblWait0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblWait0.Size = New System.Drawing.Size(225, 17)
        Me.lblWait0.TabIndex = 20
        Me.lblWait0.Text = "読み込み中..."
        '
        'gridPrice
        '
        Me.gridPrice.AllowEditing = False
        Me.gridPrice.ColumnInfo = "2,0,0,0,0,80,Columns:"
        Me.gridPrice.ExtendLastCol = True
        Me.gridPrice.HighLight = C1.Win.C1FlexGrid.HighLightEnum.Never
        Me.gridPrice.Location = New System.Drawing.Point(256, 48)
        Me.gridPrice.Name = "gridPrice"
        Me.gridPrice.Rows.Count = 10
        Me.gridPrice.Rows.DefaultSize = 16
        Me.gridPrice.Rows.Fixed = 0
        Me.gridPrice.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.gridPrice.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Cell
        Me.gridPrice.Size = New System.Drawing.Size(165, 164)
        Me.gridPrice.TabIndex = 3
        Me.gridPrice.Tree.Column = 0
        Me.gridPrice.Tree.Style = C1.Win.C1FlexGrid.TreeStyleFlags.Symbols
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(256, 71)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(150, 12)
        Me.Label1.TabIndex = 21
        Me.Label1.Text = "※１行当り単価表示数を選択"
        '
        'lbl0
        '
        Me.lbl0.AutoSize = True
        Me.lbl0.BackColor = System.Drawing.SystemColors.Control
        Me.lbl0.Cursor = System.Windows.Forms.Cursors.Default
        Me.lbl0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbl0.Location = New System.Drawing.Point(256, 32)
        Me.lbl0.Name = "lbl0"
        Me.lbl0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbl0.Size = New System.Drawing.Size(53, 12)
        Me.lbl0.TabIndex = 18
        Me.lbl0.Text = "単価種類"
        '
        'lbl1
        '
        Me.lbl1.AutoSize = True
        Me.lbl1.BackColor = System.Drawing.SystemColors.Control
        Me.lbl1.Cursor = System.Windows.Forms.Cursors.Default
        Me.lbl1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbl1.Location = New System.Drawing.Point(8, 32)
        Me.lbl1.Name = "lbl1"
        Me.lbl1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbl1.Size = New System.Drawing.Size(53, 12)
        Me.lbl1.TabIndex = 17
        Me.lbl1.Text = "単価分類"
        '
        'lblPrinter
        '
        Me.lblPrinter.AutoSize = True
        Me.lblPrinter.BackColor = System.Drawing.SystemColors.Control
        Me.lblPrinter.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblPrinter.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblPrinter.Location = New System.Drawing.Point(8, 8)
        Me.lblPrinter.Name = "lblPrinter"
        Me.lblPrinter.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblPrinter.Size = New System.Drawing.Size(11, 12)
        Me.lblPrinter.TabIndex = 16
        Me.lblPrinter.Text = "$"
        '
        'cmdSaveCSV
        '
        Me.cmdSaveCSV.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSaveCSV.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdSaveCSV.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdSaveCSV.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSaveCSV.Location = New System.Drawing.Point(432, 350)
        Me.cmdSaveCSV.Name = "cmdSaveCSV"
        Me.cmdSaveCSV.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdSaveCSV.Size = New System.Drawing.Size(89, 25)
        Me.cmdSaveCSV.TabIndex = 22
        Me.cmdSaveCSV.Text = "CSV形式保存"
        Me.cmdSaveCSV.UseVisualStyleBackColor = True
        '
        'dlgPrintSet
        '
        Me.AcceptButton = Me.cmdPrint0
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(530, 415)
        Me.Controls.Add(Me.cmdSaveCSV)
        Me.Controls.Add(Me.cboCriBase)
        Me.Controls.Add(Me.cmdPrintSetting)
        Me.Controls.Add(Me.cmdPrint0)
        Me.Controls.Add(Me.cmdPrint1)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.fra0)
        Me.Controls.Add(Me.grid)
        Me.Controls.Add(Me.gridPrice)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lbl0)
        Me.Controls.Add(Me.lbl1)
        Me.Controls.Add(Me.lblPrinter)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Location = New System.Drawing.Point(2, 28)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgPrintSet"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "印刷"
        Me.fra0.ResumeLayout(False)
        Me.fra0.PerformLayout()
        Me.fra2.ResumeLayout(False)
        Me.fra2.PerformLayout()
        Me.fra1.ResumeLayout(False)
        Me.fra1.PerformLayout()
        CType(Me.grid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grid.ResumeLayout(False)
        CType(Me.gridPrice, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents cboCriBase As System.Windows.Forms.ComboBox
    Private WithEvents cmdPrintSetting As System.Windows.Forms.Button
    Private WithEvents cmdPrint0 As System.Windows.Forms.Button
    Private WithEvents cmdPrint1 As System.Windows.Forms.Button
    Private WithEvents cmdCancel As System.Windows.Forms.Button
    Private WithEvents chkColor As System.Windows.Forms.CheckBox
    Private WithEvents chkPage As System.Windows.Forms.CheckBox
    Private WithEvents optSizeA4 As System.Windows.Forms.RadioButton
    Private WithEvents optSizeB5 As System.Windows.Forms.RadioButton
    Private WithEvents fra2 As System.Windows.Forms.GroupBox
    Private WithEvents optOrientationYoko As System.Windows.Forms.RadioButton
    Private WithEvents optOrientationTate As System.Windows.Forms.RadioButton
    Private WithEvents fra1 As System.Windows.Forms.GroupBox
    Private WithEvents fra0 As System.Windows.Forms.GroupBox
    Private WithEvents lblWait1 As System.Windows.Forms.Label
    Private WithEvents lblWait0 As System.Windows.Forms.Label
    Private WithEvents gridPrice As C1.Win.C1FlexGrid.C1FlexGrid
    Private WithEvents Label1 As System.Windows.Forms.Label
    Private WithEvents lbl0 As System.Windows.Forms.Label
    Private WithEvents lbl1 As System.Windows.Forms.Label
    Private WithEvents lblPrinter As System.Windows.Forms.Label
    Friend WithEvents grid As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents hlp As System.Windows.Forms.HelpProvider
    Private WithEvents cmdSaveCSV As System.Windows.Forms.Button
End Class
