Partial Friend Class FormIntoCri
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormIntoCri))
        Me.ButtonOK = New System.Windows.Forms.Button()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.tabPage = New System.Windows.Forms.TabControl()
        Me.tabPage0 = New System.Windows.Forms.TabPage()
        Me.fra0 = New System.Windows.Forms.Panel()
        Me.picCriSplit = New System.Windows.Forms.PictureBox()
        Me.gridCriGroup1 = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.gridCriGroup2 = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.gridCriList = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.gridCriGroup0 = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.gridCriGroup3 = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.tabPage2 = New System.Windows.Forms.TabPage()
        Me.fra2 = New System.Windows.Forms.Panel()
        Me.cboCase = New System.Windows.Forms.ComboBox()
        Me.cboFind1 = New System.Windows.Forms.ComboBox()
        Me.cmdFind1 = New System.Windows.Forms.Button()
        Me.cboFind0 = New System.Windows.Forms.ComboBox()
        Me.cmdFind0 = New System.Windows.Forms.Button()
        Me.gridFind = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.lblHelp = New System.Windows.Forms.Label()
        Me.tabPage1 = New System.Windows.Forms.TabPage()
        Me.fra1 = New System.Windows.Forms.Panel()
        Me.fraMade = New System.Windows.Forms.GroupBox()
        Me.optMade4 = New System.Windows.Forms.RadioButton()
        Me.optMade3 = New System.Windows.Forms.RadioButton()
        Me.optMade2 = New System.Windows.Forms.RadioButton()
        Me.optMade1 = New System.Windows.Forms.RadioButton()
        Me.optMade0 = New System.Windows.Forms.RadioButton()
        Me.gridMade = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.lblKenCode = New System.Windows.Forms.Label()
        Me.cmdCriChangeViewKB = New System.Windows.Forms.Button()
        Me.MenuTab = New System.Windows.Forms.MenuStrip()
        Me.MenuCriChangeViewKBItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuCriChangeViewKBItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuCriChangeViewKBItem3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuCriChangeViewKBItem4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuCriChangeViewKBItem5 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuCriChangeViewKBItem6 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuCriChangeViewKBItem7 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuCriChangeViewKBItem8 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuCriChangeViewKBItem9 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuCriChangeViewKBItem10 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuCriChangeViewKBItem11 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuCriChangeViewKBItem12 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuCriChangeViewKBItem13 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuCriChangeViewKBItem14 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuCriChangeViewKBItem15 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuCriChangeViewKBItem16 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuCriChangeViewKBItem17 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuCriChangeViewKBItem18 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuCriChangeViewKBItem19 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuCriChangeViewKBItem20 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuCriChangeViewKBItem21 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuCriChangeViewKBItem22 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuCriChangeViewKBItem23 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuCriChangeViewKBItem24 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuCriChangeViewKBItem25 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuCriChangeViewKBItem26 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuCriChangeViewKBItem27 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuCriChangeViewKBItem28 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuCriChangeViewKBItem29 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuCriChangeViewKBItem30 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuCriIndexHistoryItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuCriIndexHistoryItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuCriIndexHistoryItem3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuCriIndexHistoryItem4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuCriIndexHistoryItem5 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuCriIndexHistoryItem6 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuCriIndexHistoryItem7 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuCriIndexHistoryItem8 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuCriIndexHistoryItem9 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuCriIndexHistoryItem10 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tabPage.SuspendLayout()
        Me.tabPage0.SuspendLayout()
        Me.fra0.SuspendLayout()
        CType(Me.picCriSplit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gridCriGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gridCriGroup2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gridCriList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gridCriGroup0, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gridCriGroup3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabPage2.SuspendLayout()
        Me.fra2.SuspendLayout()
        CType(Me.gridFind, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabPage1.SuspendLayout()
        Me.fra1.SuspendLayout()
        Me.fraMade.SuspendLayout()
        CType(Me.gridMade, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MenuTab.SuspendLayout()
        Me.SuspendLayout()
        '
        'ButtonOK
        '
        Me.ButtonOK.BackColor = System.Drawing.SystemColors.Control
        Me.ButtonOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.ButtonOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ButtonOK.Location = New System.Drawing.Point(284, 380)
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ButtonOK.Size = New System.Drawing.Size(81, 25)
        Me.ButtonOK.TabIndex = 0
        Me.ButtonOK.Text = "OK"
        Me.ButtonOK.UseVisualStyleBackColor = True
        '
        'ButtonCancel
        '
        Me.ButtonCancel.BackColor = System.Drawing.SystemColors.Control
        Me.ButtonCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ButtonCancel.Location = New System.Drawing.Point(372, 380)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ButtonCancel.Size = New System.Drawing.Size(81, 25)
        Me.ButtonCancel.TabIndex = 1
        Me.ButtonCancel.Text = "キャンセル"
        Me.ButtonCancel.UseVisualStyleBackColor = True
        '
        'tabPage
        '
        Me.tabPage.Controls.Add(Me.tabPage0)
        Me.tabPage.Controls.Add(Me.tabPage2)
        Me.tabPage.Controls.Add(Me.tabPage1)
        Me.tabPage.ItemSize = New System.Drawing.Size(60, 16)
        Me.tabPage.Location = New System.Drawing.Point(-3, 0)
        Me.tabPage.Name = "tabPage"
        Me.tabPage.SelectedIndex = 0
        Me.tabPage.Size = New System.Drawing.Size(477, 365)
        Me.tabPage.SizeMode = System.Windows.Forms.TabSizeMode.Fixed
        Me.tabPage.TabIndex = 2
        '
        'tabPage0
        '
        Me.tabPage0.Controls.Add(Me.fra0)
        Me.tabPage0.Location = New System.Drawing.Point(4, 20)
        Me.tabPage0.Name = "tabPage0"
        Me.tabPage0.Size = New System.Drawing.Size(469, 341)
        Me.tabPage0.TabIndex = 0
        Me.tabPage0.Tag = "CRI"
        Me.tabPage0.Text = " 単価 "
        Me.tabPage0.UseVisualStyleBackColor = True
        '
        'fra0
        '
        Me.fra0.BackColor = System.Drawing.SystemColors.Control
        Me.fra0.Controls.Add(Me.picCriSplit)
        Me.fra0.Controls.Add(Me.gridCriGroup1)
        Me.fra0.Controls.Add(Me.gridCriGroup2)
        Me.fra0.Controls.Add(Me.gridCriList)
        Me.fra0.Controls.Add(Me.gridCriGroup0)
        Me.fra0.Controls.Add(Me.gridCriGroup3)
        Me.fra0.Cursor = System.Windows.Forms.Cursors.Default
        Me.fra0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fra0.Location = New System.Drawing.Point(12, 40)
        Me.fra0.Name = "fra0"
        Me.fra0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fra0.Size = New System.Drawing.Size(413, 309)
        Me.fra0.TabIndex = 3
        '
        'picCriSplit
        '
        Me.picCriSplit.BackColor = System.Drawing.SystemColors.Control
        Me.picCriSplit.Cursor = System.Windows.Forms.Cursors.SizeNS
        Me.picCriSplit.ForeColor = System.Drawing.SystemColors.WindowText
        Me.picCriSplit.Location = New System.Drawing.Point(24, 60)
        Me.picCriSplit.Name = "picCriSplit"
        Me.picCriSplit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picCriSplit.Size = New System.Drawing.Size(241, 5)
        Me.picCriSplit.TabIndex = 8
        Me.picCriSplit.TabStop = False
        '
        'gridCriGroup1
        '
        Me.gridCriGroup1.AllowEditing = False
        Me.gridCriGroup1.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.gridCriGroup1.ColumnInfo = "2,1,0,0,0,90,Columns:"
        Me.gridCriGroup1.ExtendLastCol = True
        Me.gridCriGroup1.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.None
        Me.gridCriGroup1.KeyActionEnter = C1.Win.C1FlexGrid.KeyActionEnum.None
        Me.gridCriGroup1.Location = New System.Drawing.Point(80, 4)
        Me.gridCriGroup1.Name = "gridCriGroup1"
        Me.gridCriGroup1.Rows.Count = 1
        Me.gridCriGroup1.Rows.DefaultSize = 18
        Me.gridCriGroup1.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.gridCriGroup1.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row
        Me.gridCriGroup1.Size = New System.Drawing.Size(57, 125)
        Me.gridCriGroup1.TabIndex = 5
        '
        'gridCriGroup2
        '
        Me.gridCriGroup2.AllowEditing = False
        Me.gridCriGroup2.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.gridCriGroup2.ColumnInfo = "2,1,0,0,0,90,Columns:"
        Me.gridCriGroup2.ExtendLastCol = True
        Me.gridCriGroup2.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.None
        Me.gridCriGroup2.KeyActionEnter = C1.Win.C1FlexGrid.KeyActionEnum.None
        Me.gridCriGroup2.Location = New System.Drawing.Point(144, 4)
        Me.gridCriGroup2.Name = "gridCriGroup2"
        Me.gridCriGroup2.Rows.Count = 1
        Me.gridCriGroup2.Rows.DefaultSize = 18
        Me.gridCriGroup2.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.gridCriGroup2.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row
        Me.gridCriGroup2.Size = New System.Drawing.Size(85, 125)
        Me.gridCriGroup2.TabIndex = 6
        '
        'gridCriList
        '
        Me.gridCriList.AllowEditing = False
        Me.gridCriList.ColumnInfo = "5,0,0,2,266,90,Columns:"
        Me.gridCriList.ExtendLastCol = True
        Me.gridCriList.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.None
        Me.gridCriList.KeyActionEnter = C1.Win.C1FlexGrid.KeyActionEnum.None
        Me.gridCriList.Location = New System.Drawing.Point(0, 140)
        Me.gridCriList.Name = "gridCriList"
        Me.gridCriList.Rows.Count = 1
        Me.gridCriList.Rows.DefaultSize = 18
        Me.gridCriList.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row
        Me.gridCriList.Size = New System.Drawing.Size(385, 157)
        Me.gridCriList.TabIndex = 9
        '
        'gridCriGroup0
        '
        Me.gridCriGroup0.AllowEditing = False
        Me.gridCriGroup0.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.gridCriGroup0.ColumnInfo = "3,1,0,0,0,90,Columns:"
        Me.gridCriGroup0.ExtendLastCol = True
        Me.gridCriGroup0.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.None
        Me.gridCriGroup0.KeyActionEnter = C1.Win.C1FlexGrid.KeyActionEnum.None
        Me.gridCriGroup0.Location = New System.Drawing.Point(8, 0)
        Me.gridCriGroup0.Name = "gridCriGroup0"
        Me.gridCriGroup0.Rows.Count = 1
        Me.gridCriGroup0.Rows.DefaultSize = 18
        Me.gridCriGroup0.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row
        Me.gridCriGroup0.Size = New System.Drawing.Size(65, 125)
        Me.gridCriGroup0.TabIndex = 4
        '
        'gridCriGroup3
        '
        Me.gridCriGroup3.AllowEditing = False
        Me.gridCriGroup3.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.gridCriGroup3.ColumnInfo = "4,3,0,0,0,90,Columns:"
        Me.gridCriGroup3.ExtendLastCol = True
        Me.gridCriGroup3.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.None
        Me.gridCriGroup3.KeyActionEnter = C1.Win.C1FlexGrid.KeyActionEnum.None
        Me.gridCriGroup3.Location = New System.Drawing.Point(232, 4)
        Me.gridCriGroup3.Name = "gridCriGroup3"
        Me.gridCriGroup3.Rows.Count = 1
        Me.gridCriGroup3.Rows.DefaultSize = 18
        Me.gridCriGroup3.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.gridCriGroup3.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row
        Me.gridCriGroup3.Size = New System.Drawing.Size(85, 125)
        Me.gridCriGroup3.TabIndex = 7
        '
        'tabPage2
        '
        Me.tabPage2.Controls.Add(Me.fra2)
        Me.tabPage2.Location = New System.Drawing.Point(4, 20)
        Me.tabPage2.Name = "tabPage2"
        Me.tabPage2.Size = New System.Drawing.Size(469, 341)
        Me.tabPage2.TabIndex = 2
        Me.tabPage2.Tag = "FIND"
        Me.tabPage2.Text = " 検索 "
        Me.tabPage2.UseVisualStyleBackColor = True
        '
        'fra2
        '
        Me.fra2.BackColor = System.Drawing.SystemColors.Control
        Me.fra2.Controls.Add(Me.cboCase)
        Me.fra2.Controls.Add(Me.cboFind1)
        Me.fra2.Controls.Add(Me.cmdFind1)
        Me.fra2.Controls.Add(Me.cboFind0)
        Me.fra2.Controls.Add(Me.cmdFind0)
        Me.fra2.Controls.Add(Me.gridFind)
        Me.fra2.Controls.Add(Me.lblHelp)
        Me.fra2.Cursor = System.Windows.Forms.Cursors.Default
        Me.fra2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fra2.Location = New System.Drawing.Point(36, 60)
        Me.fra2.Name = "fra2"
        Me.fra2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fra2.Size = New System.Drawing.Size(349, 249)
        Me.fra2.TabIndex = 12
        Me.fra2.Visible = False
        '
        'cboCase
        '
        Me.cboCase.BackColor = System.Drawing.SystemColors.Window
        Me.cboCase.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboCase.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboCase.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboCase.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.cboCase.Location = New System.Drawing.Point(104, 8)
        Me.cboCase.Name = "cboCase"
        Me.cboCase.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboCase.Size = New System.Drawing.Size(57, 20)
        Me.cboCase.TabIndex = 14
        '
        'cboFind1
        '
        Me.cboFind1.BackColor = System.Drawing.SystemColors.Window
        Me.cboFind1.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboFind1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboFind1.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.cboFind1.Location = New System.Drawing.Point(168, 8)
        Me.cboFind1.Name = "cboFind1"
        Me.cboFind1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboFind1.Size = New System.Drawing.Size(69, 20)
        Me.cboFind1.TabIndex = 15
        '
        'cmdFind1
        '
        Me.cmdFind1.BackColor = System.Drawing.SystemColors.Control
        Me.cmdFind1.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdFind1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdFind1.Location = New System.Drawing.Point(260, 52)
        Me.cmdFind1.Name = "cmdFind1"
        Me.cmdFind1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdFind1.Size = New System.Drawing.Size(77, 25)
        Me.cmdFind1.TabIndex = 17
        Me.cmdFind1.Text = "停止(&S)"
        Me.cmdFind1.UseVisualStyleBackColor = True
        Me.cmdFind1.Visible = False
        '
        'cboFind0
        '
        Me.cboFind0.BackColor = System.Drawing.SystemColors.Window
        Me.cboFind0.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboFind0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboFind0.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.cboFind0.Location = New System.Drawing.Point(0, 8)
        Me.cboFind0.Name = "cboFind0"
        Me.cboFind0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboFind0.Size = New System.Drawing.Size(101, 20)
        Me.cboFind0.TabIndex = 13
        '
        'cmdFind0
        '
        Me.cmdFind0.BackColor = System.Drawing.SystemColors.Control
        Me.cmdFind0.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdFind0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdFind0.Location = New System.Drawing.Point(260, 16)
        Me.cmdFind0.Name = "cmdFind0"
        Me.cmdFind0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdFind0.Size = New System.Drawing.Size(77, 25)
        Me.cmdFind0.TabIndex = 16
        Me.cmdFind0.Text = "検索開始(&F)"
        Me.cmdFind0.UseVisualStyleBackColor = True
        '
        'gridFind
        '
        Me.gridFind.AllowEditing = False
        Me.gridFind.AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.Spill
        Me.gridFind.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.gridFind.ColumnInfo = "6,1,0,0,0,90,Columns:"
        Me.gridFind.ExtendLastCol = True
        Me.gridFind.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.None
        Me.gridFind.Location = New System.Drawing.Point(0, 44)
        Me.gridFind.Name = "gridFind"
        Me.gridFind.Rows.Count = 1
        Me.gridFind.Rows.DefaultSize = 18
        Me.gridFind.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row
        Me.gridFind.ShowButtons = C1.Win.C1FlexGrid.ShowButtonsEnum.WhenEditing
        Me.gridFind.Size = New System.Drawing.Size(229, 193)
        Me.gridFind.TabIndex = 18
        '
        'lblHelp
        '
        Me.lblHelp.BackColor = System.Drawing.SystemColors.Control
        Me.lblHelp.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblHelp.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblHelp.Location = New System.Drawing.Point(24, 212)
        Me.lblHelp.Name = "lblHelp"
        Me.lblHelp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblHelp.Size = New System.Drawing.Size(457, 13)
        Me.lblHelp.TabIndex = 19
        '
        'tabPage1
        '
        Me.tabPage1.Controls.Add(Me.fra1)
        Me.tabPage1.Location = New System.Drawing.Point(4, 20)
        Me.tabPage1.Name = "tabPage1"
        Me.tabPage1.Size = New System.Drawing.Size(469, 341)
        Me.tabPage1.TabIndex = 1
        Me.tabPage1.Tag = "MADE"
        Me.tabPage1.Text = " 作成済 "
        Me.tabPage1.UseVisualStyleBackColor = True
        '
        'fra1
        '
        Me.fra1.BackColor = System.Drawing.SystemColors.Control
        Me.fra1.Controls.Add(Me.fraMade)
        Me.fra1.Controls.Add(Me.gridMade)
        Me.fra1.Cursor = System.Windows.Forms.Cursors.Default
        Me.fra1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fra1.Location = New System.Drawing.Point(12, 32)
        Me.fra1.Name = "fra1"
        Me.fra1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fra1.Size = New System.Drawing.Size(389, 293)
        Me.fra1.TabIndex = 10
        Me.fra1.Visible = False
        '
        'fraMade
        '
        Me.fraMade.BackColor = System.Drawing.SystemColors.Control
        Me.fraMade.Controls.Add(Me.optMade4)
        Me.fraMade.Controls.Add(Me.optMade3)
        Me.fraMade.Controls.Add(Me.optMade2)
        Me.fraMade.Controls.Add(Me.optMade1)
        Me.fraMade.Controls.Add(Me.optMade0)
        Me.fraMade.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraMade.Location = New System.Drawing.Point(0, 0)
        Me.fraMade.Name = "fraMade"
        Me.fraMade.Padding = New System.Windows.Forms.Padding(0)
        Me.fraMade.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraMade.Size = New System.Drawing.Size(377, 73)
        Me.fraMade.TabIndex = 20
        Me.fraMade.TabStop = False
        Me.fraMade.Text = "単価区分"
        '
        'optMade4
        '
        Me.optMade4.AutoSize = True
        Me.optMade4.BackColor = System.Drawing.SystemColors.Control
        Me.optMade4.Cursor = System.Windows.Forms.Cursors.Default
        Me.optMade4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optMade4.Location = New System.Drawing.Point(88, 44)
        Me.optMade4.Name = "optMade4"
        Me.optMade4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optMade4.Size = New System.Drawing.Size(59, 16)
        Me.optMade4.TabIndex = 25
        Me.optMade4.TabStop = True
        Me.optMade4.Text = "手入力"
        Me.optMade4.UseVisualStyleBackColor = True
        '
        'optMade3
        '
        Me.optMade3.AutoSize = True
        Me.optMade3.BackColor = System.Drawing.SystemColors.Control
        Me.optMade3.Cursor = System.Windows.Forms.Cursors.Default
        Me.optMade3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optMade3.Location = New System.Drawing.Point(0, 44)
        Me.optMade3.Name = "optMade3"
        Me.optMade3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optMade3.Size = New System.Drawing.Size(71, 16)
        Me.optMade3.TabIndex = 24
        Me.optMade3.TabStop = True
        Me.optMade3.Text = "市場単価"
        Me.optMade3.UseVisualStyleBackColor = True
        '
        'optMade2
        '
        Me.optMade2.AutoSize = True
        Me.optMade2.BackColor = System.Drawing.SystemColors.Control
        Me.optMade2.Cursor = System.Windows.Forms.Cursors.Default
        Me.optMade2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optMade2.Location = New System.Drawing.Point(204, 24)
        Me.optMade2.Name = "optMade2"
        Me.optMade2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optMade2.Size = New System.Drawing.Size(47, 16)
        Me.optMade2.TabIndex = 23
        Me.optMade2.TabStop = True
        Me.optMade2.Text = "資材"
        Me.optMade2.UseVisualStyleBackColor = True
        '
        'optMade1
        '
        Me.optMade1.AutoSize = True
        Me.optMade1.BackColor = System.Drawing.SystemColors.Control
        Me.optMade1.Cursor = System.Windows.Forms.Cursors.Default
        Me.optMade1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optMade1.Location = New System.Drawing.Point(88, 24)
        Me.optMade1.Name = "optMade1"
        Me.optMade1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optMade1.Size = New System.Drawing.Size(79, 16)
        Me.optMade1.TabIndex = 22
        Me.optMade1.TabStop = True
        Me.optMade1.Text = "機械・リース"
        Me.optMade1.UseVisualStyleBackColor = True
        '
        'optMade0
        '
        Me.optMade0.AutoSize = True
        Me.optMade0.BackColor = System.Drawing.SystemColors.Control
        Me.optMade0.Cursor = System.Windows.Forms.Cursors.Default
        Me.optMade0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optMade0.Location = New System.Drawing.Point(0, 24)
        Me.optMade0.Name = "optMade0"
        Me.optMade0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optMade0.Size = New System.Drawing.Size(47, 16)
        Me.optMade0.TabIndex = 21
        Me.optMade0.TabStop = True
        Me.optMade0.Text = "労務"
        Me.optMade0.UseVisualStyleBackColor = True
        '
        'gridMade
        '
        Me.gridMade.AllowEditing = False
        Me.gridMade.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.gridMade.ColumnInfo = "5,1,0,0,0,90,Columns:"
        Me.gridMade.ExtendLastCol = True
        Me.gridMade.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.None
        Me.gridMade.Location = New System.Drawing.Point(44, 104)
        Me.gridMade.Name = "gridMade"
        Me.gridMade.Rows.Count = 1
        Me.gridMade.Rows.DefaultSize = 18
        Me.gridMade.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row
        Me.gridMade.Size = New System.Drawing.Size(273, 189)
        Me.gridMade.TabIndex = 11
        '
        'lblKenCode
        '
        Me.lblKenCode.BackColor = System.Drawing.Color.Transparent
        Me.lblKenCode.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblKenCode.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblKenCode.Location = New System.Drawing.Point(8, 388)
        Me.lblKenCode.Name = "lblKenCode"
        Me.lblKenCode.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblKenCode.Size = New System.Drawing.Size(269, 17)
        Me.lblKenCode.TabIndex = 26
        Me.lblKenCode.Text = "$"
        '
        'cmdCriChangeViewKB
        '
        Me.cmdCriChangeViewKB.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCriChangeViewKB.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCriChangeViewKB.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdCriChangeViewKB.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCriChangeViewKB.Location = New System.Drawing.Point(37, 378)
        Me.cmdCriChangeViewKB.Name = "cmdCriChangeViewKB"
        Me.cmdCriChangeViewKB.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCriChangeViewKB.Size = New System.Drawing.Size(149, 27)
        Me.cmdCriChangeViewKB.TabIndex = 156
        Me.cmdCriChangeViewKB.Text = "関連目次(→建設物価)"
        Me.cmdCriChangeViewKB.UseVisualStyleBackColor = True
        Me.cmdCriChangeViewKB.Visible = False
        '
        'MenuTab
        '
        Me.MenuTab.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuCriChangeViewKBItem1, Me.MenuCriChangeViewKBItem2, Me.MenuCriChangeViewKBItem3, Me.MenuCriChangeViewKBItem4, Me.MenuCriChangeViewKBItem5, Me.MenuCriChangeViewKBItem6, Me.MenuCriChangeViewKBItem7, Me.MenuCriChangeViewKBItem8, Me.MenuCriChangeViewKBItem9, Me.MenuCriChangeViewKBItem10, Me.MenuCriChangeViewKBItem11, Me.MenuCriChangeViewKBItem12, Me.MenuCriChangeViewKBItem13, Me.MenuCriChangeViewKBItem14, Me.MenuCriChangeViewKBItem15, Me.MenuCriChangeViewKBItem16, Me.MenuCriChangeViewKBItem17, Me.MenuCriChangeViewKBItem18, Me.MenuCriChangeViewKBItem19, Me.MenuCriChangeViewKBItem20, Me.MenuCriChangeViewKBItem21, Me.MenuCriChangeViewKBItem22, Me.MenuCriChangeViewKBItem23, Me.MenuCriChangeViewKBItem24, Me.MenuCriChangeViewKBItem25, Me.MenuCriChangeViewKBItem26, Me.MenuCriChangeViewKBItem27, Me.MenuCriChangeViewKBItem28, Me.MenuCriChangeViewKBItem29, Me.MenuCriChangeViewKBItem30, Me.MenuCriIndexHistoryItem1, Me.MenuCriIndexHistoryItem2, Me.MenuCriIndexHistoryItem3, Me.MenuCriIndexHistoryItem4, Me.MenuCriIndexHistoryItem5, Me.MenuCriIndexHistoryItem6, Me.MenuCriIndexHistoryItem7, Me.MenuCriIndexHistoryItem8, Me.MenuCriIndexHistoryItem9, Me.MenuCriIndexHistoryItem10})
        Me.MenuTab.Location = New System.Drawing.Point(0, 0)
        Me.MenuTab.Name = "MenuTab"
        Me.MenuTab.Size = New System.Drawing.Size(486, 24)
        Me.MenuTab.TabIndex = 157
        Me.MenuTab.Text = "MenuStrip1"
        Me.MenuTab.Visible = False
        '
        'MenuCriChangeViewKBItem1
        '
        Me.MenuCriChangeViewKBItem1.Name = "MenuCriChangeViewKBItem1"
        Me.MenuCriChangeViewKBItem1.Size = New System.Drawing.Size(12, 20)
        '
        'MenuCriChangeViewKBItem2
        '
        Me.MenuCriChangeViewKBItem2.Name = "MenuCriChangeViewKBItem2"
        Me.MenuCriChangeViewKBItem2.Size = New System.Drawing.Size(12, 20)
        '
        'MenuCriChangeViewKBItem3
        '
        Me.MenuCriChangeViewKBItem3.Name = "MenuCriChangeViewKBItem3"
        Me.MenuCriChangeViewKBItem3.Size = New System.Drawing.Size(12, 20)
        '
        'MenuCriChangeViewKBItem4
        '
        Me.MenuCriChangeViewKBItem4.Name = "MenuCriChangeViewKBItem4"
        Me.MenuCriChangeViewKBItem4.Size = New System.Drawing.Size(12, 20)
        '
        'MenuCriChangeViewKBItem5
        '
        Me.MenuCriChangeViewKBItem5.Name = "MenuCriChangeViewKBItem5"
        Me.MenuCriChangeViewKBItem5.Size = New System.Drawing.Size(12, 20)
        '
        'MenuCriChangeViewKBItem6
        '
        Me.MenuCriChangeViewKBItem6.Name = "MenuCriChangeViewKBItem6"
        Me.MenuCriChangeViewKBItem6.Size = New System.Drawing.Size(12, 20)
        '
        'MenuCriChangeViewKBItem7
        '
        Me.MenuCriChangeViewKBItem7.Name = "MenuCriChangeViewKBItem7"
        Me.MenuCriChangeViewKBItem7.Size = New System.Drawing.Size(12, 20)
        '
        'MenuCriChangeViewKBItem8
        '
        Me.MenuCriChangeViewKBItem8.Name = "MenuCriChangeViewKBItem8"
        Me.MenuCriChangeViewKBItem8.Size = New System.Drawing.Size(12, 20)
        '
        'MenuCriChangeViewKBItem9
        '
        Me.MenuCriChangeViewKBItem9.Name = "MenuCriChangeViewKBItem9"
        Me.MenuCriChangeViewKBItem9.Size = New System.Drawing.Size(12, 20)
        '
        'MenuCriChangeViewKBItem10
        '
        Me.MenuCriChangeViewKBItem10.Name = "MenuCriChangeViewKBItem10"
        Me.MenuCriChangeViewKBItem10.Size = New System.Drawing.Size(12, 20)
        '
        'MenuCriChangeViewKBItem11
        '
        Me.MenuCriChangeViewKBItem11.Name = "MenuCriChangeViewKBItem11"
        Me.MenuCriChangeViewKBItem11.Size = New System.Drawing.Size(12, 20)
        '
        'MenuCriChangeViewKBItem12
        '
        Me.MenuCriChangeViewKBItem12.Name = "MenuCriChangeViewKBItem12"
        Me.MenuCriChangeViewKBItem12.Size = New System.Drawing.Size(12, 20)
        '
        'MenuCriChangeViewKBItem13
        '
        Me.MenuCriChangeViewKBItem13.Name = "MenuCriChangeViewKBItem13"
        Me.MenuCriChangeViewKBItem13.Size = New System.Drawing.Size(12, 20)
        '
        'MenuCriChangeViewKBItem14
        '
        Me.MenuCriChangeViewKBItem14.Name = "MenuCriChangeViewKBItem14"
        Me.MenuCriChangeViewKBItem14.Size = New System.Drawing.Size(12, 20)
        '
        'MenuCriChangeViewKBItem15
        '
        Me.MenuCriChangeViewKBItem15.Name = "MenuCriChangeViewKBItem15"
        Me.MenuCriChangeViewKBItem15.Size = New System.Drawing.Size(12, 20)
        '
        'MenuCriChangeViewKBItem16
        '
        Me.MenuCriChangeViewKBItem16.Name = "MenuCriChangeViewKBItem16"
        Me.MenuCriChangeViewKBItem16.Size = New System.Drawing.Size(12, 20)
        '
        'MenuCriChangeViewKBItem17
        '
        Me.MenuCriChangeViewKBItem17.Name = "MenuCriChangeViewKBItem17"
        Me.MenuCriChangeViewKBItem17.Size = New System.Drawing.Size(12, 20)
        '
        'MenuCriChangeViewKBItem18
        '
        Me.MenuCriChangeViewKBItem18.Name = "MenuCriChangeViewKBItem18"
        Me.MenuCriChangeViewKBItem18.Size = New System.Drawing.Size(12, 20)
        '
        'MenuCriChangeViewKBItem19
        '
        Me.MenuCriChangeViewKBItem19.Name = "MenuCriChangeViewKBItem19"
        Me.MenuCriChangeViewKBItem19.Size = New System.Drawing.Size(12, 20)
        '
        'MenuCriChangeViewKBItem20
        '
        Me.MenuCriChangeViewKBItem20.Name = "MenuCriChangeViewKBItem20"
        Me.MenuCriChangeViewKBItem20.Size = New System.Drawing.Size(12, 20)
        '
        'MenuCriChangeViewKBItem21
        '
        Me.MenuCriChangeViewKBItem21.Name = "MenuCriChangeViewKBItem21"
        Me.MenuCriChangeViewKBItem21.Size = New System.Drawing.Size(12, 20)
        '
        'MenuCriChangeViewKBItem22
        '
        Me.MenuCriChangeViewKBItem22.Name = "MenuCriChangeViewKBItem22"
        Me.MenuCriChangeViewKBItem22.Size = New System.Drawing.Size(12, 20)
        '
        'MenuCriChangeViewKBItem23
        '
        Me.MenuCriChangeViewKBItem23.Name = "MenuCriChangeViewKBItem23"
        Me.MenuCriChangeViewKBItem23.Size = New System.Drawing.Size(12, 20)
        '
        'MenuCriChangeViewKBItem24
        '
        Me.MenuCriChangeViewKBItem24.Name = "MenuCriChangeViewKBItem24"
        Me.MenuCriChangeViewKBItem24.Size = New System.Drawing.Size(12, 20)
        '
        'MenuCriChangeViewKBItem25
        '
        Me.MenuCriChangeViewKBItem25.Name = "MenuCriChangeViewKBItem25"
        Me.MenuCriChangeViewKBItem25.Size = New System.Drawing.Size(12, 20)
        '
        'MenuCriChangeViewKBItem26
        '
        Me.MenuCriChangeViewKBItem26.Name = "MenuCriChangeViewKBItem26"
        Me.MenuCriChangeViewKBItem26.Size = New System.Drawing.Size(12, 20)
        '
        'MenuCriChangeViewKBItem27
        '
        Me.MenuCriChangeViewKBItem27.Name = "MenuCriChangeViewKBItem27"
        Me.MenuCriChangeViewKBItem27.Size = New System.Drawing.Size(12, 20)
        '
        'MenuCriChangeViewKBItem28
        '
        Me.MenuCriChangeViewKBItem28.Name = "MenuCriChangeViewKBItem28"
        Me.MenuCriChangeViewKBItem28.Size = New System.Drawing.Size(12, 20)
        '
        'MenuCriChangeViewKBItem29
        '
        Me.MenuCriChangeViewKBItem29.Name = "MenuCriChangeViewKBItem29"
        Me.MenuCriChangeViewKBItem29.Size = New System.Drawing.Size(12, 20)
        '
        'MenuCriChangeViewKBItem30
        '
        Me.MenuCriChangeViewKBItem30.Name = "MenuCriChangeViewKBItem30"
        Me.MenuCriChangeViewKBItem30.Size = New System.Drawing.Size(12, 20)
        '
        'MenuCriIndexHistoryItem1
        '
        Me.MenuCriIndexHistoryItem1.Name = "MenuCriIndexHistoryItem1"
        Me.MenuCriIndexHistoryItem1.Size = New System.Drawing.Size(12, 20)
        '
        'MenuCriIndexHistoryItem2
        '
        Me.MenuCriIndexHistoryItem2.Name = "MenuCriIndexHistoryItem2"
        Me.MenuCriIndexHistoryItem2.Size = New System.Drawing.Size(12, 20)
        '
        'MenuCriIndexHistoryItem3
        '
        Me.MenuCriIndexHistoryItem3.Name = "MenuCriIndexHistoryItem3"
        Me.MenuCriIndexHistoryItem3.Size = New System.Drawing.Size(12, 20)
        '
        'MenuCriIndexHistoryItem4
        '
        Me.MenuCriIndexHistoryItem4.Name = "MenuCriIndexHistoryItem4"
        Me.MenuCriIndexHistoryItem4.Size = New System.Drawing.Size(12, 20)
        '
        'MenuCriIndexHistoryItem5
        '
        Me.MenuCriIndexHistoryItem5.Name = "MenuCriIndexHistoryItem5"
        Me.MenuCriIndexHistoryItem5.Size = New System.Drawing.Size(12, 20)
        '
        'MenuCriIndexHistoryItem6
        '
        Me.MenuCriIndexHistoryItem6.Name = "MenuCriIndexHistoryItem6"
        Me.MenuCriIndexHistoryItem6.Size = New System.Drawing.Size(12, 20)
        '
        'MenuCriIndexHistoryItem7
        '
        Me.MenuCriIndexHistoryItem7.Name = "MenuCriIndexHistoryItem7"
        Me.MenuCriIndexHistoryItem7.Size = New System.Drawing.Size(12, 20)
        '
        'MenuCriIndexHistoryItem8
        '
        Me.MenuCriIndexHistoryItem8.Name = "MenuCriIndexHistoryItem8"
        Me.MenuCriIndexHistoryItem8.Size = New System.Drawing.Size(12, 20)
        '
        'MenuCriIndexHistoryItem9
        '
        Me.MenuCriIndexHistoryItem9.Name = "MenuCriIndexHistoryItem9"
        Me.MenuCriIndexHistoryItem9.Size = New System.Drawing.Size(12, 20)
        '
        'MenuCriIndexHistoryItem10
        '
        Me.MenuCriIndexHistoryItem10.Name = "MenuCriIndexHistoryItem10"
        Me.MenuCriIndexHistoryItem10.Size = New System.Drawing.Size(12, 20)
        '
        'FormIntoCri
        '
        Me.AcceptButton = Me.ButtonOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.ButtonCancel
        Me.ClientSize = New System.Drawing.Size(486, 412)
        Me.Controls.Add(Me.tabPage)
        Me.Controls.Add(Me.MenuTab)
        Me.Controls.Add(Me.cmdCriChangeViewKB)
        Me.Controls.Add(Me.ButtonOK)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.lblKenCode)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 33)
        Me.MinimizeBox = False
        Me.Name = "FormIntoCri"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "単価の組込"
        Me.TopMost = True
        Me.tabPage.ResumeLayout(False)
        Me.tabPage0.ResumeLayout(False)
        Me.fra0.ResumeLayout(False)
        CType(Me.picCriSplit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gridCriGroup1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gridCriGroup2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gridCriList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gridCriGroup0, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gridCriGroup3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabPage2.ResumeLayout(False)
        Me.fra2.ResumeLayout(False)
        CType(Me.gridFind, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabPage1.ResumeLayout(False)
        Me.fra1.ResumeLayout(False)
        Me.fraMade.ResumeLayout(False)
        Me.fraMade.PerformLayout()
        CType(Me.gridMade, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MenuTab.ResumeLayout(False)
        Me.MenuTab.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
