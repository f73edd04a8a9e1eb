<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DialogEditCoverItemKind
	Inherits System.Windows.Forms.Form

	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> _
	Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not (components Is Nothing) Then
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
		Me.cmdCancel = New System.Windows.Forms.Button
		Me.cmdOK = New System.Windows.Forms.Button
		Me.grid = New C1.Win.C1FlexGrid.C1FlexGrid
		Me.lblExplain = New System.Windows.Forms.Label
		Me.lblHeader = New System.Windows.Forms.Label
		Me.hlp = New System.Windows.Forms.HelpProvider
		CType(Me.grid, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'cmdCancel
		'
		Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
		Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdCancel.Location = New System.Drawing.Point(639, 412)
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdCancel.Size = New System.Drawing.Size(77, 30)
		Me.cmdCancel.TabIndex = 2
		Me.cmdCancel.Text = "キャンセル"
		Me.cmdCancel.UseVisualStyleBackColor = True
		'
		'cmdOK
		'
		Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
		Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdOK.Location = New System.Drawing.Point(557, 412)
		Me.cmdOK.Name = "cmdOK"
		Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdOK.Size = New System.Drawing.Size(77, 30)
		Me.cmdOK.TabIndex = 1
		Me.cmdOK.Text = "OK"
		Me.cmdOK.UseVisualStyleBackColor = True
		'
		'grid
		'
		Me.grid.AllowEditing = False
		Me.grid.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.None
		Me.grid.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
		Me.grid.AutoResize = True
		Me.grid.ColumnInfo = "5,2,0,0,0,90,Columns:"
		Me.grid.ExtendLastCol = True
		Me.grid.KeyActionEnter = C1.Win.C1FlexGrid.KeyActionEnum.None
		Me.grid.Location = New System.Drawing.Point(15, 48)
		Me.grid.Name = "grid"
		Me.grid.Rows.Count = 2
		Me.grid.Rows.DefaultSize = 18
		Me.grid.Rows.Fixed = 2
		Me.grid.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
		Me.grid.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Cell
		Me.grid.Size = New System.Drawing.Size(702, 356)
		Me.grid.TabIndex = 0
		'
		'lblExplain
		'
		Me.lblExplain.BackColor = System.Drawing.SystemColors.Control
		Me.lblExplain.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblExplain.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblExplain.Location = New System.Drawing.Point(16, 413)
		Me.lblExplain.Name = "lblExplain"
		Me.lblExplain.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblExplain.Size = New System.Drawing.Size(518, 28)
		Me.lblExplain.TabIndex = 4
		'
		'lblHeader
		'
		Me.lblHeader.AutoSize = True
		Me.lblHeader.BackColor = System.Drawing.SystemColors.Control
		Me.lblHeader.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblHeader.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblHeader.Location = New System.Drawing.Point(15, 10)
		Me.lblHeader.Name = "lblHeader"
		Me.lblHeader.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblHeader.Size = New System.Drawing.Size(184, 12)
		Me.lblHeader.TabIndex = 3
		Me.lblHeader.Text = "作成するオブジェクトの選択してください"
		'
		'DialogEditCoverItemKind
		'
		Me.AcceptButton = Me.cmdOK
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.AutoSize = True
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.CancelButton = Me.cmdCancel
		Me.ClientSize = New System.Drawing.Size(730, 448)
		Me.ControlBox = False
		Me.Controls.Add(Me.cmdCancel)
		Me.Controls.Add(Me.cmdOK)
		Me.Controls.Add(Me.grid)
		Me.Controls.Add(Me.lblExplain)
		Me.Controls.Add(Me.lblHeader)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
		Me.Location = New System.Drawing.Point(40, 52)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "DialogEditCoverItemKind"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "表示する表紙データの選択"
		CType(Me.grid, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
	Private WithEvents cmdCancel As System.Windows.Forms.Button
	Private WithEvents cmdOK As System.Windows.Forms.Button
	Private WithEvents grid As C1.Win.C1FlexGrid.C1FlexGrid
	Private WithEvents lblExplain As System.Windows.Forms.Label
	Private WithEvents lblHeader As System.Windows.Forms.Label
	Private WithEvents hlp As System.Windows.Forms.HelpProvider
End Class
