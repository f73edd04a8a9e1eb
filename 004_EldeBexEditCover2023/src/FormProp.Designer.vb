<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormProp
#Region "Windows フォーム デザイナで生成されたコード "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'この呼び出しは Windows フォーム デザイナで必要です。
		InitializeComponent()
        Call Form_Initialize_Renamed()
	End Sub
	'フォームは Dispose をオーバーライドしてコンポーネント一覧をクリーンアップします。
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Windows フォーム デザイナーで必要です。
	Private components As System.ComponentModel.IContainer
	Public WithEvents grid As C1.Win.C1FlexGrid.C1FlexGrid
	Public WithEvents cboItem As System.Windows.Forms.ComboBox
	Public WithEvents pic As System.Windows.Forms.PictureBox
    '注意: 以下のプロシージャは Windows フォーム デザイナで必要です
    '修正するには、Windows フォーム デザイナを使用してください。
    '### 出発点 ############################################################################################################################################################
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormProp))
        Me.grid = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.cboItem = New System.Windows.Forms.ComboBox()
        Me.pic = New System.Windows.Forms.PictureBox()
        Me.hlp = New System.Windows.Forms.HelpProvider()
        CType(Me.grid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pic, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grid
        '
        Me.grid.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.grid.ColumnInfo = "3,2,0,6,0,90,Columns:"
        Me.grid.Enabled = False
        Me.grid.ExtendLastCol = True
        Me.grid.Font = New System.Drawing.Font("MS UI Gothic", 9.0!)
        Me.grid.HighLight = C1.Win.C1FlexGrid.HighLightEnum.Never
        Me.grid.Location = New System.Drawing.Point(2, 28)
        Me.grid.Name = "grid"
        Me.grid.Rows.Count = 34
        Me.grid.Rows.DefaultSize = 18
        Me.grid.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.grid.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Cell
        Me.grid.Size = New System.Drawing.Size(207, 412)
        Me.grid.StyleInfo = resources.GetString("grid.StyleInfo")
        Me.grid.TabIndex = 1
        '
        'cboItem
        '
        Me.cboItem.BackColor = System.Drawing.SystemColors.Window
        Me.cboItem.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboItem.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboItem.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboItem.Location = New System.Drawing.Point(2, 2)
        Me.cboItem.Name = "cboItem"
        Me.cboItem.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboItem.Size = New System.Drawing.Size(208, 20)
        Me.cboItem.TabIndex = 0
        '
        'pic
        '
        Me.pic.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.pic.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pic.Cursor = System.Windows.Forms.Cursors.Default
        Me.pic.ForeColor = System.Drawing.SystemColors.WindowText
        Me.pic.Location = New System.Drawing.Point(226, 14)
        Me.pic.Name = "pic"
        Me.pic.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.pic.Size = New System.Drawing.Size(9, 9)
        Me.pic.TabIndex = 2
        Me.pic.TabStop = False
        Me.pic.Visible = False
        '
        'FormProp
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(211, 442)
        Me.ControlBox = False
        Me.Controls.Add(Me.pic)
        Me.Controls.Add(Me.grid)
        Me.Controls.Add(Me.cboItem)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Location = New System.Drawing.Point(2, 25)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormProp"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "各項目の詳細設定"
        CType(Me.grid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pic, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    '### 出発点 ############################################################################################################################################################
    Friend WithEvents hlp As System.Windows.Forms.HelpProvider
#End Region 
End Class
