' Drives the three-level index editor on the main form: a combo picks a top code, and the big,
' middle and small index grids plus the detail list reload in cascade as each grid's row changes.
' An edit in any index grid is written straight to Val160_Ind. It is either an UPDATE of the
' matching ID or an INSERT whose ID and code range come from the row above. The grids are then
' re-selected so the cascade reloads everything below. mtListInd, indexed by the top code divided
' by ten, remembers each grid's selected row per top code. mbCboLoading tells the row-change
' handlers to restore those rows instead of jumping to row 1.
Option Strict Off
Option Explicit On

Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Index into mtListInd for the top code currently shown, the code divided by ten. It still
    ''' holds the previous selection when the combo handler starts, which is how the old rows get
    ''' saved under the right entry.
    ''' </summary>
    Private miTopIndex As Integer

    '============================================================
    '大・中項目名の切り替え
    '------------------------------------------------------------
    Private Sub cboTopValIndex_SelectedIndexChanged(eventSender As Object, e As EventArgs) Handles cboTopValIndex.SelectedIndexChanged
        Dim nTopIndex As Integer
        Dim w_idx As Integer

        On Error GoTo ErrorHandler

        Me.Cursor = Cursors.WaitCursor
        ' Raised for the whole reload so the big and middle grids' row-change handlers restore
        ' remembered rows from mtListInd instead of moving to row 1. It is cleared on both exit
        ' paths.
        mbCboLoading = True
        w_idx = cboTopValIndex.SelectedIndex
        '現在選択されているコードをインデックス情報に逃す
        If (gridBigValIndex.Row > 0) Then
            mtListInd(miTopIndex).Big = gridBigValIndex.Row
        End If
        If (gridMdlValIndex.Row > 0) Then
            mtListInd(miTopIndex).Mdl = gridMdlValIndex.Row
        End If
        If (gridSmlValIndex.Row > 0) Then
            mtListInd(miTopIndex).Sml = gridSmlValIndex.Row
        End If
        '選択されているコードを控えておく
        nTopIndex = CType(cboTopValIndex.Items(w_idx), classComboBoxItem).ItemData
        miTopIndex = nTopIndex \ 10 '補助コード除去
        cboTopValIndex.Tag = nTopIndex
        If gbStaffMode Then
            ToolTip1.SetToolTip(cboTopValIndex, CStr(nTopIndex))
        End If
        Call ReadBigIndex(nTopIndex) 'テーブルを指定コードで初期化
        Me.Cursor = Cursors.Default
        '大項目へ反映
        gridBigValIndex.Row = 0
        ' The remembered row is used only while it still exists after the reload. A remembered
        ' value of 0 leaves the grid on row 0, where the row-change handler loads nothing.
        If gridBigValIndex.Rows.Count > mtListInd(nTopIndex \ 10).Big Then
            gridBigValIndex.Row = mtListInd(nTopIndex \ 10).Big
            'トップ行にあるかを確認
            If gridBigValIndex.Row >= gridBigValIndex.TopRow And gridBigValIndex.Row <= gridBigValIndex.BottomRow Then

            Else
                gridBigValIndex.TopRow = gridBigValIndex.Row
            End If
        Else
            ' The remembered row is past the end of the reloaded list, so each grid falls back to
            ' its first non-fixed row when it has one.
            If gridBigValIndex.Rows.Count > gridBigValIndex.Rows.Fixed Then
                gridBigValIndex.Row = gridBigValIndex.Rows.Fixed
            End If
            If gridMdlValIndex.Rows.Count > gridMdlValIndex.Rows.Fixed Then
                gridMdlValIndex.Row = gridMdlValIndex.Rows.Fixed
            End If
            If gridSmlValIndex.Rows.Count > gridSmlValIndex.Rows.Fixed Then
                gridSmlValIndex.Row = gridSmlValIndex.Rows.Fixed
            End If
            If gridValList.Rows.Count > gridValList.Rows.Fixed Then
                gridValList.Row = gridValList.Rows.Fixed
            End If
        End If
        Call LayoutUserData()
        mbCboLoading = False
        Exit Sub

' An error aborts the reload but still clears mbCboLoading and the wait cursor, so later row
' changes follow the user's selection.
ErrorHandler:
        mbCboLoading = False
        Me.Cursor = Cursors.Default
        MsgBox(Err.Description, MsgBoxStyle.Critical, "エラーメッセージ")
    End Sub

    Private Sub tlb_ButtonClick(eventSender As Object, e As EventArgs) Handles _tlb_Button9.Click,
            _tlb_Button8.Click, _tlb_Button6.Click, _tlb_Button5.Click, _tlb_Button4.Click,
            _tlb_Button3.Click, _tlb_Button2.Click
        ' Only the Tag decides the action; a Tag not listed below does nothing.
        Dim btn As ToolStripItem = CType(eventSender, ToolStripItem)
        ' Errors from the called menu handlers are reported once below and then cleared, so they
        ' do not show up in later Err checks.
        On Error Resume Next
        Select Case mdlProc.ThatsNull(btn.Tag)
            Case "FSAVE"
                mnuFileSave_Click(mnuFileSave, New System.EventArgs())
            Case "FIND"
                mnuEditFind_Click(mnuEditFind, New System.EventArgs())
            Case "CALC"
                mnuEditCalcPrice_Click(mnuEditCalcPrice, New System.EventArgs())
            Case "PRINT"
                mnuFilePrint_Click(mnuFilePrint, New System.EventArgs())
        End Select
        If (Err.Number <> 0) Then
            MsgBox(Err.Description, MsgBoxStyle.Critical, "エラーメッセージ")
            Err.Clear()
        End If
    End Sub

    '============================================================
    '大項目指標の編集
    '------------------------------------------------------------
    Private Sub gridBigValIndex_AfterEdit(eventSender As Object, e As C1.Win.C1FlexGrid.RowColEventArgs) Handles gridBigValIndex.AfterEdit
        Dim wNewID As Integer
        Dim wCurRow As Integer
        Dim strID As String
        Dim strSQL As String
        Dim RetDtTbl As DataTable
        Dim RetDtRows() As DataRow
        On Error Resume Next
        Me.Cursor = Cursors.WaitCursor
        wCurRow = gridBigValIndex.Row
        ' An empty name is stored as a single space, so the SQL below never writes an empty string
        ' for it.
        If (mdlProc.ThatsNull(gridBigValIndex.Item(e.Row, e.Col)) = "") Then
            gridBigValIndex.Item(e.Row, e.Col) = " "
        End If
        ' The whole table is loaded once and searched in memory. A missing or empty table means
        ' nothing is written, not even an insert.
        RetDtTbl = gclsDbVal.DataTable("SELECT * FROM Val160_Ind")
        ' Runs exactly once; the loop only provides a block that Exit Do leaves.
        Do While 1
            If Not RetDtTbl Is Nothing Then
                If (RetDtTbl.Rows.Count > 0) Then
                    ' Column 0 holds the row's ID; no match means the row is new and gets
                    ' inserted.
                    RetDtRows = RetDtTbl.Select("[ID]=" & mdlProc.ThatsNull(gridBigValIndex.Item(e.Row, 0)))
                    If (RetDtRows Is Nothing OrElse RetDtRows.Length = 0) Then
                        '新規項目の追加指標を最大のものにする
                        strID = "16020"
                        wNewID = 1
                        ' This tests the grid's current row rather than e.Row, and the new ID and
                        ' code prefix are copied from the row above the edited one.
                        If (gridBigValIndex.Row > 1) Then
                            RetDtRows = RetDtTbl.Select("[ID]=" & mdlProc.ThatsNull(gridBigValIndex.Item(e.Row - 1, 0)))
                            If (RetDtRows IsNot Nothing AndAlso RetDtRows.Length > 0) Then
                                wNewID = mdlProc.ThatsNullInt(RetDtRows(0)("id"))
                                strID = Strings.Left(mdlProc.ThatsNull(RetDtRows(0)("StrtCode")), 5)
                            End If
                        End If
                        '大指標を追加する
                        wNewID = wNewID + 10000
                        strID = CInt(strID) + 1
                        strSQL = "INSERT INTO Val160_Ind "
                        strSQL = strSQL & "([ID],StrtCode,EndCode,BigIndex,MdlIndex,SmlIndex)"
                        strSQL = strSQL & " VALUES"
                        strSQL = strSQL & "(" & wNewID & ","
                        strSQL = strSQL & " '" & strID & "00000100000',"
                        strSQL = strSQL & " '" & strID & "00000200000',"
                        ' Single quotes are doubled so the name fits inside the quoted SQL
                        ' literal. The middle and small names get a full-width space placeholder.
                        strSQL = strSQL & " '" & Replace(mdlProc.ThatsNull(gridBigValIndex.Item(e.Row, e.Col)), "'", "''") & "',"
                        strSQL = strSQL & " '　',"
                        strSQL = strSQL & " '　')"
                    Else
                        ' For an existing row only the big name changes, keyed by the ID in column
                        ' 0.
                        strSQL = "UPDATE Val160_Ind "
                        strSQL = strSQL & " SET BigIndex='" & Replace(mdlProc.ThatsNull(gridBigValIndex.Item(e.Row, e.Col)), "'", "''") & "' "
                        strSQL = strSQL & "WHERE [ID]=" & mdlProc.ThatsNull(gridBigValIndex.Item(e.Row, 0))
                    End If
                    Call gclsDbVal.Execute(strSQL)
                End If
            End If
            Exit Do
        Loop
        If RetDtTbl IsNot Nothing Then
            RetDtTbl.Dispose()
        End If
        Me.Cursor = Cursors.Default
        ' Re-running the combo handler reloads the big grid from the database. Because it first
        ' saves the current rows to mtListInd, the selection comes back to the edited row.
        Call cboTopValIndex_SelectedIndexChanged(cboTopValIndex, New System.EventArgs())
        gbNeedSave = True

        '再表示
        gridMdlValIndex.BeginUpdate()
        gridSmlValIndex.BeginUpdate()
        gridBigValIndex.Row = wCurRow
        gridBigValIndex.TopRow = wCurRow
        gridMdlValIndex.EndUpdate()
        gridSmlValIndex.EndUpdate()
        ' Resume Next lets the handler finish the redraw; an error raised along the way is
        ' reported here.
        If (Err.Number <> 0) Then
            MsgBox(Err.Description, MsgBoxStyle.Critical, "エラーメッセージ")
        End If
    End Sub

    Private Sub gridBigValIndex_AfterRowColChange(eventSender As Object, e As C1.Win.C1FlexGrid.RangeEventArgs) Handles gridBigValIndex.AfterRowColChange
        Dim wTopIndex As Integer
        Dim wBigIndex As Integer
        On Error GoTo ErrorHandler
        ' Row 0 is the header row, so a move there loads nothing.
        If e.NewRange.r1 > 0 Then
            Me.Cursor = Cursors.WaitCursor
            ' The full top code comes from the combo's Tag, not from miTopIndex.
            wTopIndex = CInt(cboTopValIndex.Tag)
            wBigIndex = gridBigValIndex.Item(e.NewRange.r1, 0)
            Call ReadMdlIndex(wTopIndex, wBigIndex)
            Me.Cursor = Cursors.Default
            gridMdlValIndex.BeginUpdate()
            ' Resetting to 0 makes the following assignment count as a row change, so the small
            ' grid reloads even if the middle row number stays the same.
            gridMdlValIndex.Row = 0
            ' During a combo reload the remembered middle row is restored; Int(x / 10) matches x \
            ' 10 for non-negative codes. A move made by the user picks the first data row instead.
            If mbCboLoading Then
                If gridMdlValIndex.Rows.Count > mtListInd(Int(wTopIndex / 10)).Mdl Then
                    gridMdlValIndex.Row = mtListInd(Int(wTopIndex / 10)).Mdl
                End If
            Else
                If gridMdlValIndex.Rows.Count > 1 Then gridMdlValIndex.Row = 1
            End If
            'トップ行にあるかを確認
            If gridMdlValIndex.Row >= gridMdlValIndex.TopRow And gridMdlValIndex.Row <= gridMdlValIndex.BottomRow Then

            Else
                gridMdlValIndex.TopRow = gridMdlValIndex.Row
            End If
            gridMdlValIndex.EndUpdate()
        End If
        Exit Sub

' Ends the update bracket so the middle grid does not stay frozen after an error.
ErrorHandler:
        gridMdlValIndex.EndUpdate()
        MsgBox(Err.Description, MsgBoxStyle.Critical, "エラーメッセージ")
    End Sub

    '============================================================
    '中項目指標の編集
    '------------------------------------------------------------
    Private Sub gridMdlValIndex_AfterEdit(eventSender As Object, e As C1.Win.C1FlexGrid.RowColEventArgs) Handles gridMdlValIndex.AfterEdit
        Dim wNewID As Integer
        Dim wCurRow As Integer
        Dim wCurBigRow As Integer
        Dim strID As String
        Dim strSQL As String
        Dim RetDtTbl As DataTable
        Dim RetDtRows() As DataRow
        On Error Resume Next
        Me.Cursor = Cursors.WaitCursor
        ' Empty names become a full-width space here, unlike the half-width space used by the big
        ' and small grids.
        If (mdlProc.ThatsNull(gridMdlValIndex.Item(e.Row, e.Col)) = "") Then
            gridMdlValIndex.Item(e.Row, e.Col) = "　"
        End If
        RetDtTbl = gclsDbVal.DataTable("SELECT * FROM Val160_Ind")
        Do While 1
            If Not RetDtTbl Is Nothing Then
                If (RetDtTbl.Rows.Count > 0) Then
                    RetDtRows = RetDtTbl.Select("[ID]=" & mdlProc.ThatsNull(gridMdlValIndex.Item(e.Row, 0)))
                    If (RetDtRows Is Nothing OrElse RetDtRows.Length = 0) Then
                        '新規項目の追加指標を最大のものにする
                        strID = "16021001"
                        wNewID = 1
                        If (gridMdlValIndex.Row > 1) Then
                            RetDtRows = RetDtTbl.Select("[ID]=" & mdlProc.ThatsNull(gridMdlValIndex.Item(e.Row - 1, 0)))
                            If (RetDtRows IsNot Nothing AndAlso RetDtRows.Length > 0) Then
                                wNewID = RetDtRows(0)("id")
                                strID = Strings.Left(mdlProc.ThatsNull(RetDtRows(0)("StrtCode")), 8)
                            End If
                        End If
                        '中指標を追加する
                        wNewID = wNewID + 100
                        strID = CInt(strID) + 1
                        strSQL = "INSERT INTO Val160_Ind "
                        ' BigIndex is not set for a middle row; the small name gets a full-width
                        ' space placeholder.
                        strSQL = strSQL & "([ID],StrtCode,EndCode,MdlIndex,SmlIndex)"
                        strSQL = strSQL & " VALUES"
                        strSQL = strSQL & "(" & wNewID & ","
                        strSQL = strSQL & " '" & strID & "00100000',"
                        strSQL = strSQL & " '" & strID & "00200000',"
                        strSQL = strSQL & " '" & Replace(mdlProc.ThatsNull(gridMdlValIndex.Item(e.Row, e.Col)), "'", "''") & "',"
                        strSQL = strSQL & " '　')"
                    Else
                        strSQL = "UPDATE Val160_Ind "
                        strSQL = strSQL & " SET MdlIndex='" & Replace(mdlProc.ThatsNull(gridMdlValIndex.Item(e.Row, e.Col)), "'", "''") & "' "
                        strSQL = strSQL & "WHERE [ID]=" & mdlProc.ThatsNull(gridMdlValIndex.Item(e.Row, 0))
                    End If
                    Call gclsDbVal.Execute(strSQL)
                End If
            End If
            Exit Do
        Loop
        If RetDtTbl IsNot Nothing Then
            RetDtTbl.Dispose()
        End If
        '再表示
        gridBigValIndex.BeginUpdate()
        gridMdlValIndex.BeginUpdate()
        gridSmlValIndex.BeginUpdate()
        ' Both rows are captured before re-selecting, because the cascade below moves the middle
        ' grid to row 1.
        wCurBigRow = gridBigValIndex.Row
        wCurRow = gridMdlValIndex.Row

        ' Toggling the big row through 0 fires its row-change handler again. That reloads the
        ' middle grid with the new name and, with mbCboLoading false, selects row 1. The saved
        ' middle row is restored next, which reloads the small grid.
        gridBigValIndex.Row = 0
        gridBigValIndex.Row = wCurBigRow

        gridMdlValIndex.Row = wCurRow

        gridBigValIndex.EndUpdate()
        gridMdlValIndex.EndUpdate()
        gridSmlValIndex.EndUpdate()

        gbNeedSave = True '変更有りフラグON
        Me.Cursor = Cursors.Default
        If (Err.Number <> 0) Then
            MsgBox(Err.Description, MsgBoxStyle.Critical, "エラーメッセージ")
        End If
    End Sub

    Private Sub gridMdlValIndex_AfterRowColChange(eventSender As Object, e As C1.Win.C1FlexGrid.RangeEventArgs) Handles gridMdlValIndex.AfterRowColChange
        Dim wTopIndex As Integer
        Dim wMdlIndex As Integer
        On Error GoTo ErrorHandler
        If e.NewRange.r1 > 0 Then
            Me.Cursor = Cursors.WaitCursor
            wTopIndex = CInt(cboTopValIndex.Tag)
            wMdlIndex = gridMdlValIndex.Item(e.NewRange.r1, 0)
            Call ReadSmlIndex(wTopIndex, wMdlIndex)
            Me.Cursor = Cursors.Default
            gridSmlValIndex.BeginUpdate()
            gridSmlValIndex.Row = 0
            ' The remembered small row is restored only during a combo reload; otherwise the first
            ' data row is selected.
            If mbCboLoading Then
                If gridSmlValIndex.Rows.Count > mtListInd(Int(wTopIndex / 10)).Sml Then
                    gridSmlValIndex.Row = mtListInd(Int(wTopIndex / 10)).Sml
                End If
            Else
                If gridSmlValIndex.Rows.Count > 1 Then gridSmlValIndex.Row = 1
            End If
            If gridSmlValIndex.Row >= gridSmlValIndex.TopRow And gridSmlValIndex.Row <= gridSmlValIndex.BottomRow Then

            Else
                gridSmlValIndex.TopRow = gridSmlValIndex.Row
            End If
            gridSmlValIndex.EndUpdate()
        End If
        Exit Sub

ErrorHandler:
        gridSmlValIndex.EndUpdate()
        MsgBox(Err.Description, MsgBoxStyle.Critical, "エラーメッセージ")

    End Sub

    '============================================================
    '小項目指標の編集
    '------------------------------------------------------------
    Private Sub gridSmlValIndex_AfterEdit(eventSender As Object, e As C1.Win.C1FlexGrid.RowColEventArgs) Handles gridSmlValIndex.AfterEdit
        Dim wNewID As Integer
        Dim wCurRow As Integer
        Dim wCurMdlRow As Integer
        Dim strID As String
        Dim strSQL As String
        Dim RetDtTbl As DataTable
        Dim RetDtRows() As DataRow
        On Error Resume Next
        Me.Cursor = Cursors.WaitCursor
        ' An empty name is stored as a single half-width space.
        If (mdlProc.ThatsNull(gridSmlValIndex.Item(e.Row, e.Col)) = "") Then
            gridSmlValIndex.Item(e.Row, e.Col) = " "
        End If
        RetDtTbl = gclsDbVal.DataTable("SELECT * FROM Val160_Ind")
        Do While 1
            If Not RetDtTbl Is Nothing Then
                If (RetDtTbl.Rows.Count > 0) Then

                    RetDtRows = RetDtTbl.Select("[ID]=" & mdlProc.ThatsNull(gridSmlValIndex.Item(e.Row, 0)))
                    If (RetDtRows Is Nothing OrElse RetDtRows.Length = 0) Then
                        '新規項目の追加指標を最大のものにする
                        strID = "16021000001"
                        wNewID = 1
                        If (gridSmlValIndex.Row > 1) Then
                            RetDtRows = RetDtTbl.Select("[ID]=" & mdlProc.ThatsNull(gridSmlValIndex.Item(e.Row - 1, 0)))
                            If (RetDtRows IsNot Nothing AndAlso RetDtRows.Length > 0) Then
                                ' Unlike the other two grids, the prefix is not incremented here;
                                ' the +1 and +2 are applied when the codes are built.
                                wNewID = CInt(RetDtRows(0)("id"))
                                strID = Strings.Left(mdlProc.ThatsNull(RetDtRows(0)("StrtCode")), 11)
                            End If
                        End If
                        'すでに存在するケースチェック
                        wNewID = wNewID + 1
                        RetDtRows = RetDtTbl.Select("[ID]=" & wNewID)
                        If (RetDtRows Is Nothing OrElse RetDtRows.Length = 0) Then
                            '小指標を追加する
                            strSQL = "INSERT INTO Val160_Ind "
                            strSQL = strSQL & "([ID],StrtCode,EndCode,SmlIndex)"
                            strSQL = strSQL & " VALUES"
                            strSQL = strSQL & "(" & wNewID & ","
                            ' Example: prefix 16021001005 gives StrtCode 1602100100600000 and
                            ' EndCode 1602100100700000. The next row added below this one starts
                            ' exactly where this range ends.
                            strSQL = strSQL & " '" & CStr(CDec(strID) + 1) & "00000',"
                            strSQL = strSQL & " '" & CStr(CDec(strID) + 2) & "00000',"
                            strSQL = strSQL & " '" & Replace(mdlProc.ThatsNull(gridSmlValIndex.Item(e.Row, e.Col)), "'", "''") & "')"
                        Else
                            strSQL = ""
                        End If
                    Else
                        strSQL = "UPDATE Val160_Ind "
                        strSQL = strSQL & " SET SmlIndex='" & Replace(mdlProc.ThatsNull(gridSmlValIndex.Item(e.Row, e.Col)), "'", "''") & "' "
                        strSQL = strSQL & "WHERE [ID]=" & mdlProc.ThatsNull(gridSmlValIndex.Item(e.Row, 0))
                    End If
                    ' Skips Execute when the insert was suppressed.
                    If strSQL.Length > 0 Then
                        Call gclsDbVal.Execute(strSQL)
                    End If
                End If
            End If
            Exit Do
        Loop
        If RetDtTbl IsNot Nothing Then
            RetDtTbl.Dispose()
        End If
        gridMdlValIndex.BeginUpdate()
        gridSmlValIndex.BeginUpdate()

        wCurMdlRow = gridMdlValIndex.Row
        wCurRow = gridSmlValIndex.Row

        ' Toggling the middle row through 0 reloads the small grid through its row-change handler.
        ' Restoring the saved small row then reloads the detail list through the small grid's
        ' handler.
        gridMdlValIndex.Row = 0
        gridMdlValIndex.Row = wCurMdlRow
        gridSmlValIndex.Row = wCurRow

        gridMdlValIndex.EndUpdate()
        gridSmlValIndex.EndUpdate()

        gbNeedSave = True '変更有りフラグON
        Me.Cursor = Cursors.Default
        If (Err.Number <> 0) Then
            MsgBox(Err.Description, MsgBoxStyle.Critical, "エラーメッセージ")
        End If
    End Sub

    Private Sub gridSmlValIndex_AfterRowColChange(eventSender As Object, e As C1.Win.C1FlexGrid.RangeEventArgs) Handles gridSmlValIndex.AfterRowColChange
        Dim wTopIndex As Integer
        Dim wSmlIndex As Integer
        On Error GoTo ErrorHandler
        ' The wait cursor is set even for a move to the header row, which loads nothing.
        Me.Cursor = Cursors.WaitCursor
        If e.NewRange.r1 > 0 Then
            wTopIndex = CInt(cboTopValIndex.Tag)
            wSmlIndex = gridSmlValIndex.Item(e.NewRange.r1, 0)
            ' Loads the detail list for the selected small code under the current top code.
            Call ReadValList(wTopIndex, wSmlIndex)
        End If
        Me.Cursor = Cursors.Default
        Exit Sub

ErrorHandler:
        MsgBox(Err.Description, MsgBoxStyle.Critical, "エラーメッセージ")
        Err.Clear()
    End Sub

    '============================================================
    '指標詳細の集計単価を更新
    '------------------------------------------------------------
    Friend Sub RefreshValList()
        Dim wTopIndex, wSmlIndex As Integer
        On Error GoTo ErrorHandler
        ' Reloads the detail list for the small row already selected, with no row change needed,
        ' so callers outside these handlers can refresh the aggregated prices.
        wTopIndex = CInt(cboTopValIndex.Tag)
        wSmlIndex = gridSmlValIndex.Item(gridSmlValIndex.Row, 0)
        Call ReadValList(wTopIndex, wSmlIndex)
        Exit Sub

ErrorHandler:
        MsgBox(Err.Description, MsgBoxStyle.Critical, "エラーメッセージ")
        Err.Clear()
    End Sub

    '============================================================
    'カーソルの状態
    '------------------------------------------------------------
    Private Sub gridValList_AfterRowColChange(eventSender As Object, e As C1.Win.C1FlexGrid.RangeEventArgs) Handles gridValList.AfterRowColChange
        On Error Resume Next
        ' Columns not listed here, such as 0, 7 and any above 12, keep whatever IME state was set
        ' last.
        Select Case e.NewRange.c1
            Case 1, 5, 6, 8, 12 'コード・単位・地囲い・歩掛かり
                gridValList.ImeMode = System.Windows.Forms.ImeMode.Off
            Case 2 To 4, 9 To 11
                gridValList.ImeMode = System.Windows.Forms.ImeMode.On
        End Select
    End Sub

    '指標詳細の編集制限
    Private Sub gridValList_BeforeRowColChange(sender As Object, e As C1.Win.C1FlexGrid.RangeEventArgs) Handles gridValList.BeforeRowColChange
        On Error Resume Next
        ' Outside staff mode, a move into columns 0 to 4 is cancelled, so the cursor cannot enter
        ' those cells.
        If e.NewRange.c1 < 5 Then
            'メンテしているとき以外は変更禁止
            If gbStaffMode = False Then e.Cancel = True
        End If
    End Sub
    '============================================================
    '集計単価行をダブルクリックされたとき
    '------------------------------------------------------------
    Private Sub gridValList_DoubleClick(eventSender As Object, e As EventArgs) Handles gridValList.DoubleClick
        Dim wCol As Integer
        Dim wRow As Integer
        On Error Resume Next
        'メンテしているとき以外は変更禁止
        If gbStaffMode = False Then
            Exit Sub
        End If
        'マウスのカーソルがある場所の座標取得
        With gridValList
            wCol = .MouseCol
            wRow = .MouseRow
            ' Only column 1 of a data row starts editing; double-clicks on fixed rows or other
            ' columns do nothing.
            If wRow >= .Rows.Fixed And wCol = 1 Then
                .StartEditing()
            End If
        End With
    End Sub

End Class
