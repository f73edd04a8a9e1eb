<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormSpecial
#Region "Windows フォーム デザイナで生成されたコード "
	<System.Diagnostics.DebuggerNonUserCode()> Friend Sub New()
		MyBase.New()
		'この呼び出しは、Windows フォーム デザイナで必要です。
		InitializeComponent()
	End Sub
	'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Windows フォーム デザイナで必要です。
	Private components As System.ComponentModel.IContainer
	Friend ToolTip1 As System.Windows.Forms.ToolTip
	Friend WithEvents cmdShowStand As System.Windows.Forms.Button
	Friend WithEvents GridList As C1.Win.C1FlexGrid.C1FlexGrid
	Friend WithEvents cmdOK As System.Windows.Forms.Button
	Friend WithEvents _lbl_2 As System.Windows.Forms.Label
	Friend WithEvents _lbl_0 As System.Windows.Forms.Label
	'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
	'Windows フォーム デザイナを使用して変更できます。  
	'コード エディタを使って変更しないでください。
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.cmdShowStand = New System.Windows.Forms.Button()
		Me.GridList = New C1.Win.C1FlexGrid.C1FlexGrid()
		Me.cmdOK = New System.Windows.Forms.Button()
		Me._lbl_2 = New System.Windows.Forms.Label()
		Me._lbl_0 = New System.Windows.Forms.Label()
		CType(Me.GridList, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'cmdShowStand
		'
		Me.cmdShowStand.BackColor = System.Drawing.SystemColors.Control
		Me.cmdShowStand.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdShowStand.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdShowStand.Location = New System.Drawing.Point(14, 462)
		Me.cmdShowStand.Name = "cmdShowStand"
		Me.cmdShowStand.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdShowStand.Size = New System.Drawing.Size(119, 29)
		Me.cmdShowStand.TabIndex = 3
		Me.cmdShowStand.Text = "基準単価を表示"
		Me.cmdShowStand.UseVisualStyleBackColor = True
		'
		'GridList
		'
		Me.GridList.AutoResize = True
		Me.GridList.ColumnInfo = "10,1,0,0,0,90,Columns:"
		Me.GridList.ExtendLastCol = True
		Me.GridList.Location = New System.Drawing.Point(14, 62)
		Me.GridList.Name = "GridList"
		Me.GridList.Rows.DefaultSize = 18
		Me.GridList.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Cell
		Me.GridList.Size = New System.Drawing.Size(548, 394)
		Me.GridList.TabIndex = 1
		'
		'cmdOK
		'
		Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
		Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdOK.Location = New System.Drawing.Point(466, 462)
		Me.cmdOK.Name = "cmdOK"
		Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdOK.Size = New System.Drawing.Size(96, 29)
		Me.cmdOK.TabIndex = 0
		Me.cmdOK.Text = "OK"
		Me.cmdOK.UseVisualStyleBackColor = True
		'
		'_lbl_2
		'
		Me._lbl_2.AutoSize = True
		Me._lbl_2.BackColor = System.Drawing.SystemColors.Control
		Me._lbl_2.Cursor = System.Windows.Forms.Cursors.Default
		Me._lbl_2.ForeColor = System.Drawing.SystemColors.ControlText
		Me._lbl_2.Location = New System.Drawing.Point(14, 37)
		Me._lbl_2.Name = "_lbl_2"
		Me._lbl_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lbl_2.Size = New System.Drawing.Size(318, 12)
		Me._lbl_2.TabIndex = 4
		Me._lbl_2.Text = "なにも入力しない場合は、基準単価率が単価として設定されます。"
		'
		'_lbl_0
		'
		Me._lbl_0.AutoSize = True
		Me._lbl_0.BackColor = System.Drawing.SystemColors.Control
		Me._lbl_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._lbl_0.ForeColor = System.Drawing.SystemColors.ControlText
		Me._lbl_0.Location = New System.Drawing.Point(14, 14)
		Me._lbl_0.Name = "_lbl_0"
		Me._lbl_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lbl_0.Size = New System.Drawing.Size(465, 12)
		Me._lbl_0.TabIndex = 2
		Me._lbl_0.Text = "単価が分かる場所に単価を入力してください。基準単価率を元にすべての単価を自動計算します。"
		'
		'FormSpecial
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(580, 502)
		Me.Controls.Add(Me.cmdShowStand)
		Me.Controls.Add(Me.GridList)
		Me.Controls.Add(Me.cmdOK)
		Me.Controls.Add(Me._lbl_2)
		Me.Controls.Add(Me._lbl_0)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
		Me.Location = New System.Drawing.Point(3, 24)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "FormSpecial"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "基準単価の計算"
		CType(Me.GridList, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
#End Region 
End Class
