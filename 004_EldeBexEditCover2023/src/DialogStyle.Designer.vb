<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DialogStyle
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

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DialogStyle))
        Me.fraMuki = New System.Windows.Forms.GroupBox()
        Me.optMukiTate = New System.Windows.Forms.RadioButton()
        Me.optMukiYoko = New System.Windows.Forms.RadioButton()
        Me.cmdEnd = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.grid = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.hlp = New System.Windows.Forms.HelpProvider()
        Me.fraMuki.SuspendLayout()
        CType(Me.grid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'fraMuki
        '
        Me.fraMuki.BackColor = System.Drawing.SystemColors.Control
        Me.fraMuki.Controls.Add(Me.optMukiTate)
        Me.fraMuki.Controls.Add(Me.optMukiYoko)
        Me.fraMuki.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraMuki.Location = New System.Drawing.Point(300, 10)
        Me.fraMuki.Name = "fraMuki"
        Me.fraMuki.Padding = New System.Windows.Forms.Padding(0)
        Me.fraMuki.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraMuki.Size = New System.Drawing.Size(94, 77)
        Me.fraMuki.TabIndex = 1
        Me.fraMuki.TabStop = False
        Me.fraMuki.Text = "用紙の向き"
        '
        'optMukiTate
        '
        Me.optMukiTate.BackColor = System.Drawing.SystemColors.Control
        Me.optMukiTate.Cursor = System.Windows.Forms.Cursors.Default
        Me.optMukiTate.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optMukiTate.Location = New System.Drawing.Point(18, 44)
        Me.optMukiTate.Name = "optMukiTate"
        Me.optMukiTate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optMukiTate.Size = New System.Drawing.Size(56, 23)
        Me.optMukiTate.TabIndex = 3
        Me.optMukiTate.TabStop = True
        Me.optMukiTate.Tag = "1"
        Me.optMukiTate.Text = "縦"
        Me.optMukiTate.UseVisualStyleBackColor = True
        '
        'optMukiYoko
        '
        Me.optMukiYoko.BackColor = System.Drawing.SystemColors.Control
        Me.optMukiYoko.Checked = True
        Me.optMukiYoko.Cursor = System.Windows.Forms.Cursors.Default
        Me.optMukiYoko.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optMukiYoko.Location = New System.Drawing.Point(18, 19)
        Me.optMukiYoko.Name = "optMukiYoko"
        Me.optMukiYoko.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optMukiYoko.Size = New System.Drawing.Size(56, 23)
        Me.optMukiYoko.TabIndex = 2
        Me.optMukiYoko.TabStop = True
        Me.optMukiYoko.Tag = "2"
        Me.optMukiYoko.Text = "横"
        Me.optMukiYoko.UseVisualStyleBackColor = True
        '
        'cmdEnd
        '
        Me.cmdEnd.BackColor = System.Drawing.SystemColors.Control
        Me.cmdEnd.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdEnd.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdEnd.Location = New System.Drawing.Point(303, 225)
        Me.cmdEnd.Name = "cmdEnd"
        Me.cmdEnd.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdEnd.Size = New System.Drawing.Size(89, 29)
        Me.cmdEnd.TabIndex = 6
        Me.cmdEnd.Text = "編集終了"
        Me.cmdEnd.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(303, 98)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(89, 31)
        Me.cmdOK.TabIndex = 4
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(303, 136)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(89, 30)
        Me.cmdCancel.TabIndex = 5
        Me.cmdCancel.Text = "キャンセル"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'grid
        '
        Me.grid.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.None
        Me.grid.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.grid.AutoResize = True
        Me.grid.ColumnInfo = "5,0,0,0,0,90,Columns:"
        Me.grid.ExtendLastCol = True
        Me.grid.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.None
        Me.grid.Font = New System.Drawing.Font("MS UI Gothic", 9.0!)
        Me.grid.KeyActionEnter = C1.Win.C1FlexGrid.KeyActionEnum.None
        Me.grid.Location = New System.Drawing.Point(11, 10)
        Me.grid.Name = "grid"
        Me.grid.Rows.Count = 12
        Me.grid.Rows.DefaultSize = 18
        Me.grid.Rows.Fixed = 0
        Me.grid.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.grid.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row
        Me.grid.Size = New System.Drawing.Size(275, 247)
        Me.grid.StyleInfo = resources.GetString("grid.StyleInfo")
        Me.grid.TabIndex = 0
        '
        'DialogStyle
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(407, 270)
        Me.ControlBox = False
        Me.Controls.Add(Me.fraMuki)
        Me.Controls.Add(Me.cmdEnd)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.grid)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(2, 32)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DialogStyle"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "書式の選択"
        Me.fraMuki.ResumeLayout(False)
        CType(Me.grid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents optMukiTate As RadioButton
    Private WithEvents optMukiYoko As RadioButton
    Private WithEvents fraMuki As GroupBox
    Private WithEvents cmdEnd As Button
    Private WithEvents cmdOK As Button
    Private WithEvents cmdCancel As Button
    Private WithEvents grid As C1.Win.C1FlexGrid.C1FlexGrid
    Private WithEvents hlp As HelpProvider
End Class
