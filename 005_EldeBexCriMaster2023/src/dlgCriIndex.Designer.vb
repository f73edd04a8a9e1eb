<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgCriIndex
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgCriIndex))
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.gridGroup0 = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.gridGroup1 = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.gridGroup2 = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.gridGroup3 = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.lblExplain = New System.Windows.Forms.Label()
        Me.hlp = New System.Windows.Forms.HelpProvider()
        CType(Me.gridGroup0, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gridGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gridGroup2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gridGroup3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdOK
        '
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(507, 226)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(73, 25)
        Me.cmdOK.TabIndex = 0
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(586, 226)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(73, 25)
        Me.cmdCancel.TabIndex = 1
        Me.cmdCancel.Text = "ｷｬﾝｾﾙ"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'gridGroup0
        '
        Me.gridGroup0.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.gridGroup0.AllowEditing = False
        Me.gridGroup0.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.None
        Me.gridGroup0.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.gridGroup0.ColumnInfo = "2,1,0,0,0,80,Columns:"
        Me.gridGroup0.ExtendLastCol = True
        Me.gridGroup0.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.None
        Me.gridGroup0.Font = New System.Drawing.Font("MS UI Gothic", 9.0!)
        Me.gridGroup0.KeyActionEnter = C1.Win.C1FlexGrid.KeyActionEnum.None
        Me.gridGroup0.Location = New System.Drawing.Point(7, 35)
        Me.gridGroup0.Name = "gridGroup0"
        Me.gridGroup0.Rows.Count = 1
        Me.gridGroup0.Rows.DefaultSize = 16
        Me.gridGroup0.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row
        Me.gridGroup0.Size = New System.Drawing.Size(160, 183)
        Me.gridGroup0.StyleInfo = resources.GetString("gridGroup0.StyleInfo")
        Me.gridGroup0.TabIndex = 2
        Me.gridGroup0.Tree.Column = 1
        Me.gridGroup0.Tree.Style = C1.Win.C1FlexGrid.TreeStyleFlags.SimpleLeaf
        '
        'gridGroup1
        '
        Me.gridGroup1.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.gridGroup1.AllowEditing = False
        Me.gridGroup1.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.None
        Me.gridGroup1.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.gridGroup1.ColumnInfo = "2,1,0,0,0,80,Columns:"
        Me.gridGroup1.ExtendLastCol = True
        Me.gridGroup1.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.None
        Me.gridGroup1.Font = New System.Drawing.Font("MS UI Gothic", 9.0!)
        Me.gridGroup1.KeyActionEnter = C1.Win.C1FlexGrid.KeyActionEnum.None
        Me.gridGroup1.Location = New System.Drawing.Point(172, 35)
        Me.gridGroup1.Name = "gridGroup1"
        Me.gridGroup1.Rows.Count = 1
        Me.gridGroup1.Rows.DefaultSize = 16
        Me.gridGroup1.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row
        Me.gridGroup1.Size = New System.Drawing.Size(160, 183)
        Me.gridGroup1.StyleInfo = resources.GetString("gridGroup1.StyleInfo")
        Me.gridGroup1.TabIndex = 3
        '
        'gridGroup2
        '
        Me.gridGroup2.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.gridGroup2.AllowEditing = False
        Me.gridGroup2.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.None
        Me.gridGroup2.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.gridGroup2.ColumnInfo = "2,1,0,0,0,80,Columns:"
        Me.gridGroup2.ExtendLastCol = True
        Me.gridGroup2.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.None
        Me.gridGroup2.Font = New System.Drawing.Font("MS UI Gothic", 9.0!)
        Me.gridGroup2.KeyActionEnter = C1.Win.C1FlexGrid.KeyActionEnum.None
        Me.gridGroup2.Location = New System.Drawing.Point(337, 35)
        Me.gridGroup2.Name = "gridGroup2"
        Me.gridGroup2.Rows.Count = 1
        Me.gridGroup2.Rows.DefaultSize = 16
        Me.gridGroup2.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row
        Me.gridGroup2.Size = New System.Drawing.Size(160, 183)
        Me.gridGroup2.StyleInfo = resources.GetString("gridGroup2.StyleInfo")
        Me.gridGroup2.TabIndex = 4
        '
        'gridGroup3
        '
        Me.gridGroup3.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.gridGroup3.AllowEditing = False
        Me.gridGroup3.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.None
        Me.gridGroup3.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.gridGroup3.ColumnInfo = "4,1,0,0,0,80,Columns:"
        Me.gridGroup3.ExtendLastCol = True
        Me.gridGroup3.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.None
        Me.gridGroup3.Font = New System.Drawing.Font("MS UI Gothic", 9.0!)
        Me.gridGroup3.KeyActionEnter = C1.Win.C1FlexGrid.KeyActionEnum.None
        Me.gridGroup3.Location = New System.Drawing.Point(502, 35)
        Me.gridGroup3.Name = "gridGroup3"
        Me.gridGroup3.Rows.Count = 1
        Me.gridGroup3.Rows.DefaultSize = 16
        Me.gridGroup3.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row
        Me.gridGroup3.Size = New System.Drawing.Size(160, 183)
        Me.gridGroup3.StyleInfo = resources.GetString("gridGroup3.StyleInfo")
        Me.gridGroup3.TabIndex = 5
        '
        'lblExplain
        '
        Me.lblExplain.AutoSize = True
        Me.lblExplain.BackColor = System.Drawing.SystemColors.Control
        Me.lblExplain.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblExplain.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblExplain.Location = New System.Drawing.Point(10, 9)
        Me.lblExplain.Name = "lblExplain"
        Me.lblExplain.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblExplain.Size = New System.Drawing.Size(54, 12)
        Me.lblExplain.TabIndex = 6
        Me.lblExplain.Text = "lblExplain"
        '
        'dlgCriIndex
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(669, 353)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.gridGroup0)
        Me.Controls.Add(Me.gridGroup1)
        Me.Controls.Add(Me.gridGroup2)
        Me.Controls.Add(Me.gridGroup3)
        Me.Controls.Add(Me.lblExplain)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Location = New System.Drawing.Point(7, 33)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgCriIndex"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "単価"
        CType(Me.gridGroup0, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gridGroup1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gridGroup2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gridGroup3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents cmdOK As System.Windows.Forms.Button
    Private WithEvents cmdCancel As System.Windows.Forms.Button
    Private WithEvents gridGroup0 As C1.Win.C1FlexGrid.C1FlexGrid
    Private WithEvents gridGroup1 As C1.Win.C1FlexGrid.C1FlexGrid
    Private WithEvents gridGroup2 As C1.Win.C1FlexGrid.C1FlexGrid
    Private WithEvents gridGroup3 As C1.Win.C1FlexGrid.C1FlexGrid
    Private WithEvents lblExplain As System.Windows.Forms.Label
    Friend WithEvents hlp As System.Windows.Forms.HelpProvider
End Class
