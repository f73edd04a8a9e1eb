' Implements a dialog where the user picks a target index for moving or copying price data. The
' dialog shows four side-by-side grids: a fixed list of price kinds, then big, middle and small
' categories. Picking a row in one grid fills the next grid from the database. It then calls the
' same change handler for that grid with a synthetic range pointing at its first data row, so one
' click cascades down to the last level. Callers may set GridGroupRow and MoveMode before the form
' loads, then read Cancel, Kind, StartCode and EndCode after it closes. meCriKind, set by
' ChangeTopKind, decides which tables the later loaders query, and mbNoneRowColChange mutes the
' change handler while loaders move a grid's cursor.
Option Strict Off
Option Explicit On

Imports C1.Win.C1FlexGrid

Friend Class dlgCriIndex
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' One preselected row per grid, indexed 0 to 3 in the order gridGroup0 to gridGroup3; -1 means
    ''' no preselection and is set in Form_Initialize_Renamed.
    ''' </summary>
    Private mlGridGroupRow(3) As Integer
    Private mbCancel As Boolean
    ''' <summary>
    ''' While True, gridGroup_AfterRowColChange returns at once. Loaders set it around their own
    ''' .Row assignments so that moving the cursor does not start a second cascade.
    ''' </summary>
    Private mbNoneRowColChange As Boolean
    Private mbMoveMode As Boolean
    '=====2023施工単価追加処理 20230214=====ここから
    Private meCriKind As genumCriKind
    '=====2023施工単価追加処理 20230214=====ここまで

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ' Runs inside the constructor, so preset rows written through GridGroupRow after New and
        ' before the form loads replace these -1 defaults.
        Form_Initialize_Renamed()
    End Sub

    Default Friend WriteOnly Property GridGroupRow(ByVal Index As Integer) As Integer
        Set(ByVal Value As Integer)
            ' An index outside 0 to 3 raises an error that On Error Resume Next discards, so the
            ' value is dropped without notice.
            On Error Resume Next
            mlGridGroupRow(Index) = Value
        End Set
    End Property

    Friend WriteOnly Property MoveMode() As Boolean
        Set(ByVal Value As Boolean)
            On Error Resume Next
            mbMoveMode = Value
        End Set
    End Property

    Friend ReadOnly Property Cancel() As Boolean
        Get
            On Error Resume Next
            ' Stays True unless cmdOK was the last button pressed, because the Load handler sets
            ' it to True first.
            Cancel = mbCancel
        End Get
    End Property

    '=====2023施工単価追加処理 20230214=====ここから
    Friend ReadOnly Property Kind() As genumCriKind
        Get
            On Error Resume Next
            Kind = meCriKind
        End Get
    End Property
    '=====2023施工単価追加処理 20230214=====ここまで

    Friend ReadOnly Property StartCode() As String
        Get
            On Error Resume Next
            ' For the two wood kinds the code comes from column 0 of gridGroup1, which LoadWoodBig
            ' fills with the Woody_Index ID. Every other kind, eWoodStand included, reads the
            ' StrtCode column of the current gridGroup3 row. If no data row is current, the
            ' property returns its default value.
            Select Case meCriKind
                Case genumCriKind.eWood, genumCriKind.eWoodKensetu
                    With gridGroup1
                        If .Rows.Count > .Rows.Fixed Then
                            If .Row >= .Rows.Fixed Then
                                StartCode = ThatsNull(.Item(.Row, 0))
                            End If
                        End If
                    End With
                Case Else
                    With gridGroup3
                        If .Rows.Count > .Rows.Fixed Then
                            If .Row >= .Rows.Fixed Then
                                StartCode = ThatsNull(.Item(.Row, 1))
                            End If
                        End If
                    End With
            End Select
        End Get
    End Property

    Friend ReadOnly Property EndCode() As String
        Get
            On Error Resume Next
            ' Always reads column 2 of gridGroup3, which holds the EndCode value loaded by
            ' LoadCriSmall, whatever the chosen kind.
            With gridGroup3
                If .Rows.Count > .Rows.Fixed Then
                    If .Row >= .Rows.Fixed Then
                        EndCode = ThatsNull(.Item(.Row, 2))
                    End If
                End If
            End With
        End Get
    End Property

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        On Error Resume Next
        mbCancel = True
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        On Error Resume Next
        mbCancel = False
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub Form_Initialize_Renamed()
        On Error Resume Next
        mlGridGroupRow(0) = -1
        mlGridGroupRow(1) = -1
        mlGridGroupRow(2) = -1
        mlGridGroupRow(3) = -1
    End Sub

    Private Sub dlgCriIndex_Load(ByVal sender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        On Error Resume Next
        ' Set before anything else so that closing the form by any route other than cmdOK reports
        ' a cancel to the caller.
        mbCancel = True
        '-------------------------------------------------------------------------------
        'ヘルプ
        '-------------------------------------------------------------------------------
        hlp.HelpNamespace = gsAppPath & "Help\EditCri.chm"
        hlp.SetHelpNavigator(Me, Windows.Forms.HelpNavigator.TopicId)
        '-------------------------------------------------------------------------------
        If mbMoveMode Then
            Me.Text = frmMain.mnuEditMoveOtherIndex.Text
            lblExplain.Text = "単価データを移動させる目次を選択してください。"
            hlp.SetHelpKeyword(Me, ThatsNullNum(genumHelpId.eCriIndexMove).ToString())
        Else
            Me.Text = frmMain.mnuEditCopyOtherIndex.Text
            lblExplain.Text = "単価データの複製を作成する目次を選択してください。"
            hlp.SetHelpKeyword(Me, ThatsNullNum(genumHelpId.eCriIndexCopy).ToString())
        End If
        Dim lGrp As Integer
        Dim grid As C1FlexGrid
        Dim lCol As Integer
        With gridGroup0
            .Cols(0).Visible = False
            If gbStaffMode Then .AllowResizing = AllowResizingEnum.Columns
            '=====2023施工単価追加処理 20230214=====ここから
            .Rows.Count = 15
            .Item(1, 0) = gsOyaTitle
            .Item(2, 0) = gsOyaTitle
            .Item(3, 0) = gsOyaTitle
            .Item(4, 0) = gsOyaTitle
            .Item(5, 0) = gsOyaTitle
            .Item(6, 0) = gsOyaTitle
            .Item(7, 0) = gsOyaTitle
            .Item(8, 0) = gsOyaTitle
            .Item(9, 0) = gsOyaTitle
            .Item(10, 0) = gsOyaTitle
            .Item(11, 0) = gsOyaTitle
            .Item(12, 0) = gsOyaTitle
            .Item(13, 0) = gsOyaTitle
            .Item(14, 0) = gsOyaTitle

            .Item(0, 1) = "単価の種類"
            .Item(1, 1) = gsOyaTitle
            .Rows(1).UserData = genumCriKind.eNon
            .Item(2, 1) = "労務単価"
            .Rows(2).UserData = genumCriKind.eRoumu
            .Item(3, 1) = "材料単価 - 積算資料"
            .Rows(3).UserData = genumCriKind.eSizaiSekisan
            .Item(4, 1) = "材料単価 - 建設物価"
            .Rows(4).UserData = genumCriKind.eSizaiKensetu
            .Item(5, 1) = "機械損料"
            .Rows(5).UserData = genumCriKind.eKikai
            .Item(6, 1) = "その他の単価"
            .Rows(6).UserData = genumCriKind.eOther
            .Item(7, 1) = "エクステリア単価"
            .Rows(7).UserData = genumCriKind.eExt
            .Item(8, 1) = "樹木単価 - 積算資料"
            .Rows(8).UserData = genumCriKind.eWood
            .Item(9, 1) = "樹木単価 - 建設物価"
            .Rows(9).UserData = genumCriKind.eWoodKensetu
            .Item(10, 1) = "規格樹木"
            .Rows(10).UserData = genumCriKind.eWoodStand
            .Item(11, 1) = "ユーザー設定"
            .Rows(11).UserData = genumCriKind.eUser
            .Item(12, 1) = "県単価"
            .Rows(12).UserData = genumCriKind.ePref
            .Item(13, 1) = "施工パッケージ代表規格単価"
            .Rows(13).UserData = genumCriKind.ePack

            .Item(14, 1) = "ごみ箱"
            .Rows(14).UserData = genumCriKind.eGomi

            ' Without the second source, the two source-specific labels for materials and wood
            ' drop their source suffix.
            If gbExistCriKensetu = False Then
                .Item(3, 1) = "材料単価"
                .Item(8, 1) = "樹木単価"
            End If

            ' Rows 4, 9, 10, 12, 13 and 14 are hidden here in every case. Rows 7 and 8 are hidden
            ' only under the conditions below. The removal loop then deletes every hidden row.
            .Rows(4).Height = 0
            .Rows(4).Visible = False

            .Rows(9).Height = 0
            .Rows(9).Visible = False

            .Rows(10).Height = 0
            .Rows(10).Visible = False

            .Rows(12).Height = 0
            .Rows(12).Visible = False

            .Rows(13).Height = 0
            .Rows(13).Visible = False

            .Rows(14).Height = 0
            .Rows(14).Visible = False

            If gbExistExterior = False Then
                .Rows(7).Height = 0
                .Rows(7).Visible = False
            End If

            If geOyaType = genumOyaType.eDob Then
                .Rows(8).Height = 0
                .Rows(8).Visible = False
            End If

            ' Row 1 becomes the tree root at level 0, and every other row is a level 1 child,
            ' giving a one-level outline.
            .Rows(1).IsNode = True
            .Rows(1).Node.Level = 0
            For lGrp = 2 To .Rows.Count - 1
                .Rows(lGrp).IsNode = True
                .Rows(lGrp).Node.Level = 1
            Next

            ' Image 0 marks the root, image 2 marks the three wood kinds, image 3 marks the last
            ' row, and image 1 marks the rest.
            .SetCellImage(1, 1, frmTop.ils.Images.Item(0))

            .SetCellImage(2, 1, frmTop.ils.Images.Item(1))
            .SetCellImage(3, 1, frmTop.ils.Images.Item(1))
            .SetCellImage(4, 1, frmTop.ils.Images.Item(1))
            .SetCellImage(5, 1, frmTop.ils.Images.Item(1))
            .SetCellImage(6, 1, frmTop.ils.Images.Item(1))
            .SetCellImage(7, 1, frmTop.ils.Images.Item(1))

            .SetCellImage(8, 1, frmTop.ils.Images.Item(2))
            .SetCellImage(9, 1, frmTop.ils.Images.Item(2))
            .SetCellImage(10, 1, frmTop.ils.Images.Item(2))

            .SetCellImage(11, 1, frmTop.ils.Images.Item(1))
            .SetCellImage(12, 1, frmTop.ils.Images.Item(1))
            .SetCellImage(13, 1, frmTop.ils.Images.Item(1))

            .SetCellImage(14, 1, frmTop.ils.Images.Item(3))

            ' The loop walks from the bottom up so that removing a row does not shift rows still
            ' to be visited. The preset row index is kept in step. For example, a preset of 11
            ' with rows 7 and 8 kept loses one for each of rows 4, 9 and 10 and becomes 8. A
            ' preset that points at a removed row is cleared to -1.
            For lGrp = .Rows.Count - 1 To .Rows.Fixed Step -1
                If .Rows(lGrp).Visible = False Then
                    .Rows.Remove(lGrp)
                    If mlGridGroupRow(0) = lGrp Then mlGridGroupRow(0) = -1
                    If mlGridGroupRow(0) > lGrp Then mlGridGroupRow(0) -= 1
                End If
            Next
            '=====2023施工単価追加処理 20230214=====ここまで
        End With

        With gridGroup1
            .Cols(0).Visible = gbStaffMode
            .Item(0, 0) = "ID"
            .Item(0, 1) = "大分類"
            .Cols(0).TextAlignFixed = TextAlignEnum.LeftCenter
            .Cols(1).TextAlignFixed = TextAlignEnum.LeftCenter
            If gbStaffMode Then .AllowResizing = AllowResizingEnum.Columns
        End With

        With gridGroup2
            .Cols(0).Visible = gbStaffMode
            .Item(0, 0) = "ID"
            .Item(0, 1) = "中分類"
            .Cols(0).TextAlignFixed = TextAlignEnum.LeftCenter
            .Cols(1).TextAlignFixed = TextAlignEnum.LeftCenter
            If gbStaffMode Then .AllowResizing = AllowResizingEnum.Columns
        End With

        With gridGroup3
            .Cols(0).Visible = gbStaffMode
            .Item(0, 0) = "ID"
            .Item(0, 1) = "StrtCode"
            .Item(0, 2) = "EndCode"
            .Item(0, 3) = "小分類"
            .Cols(0).TextAlignFixed = TextAlignEnum.LeftCenter
            .Cols(1).TextAlignFixed = TextAlignEnum.LeftCenter
            .Cols(2).TextAlignFixed = TextAlignEnum.LeftCenter
            .Cols(3).TextAlignFixed = TextAlignEnum.LeftCenter
            .Cols(1).Visible = gbStaffMode
            .Cols(2).Visible = gbStaffMode
            ' Columns 1 and 2 keep the codes that StartCode and EndCode read, even when they are
            ' hidden outside staff mode.
            .Cols(1).Width = 20
            .Cols(2).Width = 20
            .AllowResizing = AllowResizingEnum.Columns
        End With

        ' Choose takes a 1-based position, hence lGrp + 1. A preset row is applied only when it
        ' falls inside the grid's current row count. The three category grids are still empty at
        ' this point, so only a gridGroup0 preset can take effect.
        For lGrp = 0 To 3
            grid = TryCast(Choose(lGrp + 1, gridGroup0, gridGroup1, gridGroup2, gridGroup3), C1FlexGrid)
            grid.Cols(0).Width = 43
            For lCol = 0 To grid.Cols.Count - 1
                grid.Cols(lCol).TextAlignFixed = TextAlignEnum.CenterTop
            Next
            If mlGridGroupRow(lGrp) > -1 Then
                If grid.Rows.Count > mlGridGroupRow(lGrp) Then
                    grid.Row = mlGridGroupRow(lGrp)
                End If
            End If
        Next

        ' Every routine in this form follows the same pattern: errors are skipped by On Error
        ' Resume Next, the last one is shown only in staff mode, and then it is cleared.
        If Err.Number Then
            If gbStaffMode Then
                MsgBox(Err.Description, MsgBoxStyle.Critical, "Form_Load")
            End If
            Err.Clear()
        End If
    End Sub

    Private Sub dlgCriIndex_Resize(ByVal sender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize
        On Error Resume Next
        ' Buttons are anchored bottom-right. The four grids share the width between the label and
        ' the buttons. For example, a client width of 800 gives (800 - 8 * 5) / 4 = 190 pixels per
        ' grid.
        Dim ltMargin As Integer = 8
        lblExplain.SetBounds(ltMargin, ltMargin, 0, 0, BoundsSpecified.X Or BoundsSpecified.Y)
        cmdCancel.SetBounds(Me.ClientRectangle.Width - cmdCancel.Width - ltMargin, Me.ClientRectangle.Height - cmdCancel.Height - ltMargin, 0, 0, BoundsSpecified.X Or BoundsSpecified.Y)
        cmdOK.SetBounds(cmdCancel.Left - cmdOK.Width - ltMargin, cmdCancel.Top, 0, 0, BoundsSpecified.X Or BoundsSpecified.Y)

        gridGroup0.SetBounds(ltMargin, lblExplain.Top + lblExplain.Height + ltMargin, (Me.ClientRectangle.Width - ltMargin * 5) / 4, cmdOK.Top - (lblExplain.Top + lblExplain.Height + ltMargin + ltMargin))
        gridGroup1.SetBounds(gridGroup0.Left + gridGroup0.Width + ltMargin, gridGroup0.Top, gridGroup0.Width, gridGroup0.Height)
        gridGroup2.SetBounds(gridGroup1.Left + gridGroup1.Width + ltMargin, gridGroup0.Top, gridGroup0.Width, gridGroup0.Height)
        gridGroup3.SetBounds(gridGroup2.Left + gridGroup2.Width + ltMargin, gridGroup0.Top, gridGroup0.Width, gridGroup0.Height)
    End Sub

    Private Sub gridGroup_AfterRowColChange(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RangeEventArgs) Handles gridGroup0.AfterRowColChange, gridGroup1.AfterRowColChange, gridGroup2.AfterRowColChange, gridGroup3.AfterRowColChange
        On Error Resume Next
        If mbNoneRowColChange Then Exit Sub
        ' A row index of 0 or less is the header, so nothing is loaded. The synthetic calls below
        ' always pass row 1 as the new range.
        If e.NewRange.r1 <= 0 Then Exit Sub

        Dim lGrp As Integer
        Dim lSct As Integer
        Dim cra As CellRange             '選択アイテム
        Dim cdr As CellRange             'セル範囲
        Dim group(3) As C1FlexGrid
        group(0) = gridGroup0
        group(1) = gridGroup1
        group(2) = gridGroup2
        group(3) = gridGroup3

        ' Static keeps this value between calls. It is raised to 3 on first use, then lowered to
        ' the smallest category grid index seen since the last small-grid selection. The Case 3
        ' branch uses it and then resets it to 3.
        Static miBeforeGrid As Integer

        Dim eWork As genumCriKind
        Dim lID As Integer

        ' The sender is matched against each grid's hash code to find which of the four grids
        ' raised the event.
        Select Case sender.GetHashCode   'sender
            Case gridGroup0.GetHashCode
                lSct = 0
            Case gridGroup1.GetHashCode
                lSct = 1
            Case gridGroup2.GetHashCode
                lSct = 2
            Case gridGroup3.GetHashCode
                lSct = 3
        End Select

        ' A grid with no data rows empties every grid to its right, so the lower levels never show
        ' leftovers from an earlier parent.
        If group(lSct).Rows.Count <= group(lSct).Rows.Fixed Then
            For lGrp = lSct + 1 To 3
                group(lGrp).Rows.Count = group(lGrp).Rows.Fixed
            Next
            Exit Sub
        End If

        Cursor = Cursors.WaitCursor
        'beginupdateとendupdateはここには入れない
        'groupの入れ替えのため

        If miBeforeGrid = 0 Then
            miBeforeGrid = 3
        End If

        If miBeforeGrid > lSct And lSct > 0 Then
            miBeforeGrid = lSct
        End If

        Select Case lSct
            Case 0
                ' The selected kind comes from the UserData stored on the row during Load.
                eWork = CType(ThatsNullInt(gridGroup0.Rows(e.NewRange.r1).UserData), genumCriKind)
                ' cra and cdr become the old and new ranges of the synthetic event. The new range
                ' starts at row 1, so the cascade selects the first data row of the next grid.
                cra = gridGroup0.GetCellRange(0, 0)
                cdr = gridGroup0.GetCellRange(1, 1)
                '=====2023施工単価追加処理 20230214=====ここから
                Select Case eWork
                    ' The root row only groups the kinds, so selecting it loads nothing.
                    Case genumCriKind.eNon

                    Case genumCriKind.eSizaiSekisan, genumCriKind.eRoumu, genumCriKind.eExt, genumCriKind.eUser, genumCriKind.eSizaiKensetu, genumCriKind.eKikai, genumCriKind.eOther
                        ' ChangeTopKind must run first because it sets meCriKind, which
                        ' LoadCriBig, LoadCriMiddle and LoadCriSmall read to choose tables and
                        ' branches.
                        ChangeTopKind(eWork)
                        LoadCriBig(eWork)
                        gridGroup_AfterRowColChange(gridGroup1, New C1.Win.C1FlexGrid.RangeEventArgs(cra, cdr))

                    ' Both wood sources fill gridGroup1 from the same Woody_Index table. The
                    ' source only matters later, when LoadWoodMiddle picks between the two wood
                    ' tables.
                    Case genumCriKind.eWood, genumCriKind.eWoodKensetu
                        ChangeTopKind(eWork)
                        LoadWoodBig()
                        gridGroup_AfterRowColChange(gridGroup1, New C1.Win.C1FlexGrid.RangeEventArgs(cra, cdr))

                    ' eWoodStand fills gridGroup1 only. ChangeTopKind has already cleared and
                    ' disabled both grids to its right.
                    Case genumCriKind.eWoodStand
                        ChangeTopKind(eWork)
                        LoadWoodSubBig()
                        gridGroup_AfterRowColChange(gridGroup1, New C1.Win.C1FlexGrid.RangeEventArgs(cra, cdr))
                        '=====2023施工単価追加処理 20230214=====ここまで
                End Select
            '----------------------------------------------------------
            Case 1
                cra = gridGroup1.GetCellRange(0, 0)
                cdr = gridGroup1.GetCellRange(1, 1)
                '=====2023施工単価追加処理 20230214=====ここから

                Select Case meCriKind
                    ' The big-category ID in column 0 limits the middle query. The call then
                    ' recurses into gridGroup2 at its first row.
                    Case genumCriKind.eSizaiSekisan, genumCriKind.eRoumu, genumCriKind.eExt, genumCriKind.eUser, genumCriKind.eSizaiKensetu, genumCriKind.eKikai, genumCriKind.eOther
                        lID = ThatsNullInt(gridGroup1.Item(e.NewRange.r1, 0))
                        LoadCriMiddle(lID)
                        gridGroup_AfterRowColChange(gridGroup2, New C1.Win.C1FlexGrid.RangeEventArgs(cra, cdr))

                    Case genumCriKind.eWood, genumCriKind.eWoodKensetu
                        lID = ThatsNullInt(gridGroup1.Item(e.NewRange.r1, 0))
                        LoadWoodMiddle(lID)
                        gridGroup_AfterRowColChange(gridGroup2, New C1.Win.C1FlexGrid.RangeEventArgs(cra, cdr))

                    ' eWoodStand has no further level, so a gridGroup1 selection ends the cascade.
                    Case genumCriKind.eWoodStand
                End Select
            Case 2
                cra = gridGroup2.GetCellRange(0, 0)
                ' The wood kinds stop at gridGroup2, because ChangeTopKind left gridGroup3
                ' disabled for them. Every other kind loads small categories from the middle ID in
                ' column 0.
                cdr = gridGroup2.GetCellRange(1, 3)
                Select Case meCriKind
                    Case genumCriKind.eWood, genumCriKind.eWoodKensetu
                    Case Else
                        lID = ThatsNullInt(group(lSct).Item(e.NewRange.r1, 0))
                        LoadCriSmall(lID)
                        gridGroup_AfterRowColChange(gridGroup3, New C1.Win.C1FlexGrid.RangeEventArgs(cra, cdr))
                End Select
                '=====2023施工単価追加処理 20230214=====ここまで
            Case 3
                ' For eUser only, the grid recorded in miBeforeGrid has its IME switched on when a
                ' small category is picked.
                Select Case meCriKind
                    Case genumCriKind.eUser
                        group(miBeforeGrid).ImeMode = ImeMode.On
                        miBeforeGrid = 3
                End Select
        End Select

        'endupdate
        Cursor = Cursors.Default

        If Err.Number Then
            If gbStaffMode Then
                MsgBox(Err.Description, MsgBoxStyle.Critical, "gridGroup_AfterRowColChange")
            End If
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Sets which category grids are enabled and shaded for a kind. It then turns off editing and
    ''' the IME on the three category grids and records the kind in meCriKind. The wood kinds clear
    ''' gridGroup3 and disable it, and eWoodStand clears and disables both gridGroup2 and
    ''' gridGroup3. Other kinds enable both grids but do not clear them, because the loaders that
    ''' follow reset their row counts.
    ''' </summary>
    Private Sub ChangeTopKind(ByRef eKind As genumCriKind)
        On Error Resume Next
        Select Case eKind
            Case genumCriKind.eWood, genumCriKind.eWoodKensetu
                '=====2023施工単価追加処理 20230214=====ここから
                gridGroup2.Rows.Count = gridGroup2.Rows.Fixed
                gridGroup2.Enabled = True
                gridGroup2.Styles.EmptyArea.BackColor = SystemColors.Window
                gridGroup3.Rows.Count = gridGroup3.Rows.Fixed
                gridGroup3.Enabled = False
                gridGroup3.Styles.EmptyArea.BackColor = SystemColors.Control
            Case genumCriKind.eWoodStand
                gridGroup2.Rows.Count = gridGroup2.Rows.Fixed
                gridGroup2.Enabled = False
                gridGroup2.Styles.EmptyArea.BackColor = SystemColors.Control
                gridGroup3.Rows.Count = gridGroup3.Rows.Fixed
                gridGroup3.Enabled = False
                gridGroup3.Styles.EmptyArea.BackColor = SystemColors.Control
            Case Else
                gridGroup2.Enabled = True
                gridGroup2.Styles.EmptyArea.BackColor = SystemColors.Window
                gridGroup3.Enabled = True
                Select Case eKind
                    ' These kinds get a window-coloured empty area in gridGroup3. eRoumu and any
                    ' other kind reaching this branch get the control colour.
                    Case genumCriKind.eSizaiSekisan, genumCriKind.eExt, genumCriKind.eUser, genumCriKind.eSizaiKensetu, genumCriKind.eKikai, genumCriKind.eOther
                        gridGroup3.Styles.EmptyArea.BackColor = SystemColors.Window
                    Case Else
                        gridGroup3.Styles.EmptyArea.BackColor = SystemColors.Control
                End Select
        End Select

        gridGroup1.Styles.Alternate.BackColor = SystemColors.Window
        gridGroup2.Styles.Alternate.BackColor = SystemColors.Window
        gridGroup3.Styles.Alternate.BackColor = SystemColors.Window

        gridGroup1.AllowEditing = False
        gridGroup2.AllowEditing = False
        gridGroup3.AllowEditing = False

        gridGroup1.ImeMode = ImeMode.Off
        gridGroup2.ImeMode = ImeMode.Off
        gridGroup3.ImeMode = ImeMode.Off

        ' Stored last, after the grid settings, so the value read by the Kind property and the
        ' loaders matches the layout just applied.
        meCriKind = eKind

        If Err.Number Then
            If gbStaffMode Then
                MsgBox(Err.Description, MsgBoxStyle.Critical, "ChangeTopKind")
            End If
            Err.Clear()
        End If
    End Sub


    ''' <summary>
    ''' Fills gridGroup1 with the top-level index rows for a kind. These are rows whose ID modulo
    ''' 10000 is 1, for example 10001 or 20001, filtered by text ranges on the first characters of
    ''' StrtCode. The ranges compare as strings, so '8900' &lt;= code &lt; '9700' keeps
    ''' four-character prefixes in that lexical band.
    ''' </summary>
    Private Sub LoadCriBig(ByRef eKind As genumCriKind)
        On Error Resume Next

        Dim lGrid As Integer
        Dim sSQL As String = ""

        With gridGroup1
            .BeginUpdate()
            .Rows.Count = .Rows.Fixed

            Select Case eKind
                '=====2023施工単価追加処理 20230214=====ここから
                Case genumCriKind.eRoumu
                    sSQL = "SELECT * FROM Cri_Ind WHERE ([ID] MOD 10000=1) AND (LEFT(StrtCode,2)='81') ORDER BY [ID];"

                Case genumCriKind.eSizaiSekisan
                    sSQL = "SELECT * FROM Cri_Ind WHERE ([ID] MOD 10000=1) AND ((Left(StrtCode, 4)>='0001' And LEFT(StrtCode, 4)<'8100') OR LEFT(StrtCode, 2) = '85' OR LEFT(StrtCode, 2) = '87' OR (LEFT(StrtCode,4)>='8900' And LEFT(StrtCode,4)<'9700')) ORDER BY ID;"

                ' Only this kind reads Cri_IndKB, with the same StrtCode ranges as eSizaiSekisan.
                ' LoadCriMiddle and LoadCriSmall make the same switch by testing meCriKind.
                Case genumCriKind.eSizaiKensetu
                    sSQL = "SELECT * FROM Cri_IndKB WHERE ([ID] MOD 10000=1) AND ((Left(StrtCode, 4)>='0001' And LEFT(StrtCode, 4)<'8100') OR LEFT(StrtCode, 2) = '85' OR LEFT(StrtCode, 2) = '87' OR (LEFT(StrtCode,4)>='8900' And LEFT(StrtCode,4)<'9700')) ORDER BY ID;"

                Case genumCriKind.eKikai
                    sSQL = "SELECT * FROM Cri_Ind WHERE ([ID] MOD 10000=1) AND ((Left(StrtCode, 4)>='8200' And LEFT(StrtCode, 4)<'8500') OR LEFT(StrtCode, 2) = '86' OR LEFT(StrtCode, 2) = '88') ORDER BY ID;"

                Case genumCriKind.eOther
                    sSQL = "SELECT * FROM Cri_Ind WHERE ([ID] MOD 10000=1) AND (((Left(StrtCode, 4)>='9700' And LEFT(StrtCode, 4)<'9850') OR (LEFT(StrtCode,4)>='9900' And LEFT(StrtCode,4)<'9950') OR LEFT(StrtCode,4)>='9990')) ORDER BY ID;"

                Case genumCriKind.eExt
                    sSQL = "SELECT * FROM Cri_Ind WHERE ([ID] MOD 10000=1) AND LEFT(StrtCode, 4) >= '9950' And LEFT(StrtCode, 4) < '9960'  ORDER BY ID;"

                Case genumCriKind.eUser
                    sSQL = "SELECT * FROM Cri_Ind WHERE ([ID] MOD 10000=1) AND LEFT(StrtCode, 4) >= '9850' And LEFT(StrtCode, 4) < '9900'  ORDER BY ID;"

                Case Else
            End Select
            '=====2023施工単価追加処理 20230214=====ここまで

            Dim tDT As DataTable = gclsDbCri.DataTable(sSQL)
            'Try
                If tDT IsNot Nothing AndAlso tDT.Rows.Count > 0 Then
                    ' The grid grows by the result count in one step, and rows are filled from the
                    ' first non-fixed row in query order.
                    .Rows.Count = .Rows.Count + tDT.Rows.Count
                    lGrid = .Rows.Fixed
                    For ltIndex As Integer = 0 To tDT.Rows.Count - 1
                        .Item(lGrid, 0) = tDT.Rows(ltIndex).Item("ID")
                        .Item(lGrid, 1) = ThatsNull(tDT.Rows(ltIndex).Item("BigIndex"))
                        lGrid += 1
                    Next
                End If
            'Finally
                If tDT IsNot Nothing Then
                    tDT.Dispose()
                End If
            'End Try
            If .Rows.Count > .Rows.Fixed Then
                ' The first data row is selected under suppression. The caller then drives the
                ' cascade itself through an explicit synthetic call.
                mbNoneRowColChange = True
                .Row = .Rows.Fixed
                mbNoneRowColChange = False
            Else

                '=====2023施工単価追加処理 20230214=====ここから
                '  目次の構成要素が不足
                Select Case eKind
                    ' meCriKind already equals eKind when this is reached through the change
                    ' handler, since ChangeTopKind stores it first. In that path this branch runs
                    ' for an empty result of every kind.
                    Case meCriKind, genumCriKind.eExt, genumCriKind.eUser
                        SetGridAllRowVisible(gridGroup2, True)
                        SetGridAllRowVisible(gridGroup3, True)
                End Select
                '=====2023施工単価追加処理 20230214=====ここまで

            End If
            .EndUpdate()
        End With

        If Err.Number Then
            If gbStaffMode Then
                MsgBox(Err.Description, MsgBoxStyle.Critical, "LoadCriBig")
            End If
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Loads the middle rows of one big category. These are IDs in [lBigID, lBigID + 10000) whose
    ''' value modulo 100 is 1. For example, big ID 10001 yields 10001, 10101, 10201 and so on up to
    ''' 19901.
    ''' </summary>
    Private Sub LoadCriMiddle(ByRef lBigID As Integer)
        On Error Resume Next

        Dim lGrid As Integer
        Dim sSQL As String

        With gridGroup2
            ' A missing or zero ID, as ThatsNullInt gives for an empty cell, simply clears the
            ' grid.
            If lBigID > 0 Then
                .BeginUpdate()
                .Rows.Count = .Rows.Fixed

                If meCriKind <> genumCriKind.eSizaiKensetu Then
                    sSQL = "SELECT * FROM Cri_Ind "
                Else
                    sSQL = "SELECT * FROM Cri_IndKB "
                End If

                sSQL = sSQL & "WHERE [ID]>=" & CStr(lBigID) & " AND [ID]<" & CStr(lBigID + 10000) & " AND [ID] MOD 100=1 ORDER BY [ID];"


                Dim tDT As DataTable = gclsDbCri.DataTable(sSQL)
                'Try
                    If tDT IsNot Nothing AndAlso tDT.Rows.Count > 0 Then
                        .Rows.Count = .Rows.Count + tDT.Rows.Count
                        lGrid = .Rows.Fixed
                        For ltIndex As Integer = 0 To tDT.Rows.Count - 1
                            .Item(lGrid, 0) = tDT.Rows(ltIndex).Item("ID")
                            .Item(lGrid, 1) = ThatsNull(tDT.Rows(ltIndex).Item("MdlIndex"))
                            lGrid += 1
                        Next
                    End If
                'Finally
                    If tDT IsNot Nothing Then
                        tDT.Dispose()
                    End If
                'End Try
                If .Rows.Count > .Rows.Fixed Then
                    mbNoneRowColChange = True
                    .Row = .Rows.Fixed
                    mbNoneRowColChange = False
                End If
                .EndUpdate()
            Else
                .Rows.Count = .Rows.Fixed
            End If

            If gbStaffMode = True Then
                SetGridAllRowVisible(gridGroup2, True)
            End If
        End With


        If Err.Number Then
            If gbStaffMode Then
                MsgBox(Err.Description, MsgBoxStyle.Critical, "LoadCriMiddle")
            End If
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Loads every row whose ID lies in [lMiddleID, lMiddleID + 100). For example, middle ID 10101
    ''' covers 10101 to 10200, the middle row itself included. Each row keeps its code range beside
    ''' its caption.
    ''' </summary>
    Private Sub LoadCriSmall(ByRef lMiddleID As Integer)
        On Error Resume Next

        Dim lGrid As Integer
        Dim sSQL As String

        With gridGroup3
            If lMiddleID > 0 Then
                .BeginUpdate()
                .Rows.Count = .Rows.Fixed
                If meCriKind <> genumCriKind.eSizaiKensetu Then
                    sSQL = "SELECT * FROM Cri_Ind "
                Else
                    sSQL = "SELECT * FROM Cri_IndKB "
                End If

                sSQL = sSQL & "WHERE [ID]>=" & lMiddleID & " AND [ID]<" & lMiddleID + 100 & " ORDER BY [ID];"

                Dim tDT As DataTable = gclsDbCri.DataTable(sSQL)
                'Try
                    If tDT IsNot Nothing AndAlso tDT.Rows.Count > 0 Then
                        .Rows.Count = .Rows.Count + tDT.Rows.Count
                        lGrid = .Rows.Fixed
                        For ltIndex As Integer = 0 To tDT.Rows.Count - 1
                            .Item(lGrid, 0) = tDT.Rows(ltIndex).Item("ID")
                            ' StrtCode and EndCode are stored without ThatsNull. StartCode and
                            ' EndCode apply ThatsNull when they read them back.
                            .Item(lGrid, 1) = tDT.Rows(ltIndex).Item("StrtCode")
                            .Item(lGrid, 2) = tDT.Rows(ltIndex).Item("EndCode")
                            .Item(lGrid, 3) = ThatsNull(tDT.Rows(ltIndex).Item("SmlIndex"))
                            lGrid += 1
                        Next
                    End If
                'Finally
                    If tDT IsNot Nothing Then
                        tDT.Dispose()
                    End If
                'End Try
                If .Rows.Count > .Rows.Fixed Then
                    mbNoneRowColChange = True
                    .Row = .Rows.Fixed
                    mbNoneRowColChange = False
                End If

            Else
                .Rows.Count = .Rows.Fixed
            End If
            ' Outside staff mode, SetGridAllRowVisible is passed False for eRoumu and True for
            ' every other kind.
            If gbStaffMode = False Then
                If meCriKind = genumCriKind.eRoumu Then
                    SetGridAllRowVisible(gridGroup3, False)
                Else
                    SetGridAllRowVisible(gridGroup3, True)
                End If
            End If
            .EndUpdate()

        End With


        If Err.Number Then
            If gbStaffMode Then
                MsgBox(Err.Description, MsgBoxStyle.Critical, "LoadCriSmall")
            End If
            Err.Clear()
        End If
    End Sub

    '-------------------------------------------------------------------------------
    '樹木単価のロードプロシージャ
    '-------------------------------------------------------------------------------
    Private Sub LoadWoodBig()
        On Error Resume Next
        Dim lGrid As Integer
        Dim sSQL As String
        With gridGroup1
            .BeginUpdate()
            .Rows.Count = .Rows.Fixed
            sSQL = "SELECT * FROM Woody_Index ORDER BY [ID];"
            '-------------------------------------------------------------------------------
            Dim tDT As DataTable = gclsDbCri.DataTable(sSQL)
            'Try
                If tDT IsNot Nothing AndAlso tDT.Rows.Count > 0 Then
                    .Rows.Count = .Rows.Count + tDT.Rows.Count
                    lGrid = .Rows.Fixed
                    For ltIndex As Integer = 0 To tDT.Rows.Count - 1
                        .Item(lGrid, 0) = tDT.Rows(ltIndex).Item("ID")
                        .Item(lGrid, 1) = ThatsNull(tDT.Rows(ltIndex).Item("BigIndex"))
                        lGrid += 1
                    Next
                End If
            'Finally
                If tDT IsNot Nothing Then
                    tDT.Dispose()
                End If
            'End Try
            If .Rows.Count > .Rows.Fixed Then
                mbNoneRowColChange = True
                .Row = .Rows.Fixed
                mbNoneRowColChange = False
            End If

            ' Outside staff mode, gridGroup3 gets False from SetGridAllRowVisible, since the wood
            ' cascade never reaches it.
            If gbStaffMode = False Then
                SetGridAllRowVisible(gridGroup3, False)
            End If
            .EndUpdate()
        End With

        If Err.Number Then
            If gbStaffMode Then
                MsgBox(Err.Description, MsgBoxStyle.Critical, "LoadWoodBig")
            End If
            Err.Clear()
        End If
    End Sub


    ''' <summary>
    ''' Lists the distinct names whose CODE begins with the decimal digits of lBigID. For example,
    ''' ID 12 builds LEFT([CODE],2)='12'. Every row repeats lBigID in column 0, so a gridGroup2
    ''' selection still maps back to the big category.
    ''' </summary>
    Private Sub LoadWoodMiddle(ByRef lBigID As Integer)
        On Error Resume Next
        Dim lGrid As Integer
        Dim sSQL As String
        With gridGroup2
            If lBigID > 0 Then
                .BeginUpdate()
                .Rows.Count = .Rows.Fixed
                sSQL = ""
                ' Only eWoodKensetu reads Woody_KB. eWood, and any other kind, reads Woody.
                If meCriKind <> genumCriKind.eWoodKensetu Then
                    sSQL = "SELECT DISTINCT cName FROM Woody "
                Else
                    sSQL = "SELECT DISTINCT cName FROM Woody_KB "
                End If
                '-----------------------------------------------------------------------
                sSQL = sSQL & "WHERE LEFT([CODE]," & Len(CStr(lBigID)) & ")='" & lBigID & "' "
                sSQL = sSQL & "ORDER BY [cName];"
                '-------------------------------------------------------------------------------
                Dim tDT As DataTable = gclsDbCri.DataTable(sSQL)
                'Try
                    If tDT IsNot Nothing AndAlso tDT.Rows.Count > 0 Then
                        .Rows.Count = .Rows.Count + tDT.Rows.Count
                        lGrid = .Rows.Fixed
                        For ltIndex As Integer = 0 To tDT.Rows.Count - 1
                            .Item(lGrid, 0) = lBigID
                            .Item(lGrid, 1) = ThatsNull(tDT.Rows(ltIndex).Item("cName"))
                            lGrid = lGrid + 1
                        Next
                    End If
                'Finally
                    If tDT IsNot Nothing Then
                        tDT.Dispose()
                    End If
                'End Try
                .EndUpdate()
                ' Here EndUpdate runs before the first row is selected. The selection still
                ' happens under suppression.
                If .Rows.Count > .Rows.Fixed Then
                    mbNoneRowColChange = True
                    .Row = .Rows.Fixed
                    mbNoneRowColChange = False
                End If

            Else
                .Rows.Count = .Rows.Fixed
            End If
            ' Outside staff mode, gridGroup2 gets True and gridGroup3 gets False, in line with
            ' gridGroup3 being disabled for wood kinds.
            If gbStaffMode = False Then
                SetGridAllRowVisible(gridGroup2, True)
                SetGridAllRowVisible(gridGroup3, False)
            End If
        End With

        If Err.Number Then
            If gbStaffMode Then
                MsgBox(Err.Description, MsgBoxStyle.Critical, "LoadWoodMiddle")
            End If
            Err.Clear()
        End If


    End Sub


    Private Sub LoadWoodSubBig()
        On Error Resume Next

        Dim lGrid As Integer
        Dim sSQL As String
        With gridGroup1
            .BeginUpdate()
            .Rows.Count = .Rows.Fixed
            ' Only codes ending in '0000' are top-level entries. Column 0 keeps the first seven
            ' characters of each code rather than a numeric ID.
            sSQL = "SELECT * FROM WoodySub WHERE RIGHT([CODE],4)='0000' ORDER BY [Code];"
            '-------------------------------------------------------------------------------
            Dim tDT As DataTable = gclsDbCri.DataTable(sSQL)
            'Try
                If tDT IsNot Nothing AndAlso tDT.Rows.Count > 0 Then
                    .Rows.Count = .Rows.Count + tDT.Rows.Count
                    lGrid = .Rows.Fixed
                    For ltIndex As Integer = 0 To tDT.Rows.Count - 1
                        .Item(lGrid, 0) = Strings.Left(ThatsNull(tDT.Rows(ltIndex).Item("Code")), 7)
                        .Item(lGrid, 1) = ThatsNull(tDT.Rows(ltIndex).Item("cName"))
                        lGrid += 1
                    Next
                End If
            'Finally
                If tDT IsNot Nothing Then
                    tDT.Dispose()
                End If
            'End Try
            If .Rows.Count > .Rows.Fixed Then
                mbNoneRowColChange = True
                .Row = .Rows.Fixed
                mbNoneRowColChange = False
            End If
            ' eWoodStand stops at this level, so both lower grids get False outside staff mode.
            If gbStaffMode = False Then
                SetGridAllRowVisible(gridGroup2, False)
                SetGridAllRowVisible(gridGroup3, False)
            End If
            .EndUpdate()
        End With

        If Err.Number Then
            If gbStaffMode Then
                MsgBox(Err.Description, MsgBoxStyle.Critical, "LoadWoodSubBig")
            End If
            Err.Clear()
        End If
    End Sub
End Class
