Partial Class formTop
    Inherits System.Windows.Forms.Form

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(formTop))
        Me.lblLine = New System.Windows.Forms.Label()
        Me._cmdIndexAdd_1 = New System.Windows.Forms.Button()
        Me._cmdIndexEdit_1 = New System.Windows.Forms.Button()
        Me._cmdIndexDelete_1 = New System.Windows.Forms.Button()
        Me._cmdIndexAdd_2 = New System.Windows.Forms.Button()
        Me._cmdIndexEdit_2 = New System.Windows.Forms.Button()
        Me._cmdIndexDelete_2 = New System.Windows.Forms.Button()
        Me._cmdIndexAdd_3 = New System.Windows.Forms.Button()
        Me._cmdIndexEdit_3 = New System.Windows.Forms.Button()
        Me._cmdIndexDelete_3 = New System.Windows.Forms.Button()
        Me.picSplit = New System.Windows.Forms.PictureBox()
        Me.ils = New System.Windows.Forms.ImageList(Me.components)
        Me.pic = New System.Windows.Forms.Panel()
        Me.chkFilter3Ken = New System.Windows.Forms.CheckBox()
        Me.chkFilter2User = New System.Windows.Forms.CheckBox()
        Me.chkFilter1Land = New System.Windows.Forms.CheckBox()
        Me.chkFilter0Stan = New System.Windows.Forms.CheckBox()
        Me.lbl = New System.Windows.Forms.Label()
        Me.gridGroup0 = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.gridGroup1 = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.gridGroup2 = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.gridGroup3 = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.gridList = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.hlp = New System.Windows.Forms.HelpProvider()
        CType(Me.picSplit, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pic.SuspendLayout()
        CType(Me.gridGroup0, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gridGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gridGroup2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gridGroup3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gridList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblLine
        '
        Me.lblLine.BackColor = System.Drawing.SystemColors.ControlDark
        Me.lblLine.Location = New System.Drawing.Point(0, 18)
        Me.lblLine.Name = "lblLine"
        Me.lblLine.Size = New System.Drawing.Size(180, 1)
        Me.lblLine.TabIndex = 5
        '
        '_cmdIndexAdd_1
        '
        Me._cmdIndexAdd_1.BackColor = System.Drawing.SystemColors.Control
        Me._cmdIndexAdd_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdIndexAdd_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._cmdIndexAdd_1.Location = New System.Drawing.Point(238, 186)
        Me._cmdIndexAdd_1.Name = "_cmdIndexAdd_1"
        Me._cmdIndexAdd_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdIndexAdd_1.Size = New System.Drawing.Size(91, 24)
        Me._cmdIndexAdd_1.TabIndex = 20
        Me._cmdIndexAdd_1.Text = "追加"
        Me._cmdIndexAdd_1.UseVisualStyleBackColor = True
        '
        '_cmdIndexEdit_1
        '
        Me._cmdIndexEdit_1.BackColor = System.Drawing.SystemColors.Control
        Me._cmdIndexEdit_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdIndexEdit_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._cmdIndexEdit_1.Location = New System.Drawing.Point(238, 213)
        Me._cmdIndexEdit_1.Name = "_cmdIndexEdit_1"
        Me._cmdIndexEdit_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdIndexEdit_1.Size = New System.Drawing.Size(91, 24)
        Me._cmdIndexEdit_1.TabIndex = 19
        Me._cmdIndexEdit_1.Text = "編集"
        Me._cmdIndexEdit_1.UseVisualStyleBackColor = True
        '
        '_cmdIndexDelete_1
        '
        Me._cmdIndexDelete_1.BackColor = System.Drawing.SystemColors.Control
        Me._cmdIndexDelete_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdIndexDelete_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._cmdIndexDelete_1.Location = New System.Drawing.Point(238, 240)
        Me._cmdIndexDelete_1.Name = "_cmdIndexDelete_1"
        Me._cmdIndexDelete_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdIndexDelete_1.Size = New System.Drawing.Size(91, 24)
        Me._cmdIndexDelete_1.TabIndex = 18
        Me._cmdIndexDelete_1.Text = "削除"
        Me._cmdIndexDelete_1.UseVisualStyleBackColor = True
        '
        '_cmdIndexAdd_2
        '
        Me._cmdIndexAdd_2.BackColor = System.Drawing.SystemColors.Control
        Me._cmdIndexAdd_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdIndexAdd_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me._cmdIndexAdd_2.Location = New System.Drawing.Point(384, 183)
        Me._cmdIndexAdd_2.Name = "_cmdIndexAdd_2"
        Me._cmdIndexAdd_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdIndexAdd_2.Size = New System.Drawing.Size(91, 24)
        Me._cmdIndexAdd_2.TabIndex = 17
        Me._cmdIndexAdd_2.Text = "追加"
        Me._cmdIndexAdd_2.UseVisualStyleBackColor = True
        '
        '_cmdIndexEdit_2
        '
        Me._cmdIndexEdit_2.BackColor = System.Drawing.SystemColors.Control
        Me._cmdIndexEdit_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdIndexEdit_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me._cmdIndexEdit_2.Location = New System.Drawing.Point(384, 210)
        Me._cmdIndexEdit_2.Name = "_cmdIndexEdit_2"
        Me._cmdIndexEdit_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdIndexEdit_2.Size = New System.Drawing.Size(91, 24)
        Me._cmdIndexEdit_2.TabIndex = 16
        Me._cmdIndexEdit_2.Text = "編集"
        Me._cmdIndexEdit_2.UseVisualStyleBackColor = True
        '
        '_cmdIndexDelete_2
        '
        Me._cmdIndexDelete_2.BackColor = System.Drawing.SystemColors.Control
        Me._cmdIndexDelete_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdIndexDelete_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me._cmdIndexDelete_2.Location = New System.Drawing.Point(384, 237)
        Me._cmdIndexDelete_2.Name = "_cmdIndexDelete_2"
        Me._cmdIndexDelete_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdIndexDelete_2.Size = New System.Drawing.Size(91, 24)
        Me._cmdIndexDelete_2.TabIndex = 15
        Me._cmdIndexDelete_2.Text = "削除"
        Me._cmdIndexDelete_2.UseVisualStyleBackColor = True
        '
        '_cmdIndexAdd_3
        '
        Me._cmdIndexAdd_3.BackColor = System.Drawing.SystemColors.Control
        Me._cmdIndexAdd_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdIndexAdd_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me._cmdIndexAdd_3.Location = New System.Drawing.Point(521, 181)
        Me._cmdIndexAdd_3.Name = "_cmdIndexAdd_3"
        Me._cmdIndexAdd_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdIndexAdd_3.Size = New System.Drawing.Size(91, 24)
        Me._cmdIndexAdd_3.TabIndex = 14
        Me._cmdIndexAdd_3.Text = "追加"
        Me._cmdIndexAdd_3.UseVisualStyleBackColor = True
        '
        '_cmdIndexEdit_3
        '
        Me._cmdIndexEdit_3.BackColor = System.Drawing.SystemColors.Control
        Me._cmdIndexEdit_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdIndexEdit_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me._cmdIndexEdit_3.Location = New System.Drawing.Point(521, 208)
        Me._cmdIndexEdit_3.Name = "_cmdIndexEdit_3"
        Me._cmdIndexEdit_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdIndexEdit_3.Size = New System.Drawing.Size(91, 24)
        Me._cmdIndexEdit_3.TabIndex = 13
        Me._cmdIndexEdit_3.Text = "編集"
        Me._cmdIndexEdit_3.UseVisualStyleBackColor = True
        '
        '_cmdIndexDelete_3
        '
        Me._cmdIndexDelete_3.BackColor = System.Drawing.SystemColors.Control
        Me._cmdIndexDelete_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdIndexDelete_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me._cmdIndexDelete_3.Location = New System.Drawing.Point(521, 235)
        Me._cmdIndexDelete_3.Name = "_cmdIndexDelete_3"
        Me._cmdIndexDelete_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdIndexDelete_3.Size = New System.Drawing.Size(91, 24)
        Me._cmdIndexDelete_3.TabIndex = 12
        Me._cmdIndexDelete_3.Text = "削除"
        Me._cmdIndexDelete_3.UseVisualStyleBackColor = True
        '
        'picSplit
        '
        Me.picSplit.BackColor = System.Drawing.SystemColors.Control
        Me.picSplit.Cursor = System.Windows.Forms.Cursors.SizeNS
        Me.picSplit.ForeColor = System.Drawing.SystemColors.ControlText
        Me.picSplit.Location = New System.Drawing.Point(296, 166)
        Me.picSplit.Name = "picSplit"
        Me.picSplit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picSplit.Size = New System.Drawing.Size(110, 5)
        Me.picSplit.TabIndex = 11
        Me.picSplit.TabStop = False
        '
        'ils
        '
        Me.ils.ImageStream = CType(resources.GetObject("ils.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ils.TransparentColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.ils.Images.SetKeyName(0, "")
        Me.ils.Images.SetKeyName(1, "")
        Me.ils.Images.SetKeyName(2, "")
        Me.ils.Images.SetKeyName(3, "")
        Me.ils.Images.SetKeyName(4, "")
        Me.ils.Images.SetKeyName(5, "")
        Me.ils.Images.SetKeyName(6, "")
        '
        'pic
        '
        Me.pic.BackColor = System.Drawing.SystemColors.Control
        Me.pic.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pic.Controls.Add(Me.chkFilter3Ken)
        Me.pic.Controls.Add(Me.chkFilter2User)
        Me.pic.Controls.Add(Me.chkFilter1Land)
        Me.pic.Controls.Add(Me.chkFilter0Stan)
        Me.pic.Controls.Add(Me.lbl)
        Me.pic.Controls.Add(Me.lblLine)
        Me.pic.Cursor = System.Windows.Forms.Cursors.Default
        Me.pic.ForeColor = System.Drawing.SystemColors.ControlText
        Me.pic.Location = New System.Drawing.Point(40, 192)
        Me.pic.Name = "pic"
        Me.pic.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.pic.Size = New System.Drawing.Size(193, 86)
        Me.pic.TabIndex = 4
        Me.pic.TabStop = True
        '
        'chkFilter3Ken
        '
        Me.chkFilter3Ken.AutoSize = True
        Me.chkFilter3Ken.BackColor = System.Drawing.SystemColors.Control
        Me.chkFilter3Ken.Checked = True
        Me.chkFilter3Ken.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkFilter3Ken.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkFilter3Ken.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.chkFilter3Ken.Location = New System.Drawing.Point(2, 72)
        Me.chkFilter3Ken.Name = "chkFilter3Ken"
        Me.chkFilter3Ken.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkFilter3Ken.Size = New System.Drawing.Size(60, 16)
        Me.chkFilter3Ken.TabIndex = 10
        Me.chkFilter3Ken.Text = "県単価"
        Me.chkFilter3Ken.UseVisualStyleBackColor = True
        '
        'chkFilter2User
        '
        Me.chkFilter2User.AutoSize = True
        Me.chkFilter2User.BackColor = System.Drawing.SystemColors.Control
        Me.chkFilter2User.Checked = True
        Me.chkFilter2User.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkFilter2User.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkFilter2User.ForeColor = System.Drawing.Color.Blue
        Me.chkFilter2User.Location = New System.Drawing.Point(2, 56)
        Me.chkFilter2User.Name = "chkFilter2User"
        Me.chkFilter2User.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkFilter2User.Size = New System.Drawing.Size(88, 16)
        Me.chkFilter2User.TabIndex = 8
        Me.chkFilter2User.Text = "ユーザー単価"
        Me.chkFilter2User.UseVisualStyleBackColor = True
        '
        'chkFilter1Land
        '
        Me.chkFilter1Land.AutoSize = True
        Me.chkFilter1Land.BackColor = System.Drawing.SystemColors.Control
        Me.chkFilter1Land.Checked = True
        Me.chkFilter1Land.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkFilter1Land.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkFilter1Land.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.chkFilter1Land.Location = New System.Drawing.Point(2, 40)
        Me.chkFilter1Land.Name = "chkFilter1Land"
        Me.chkFilter1Land.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkFilter1Land.Size = New System.Drawing.Size(98, 16)
        Me.chkFilter1Land.TabIndex = 7
        Me.chkFilter1Land.Text = "ランド計画単価"
        Me.chkFilter1Land.UseVisualStyleBackColor = True
        '
        'chkFilter0Stan
        '
        Me.chkFilter0Stan.AutoSize = True
        Me.chkFilter0Stan.BackColor = System.Drawing.SystemColors.Control
        Me.chkFilter0Stan.Checked = True
        Me.chkFilter0Stan.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkFilter0Stan.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkFilter0Stan.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkFilter0Stan.Location = New System.Drawing.Point(2, 24)
        Me.chkFilter0Stan.Name = "chkFilter0Stan"
        Me.chkFilter0Stan.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkFilter0Stan.Size = New System.Drawing.Size(72, 16)
        Me.chkFilter0Stan.TabIndex = 6
        Me.chkFilter0Stan.Text = "基準単価"
        Me.chkFilter0Stan.UseVisualStyleBackColor = True
        '
        'lbl
        '
        Me.lbl.BackColor = System.Drawing.SystemColors.Control
        Me.lbl.Cursor = System.Windows.Forms.Cursors.Default
        Me.lbl.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbl.Location = New System.Drawing.Point(3, 3)
        Me.lbl.Name = "lbl"
        Me.lbl.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbl.Size = New System.Drawing.Size(185, 13)
        Me.lbl.TabIndex = 5
        Me.lbl.Text = "表示単価の絞込み"
        Me.lbl.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'gridGroup0
        '
        Me.gridGroup0.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.gridGroup0.AllowEditing = False
        Me.gridGroup0.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.gridGroup0.ColumnInfo = "2,1,0,0,0,80,Columns:"
        Me.gridGroup0.DropMode = C1.Win.C1FlexGrid.DropModeEnum.Manual
        Me.gridGroup0.ExtendLastCol = True
        Me.gridGroup0.KeyActionEnter = C1.Win.C1FlexGrid.KeyActionEnum.None
        Me.gridGroup0.Location = New System.Drawing.Point(12, 12)
        Me.gridGroup0.Name = "gridGroup0"
        Me.gridGroup0.Rows.Count = 1
        Me.gridGroup0.Rows.DefaultSize = 16
        Me.gridGroup0.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row
        Me.gridGroup0.Size = New System.Drawing.Size(189, 169)
        Me.gridGroup0.StyleInfo = resources.GetString("gridGroup0.StyleInfo")
        Me.gridGroup0.TabIndex = 0
        Me.gridGroup0.Tree.Column = 1
        Me.gridGroup0.Tree.Style = C1.Win.C1FlexGrid.TreeStyleFlags.SimpleLeaf
        '
        'gridGroup1
        '
        Me.gridGroup1.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.gridGroup1.ColumnInfo = "2,1,0,0,0,80,Columns:"
        Me.gridGroup1.DropMode = C1.Win.C1FlexGrid.DropModeEnum.Manual
        Me.gridGroup1.ExtendLastCol = True
        Me.gridGroup1.KeyActionEnter = C1.Win.C1FlexGrid.KeyActionEnum.None
        Me.gridGroup1.Location = New System.Drawing.Point(212, 12)
        Me.gridGroup1.Name = "gridGroup1"
        Me.gridGroup1.Rows.Count = 1
        Me.gridGroup1.Rows.DefaultSize = 16
        Me.gridGroup1.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row
        Me.gridGroup1.Size = New System.Drawing.Size(121, 169)
        Me.gridGroup1.StyleInfo = resources.GetString("gridGroup1.StyleInfo")
        Me.gridGroup1.TabIndex = 1
        '
        'gridGroup2
        '
        Me.gridGroup2.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.gridGroup2.ColumnInfo = "2,1,0,0,0,80,Columns:"
        Me.gridGroup2.DropMode = C1.Win.C1FlexGrid.DropModeEnum.Manual
        Me.gridGroup2.ExtendLastCol = True
        Me.gridGroup2.KeyActionEnter = C1.Win.C1FlexGrid.KeyActionEnum.None
        Me.gridGroup2.Location = New System.Drawing.Point(336, 8)
        Me.gridGroup2.Name = "gridGroup2"
        Me.gridGroup2.Rows.Count = 1
        Me.gridGroup2.Rows.DefaultSize = 16
        Me.gridGroup2.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row
        Me.gridGroup2.Size = New System.Drawing.Size(145, 169)
        Me.gridGroup2.StyleInfo = resources.GetString("gridGroup2.StyleInfo")
        Me.gridGroup2.TabIndex = 2
        '
        'gridGroup3
        '
        Me.gridGroup3.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.gridGroup3.ColumnInfo = "3,1,0,0,0,80,Columns:"
        Me.gridGroup3.DropMode = C1.Win.C1FlexGrid.DropModeEnum.Manual
        Me.gridGroup3.ExtendLastCol = True
        Me.gridGroup3.KeyActionEnter = C1.Win.C1FlexGrid.KeyActionEnum.None
        Me.gridGroup3.Location = New System.Drawing.Point(488, 4)
        Me.gridGroup3.Name = "gridGroup3"
        Me.gridGroup3.Rows.Count = 1
        Me.gridGroup3.Rows.DefaultSize = 16
        Me.gridGroup3.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row
        Me.gridGroup3.Size = New System.Drawing.Size(145, 169)
        Me.gridGroup3.StyleInfo = resources.GetString("gridGroup3.StyleInfo")
        Me.gridGroup3.TabIndex = 3
        '
        'gridList
        '
        Me.gridList.ColumnInfo = "19,1,0,0,0,80,Columns:"
        Me.gridList.Location = New System.Drawing.Point(9, 289)
        Me.gridList.Name = "gridList"
        Me.gridList.Rows.Count = 1
        Me.gridList.Rows.DefaultSize = 16
        Me.gridList.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Cell
        Me.gridList.Size = New System.Drawing.Size(629, 93)
        Me.gridList.StyleInfo = resources.GetString("gridList.StyleInfo")
        Me.gridList.TabIndex = 9
        '
        'formTop
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(639, 395)
        Me.Controls.Add(Me._cmdIndexAdd_1)
        Me.Controls.Add(Me._cmdIndexEdit_1)
        Me.Controls.Add(Me._cmdIndexDelete_1)
        Me.Controls.Add(Me._cmdIndexAdd_2)
        Me.Controls.Add(Me._cmdIndexEdit_2)
        Me.Controls.Add(Me._cmdIndexDelete_2)
        Me.Controls.Add(Me._cmdIndexAdd_3)
        Me.Controls.Add(Me._cmdIndexEdit_3)
        Me.Controls.Add(Me._cmdIndexDelete_3)
        Me.Controls.Add(Me.picSplit)
        Me.Controls.Add(Me.pic)
        Me.Controls.Add(Me.gridGroup0)
        Me.Controls.Add(Me.gridGroup1)
        Me.Controls.Add(Me.gridGroup2)
        Me.Controls.Add(Me.gridGroup3)
        Me.Controls.Add(Me.gridList)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "formTop"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.WindowsDefaultBounds
        CType(Me.picSplit, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pic.ResumeLayout(False)
        Me.pic.PerformLayout()
        CType(Me.gridGroup0, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gridGroup1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gridGroup2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gridGroup3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gridList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents _cmdIndexAdd_1 As System.Windows.Forms.Button
    Friend WithEvents _cmdIndexEdit_1 As System.Windows.Forms.Button
    Friend WithEvents _cmdIndexDelete_1 As System.Windows.Forms.Button
    Friend WithEvents _cmdIndexAdd_2 As System.Windows.Forms.Button
    Friend WithEvents _cmdIndexEdit_2 As System.Windows.Forms.Button
    Friend WithEvents _cmdIndexDelete_2 As System.Windows.Forms.Button
End Class
