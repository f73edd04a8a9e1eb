<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DialogExpMinPriceEdit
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DialogExpMinPriceEdit))
        Me.fraSub = New System.Windows.Forms.GroupBox()
        Me._lblPrice_33 = New System.Windows.Forms.Label()
        Me.ComboCompareAnswer = New System.Windows.Forms.ComboBox()
        Me.ComboCompareFormula = New System.Windows.Forms.ComboBox()
        Me.GridInput = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.GridFormula = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.ComboCompareIndex = New System.Windows.Forms.ComboBox()
        Me.txtSubName = New System.Windows.Forms.TextBox()
        Me._lblPrice_32 = New System.Windows.Forms.Label()
        Me._lblPrice_31 = New System.Windows.Forms.Label()
        Me._lblPrice_30 = New System.Windows.Forms.Label()
        Me._lblPrice_29 = New System.Windows.Forms.Label()
        Me._lblPrice_28 = New System.Windows.Forms.Label()
        Me._lblPrice_27 = New System.Windows.Forms.Label()
        Me._lblPrice_26 = New System.Windows.Forms.Label()
        Me._lblPrice_25 = New System.Windows.Forms.Label()
        Me._lblPrice_24 = New System.Windows.Forms.Label()
        Me._lblPrice_23 = New System.Windows.Forms.Label()
        Me._lblPrice_22 = New System.Windows.Forms.Label()
        Me._lblPrice_21 = New System.Windows.Forms.Label()
        Me._lblPrice_20 = New System.Windows.Forms.Label()
        Me._lblPrice_19 = New System.Windows.Forms.Label()
        Me._lblPrice_17 = New System.Windows.Forms.Label()
        Me._lblPrice_16 = New System.Windows.Forms.Label()
        Me._lblPrice_15 = New System.Windows.Forms.Label()
        Me._lblPrice_14 = New System.Windows.Forms.Label()
        Me._lblPrice_13 = New System.Windows.Forms.Label()
        Me._lblPrice_12 = New System.Windows.Forms.Label()
        Me._lblPrice_11 = New System.Windows.Forms.Label()
        Me._lblPrice_10 = New System.Windows.Forms.Label()
        Me._lblPrice_9 = New System.Windows.Forms.Label()
        Me._lblPrice_8 = New System.Windows.Forms.Label()
        Me._lblPrice_7 = New System.Windows.Forms.Label()
        Me._lblPrice_6 = New System.Windows.Forms.Label()
        Me._lblPrice_5 = New System.Windows.Forms.Label()
        Me._lblPrice_4 = New System.Windows.Forms.Label()
        Me._lblPrice_3 = New System.Windows.Forms.Label()
        Me._lblPrice_2 = New System.Windows.Forms.Label()
        Me._lblPrice_1 = New System.Windows.Forms.Label()
        Me._lblPrice_0 = New System.Windows.Forms.Label()
        Me._lbl_0 = New System.Windows.Forms.Label()
        Me._lblCompareLabel_1 = New System.Windows.Forms.Label()
        Me._lblCompareLabel_0 = New System.Windows.Forms.Label()
        Me.lblCompare = New System.Windows.Forms.Label()
        Me.lblInput = New System.Windows.Forms.Label()
        Me.lblFormula = New System.Windows.Forms.Label()
        Me.lblCompareIndex = New System.Windows.Forms.Label()
        Me.lblSubName = New System.Windows.Forms.Label()
        Me._lblPrice_18 = New System.Windows.Forms.Label()
        Me._lblFormulaBack_0 = New System.Windows.Forms.Label()
        Me._lblFormulaBack_1 = New System.Windows.Forms.Label()
        Me._lblFormulaBack_3 = New System.Windows.Forms.Label()
        Me._lblFormulaBack_2 = New System.Windows.Forms.Label()
        Me._lbl_4 = New System.Windows.Forms.Label()
        Me._lbl_3 = New System.Windows.Forms.Label()
        Me._lbl_2 = New System.Windows.Forms.Label()
        Me._lbl_1 = New System.Windows.Forms.Label()
        Me.ButtonLower = New System.Windows.Forms.Button()
        Me.ButtonUpper = New System.Windows.Forms.Button()
        Me.txtMainName = New System.Windows.Forms.TextBox()
        Me.ButtonCopy = New System.Windows.Forms.Button()
        Me.ButtonAdd = New System.Windows.Forms.Button()
        Me.ButtonDel = New System.Windows.Forms.Button()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.ButtonOK = New System.Windows.Forms.Button()
        Me.GridList = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.lblList = New System.Windows.Forms.Label()
        Me.lblMainName = New System.Windows.Forms.Label()
        Me.lblLine0 = New System.Windows.Forms.Label()
        Me.lblLine1 = New System.Windows.Forms.Label()
        Me.HelpProv = New System.Windows.Forms.HelpProvider()
        Me.ButtonSetting = New System.Windows.Forms.Button()
        Me.fraSub.SuspendLayout()
        CType(Me.GridInput, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridFormula, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'fraSub
        '
        Me.fraSub.BackColor = System.Drawing.SystemColors.Control
        Me.fraSub.Controls.Add(Me._lblPrice_33)
        Me.fraSub.Controls.Add(Me.ComboCompareAnswer)
        Me.fraSub.Controls.Add(Me.ComboCompareFormula)
        Me.fraSub.Controls.Add(Me.GridInput)
        Me.fraSub.Controls.Add(Me.GridFormula)
        Me.fraSub.Controls.Add(Me.ComboCompareIndex)
        Me.fraSub.Controls.Add(Me.txtSubName)
        Me.fraSub.Controls.Add(Me._lblPrice_32)
        Me.fraSub.Controls.Add(Me._lblPrice_31)
        Me.fraSub.Controls.Add(Me._lblPrice_30)
        Me.fraSub.Controls.Add(Me._lblPrice_29)
        Me.fraSub.Controls.Add(Me._lblPrice_28)
        Me.fraSub.Controls.Add(Me._lblPrice_27)
        Me.fraSub.Controls.Add(Me._lblPrice_26)
        Me.fraSub.Controls.Add(Me._lblPrice_25)
        Me.fraSub.Controls.Add(Me._lblPrice_24)
        Me.fraSub.Controls.Add(Me._lblPrice_23)
        Me.fraSub.Controls.Add(Me._lblPrice_22)
        Me.fraSub.Controls.Add(Me._lblPrice_21)
        Me.fraSub.Controls.Add(Me._lblPrice_20)
        Me.fraSub.Controls.Add(Me._lblPrice_19)
        Me.fraSub.Controls.Add(Me._lblPrice_17)
        Me.fraSub.Controls.Add(Me._lblPrice_16)
        Me.fraSub.Controls.Add(Me._lblPrice_15)
        Me.fraSub.Controls.Add(Me._lblPrice_14)
        Me.fraSub.Controls.Add(Me._lblPrice_13)
        Me.fraSub.Controls.Add(Me._lblPrice_12)
        Me.fraSub.Controls.Add(Me._lblPrice_11)
        Me.fraSub.Controls.Add(Me._lblPrice_10)
        Me.fraSub.Controls.Add(Me._lblPrice_9)
        Me.fraSub.Controls.Add(Me._lblPrice_8)
        Me.fraSub.Controls.Add(Me._lblPrice_7)
        Me.fraSub.Controls.Add(Me._lblPrice_6)
        Me.fraSub.Controls.Add(Me._lblPrice_5)
        Me.fraSub.Controls.Add(Me._lblPrice_4)
        Me.fraSub.Controls.Add(Me._lblPrice_3)
        Me.fraSub.Controls.Add(Me._lblPrice_2)
        Me.fraSub.Controls.Add(Me._lblPrice_1)
        Me.fraSub.Controls.Add(Me._lblPrice_0)
        Me.fraSub.Controls.Add(Me._lbl_0)
        Me.fraSub.Controls.Add(Me._lblCompareLabel_1)
        Me.fraSub.Controls.Add(Me._lblCompareLabel_0)
        Me.fraSub.Controls.Add(Me.lblCompare)
        Me.fraSub.Controls.Add(Me.lblInput)
        Me.fraSub.Controls.Add(Me.lblFormula)
        Me.fraSub.Controls.Add(Me.lblCompareIndex)
        Me.fraSub.Controls.Add(Me.lblSubName)
        Me.fraSub.Controls.Add(Me._lblPrice_18)
        Me.fraSub.Controls.Add(Me._lblFormulaBack_0)
        Me.fraSub.Controls.Add(Me._lblFormulaBack_1)
        Me.fraSub.Controls.Add(Me._lblFormulaBack_3)
        Me.fraSub.Controls.Add(Me._lblFormulaBack_2)
        Me.fraSub.Controls.Add(Me._lbl_4)
        Me.fraSub.Controls.Add(Me._lbl_3)
        Me.fraSub.Controls.Add(Me._lbl_2)
        Me.fraSub.Controls.Add(Me._lbl_1)
        Me.fraSub.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraSub.Location = New System.Drawing.Point(188, 54)
        Me.fraSub.Name = "fraSub"
        Me.fraSub.Padding = New System.Windows.Forms.Padding(0)
        Me.fraSub.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraSub.Size = New System.Drawing.Size(529, 419)
        Me.fraSub.TabIndex = 7
        Me.fraSub.TabStop = False
        Me.fraSub.Text = "基準詳細"
        '
        '_lblPrice_33
        '
        Me._lblPrice_33.AutoSize = True
        Me._lblPrice_33.BackColor = System.Drawing.SystemColors.Control
        Me._lblPrice_33.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblPrice_33.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblPrice_33.Location = New System.Drawing.Point(395, 261)
        Me._lblPrice_33.Name = "_lblPrice_33"
        Me._lblPrice_33.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblPrice_33.Size = New System.Drawing.Size(65, 12)
        Me._lblPrice_33.TabIndex = 68
        Me._lblPrice_33.Text = "消費税係数"
        '
        'ComboCompareAnswer
        '
        Me.ComboCompareAnswer.BackColor = System.Drawing.SystemColors.Window
        Me.ComboCompareAnswer.Cursor = System.Windows.Forms.Cursors.Default
        Me.ComboCompareAnswer.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboCompareAnswer.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ComboCompareAnswer.Items.AddRange(New Object() {"× 失格", "△ 注意"})
        Me.ComboCompareAnswer.Location = New System.Drawing.Point(359, 387)
        Me.ComboCompareAnswer.Name = "ComboCompareAnswer"
        Me.ComboCompareAnswer.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ComboCompareAnswer.Size = New System.Drawing.Size(100, 20)
        Me.ComboCompareAnswer.TabIndex = 13
        '
        'ComboCompareFormula
        '
        Me.ComboCompareFormula.BackColor = System.Drawing.SystemColors.Window
        Me.ComboCompareFormula.Cursor = System.Windows.Forms.Cursors.Default
        Me.ComboCompareFormula.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboCompareFormula.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ComboCompareFormula.Items.AddRange(New Object() {">=", ">", "<=", "<"})
        Me.ComboCompareFormula.Location = New System.Drawing.Point(157, 387)
        Me.ComboCompareFormula.Name = "ComboCompareFormula"
        Me.ComboCompareFormula.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ComboCompareFormula.Size = New System.Drawing.Size(54, 20)
        Me.ComboCompareFormula.TabIndex = 12
        '
        'GridInput
        '
        Me.GridInput.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.GridInput.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.None
        Me.GridInput.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.GridInput.AutoResize = True
        Me.GridInput.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.Light3D
        Me.GridInput.ColumnInfo = "4,1,0,0,0,90,Columns:"
        Me.GridInput.ExtendLastCol = True
        Me.GridInput.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.GridInput.HighLight = C1.Win.C1FlexGrid.HighLightEnum.WithFocus
        Me.GridInput.KeyActionEnter = C1.Win.C1FlexGrid.KeyActionEnum.None
        Me.GridInput.Location = New System.Drawing.Point(78, 284)
        Me.GridInput.Name = "GridInput"
        Me.GridInput.Rows.Count = 4
        Me.GridInput.Rows.DefaultSize = 18
        Me.GridInput.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Cell
        Me.GridInput.Size = New System.Drawing.Size(435, 65)
        Me.GridInput.StyleInfo = resources.GetString("GridInput.StyleInfo")
        Me.GridInput.TabIndex = 10
        Me.GridInput.Tree.Style = C1.Win.C1FlexGrid.TreeStyleFlags.None
        '
        'GridFormula
        '
        Me.GridFormula.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.GridFormula.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.None
        Me.GridFormula.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.GridFormula.AutoResize = True
        Me.GridFormula.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.Light3D
        Me.GridFormula.ColumnInfo = "1,0,0,0,0,90,Columns:"
        Me.GridFormula.ExtendLastCol = True
        Me.GridFormula.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.GridFormula.HighLight = C1.Win.C1FlexGrid.HighLightEnum.WithFocus
        Me.GridFormula.KeyActionEnter = C1.Win.C1FlexGrid.KeyActionEnum.None
        Me.GridFormula.Location = New System.Drawing.Point(78, 53)
        Me.GridFormula.Name = "GridFormula"
        Me.GridFormula.Rows.DefaultSize = 18
        Me.GridFormula.Rows.Fixed = 0
        Me.GridFormula.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Cell
        Me.GridFormula.Size = New System.Drawing.Size(435, 105)
        Me.GridFormula.StyleInfo = resources.GetString("GridFormula.StyleInfo")
        Me.GridFormula.TabIndex = 9
        Me.GridFormula.Tree.Style = C1.Win.C1FlexGrid.TreeStyleFlags.None
        '
        'ComboCompareIndex
        '
        Me.ComboCompareIndex.BackColor = System.Drawing.SystemColors.Window
        Me.ComboCompareIndex.Cursor = System.Windows.Forms.Cursors.Default
        Me.ComboCompareIndex.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboCompareIndex.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ComboCompareIndex.Location = New System.Drawing.Point(78, 360)
        Me.ComboCompareIndex.Name = "ComboCompareIndex"
        Me.ComboCompareIndex.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ComboCompareIndex.Size = New System.Drawing.Size(235, 20)
        Me.ComboCompareIndex.TabIndex = 11
        '
        'txtSubName
        '
        Me.txtSubName.AcceptsReturn = True
        Me.txtSubName.BackColor = System.Drawing.SystemColors.Window
        Me.txtSubName.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtSubName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtSubName.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.txtSubName.Location = New System.Drawing.Point(78, 24)
        Me.txtSubName.MaxLength = 0
        Me.txtSubName.Name = "txtSubName"
        Me.txtSubName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtSubName.Size = New System.Drawing.Size(435, 19)
        Me.txtSubName.TabIndex = 8
        '
        '_lblPrice_32
        '
        Me._lblPrice_32.AutoSize = True
        Me._lblPrice_32.BackColor = System.Drawing.SystemColors.Control
        Me._lblPrice_32.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblPrice_32.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblPrice_32.Location = New System.Drawing.Point(315, 261)
        Me._lblPrice_32.Name = "_lblPrice_32"
        Me._lblPrice_32.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblPrice_32.Size = New System.Drawing.Size(35, 12)
        Me._lblPrice_32.TabIndex = 66
        Me._lblPrice_32.Text = "入力2"
        '
        '_lblPrice_31
        '
        Me._lblPrice_31.AutoSize = True
        Me._lblPrice_31.BackColor = System.Drawing.SystemColors.Control
        Me._lblPrice_31.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblPrice_31.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblPrice_31.Location = New System.Drawing.Point(276, 261)
        Me._lblPrice_31.Name = "_lblPrice_31"
        Me._lblPrice_31.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblPrice_31.Size = New System.Drawing.Size(35, 12)
        Me._lblPrice_31.TabIndex = 65
        Me._lblPrice_31.Text = "入力1"
        '
        '_lblPrice_30
        '
        Me._lblPrice_30.AutoSize = True
        Me._lblPrice_30.BackColor = System.Drawing.SystemColors.Control
        Me._lblPrice_30.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblPrice_30.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblPrice_30.Location = New System.Drawing.Point(354, 261)
        Me._lblPrice_30.Name = "_lblPrice_30"
        Me._lblPrice_30.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblPrice_30.Size = New System.Drawing.Size(35, 12)
        Me._lblPrice_30.TabIndex = 64
        Me._lblPrice_30.Text = "入力3"
        '
        '_lblPrice_29
        '
        Me._lblPrice_29.AutoSize = True
        Me._lblPrice_29.BackColor = System.Drawing.SystemColors.Control
        Me._lblPrice_29.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblPrice_29.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblPrice_29.Location = New System.Drawing.Point(242, 261)
        Me._lblPrice_29.Name = "_lblPrice_29"
        Me._lblPrice_29.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblPrice_29.Size = New System.Drawing.Size(29, 12)
        Me._lblPrice_29.TabIndex = 59
        Me._lblPrice_29.Text = "答え"
        '
        '_lblPrice_28
        '
        Me._lblPrice_28.AutoSize = True
        Me._lblPrice_28.BackColor = System.Drawing.SystemColors.Control
        Me._lblPrice_28.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblPrice_28.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblPrice_28.Location = New System.Drawing.Point(175, 261)
        Me._lblPrice_28.Name = "_lblPrice_28"
        Me._lblPrice_28.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblPrice_28.Size = New System.Drawing.Size(11, 12)
        Me._lblPrice_28.TabIndex = 57
        Me._lblPrice_28.Text = "X"
        '
        '_lblPrice_27
        '
        Me._lblPrice_27.AutoSize = True
        Me._lblPrice_27.BackColor = System.Drawing.SystemColors.Control
        Me._lblPrice_27.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblPrice_27.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblPrice_27.Location = New System.Drawing.Point(197, 261)
        Me._lblPrice_27.Name = "_lblPrice_27"
        Me._lblPrice_27.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblPrice_27.Size = New System.Drawing.Size(11, 12)
        Me._lblPrice_27.TabIndex = 56
        Me._lblPrice_27.Text = "Y"
        '
        '_lblPrice_26
        '
        Me._lblPrice_26.AutoSize = True
        Me._lblPrice_26.BackColor = System.Drawing.SystemColors.Control
        Me._lblPrice_26.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblPrice_26.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblPrice_26.Location = New System.Drawing.Point(220, 261)
        Me._lblPrice_26.Name = "_lblPrice_26"
        Me._lblPrice_26.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblPrice_26.Size = New System.Drawing.Size(11, 12)
        Me._lblPrice_26.TabIndex = 55
        Me._lblPrice_26.Text = "Z"
        '
        '_lblPrice_25
        '
        Me._lblPrice_25.AutoSize = True
        Me._lblPrice_25.BackColor = System.Drawing.SystemColors.Control
        Me._lblPrice_25.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblPrice_25.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblPrice_25.Location = New System.Drawing.Point(390, 242)
        Me._lblPrice_25.Name = "_lblPrice_25"
        Me._lblPrice_25.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblPrice_25.Size = New System.Drawing.Size(11, 12)
        Me._lblPrice_25.TabIndex = 54
        Me._lblPrice_25.Text = ","
        '
        '_lblPrice_24
        '
        Me._lblPrice_24.AutoSize = True
        Me._lblPrice_24.BackColor = System.Drawing.SystemColors.Control
        Me._lblPrice_24.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblPrice_24.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblPrice_24.Location = New System.Drawing.Point(367, 242)
        Me._lblPrice_24.Name = "_lblPrice_24"
        Me._lblPrice_24.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblPrice_24.Size = New System.Drawing.Size(17, 12)
        Me._lblPrice_24.TabIndex = 53
        Me._lblPrice_24.Text = "IF"
        '
        '_lblPrice_23
        '
        Me._lblPrice_23.AutoSize = True
        Me._lblPrice_23.BackColor = System.Drawing.SystemColors.Control
        Me._lblPrice_23.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblPrice_23.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblPrice_23.Location = New System.Drawing.Point(175, 242)
        Me._lblPrice_23.Name = "_lblPrice_23"
        Me._lblPrice_23.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblPrice_23.Size = New System.Drawing.Size(23, 12)
        Me._lblPrice_23.TabIndex = 51
        Me._lblPrice_23.Text = "INT"
        '
        '_lblPrice_22
        '
        Me._lblPrice_22.AutoSize = True
        Me._lblPrice_22.BackColor = System.Drawing.SystemColors.Control
        Me._lblPrice_22.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblPrice_22.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblPrice_22.Location = New System.Drawing.Point(205, 242)
        Me._lblPrice_22.Name = "_lblPrice_22"
        Me._lblPrice_22.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblPrice_22.Size = New System.Drawing.Size(35, 12)
        Me._lblPrice_22.TabIndex = 50
        Me._lblPrice_22.Text = "ROUND"
        '
        '_lblPrice_21
        '
        Me._lblPrice_21.AutoSize = True
        Me._lblPrice_21.BackColor = System.Drawing.SystemColors.Control
        Me._lblPrice_21.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblPrice_21.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblPrice_21.Location = New System.Drawing.Point(247, 242)
        Me._lblPrice_21.Name = "_lblPrice_21"
        Me._lblPrice_21.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblPrice_21.Size = New System.Drawing.Size(59, 12)
        Me._lblPrice_21.TabIndex = 49
        Me._lblPrice_21.Text = "ROUNDDOWN"
        '
        '_lblPrice_20
        '
        Me._lblPrice_20.AutoSize = True
        Me._lblPrice_20.BackColor = System.Drawing.SystemColors.Control
        Me._lblPrice_20.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblPrice_20.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblPrice_20.Location = New System.Drawing.Point(313, 242)
        Me._lblPrice_20.Name = "_lblPrice_20"
        Me._lblPrice_20.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblPrice_20.Size = New System.Drawing.Size(47, 12)
        Me._lblPrice_20.TabIndex = 48
        Me._lblPrice_20.Text = "ROUNDUP"
        '
        '_lblPrice_19
        '
        Me._lblPrice_19.AutoSize = True
        Me._lblPrice_19.BackColor = System.Drawing.SystemColors.Control
        Me._lblPrice_19.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblPrice_19.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblPrice_19.Location = New System.Drawing.Point(354, 222)
        Me._lblPrice_19.Name = "_lblPrice_19"
        Me._lblPrice_19.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblPrice_19.Size = New System.Drawing.Size(17, 12)
        Me._lblPrice_19.TabIndex = 47
        Me._lblPrice_19.Text = ">="
        '
        '_lblPrice_17
        '
        Me._lblPrice_17.AutoSize = True
        Me._lblPrice_17.BackColor = System.Drawing.SystemColors.Control
        Me._lblPrice_17.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblPrice_17.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblPrice_17.Location = New System.Drawing.Point(399, 222)
        Me._lblPrice_17.Name = "_lblPrice_17"
        Me._lblPrice_17.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblPrice_17.Size = New System.Drawing.Size(17, 12)
        Me._lblPrice_17.TabIndex = 45
        Me._lblPrice_17.Text = "<="
        '
        '_lblPrice_16
        '
        Me._lblPrice_16.AutoSize = True
        Me._lblPrice_16.BackColor = System.Drawing.SystemColors.Control
        Me._lblPrice_16.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblPrice_16.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblPrice_16.Location = New System.Drawing.Point(421, 222)
        Me._lblPrice_16.Name = "_lblPrice_16"
        Me._lblPrice_16.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblPrice_16.Size = New System.Drawing.Size(17, 12)
        Me._lblPrice_16.TabIndex = 44
        Me._lblPrice_16.Text = "＜"
        '
        '_lblPrice_15
        '
        Me._lblPrice_15.AutoSize = True
        Me._lblPrice_15.BackColor = System.Drawing.SystemColors.Control
        Me._lblPrice_15.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblPrice_15.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblPrice_15.Location = New System.Drawing.Point(265, 222)
        Me._lblPrice_15.Name = "_lblPrice_15"
        Me._lblPrice_15.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblPrice_15.Size = New System.Drawing.Size(17, 12)
        Me._lblPrice_15.TabIndex = 43
        Me._lblPrice_15.Text = "（"
        '
        '_lblPrice_14
        '
        Me._lblPrice_14.AutoSize = True
        Me._lblPrice_14.BackColor = System.Drawing.SystemColors.Control
        Me._lblPrice_14.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblPrice_14.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblPrice_14.Location = New System.Drawing.Point(287, 222)
        Me._lblPrice_14.Name = "_lblPrice_14"
        Me._lblPrice_14.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblPrice_14.Size = New System.Drawing.Size(17, 12)
        Me._lblPrice_14.TabIndex = 42
        Me._lblPrice_14.Text = "）"
        '
        '_lblPrice_13
        '
        Me._lblPrice_13.AutoSize = True
        Me._lblPrice_13.BackColor = System.Drawing.SystemColors.Control
        Me._lblPrice_13.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblPrice_13.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblPrice_13.Location = New System.Drawing.Point(309, 222)
        Me._lblPrice_13.Name = "_lblPrice_13"
        Me._lblPrice_13.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblPrice_13.Size = New System.Drawing.Size(17, 12)
        Me._lblPrice_13.TabIndex = 41
        Me._lblPrice_13.Text = "＾"
        '
        '_lblPrice_12
        '
        Me._lblPrice_12.AutoSize = True
        Me._lblPrice_12.BackColor = System.Drawing.SystemColors.Control
        Me._lblPrice_12.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblPrice_12.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblPrice_12.Location = New System.Drawing.Point(332, 222)
        Me._lblPrice_12.Name = "_lblPrice_12"
        Me._lblPrice_12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblPrice_12.Size = New System.Drawing.Size(17, 12)
        Me._lblPrice_12.TabIndex = 40
        Me._lblPrice_12.Text = "＝"
        '
        '_lblPrice_11
        '
        Me._lblPrice_11.AutoSize = True
        Me._lblPrice_11.BackColor = System.Drawing.SystemColors.Control
        Me._lblPrice_11.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblPrice_11.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblPrice_11.Location = New System.Drawing.Point(175, 222)
        Me._lblPrice_11.Name = "_lblPrice_11"
        Me._lblPrice_11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblPrice_11.Size = New System.Drawing.Size(17, 12)
        Me._lblPrice_11.TabIndex = 38
        Me._lblPrice_11.Text = "＋"
        '
        '_lblPrice_10
        '
        Me._lblPrice_10.AutoSize = True
        Me._lblPrice_10.BackColor = System.Drawing.SystemColors.Control
        Me._lblPrice_10.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblPrice_10.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblPrice_10.Location = New System.Drawing.Point(198, 222)
        Me._lblPrice_10.Name = "_lblPrice_10"
        Me._lblPrice_10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblPrice_10.Size = New System.Drawing.Size(17, 12)
        Me._lblPrice_10.TabIndex = 37
        Me._lblPrice_10.Text = "－"
        '
        '_lblPrice_9
        '
        Me._lblPrice_9.AutoSize = True
        Me._lblPrice_9.BackColor = System.Drawing.SystemColors.Control
        Me._lblPrice_9.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblPrice_9.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblPrice_9.Location = New System.Drawing.Point(220, 222)
        Me._lblPrice_9.Name = "_lblPrice_9"
        Me._lblPrice_9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblPrice_9.Size = New System.Drawing.Size(17, 12)
        Me._lblPrice_9.TabIndex = 36
        Me._lblPrice_9.Text = "×"
        '
        '_lblPrice_8
        '
        Me._lblPrice_8.AutoSize = True
        Me._lblPrice_8.BackColor = System.Drawing.SystemColors.Control
        Me._lblPrice_8.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblPrice_8.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblPrice_8.Location = New System.Drawing.Point(242, 222)
        Me._lblPrice_8.Name = "_lblPrice_8"
        Me._lblPrice_8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblPrice_8.Size = New System.Drawing.Size(17, 12)
        Me._lblPrice_8.TabIndex = 35
        Me._lblPrice_8.Text = "÷"
        '
        '_lblPrice_7
        '
        Me._lblPrice_7.AutoSize = True
        Me._lblPrice_7.BackColor = System.Drawing.SystemColors.Control
        Me._lblPrice_7.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblPrice_7.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblPrice_7.Location = New System.Drawing.Point(422, 201)
        Me._lblPrice_7.Name = "_lblPrice_7"
        Me._lblPrice_7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblPrice_7.Size = New System.Drawing.Size(53, 12)
        Me._lblPrice_7.TabIndex = 33
        Me._lblPrice_7.Text = "工事費計"
        '
        '_lblPrice_6
        '
        Me._lblPrice_6.AutoSize = True
        Me._lblPrice_6.BackColor = System.Drawing.SystemColors.Control
        Me._lblPrice_6.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblPrice_6.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblPrice_6.Location = New System.Drawing.Point(360, 201)
        Me._lblPrice_6.Name = "_lblPrice_6"
        Me._lblPrice_6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblPrice_6.Size = New System.Drawing.Size(53, 12)
        Me._lblPrice_6.TabIndex = 32
        Me._lblPrice_6.Text = "工事価格"
        '
        '_lblPrice_5
        '
        Me._lblPrice_5.AutoSize = True
        Me._lblPrice_5.BackColor = System.Drawing.SystemColors.Control
        Me._lblPrice_5.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblPrice_5.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblPrice_5.Location = New System.Drawing.Point(262, 201)
        Me._lblPrice_5.Name = "_lblPrice_5"
        Me._lblPrice_5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblPrice_5.Size = New System.Drawing.Size(89, 12)
        Me._lblPrice_5.TabIndex = 31
        Me._lblPrice_5.Text = "一般管理費等計"
        '
        '_lblPrice_4
        '
        Me._lblPrice_4.AutoSize = True
        Me._lblPrice_4.BackColor = System.Drawing.SystemColors.Control
        Me._lblPrice_4.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblPrice_4.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblPrice_4.Location = New System.Drawing.Point(175, 201)
        Me._lblPrice_4.Name = "_lblPrice_4"
        Me._lblPrice_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblPrice_4.Size = New System.Drawing.Size(53, 12)
        Me._lblPrice_4.TabIndex = 30
        Me._lblPrice_4.Text = "工事原価"
        '
        '_lblPrice_3
        '
        Me._lblPrice_3.AutoSize = True
        Me._lblPrice_3.BackColor = System.Drawing.SystemColors.Control
        Me._lblPrice_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblPrice_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblPrice_3.Location = New System.Drawing.Point(422, 182)
        Me._lblPrice_3.Name = "_lblPrice_3"
        Me._lblPrice_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblPrice_3.Size = New System.Drawing.Size(77, 12)
        Me._lblPrice_3.TabIndex = 29
        Me._lblPrice_3.Text = "現場管理費計"
        '
        '_lblPrice_2
        '
        Me._lblPrice_2.AutoSize = True
        Me._lblPrice_2.BackColor = System.Drawing.SystemColors.Control
        Me._lblPrice_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblPrice_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblPrice_2.Location = New System.Drawing.Point(360, 182)
        Me._lblPrice_2.Name = "_lblPrice_2"
        Me._lblPrice_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblPrice_2.Size = New System.Drawing.Size(53, 12)
        Me._lblPrice_2.TabIndex = 28
        Me._lblPrice_2.Text = "純工事費"
        '
        '_lblPrice_1
        '
        Me._lblPrice_1.AutoSize = True
        Me._lblPrice_1.BackColor = System.Drawing.SystemColors.Control
        Me._lblPrice_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblPrice_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblPrice_1.Location = New System.Drawing.Point(262, 182)
        Me._lblPrice_1.Name = "_lblPrice_1"
        Me._lblPrice_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblPrice_1.Size = New System.Drawing.Size(65, 12)
        Me._lblPrice_1.TabIndex = 27
        Me._lblPrice_1.Text = "共通仮設費"
        '
        '_lblPrice_0
        '
        Me._lblPrice_0.AutoSize = True
        Me._lblPrice_0.BackColor = System.Drawing.SystemColors.Control
        Me._lblPrice_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblPrice_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblPrice_0.Location = New System.Drawing.Point(175, 182)
        Me._lblPrice_0.Name = "_lblPrice_0"
        Me._lblPrice_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblPrice_0.Size = New System.Drawing.Size(77, 12)
        Me._lblPrice_0.TabIndex = 26
        Me._lblPrice_0.Text = "直接工事費計"
        '
        '_lbl_0
        '
        Me._lbl_0.AutoSize = True
        Me._lbl_0.BackColor = System.Drawing.SystemColors.Control
        Me._lbl_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._lbl_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lbl_0.Location = New System.Drawing.Point(76, 163)
        Me._lbl_0.Name = "_lbl_0"
        Me._lbl_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lbl_0.Size = New System.Drawing.Size(419, 12)
        Me._lbl_0.TabIndex = 25
        Me._lbl_0.Text = "算式で使用できる文字： (文字をクリックすることで計算式に入力できます)"
        '
        '_lblCompareLabel_1
        '
        Me._lblCompareLabel_1.AutoSize = True
        Me._lblCompareLabel_1.BackColor = System.Drawing.SystemColors.Control
        Me._lblCompareLabel_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblCompareLabel_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblCompareLabel_1.Location = New System.Drawing.Point(216, 391)
        Me._lblCompareLabel_1.Name = "_lblCompareLabel_1"
        Me._lblCompareLabel_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblCompareLabel_1.Size = New System.Drawing.Size(143, 12)
        Me._lblCompareLabel_1.TabIndex = 24
        Me._lblCompareLabel_1.Text = "計算した基準価格 ならば"
        '
        '_lblCompareLabel_0
        '
        Me._lblCompareLabel_0.AutoSize = True
        Me._lblCompareLabel_0.BackColor = System.Drawing.SystemColors.Control
        Me._lblCompareLabel_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblCompareLabel_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblCompareLabel_0.Location = New System.Drawing.Point(78, 391)
        Me._lblCompareLabel_0.Name = "_lblCompareLabel_0"
        Me._lblCompareLabel_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblCompareLabel_0.Size = New System.Drawing.Size(77, 12)
        Me._lblCompareLabel_0.TabIndex = 23
        Me._lblCompareLabel_0.Text = "見積書の価格"
        '
        'lblCompare
        '
        Me.lblCompare.AutoSize = True
        Me.lblCompare.BackColor = System.Drawing.SystemColors.Control
        Me.lblCompare.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCompare.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCompare.Location = New System.Drawing.Point(17, 391)
        Me.lblCompare.Name = "lblCompare"
        Me.lblCompare.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCompare.Size = New System.Drawing.Size(65, 12)
        Me.lblCompare.TabIndex = 22
        Me.lblCompare.Text = "比較方法："
        '
        'lblInput
        '
        Me.lblInput.AutoSize = True
        Me.lblInput.BackColor = System.Drawing.SystemColors.Control
        Me.lblInput.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblInput.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblInput.Location = New System.Drawing.Point(17, 286)
        Me.lblInput.Name = "lblInput"
        Me.lblInput.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblInput.Size = New System.Drawing.Size(53, 12)
        Me.lblInput.TabIndex = 21
        Me.lblInput.Text = "入力値："
        '
        'lblFormula
        '
        Me.lblFormula.AutoSize = True
        Me.lblFormula.BackColor = System.Drawing.SystemColors.Control
        Me.lblFormula.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblFormula.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblFormula.Location = New System.Drawing.Point(17, 56)
        Me.lblFormula.Name = "lblFormula"
        Me.lblFormula.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblFormula.Size = New System.Drawing.Size(53, 12)
        Me.lblFormula.TabIndex = 20
        Me.lblFormula.Text = "計算式："
        '
        'lblCompareIndex
        '
        Me.lblCompareIndex.AutoSize = True
        Me.lblCompareIndex.BackColor = System.Drawing.SystemColors.Control
        Me.lblCompareIndex.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCompareIndex.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCompareIndex.Location = New System.Drawing.Point(17, 364)
        Me.lblCompareIndex.Name = "lblCompareIndex"
        Me.lblCompareIndex.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCompareIndex.Size = New System.Drawing.Size(65, 12)
        Me.lblCompareIndex.TabIndex = 19
        Me.lblCompareIndex.Text = "対象項目："
        '
        'lblSubName
        '
        Me.lblSubName.AutoSize = True
        Me.lblSubName.BackColor = System.Drawing.SystemColors.Control
        Me.lblSubName.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblSubName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSubName.Location = New System.Drawing.Point(17, 28)
        Me.lblSubName.Name = "lblSubName"
        Me.lblSubName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblSubName.Size = New System.Drawing.Size(53, 12)
        Me.lblSubName.TabIndex = 18
        Me.lblSubName.Text = "基準名："
        '
        '_lblPrice_18
        '
        Me._lblPrice_18.AutoSize = True
        Me._lblPrice_18.BackColor = System.Drawing.SystemColors.Control
        Me._lblPrice_18.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblPrice_18.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblPrice_18.Location = New System.Drawing.Point(376, 222)
        Me._lblPrice_18.Name = "_lblPrice_18"
        Me._lblPrice_18.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblPrice_18.Size = New System.Drawing.Size(17, 12)
        Me._lblPrice_18.TabIndex = 46
        Me._lblPrice_18.Text = "＞"
        '
        '_lblFormulaBack_0
        '
        Me._lblFormulaBack_0.BackColor = System.Drawing.SystemColors.Control
        Me._lblFormulaBack_0.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me._lblFormulaBack_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblFormulaBack_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblFormulaBack_0.Location = New System.Drawing.Point(169, 178)
        Me._lblFormulaBack_0.Name = "_lblFormulaBack_0"
        Me._lblFormulaBack_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblFormulaBack_0.Size = New System.Drawing.Size(344, 38)
        Me._lblFormulaBack_0.TabIndex = 60
        '
        '_lblFormulaBack_1
        '
        Me._lblFormulaBack_1.BackColor = System.Drawing.SystemColors.Control
        Me._lblFormulaBack_1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me._lblFormulaBack_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblFormulaBack_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblFormulaBack_1.Location = New System.Drawing.Point(169, 217)
        Me._lblFormulaBack_1.Name = "_lblFormulaBack_1"
        Me._lblFormulaBack_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblFormulaBack_1.Size = New System.Drawing.Size(344, 19)
        Me._lblFormulaBack_1.TabIndex = 61
        '
        '_lblFormulaBack_3
        '
        Me._lblFormulaBack_3.BackColor = System.Drawing.SystemColors.Control
        Me._lblFormulaBack_3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me._lblFormulaBack_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblFormulaBack_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblFormulaBack_3.Location = New System.Drawing.Point(169, 258)
        Me._lblFormulaBack_3.Name = "_lblFormulaBack_3"
        Me._lblFormulaBack_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblFormulaBack_3.Size = New System.Drawing.Size(344, 19)
        Me._lblFormulaBack_3.TabIndex = 63
        '
        '_lblFormulaBack_2
        '
        Me._lblFormulaBack_2.BackColor = System.Drawing.SystemColors.Control
        Me._lblFormulaBack_2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me._lblFormulaBack_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblFormulaBack_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblFormulaBack_2.Location = New System.Drawing.Point(169, 238)
        Me._lblFormulaBack_2.Name = "_lblFormulaBack_2"
        Me._lblFormulaBack_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblFormulaBack_2.Size = New System.Drawing.Size(344, 19)
        Me._lblFormulaBack_2.TabIndex = 62
        '
        '_lbl_4
        '
        Me._lbl_4.AutoSize = True
        Me._lbl_4.BackColor = System.Drawing.SystemColors.Control
        Me._lbl_4.Cursor = System.Windows.Forms.Cursors.Default
        Me._lbl_4.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lbl_4.Location = New System.Drawing.Point(76, 261)
        Me._lbl_4.Name = "_lbl_4"
        Me._lbl_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lbl_4.Size = New System.Drawing.Size(77, 12)
        Me._lbl_4.TabIndex = 58
        Me._lbl_4.Text = "＜変数など＞"
        '
        '_lbl_3
        '
        Me._lbl_3.AutoSize = True
        Me._lbl_3.BackColor = System.Drawing.SystemColors.Control
        Me._lbl_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._lbl_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lbl_3.Location = New System.Drawing.Point(76, 242)
        Me._lbl_3.Name = "_lbl_3"
        Me._lbl_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lbl_3.Size = New System.Drawing.Size(77, 12)
        Me._lbl_3.TabIndex = 52
        Me._lbl_3.Text = "＜関数など＞"
        '
        '_lbl_2
        '
        Me._lbl_2.AutoSize = True
        Me._lbl_2.BackColor = System.Drawing.SystemColors.Control
        Me._lbl_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._lbl_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lbl_2.Location = New System.Drawing.Point(76, 220)
        Me._lbl_2.Name = "_lbl_2"
        Me._lbl_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lbl_2.Size = New System.Drawing.Size(89, 12)
        Me._lbl_2.TabIndex = 39
        Me._lbl_2.Text = "＜演算子など＞"
        '
        '_lbl_1
        '
        Me._lbl_1.AutoSize = True
        Me._lbl_1.BackColor = System.Drawing.SystemColors.Control
        Me._lbl_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._lbl_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lbl_1.Location = New System.Drawing.Point(76, 182)
        Me._lbl_1.Name = "_lbl_1"
        Me._lbl_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lbl_1.Size = New System.Drawing.Size(89, 12)
        Me._lbl_1.TabIndex = 34
        Me._lbl_1.Text = "＜価格取得用＞"
        '
        'ButtonLower
        '
        Me.ButtonLower.BackColor = System.Drawing.SystemColors.Control
        Me.ButtonLower.Cursor = System.Windows.Forms.Cursors.Default
        Me.ButtonLower.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ButtonLower.Location = New System.Drawing.Point(92, 483)
        Me.ButtonLower.Name = "ButtonLower"
        Me.ButtonLower.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ButtonLower.Size = New System.Drawing.Size(84, 25)
        Me.ButtonLower.TabIndex = 6
        Me.ButtonLower.Text = "並替 下に"
        Me.ButtonLower.UseVisualStyleBackColor = True
        '
        'ButtonUpper
        '
        Me.ButtonUpper.BackColor = System.Drawing.SystemColors.Control
        Me.ButtonUpper.Cursor = System.Windows.Forms.Cursors.Default
        Me.ButtonUpper.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ButtonUpper.Location = New System.Drawing.Point(8, 483)
        Me.ButtonUpper.Name = "ButtonUpper"
        Me.ButtonUpper.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ButtonUpper.Size = New System.Drawing.Size(84, 25)
        Me.ButtonUpper.TabIndex = 5
        Me.ButtonUpper.Text = "並替 上に"
        Me.ButtonUpper.UseVisualStyleBackColor = True
        '
        'txtMainName
        '
        Me.txtMainName.AcceptsReturn = True
        Me.txtMainName.BackColor = System.Drawing.SystemColors.Window
        Me.txtMainName.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtMainName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtMainName.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.txtMainName.Location = New System.Drawing.Point(57, 10)
        Me.txtMainName.MaxLength = 0
        Me.txtMainName.Name = "txtMainName"
        Me.txtMainName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtMainName.Size = New System.Drawing.Size(660, 19)
        Me.txtMainName.TabIndex = 0
        '
        'ButtonCopy
        '
        Me.ButtonCopy.BackColor = System.Drawing.SystemColors.Control
        Me.ButtonCopy.Cursor = System.Windows.Forms.Cursors.Default
        Me.ButtonCopy.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ButtonCopy.Location = New System.Drawing.Point(65, 456)
        Me.ButtonCopy.Name = "ButtonCopy"
        Me.ButtonCopy.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ButtonCopy.Size = New System.Drawing.Size(55, 25)
        Me.ButtonCopy.TabIndex = 3
        Me.ButtonCopy.Text = "コピー"
        Me.ButtonCopy.UseVisualStyleBackColor = True
        '
        'ButtonAdd
        '
        Me.ButtonAdd.BackColor = System.Drawing.SystemColors.Control
        Me.ButtonAdd.Cursor = System.Windows.Forms.Cursors.Default
        Me.ButtonAdd.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ButtonAdd.Location = New System.Drawing.Point(8, 456)
        Me.ButtonAdd.Name = "ButtonAdd"
        Me.ButtonAdd.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ButtonAdd.Size = New System.Drawing.Size(55, 25)
        Me.ButtonAdd.TabIndex = 2
        Me.ButtonAdd.Text = "追加"
        Me.ButtonAdd.UseVisualStyleBackColor = True
        '
        'ButtonDel
        '
        Me.ButtonDel.BackColor = System.Drawing.SystemColors.Control
        Me.ButtonDel.Cursor = System.Windows.Forms.Cursors.Default
        Me.ButtonDel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ButtonDel.Location = New System.Drawing.Point(121, 456)
        Me.ButtonDel.Name = "ButtonDel"
        Me.ButtonDel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ButtonDel.Size = New System.Drawing.Size(55, 25)
        Me.ButtonDel.TabIndex = 4
        Me.ButtonDel.Text = "削除"
        Me.ButtonDel.UseVisualStyleBackColor = True
        '
        'ButtonCancel
        '
        Me.ButtonCancel.BackColor = System.Drawing.SystemColors.Control
        Me.ButtonCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.ButtonCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ButtonCancel.Location = New System.Drawing.Point(623, 482)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ButtonCancel.Size = New System.Drawing.Size(94, 25)
        Me.ButtonCancel.TabIndex = 1
        Me.ButtonCancel.Text = "キャンセル"
        Me.ButtonCancel.UseVisualStyleBackColor = True
        '
        'ButtonOK
        '
        Me.ButtonOK.BackColor = System.Drawing.SystemColors.Control
        Me.ButtonOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.ButtonOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ButtonOK.Location = New System.Drawing.Point(524, 483)
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ButtonOK.Size = New System.Drawing.Size(94, 25)
        Me.ButtonOK.TabIndex = 0
        Me.ButtonOK.Text = "保存"
        Me.ButtonOK.UseVisualStyleBackColor = True
        '
        'GridList
        '
        Me.GridList.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.GridList.AllowEditing = False
        Me.GridList.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.None
        Me.GridList.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.GridList.ColumnInfo = "2,1,0,0,0,90,Columns:"
        Me.GridList.ExtendLastCol = True
        Me.GridList.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.None
        Me.GridList.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.GridList.KeyActionEnter = C1.Win.C1FlexGrid.KeyActionEnum.None
        Me.GridList.Location = New System.Drawing.Point(8, 73)
        Me.GridList.Name = "GridList"
        Me.GridList.Rows.Count = 2
        Me.GridList.Rows.DefaultSize = 18
        Me.GridList.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row
        Me.GridList.Size = New System.Drawing.Size(170, 377)
        Me.GridList.StyleInfo = resources.GetString("GridList.StyleInfo")
        Me.GridList.TabIndex = 1
        Me.GridList.Tree.Style = C1.Win.C1FlexGrid.TreeStyleFlags.None
        '
        'lblList
        '
        Me.lblList.AutoSize = True
        Me.lblList.BackColor = System.Drawing.SystemColors.Control
        Me.lblList.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblList.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblList.Location = New System.Drawing.Point(8, 54)
        Me.lblList.Name = "lblList"
        Me.lblList.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblList.Size = New System.Drawing.Size(65, 12)
        Me.lblList.TabIndex = 17
        Me.lblList.Text = "基準一覧："
        '
        'lblMainName
        '
        Me.lblMainName.AutoSize = True
        Me.lblMainName.BackColor = System.Drawing.SystemColors.Control
        Me.lblMainName.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblMainName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblMainName.Location = New System.Drawing.Point(8, 14)
        Me.lblMainName.Name = "lblMainName"
        Me.lblMainName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblMainName.Size = New System.Drawing.Size(41, 12)
        Me.lblMainName.TabIndex = 16
        Me.lblMainName.Text = "名称："
        '
        'lblLine0
        '
        Me.lblLine0.BackColor = System.Drawing.SystemColors.ActiveBorder
        Me.lblLine0.Location = New System.Drawing.Point(5, 41)
        Me.lblLine0.Name = "lblLine0"
        Me.lblLine0.Size = New System.Drawing.Size(717, 1)
        Me.lblLine0.TabIndex = 23
        '
        'lblLine1
        '
        Me.lblLine1.BackColor = System.Drawing.SystemColors.Window
        Me.lblLine1.Location = New System.Drawing.Point(5, 43)
        Me.lblLine1.Name = "lblLine1"
        Me.lblLine1.Size = New System.Drawing.Size(717, 1)
        Me.lblLine1.TabIndex = 24
        '
        'ButtonSetting
        '
        Me.ButtonSetting.BackColor = System.Drawing.SystemColors.Control
        Me.ButtonSetting.Cursor = System.Windows.Forms.Cursors.Default
        Me.ButtonSetting.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ButtonSetting.Location = New System.Drawing.Point(188, 483)
        Me.ButtonSetting.Name = "ButtonSetting"
        Me.ButtonSetting.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ButtonSetting.Size = New System.Drawing.Size(96, 25)
        Me.ButtonSetting.TabIndex = 25
        Me.ButtonSetting.Text = "補正設定"
        Me.ButtonSetting.UseVisualStyleBackColor = True
        '
        'DialogExpMinPriceEdit
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(727, 517)
        Me.Controls.Add(Me.ButtonSetting)
        Me.Controls.Add(Me.lblLine1)
        Me.Controls.Add(Me.lblLine0)
        Me.Controls.Add(Me.fraSub)
        Me.Controls.Add(Me.ButtonLower)
        Me.Controls.Add(Me.ButtonUpper)
        Me.Controls.Add(Me.txtMainName)
        Me.Controls.Add(Me.ButtonCopy)
        Me.Controls.Add(Me.ButtonAdd)
        Me.Controls.Add(Me.ButtonDel)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.ButtonOK)
        Me.Controls.Add(Me.GridList)
        Me.Controls.Add(Me.lblList)
        Me.Controls.Add(Me.lblMainName)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Location = New System.Drawing.Point(3, 22)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DialogExpMinPriceEdit"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.HelpProv.SetShowHelp(Me, True)
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "基準価格算出データの編集"
        Me.fraSub.ResumeLayout(False)
        Me.fraSub.PerformLayout()
        CType(Me.GridInput, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridFormula, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents ComboCompareAnswer As System.Windows.Forms.ComboBox
    Private WithEvents ComboCompareFormula As System.Windows.Forms.ComboBox
    Private WithEvents GridInput As C1.Win.C1FlexGrid.C1FlexGrid
    Private WithEvents GridFormula As C1.Win.C1FlexGrid.C1FlexGrid
    Private WithEvents ComboCompareIndex As System.Windows.Forms.ComboBox
    Private WithEvents txtSubName As System.Windows.Forms.TextBox
    Private WithEvents _lblPrice_32 As System.Windows.Forms.Label
    Private WithEvents _lblPrice_31 As System.Windows.Forms.Label
    Private WithEvents _lblPrice_30 As System.Windows.Forms.Label
    Private WithEvents _lblPrice_29 As System.Windows.Forms.Label
    Private WithEvents _lbl_4 As System.Windows.Forms.Label
    Private WithEvents _lblPrice_28 As System.Windows.Forms.Label
    Private WithEvents _lblPrice_27 As System.Windows.Forms.Label
    Private WithEvents _lblPrice_26 As System.Windows.Forms.Label
    Private WithEvents _lblPrice_25 As System.Windows.Forms.Label
    Private WithEvents _lblPrice_24 As System.Windows.Forms.Label
    Private WithEvents _lbl_3 As System.Windows.Forms.Label
    Private WithEvents _lblPrice_23 As System.Windows.Forms.Label
    Private WithEvents _lblPrice_22 As System.Windows.Forms.Label
    Private WithEvents _lblPrice_21 As System.Windows.Forms.Label
    Private WithEvents _lblPrice_20 As System.Windows.Forms.Label
    Private WithEvents _lblPrice_19 As System.Windows.Forms.Label
    Private WithEvents _lblPrice_17 As System.Windows.Forms.Label
    Private WithEvents _lblPrice_16 As System.Windows.Forms.Label
    Private WithEvents _lblPrice_15 As System.Windows.Forms.Label
    Private WithEvents _lblPrice_14 As System.Windows.Forms.Label
    Private WithEvents _lblPrice_13 As System.Windows.Forms.Label
    Private WithEvents _lblPrice_12 As System.Windows.Forms.Label
    Private WithEvents _lbl_2 As System.Windows.Forms.Label
    Private WithEvents _lblPrice_11 As System.Windows.Forms.Label
    Private WithEvents _lblPrice_10 As System.Windows.Forms.Label
    Private WithEvents _lblPrice_9 As System.Windows.Forms.Label
    Private WithEvents _lblPrice_8 As System.Windows.Forms.Label
    Private WithEvents _lbl_1 As System.Windows.Forms.Label
    Private WithEvents _lblPrice_7 As System.Windows.Forms.Label
    Private WithEvents _lblPrice_6 As System.Windows.Forms.Label
    Private WithEvents _lblPrice_5 As System.Windows.Forms.Label
    Private WithEvents _lblPrice_4 As System.Windows.Forms.Label
    Private WithEvents _lblPrice_3 As System.Windows.Forms.Label
    Private WithEvents _lblPrice_2 As System.Windows.Forms.Label
    Private WithEvents _lblPrice_1 As System.Windows.Forms.Label
    Private WithEvents _lblPrice_0 As System.Windows.Forms.Label
    Private WithEvents _lbl_0 As System.Windows.Forms.Label
    Private WithEvents _lblCompareLabel_1 As System.Windows.Forms.Label
    Private WithEvents _lblCompareLabel_0 As System.Windows.Forms.Label
    Private WithEvents lblCompare As System.Windows.Forms.Label
    Private WithEvents lblInput As System.Windows.Forms.Label
    Private WithEvents lblFormula As System.Windows.Forms.Label
    Private WithEvents lblCompareIndex As System.Windows.Forms.Label
    Private WithEvents lblSubName As System.Windows.Forms.Label
    Private WithEvents _lblPrice_18 As System.Windows.Forms.Label
    Private WithEvents _lblFormulaBack_0 As System.Windows.Forms.Label
    Private WithEvents _lblFormulaBack_1 As System.Windows.Forms.Label
    Private WithEvents _lblFormulaBack_3 As System.Windows.Forms.Label
    Private WithEvents _lblFormulaBack_2 As System.Windows.Forms.Label
    Private WithEvents fraSub As System.Windows.Forms.GroupBox
    Private WithEvents ButtonLower As System.Windows.Forms.Button
    Private WithEvents ButtonUpper As System.Windows.Forms.Button
    Private WithEvents txtMainName As System.Windows.Forms.TextBox
    Private WithEvents ButtonCopy As System.Windows.Forms.Button
    Private WithEvents ButtonAdd As System.Windows.Forms.Button
    Private WithEvents ButtonDel As System.Windows.Forms.Button
    Private WithEvents ButtonCancel As System.Windows.Forms.Button
    Private WithEvents ButtonOK As System.Windows.Forms.Button
    Private WithEvents GridList As C1.Win.C1FlexGrid.C1FlexGrid
    Private WithEvents lblList As System.Windows.Forms.Label
    Private WithEvents lblMainName As System.Windows.Forms.Label
    Private WithEvents lblLine0 As System.Windows.Forms.Label
    Private WithEvents lblLine1 As System.Windows.Forms.Label
    Private WithEvents HelpProv As System.Windows.Forms.HelpProvider
    Private WithEvents _lblPrice_33 As System.Windows.Forms.Label
    Private WithEvents ButtonSetting As System.Windows.Forms.Button
End Class
