<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormBeforeVal
#Region "Windows フォーム デザイナによって生成されたコード "

    '注意: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                If Not components Is Nothing Then
                    components.Dispose()
                End If
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer
	'注意: 以下のプロシージャは Windows フォーム デザイナで必要です。
	'Windows フォーム デザイナを使用して変更できます。  
	'コード エディタを使って変更しないでください。
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormBeforeVal))
        Me.LabelMakeValStandLine = New System.Windows.Forms.Label()
        Me.LabelMakeValNameLine = New System.Windows.Forms.Label()
        Me.LabelMakeValName = New System.Windows.Forms.Label()
        Me.LabelMakeValStand = New System.Windows.Forms.Label()
        Me.LabelMakeValUnit = New System.Windows.Forms.Label()
        Me.GridMakeVal = New C1.Win.C1FlexGrid.C1FlexGrid()
        CType(Me.GridMakeVal, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LabelMakeValStandLine
        '
        Me.LabelMakeValStandLine.BackColor = System.Drawing.SystemColors.WindowText
        Me.LabelMakeValStandLine.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelMakeValStandLine.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelMakeValStandLine.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelMakeValStandLine.Location = New System.Drawing.Point(10, 61)
        Me.LabelMakeValStandLine.Name = "LabelMakeValStandLine"
        Me.LabelMakeValStandLine.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelMakeValStandLine.Size = New System.Drawing.Size(146, 1)
        Me.LabelMakeValStandLine.TabIndex = 242
        Me.LabelMakeValStandLine.Text = "　"
        '
        'LabelMakeValNameLine
        '
        Me.LabelMakeValNameLine.BackColor = System.Drawing.SystemColors.WindowText
        Me.LabelMakeValNameLine.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelMakeValNameLine.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelMakeValNameLine.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelMakeValNameLine.Location = New System.Drawing.Point(12, 36)
        Me.LabelMakeValNameLine.Name = "LabelMakeValNameLine"
        Me.LabelMakeValNameLine.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelMakeValNameLine.Size = New System.Drawing.Size(146, 1)
        Me.LabelMakeValNameLine.TabIndex = 241
        Me.LabelMakeValNameLine.Text = "　"
        '
        'LabelMakeValName
        '
        Me.LabelMakeValName.BackColor = System.Drawing.Color.Transparent
        Me.LabelMakeValName.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelMakeValName.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelMakeValName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelMakeValName.Location = New System.Drawing.Point(12, 20)
        Me.LabelMakeValName.Name = "LabelMakeValName"
        Me.LabelMakeValName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelMakeValName.Size = New System.Drawing.Size(73, 9)
        Me.LabelMakeValName.TabIndex = 237
        Me.LabelMakeValName.Text = "名称"
        '
        'LabelMakeValStand
        '
        Me.LabelMakeValStand.BackColor = System.Drawing.Color.Transparent
        Me.LabelMakeValStand.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelMakeValStand.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelMakeValStand.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelMakeValStand.Location = New System.Drawing.Point(12, 44)
        Me.LabelMakeValStand.Name = "LabelMakeValStand"
        Me.LabelMakeValStand.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelMakeValStand.Size = New System.Drawing.Size(73, 9)
        Me.LabelMakeValStand.TabIndex = 239
        Me.LabelMakeValStand.Text = "規格"
        '
        'LabelMakeValUnit
        '
        Me.LabelMakeValUnit.BackColor = System.Drawing.Color.Transparent
        Me.LabelMakeValUnit.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelMakeValUnit.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelMakeValUnit.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelMakeValUnit.Location = New System.Drawing.Point(108, 44)
        Me.LabelMakeValUnit.Name = "LabelMakeValUnit"
        Me.LabelMakeValUnit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelMakeValUnit.Size = New System.Drawing.Size(73, 17)
        Me.LabelMakeValUnit.TabIndex = 240
        Me.LabelMakeValUnit.Text = "100m当り"
        '
        'GridMakeVal
        '
        Me.GridMakeVal.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.GridMakeVal.AllowEditing = False
        Me.GridMakeVal.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.GridMakeVal.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.GridMakeVal.ColumnInfo = "9,0,0,6,0,90,Columns:"
        Me.GridMakeVal.DropMode = C1.Win.C1FlexGrid.DropModeEnum.Manual
        Me.GridMakeVal.ExtendLastCol = True
        Me.GridMakeVal.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.None
        Me.GridMakeVal.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.GridMakeVal.HighLight = C1.Win.C1FlexGrid.HighLightEnum.Never
        Me.GridMakeVal.KeyActionEnter = C1.Win.C1FlexGrid.KeyActionEnum.None
        Me.GridMakeVal.Location = New System.Drawing.Point(12, 74)
        Me.GridMakeVal.Name = "GridMakeVal"
        Me.GridMakeVal.Rows.Count = 41
        Me.GridMakeVal.Rows.DefaultSize = 18
        Me.GridMakeVal.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.GridMakeVal.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Cell
        Me.GridMakeVal.Size = New System.Drawing.Size(314, 75)
        Me.GridMakeVal.StyleInfo = resources.GetString("GridMakeVal.StyleInfo")
        Me.GridMakeVal.TabIndex = 243
        '
        'FormBeforeVal
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(410, 280)
        Me.Controls.Add(Me.GridMakeVal)
        Me.Controls.Add(Me.LabelMakeValStandLine)
        Me.Controls.Add(Me.LabelMakeValNameLine)
        Me.Controls.Add(Me.LabelMakeValName)
        Me.Controls.Add(Me.LabelMakeValStand)
        Me.Controls.Add(Me.LabelMakeValUnit)
        Me.MinimizeBox = False
        Me.Name = "FormBeforeVal"
        Me.Text = "（参考）上書き前の代価表"
        CType(Me.GridMakeVal, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents LabelMakeValStandLine As System.Windows.Forms.Label
    Public WithEvents LabelMakeValNameLine As System.Windows.Forms.Label
    Public WithEvents LabelMakeValName As System.Windows.Forms.Label
    Public WithEvents LabelMakeValStand As System.Windows.Forms.Label
    Public WithEvents LabelMakeValUnit As System.Windows.Forms.Label
    Friend WithEvents GridMakeVal As C1.Win.C1FlexGrid.C1FlexGrid
#End Region
End Class
