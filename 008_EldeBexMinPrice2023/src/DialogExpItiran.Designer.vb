<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class DialogExpItiran
	Inherits System.Windows.Forms.Form


	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> _
	Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DialogExpItiran))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.ComboMit = New System.Windows.Forms.ComboBox
		Me.GridExpFormula = New C1.Win.C1FlexGrid.C1FlexGrid
		Me.GridExpStatus = New C1.Win.C1FlexGrid.C1FlexGrid
		Me.ButtonOK = New System.Windows.Forms.Button
		Me.LabelMit = New System.Windows.Forms.Label
		Me.LabelBig = New System.Windows.Forms.Label
		Me.HelpProv = New System.Windows.Forms.HelpProvider
		CType(Me.GridExpFormula, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.GridExpStatus, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'ComboMit
		'
		Me.ComboMit.BackColor = System.Drawing.SystemColors.Window
		Me.ComboMit.Cursor = System.Windows.Forms.Cursors.Default
		Me.ComboMit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.ComboMit.ForeColor = System.Drawing.SystemColors.WindowText
		Me.ComboMit.Location = New System.Drawing.Point(88, 40)
		Me.ComboMit.Name = "ComboMit"
		Me.ComboMit.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ComboMit.Size = New System.Drawing.Size(89, 20)
		Me.ComboMit.TabIndex = 1
		Me.ComboMit.Visible = False
		'
		'GridExpFormula
		'
		Me.GridExpFormula.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
		Me.GridExpFormula.AllowEditing = False
		Me.GridExpFormula.AllowMergingFixed = C1.Win.C1FlexGrid.AllowMergingEnum.None
		Me.GridExpFormula.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.None
		Me.GridExpFormula.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
		Me.GridExpFormula.ColumnInfo = "10,1,0,0,0,90,Columns:"
		Me.GridExpFormula.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
		Me.GridExpFormula.HighLight = C1.Win.C1FlexGrid.HighLightEnum.WithFocus
		Me.GridExpFormula.KeyActionEnter = C1.Win.C1FlexGrid.KeyActionEnum.None
		Me.GridExpFormula.Location = New System.Drawing.Point(8, 192)
		Me.GridExpFormula.Name = "GridExpFormula"
		Me.GridExpFormula.Rows.DefaultSize = 18
		Me.GridExpFormula.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Cell
		Me.GridExpFormula.Size = New System.Drawing.Size(593, 217)
		Me.GridExpFormula.StyleInfo = resources.GetString("GridExpFormula.StyleInfo")
		Me.GridExpFormula.TabIndex = 3
		'
		'GridExpStatus
		'
		Me.GridExpStatus.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
		Me.GridExpStatus.AllowEditing = False
		Me.GridExpStatus.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.None
		Me.GridExpStatus.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
		Me.GridExpStatus.ColumnInfo = "10,1,0,0,0,90,Columns:"
		Me.GridExpStatus.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
		Me.GridExpStatus.HighLight = C1.Win.C1FlexGrid.HighLightEnum.WithFocus
		Me.GridExpStatus.KeyActionEnter = C1.Win.C1FlexGrid.KeyActionEnum.None
		Me.GridExpStatus.Location = New System.Drawing.Point(336, 48)
		Me.GridExpStatus.Name = "GridExpStatus"
		Me.GridExpStatus.Rows.DefaultSize = 18
		Me.GridExpStatus.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Cell
		Me.GridExpStatus.Size = New System.Drawing.Size(265, 137)
		Me.GridExpStatus.StyleInfo = resources.GetString("GridExpStatus.StyleInfo")
		Me.GridExpStatus.TabIndex = 2
		'
		'ButtonOK
		'
		Me.ButtonOK.BackColor = System.Drawing.SystemColors.Control
		Me.ButtonOK.Cursor = System.Windows.Forms.Cursors.Default
		Me.ButtonOK.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.ButtonOK.ForeColor = System.Drawing.SystemColors.ControlText
		Me.ButtonOK.Location = New System.Drawing.Point(608, 424)
		Me.ButtonOK.Name = "ButtonOK"
		Me.ButtonOK.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ButtonOK.Size = New System.Drawing.Size(81, 25)
		Me.ButtonOK.TabIndex = 0
		Me.ButtonOK.Text = "閉じる"
		Me.ButtonOK.UseVisualStyleBackColor = True
		'
		'LabelMit
		'
		Me.LabelMit.AutoSize = True
		Me.LabelMit.BackColor = System.Drawing.SystemColors.Control
		Me.LabelMit.Cursor = System.Windows.Forms.Cursors.Default
		Me.LabelMit.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LabelMit.Location = New System.Drawing.Point(16, 40)
		Me.LabelMit.Name = "LabelMit"
		Me.LabelMit.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LabelMit.Size = New System.Drawing.Size(65, 12)
		Me.LabelMit.TabIndex = 5
		Me.LabelMit.Text = "見積種類："
		Me.LabelMit.Visible = False
		'
		'LabelBig
		'
		Me.LabelBig.AutoSize = True
		Me.LabelBig.BackColor = System.Drawing.SystemColors.Control
		Me.LabelBig.Cursor = System.Windows.Forms.Cursors.Default
		Me.LabelBig.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.LabelBig.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LabelBig.Location = New System.Drawing.Point(16, 8)
		Me.LabelBig.Name = "LabelBig"
		Me.LabelBig.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LabelBig.Size = New System.Drawing.Size(52, 13)
		Me.LabelBig.TabIndex = 4
		Me.LabelBig.Text = "省庁："
		'
		'DialogExpItiran
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.CancelButton = Me.ButtonOK
		Me.ClientSize = New System.Drawing.Size(712, 496)
		Me.Controls.Add(Me.ComboMit)
		Me.Controls.Add(Me.GridExpFormula)
		Me.Controls.Add(Me.GridExpStatus)
		Me.Controls.Add(Me.ButtonOK)
		Me.Controls.Add(Me.LabelMit)
		Me.Controls.Add(Me.LabelBig)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Location = New System.Drawing.Point(184, 250)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "DialogExpItiran"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.HelpProv.SetShowHelp(Me, True)
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "経費計算式の確認"
		CType(Me.GridExpFormula, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.GridExpStatus, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
	Private WithEvents ToolTip1 As System.Windows.Forms.ToolTip
	Private WithEvents ComboMit As System.Windows.Forms.ComboBox
	Private WithEvents GridExpFormula As C1.Win.C1FlexGrid.C1FlexGrid
	Private WithEvents GridExpStatus As C1.Win.C1FlexGrid.C1FlexGrid
	Private WithEvents ButtonOK As System.Windows.Forms.Button
	Private WithEvents LabelMit As System.Windows.Forms.Label
	Private WithEvents LabelBig As System.Windows.Forms.Label
	Private WithEvents HelpProv As System.Windows.Forms.HelpProvider
End Class
