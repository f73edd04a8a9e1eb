' Handles the delete and up/down buttons of a three-level table of contents (big, middle and small
' headings) shown in three C1FlexGrid controls, and converts reference text between its stored and
' displayed forms. The level is encoded in the Val160_Ind ID: the ten-thousands block is the big
' heading, the hundreds block inside it the middle heading, and single IDs the small entries, so
' every operation works on ID ranges. Deleting removes index rows plus the Val160/Val160s and
' Val/Vals records whose codes fall in each row's StrtCode..EndCode range, then calls
' ResetIndexOrder. Moving swaps two adjacent ID blocks. Both then re-run the form's grid handlers
' and put saved grid positions back.
Imports C1.Win.C1FlexGrid

Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form

    '------------------------------------------------------------------------------------
    '目次　削除
    '------------------------------------------------------------------------------------
    Private Sub cmdIndexDelete_Click(ByVal sender As System.Object, ByVal eventArgs As System.EventArgs) _
                                        Handles cmdIndexDelete1.Click, cmdIndexDelete2.Click, cmdIndexDelete3.Click
        ' Any runtime error resumes at the next statement instead of aborting, so a failed query
        ' or update lets the rest of the deletion carry on; Err is cleared near the end.
        On Error Resume Next

        Dim intRow, intId, intWork, intIdx, intGrid, intResetFrom, intResetTo, intDelFrom, intDelTo As Integer
        Dim strIndexSave(1) As String, lngReply As Integer, lngCnt As Integer
        Dim blnCancel As Boolean
        Dim strStartCode As String = ""
        Dim strEndCode As String = ""
        Dim gTopRow(2), gRow(2) As Integer
        Dim gGrid(3) As C1FlexGrid
        Dim strSQL As String

        ' Identifies the clicked button by comparing the hash codes of the control instances; any
        ' sender not matching the first two is treated as the small-heading button. lngCnt is the
        ' grid column shown in the confirmation: 1 for big and middle, 3 for small.
        Select Case sender.GetHashCode
            Case cmdIndexDelete1.GetHashCode
                intGrid = 0 : lngCnt = 1
            Case cmdIndexDelete2.GetHashCode
                intGrid = 1 : lngCnt = 1
            Case Else
                intGrid = 2 : lngCnt = 3
        End Select

        gGrid(0) = gridBigValIndex
        gGrid(1) = gridMdlValIndex
        gGrid(2) = gridSmlValIndex

        With gGrid(intGrid)
            ' Nothing happens while the cursor is on a fixed header row.
            If .Row >= .Rows.Fixed Then

                lngReply = MsgBox("目次「" + ThatsNull(.Item(.Row, lngCnt)) + "」を削除してよろしいですか？", _
                                        MsgBoxStyle.YesNo, "確認メッセージ")

                If lngReply = vbNo Then Exit Sub

                ' Column 0 holds the Val160_Ind ID. intRow is reused later as a loop index, so it
                ' does not keep this row.
                intRow = .Row : intId = .Item(.Row, 0)

                ' Picks two ID ranges: intDel* is what gets deleted, intReset* is passed to
                ' ResetIndexOrder afterwards. Big at 30001: delete 30001..39999, reset
                ' 30001..9999999. Middle at 30201: delete 30201..30299, reset its big block
                ' 30001..39999. Small at 30205: delete only 30205, reset 30201..30299.
                Select Case intGrid
                    Case 0
                        intResetFrom = CInt(Int(intId * 0.0001)) * 10000 + 1 : intResetTo = 9999999
                        intDelFrom = CInt(Int(intId * 0.0001)) * 10000 + 1 : intDelTo = intDelFrom + 9998
                    Case 1
                        intResetFrom = CInt(Int(intId * 0.0001)) * 10000 + 1 : intResetTo = intResetFrom + 9998
                        intDelFrom = CInt(Int(intId * 0.01)) * 100 + 1 : intDelTo = intDelFrom + 98
                        ' Before a middle block is deleted, the last non-empty BigIndex inside it
                        ' is copied onto the first row of the following middle block if that row
                        ' has none, so the big heading is not lost. lngReply briefly holds the
                        ' deleted block's start (30201 for 30201). The loop stops at the first row
                        ' from another block; if every row belongs to the block, intRow ends past
                        ' the last row and nothing is copied.
                        strSQL = "SELECT [ID],BigIndex FROM Val160_Ind WHERE [ID] BETWEEN " & intId & " AND " & intId + 10000 & " ORDER BY [ID]"
                        Using dt As DataTable = gclsDbVal.DataTable(strSQL)
                            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                                lngReply = CInt(Int(CDbl(ThatsNullNum(dt.Rows(0)("ID"), 0D)) * 0.01)) * 100 + 1
                                For intRow = 0 To dt.Rows.Count - 1
                                    If lngReply <> CInt(Int(CDbl(ThatsNullNum(dt.Rows(intRow)("ID"), 0D)) * 0.01)) * 100 + 1 Then
                                        Exit For
                                    End If
                                    If Len(ThatsNull(dt.Rows(intRow)("BigIndex"))) > 0 Then
                                        strIndexSave(0) = ThatsNull(dt.Rows(intRow)("BigIndex"))
                                    End If
                                Next
                                If intRow <= dt.Rows.Count - 1 Then
                                    If Len(strIndexSave(0)) > 0 And Len(ThatsNull(dt.Rows(intRow)("BigIndex"))) = 0 Then
                                        strSQL = "UPDATE Val160_Ind SET BigIndex='" & strIndexSave(0).Replace("'", "''") & "' "
                                        strSQL = strSQL & "WHERE [ID]=" & ThatsNull(dt.Rows(intRow)("ID"))
                                        gclsDbVal.Execute(strSQL)
                                    End If
                                End If
                            End If
                        End Using
                    Case 2
                        intResetFrom = CInt(Int(intId * 0.01)) * 100 + 1 : intResetTo = intResetFrom + 98
                        intDelFrom = intId : intDelTo = intId
                        '2018/01/23　目次削除時、大分類、中分類の保持項目がない時、更新する大分類、中分類の取得と更新機能を追加 
                        strSQL = "SELECT [ID],BigIndex,MdlIndex FROM Val160_Ind WHERE [ID] BETWEEN " & intId & " AND " & intId + 100 & " ORDER BY [ID];"
                        ' Row 0 is normally the entry being deleted and row 1 the next entry
                        ' within the following 100 IDs. Its BigIndex and MdlIndex are copied onto
                        ' row 1 only where row 1 has none, so deleting a first entry does not take
                        ' the headings with it.
                        Using dt As DataTable = gclsDbVal.DataTable(strSQL)
                            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                                strIndexSave(0) = ThatsNull(dt.Rows(0)("BigIndex"))
                                strIndexSave(1) = ThatsNull(dt.Rows(0)("MdlIndex"))
                                If dt.Rows.Count > 1 Then
                                    If Len(strIndexSave(0)) > 0 And Len(ThatsNull(dt.Rows(1)("BigIndex"))) = 0 Then
                                        strSQL = "UPDATE Val160_Ind SET BigIndex='" & strIndexSave(0).Replace("'", "''") & "' "
                                        strSQL = strSQL & "WHERE [ID]=" & ThatsNull(dt.Rows(1)("ID"))
                                        gclsDbVal.Execute(strSQL)
                                    End If
                                    If Len(strIndexSave(1)) > 0 And Len(ThatsNull(dt.Rows(1)("MdlIndex"))) = 0 Then
                                        strSQL = "UPDATE Val160_Ind SET MdlIndex='" & strIndexSave(1).Replace("'", "''") & "' "
                                        strSQL = strSQL & "WHERE [ID]=" & ThatsNull(dt.Rows(1)("ID"))
                                        gclsDbVal.Execute(strSQL)
                                    End If
                                End If
                            End If
                        End Using

                End Select

                ' lngReply is reused as a running count of affected records before it becomes the
                ' reply to the second prompt.
                lngReply = 0

                '2017/05/11 Start
                '削除する大分類・中分類に纏まっている代価を削除する
                strSQL = "SELECT StrtCode,EndCode FROM Val160_Ind WHERE [ID] BETWEEN " & intDelFrom & " AND " & intDelTo & ";"
                ' Counts Val160 records whose Code lies in each index row's half-open range
                ' [StrtCode, EndCode); rows missing either code are skipped. The second prompt
                ' appears only for a count above zero, so empty headings are removed after the
                ' first confirmation alone.
                Using dt As DataTable = gclsDbVal.DataTable(strSQL)
                    If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                        For intIdx = 0 To dt.Rows.Count - 1
                            If Len(ThatsNull(dt.Rows(intIdx)("StrtCode"))) > 0 And Len(ThatsNull(dt.Rows(intIdx)("EndCode"))) > 0 Then
                                lngReply += Convert.ToInt32(gclsDbVal.ExecuteScalarNum("SELECT COUNT(Code) FROM Val160 " _
                                                             & "WHERE Code>='" & ThatsNull(dt.Rows(intIdx)("StrtCode")) _
                                                             & "' AND Code<'" & ThatsNull(dt.Rows(intIdx)("EndCode")) & "';"))
                            End If
                        Next
                    End If
                End Using

                If lngReply > 0 Then
                    lngReply = MsgBox("削除しようとする目次に " & lngReply & _
                                                            "個の代価データが含まれています。" & Chr(13) & Chr(10) & _
                                                            "目次データと代価データを削除してもよろしいですか？" & Chr(13) & Chr(10) & Chr(13) & Chr(10) & _
                                                            "※ 注 意 ※" & Chr(13) & Chr(10) & _
                                                            "削除すると復活できません。" & Chr(13) & Chr(10) & _
                                                            "代価データを削除すると通常はゴミ箱に入りますが、" & Chr(13) & Chr(10) & _
                                                            "復活する目次が存在しなくなるためゴミ箱に入りません。", _
                                        MsgBoxStyle.OkCancel, "確認メッセージ")
                    If lngReply = vbCancel Then Exit Sub
                End If
                '2017/05/11 End

                '代価の削除
                If intResetFrom > 0 Then
                    '代価の削除時、１行のみの繰り返しとしていた処理を、書き方を変更し複数行を対象とした処理にする

                    '2017/05/11 Start
                    strSQL = "SELECT StrtCode,EndCode FROM Val160_Ind WHERE [ID] BETWEEN " & intDelFrom & " AND " & intDelTo & ";"
                    ' For each index row in the deletion range, removes the records in its
                    ' [StrtCode, EndCode) range from Val160 and Val160s through gclsDbVal and from
                    ' Val and Vals through gclsDbBox. The code ranges are read again here, and the
                    ' index rows themselves are deleted only afterwards, because their ranges are
                    ' needed first.
                    Using dt As DataTable = gclsDbVal.DataTable(strSQL)
                        If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                            For intIdx = 0 To dt.Rows.Count - 1
                                If Len(ThatsNull(dt.Rows(intIdx)("StrtCode"))) > 0 And Len(ThatsNull(dt.Rows(intIdx)("EndCode"))) > 0 Then
                                    gclsDbVal.Execute("DELETE FROM Val160 " _
                                                    & "WHERE Code>='" & ThatsNull(dt.Rows(intIdx)("StrtCode")) _
                                                    & "' AND Code<'" & ThatsNull(dt.Rows(intIdx)("EndCode")) & "';")
                                    gclsDbVal.Execute("DELETE FROM Val160s " _
                                                    & "WHERE ValCode>='" & ThatsNull(dt.Rows(intIdx)("StrtCode")) _
                                                    & "' AND ValCode<'" & ThatsNull(dt.Rows(intIdx)("EndCode")) & "';")
                                    gclsDbBox.Execute("DELETE FROM Val " _
                                                    & "WHERE Code>='" & ThatsNull(dt.Rows(intIdx)("StrtCode")) _
                                                    & "' AND Code<'" & ThatsNull(dt.Rows(intIdx)("EndCode")) & "';")
                                    gclsDbBox.Execute("DELETE FROM Vals " _
                                                    & "WHERE ValCode>='" & ThatsNull(dt.Rows(intIdx)("StrtCode")) _
                                                    & "' AND ValCode<'" & ThatsNull(dt.Rows(intIdx)("EndCode")) & "';")
                                End If
                            Next
                        End If
                    End Using

                    gclsDbVal.Execute("DELETE FROM Val160_Ind " _
                                    & "WHERE [ID] BETWEEN " & intDelFrom & " AND " & intDelTo & ";")

                    '2017/05/11 End

                    If intGrid > 0 Then
                        ' -1 means "no prompt shown" and cannot clash with the Yes/No values
                        ' MsgBox returns. If the whole big block (e.g. 30001..39999) is now empty,
                        ' the user is asked about the big heading and the reset range widens to
                        ' the big level. Setting intGrid to 1 also skips the middle-block check
                        ' below.
                        lngReply = -1
                        intWork = CInt(Int(intId * 0.0001)) * 10000 + 1 : intIdx = intWork + 9998
                        strSQL = "SELECT * FROM Val160_Ind WHERE [ID] BETWEEN " & intWork & " AND " & intIdx & ";"
                        Using dt As DataTable = gclsDbVal.DataTable(strSQL)
                            If dt Is Nothing OrElse dt.Rows.Count = 0 Then
                                lngReply = MsgBox("大分類「" + ThatsNull(gridBigValIndex.Item(gridBigValIndex.Row, 1)) + "」の内容がなくなりました。" & Chr(13) & Chr(10) & _
                                                                "大分類「" + ThatsNull(gridBigValIndex.Item(gridBigValIndex.Row, 1)) + "」も削除してよろしいですか？", _
                                                            MsgBoxStyle.YesNo, "確認メッセージ")
                                intGrid = 1 : intResetFrom = CInt(Int(intId * 0.0001)) * 10000 + 1 : intResetTo = 9999999
                            End If
                        End Using
                        ' For a small deletion whose big block still has rows, the same check runs
                        ' on the middle block (e.g. 30201..30299), widening the reset range to the
                        ' whole big block when it is empty.
                        If lngReply = -1 And intGrid > 1 Then
                            intWork = CInt(Int(intId * 0.01)) * 100 + 1 : intIdx = intWork + 98
                            strSQL = "SELECT * FROM Val160_Ind WHERE [ID] BETWEEN " & intWork & " AND " & intIdx & ";"
                            Using dt As DataTable = gclsDbVal.DataTable(strSQL)
                                If dt Is Nothing OrElse dt.Rows.Count = 0 Then
                                    lngReply = MsgBox("中分類「" + ThatsNull(gridMdlValIndex.Item(gridMdlValIndex.Row, 1)) + "」の内容がなくなりました。" & Chr(13) & Chr(10) & _
                                                                    "中分類「" + ThatsNull(gridMdlValIndex.Item(gridMdlValIndex.Row, 1)) + "」も削除してよろしいですか？", _
                                                                MsgBoxStyle.YesNo, "確認メッセージ")
                                    intGrid = 2 : intResetFrom = CInt(Int(intId * 0.0001)) * 10000 + 1 : intResetTo = intResetFrom + 9998
                                End If
                            End Using
                        End If
                        ' No parent became empty, so renumbering follows directly. A Yes accepts
                        ' the empty parent and nothing is re-inserted.
                        If lngReply = -1 Then GoTo ReProc
                        '中分類を削除し、その下に項目がない時、削除機能から削除した項目で登録する機能を追加
                        If lngReply = vbYes Then
                            blnCancel = True : GoTo ReProc
                        Else
                            ' No keeps the parent by inserting one placeholder row at the deleted
                            ' ID with a fresh code range. Saved headings are reused, or "-" when
                            ' none was kept. strIndexSave(1) is set only when a minor is deleted.
                            GetNewUserCodeRange(strStartCode, strEndCode)
                            ' The placeholder's ID is intDelFrom: the block start (30201) for a
                            ' middle deletion, or the deleted ID for a small one.
                            gclsDbVal.AddUpdate()
                            gclsDbVal.AddNew("Val160_Ind")
                            gclsDbVal.AddData("ID", intDelFrom)
                            gclsDbVal.AddData("StrtCode", strStartCode)
                            gclsDbVal.AddData("EndCode", strEndCode)
                            gclsDbVal.AddData("BigIndex", IIf(Len(strIndexSave(0)) > 0, strIndexSave(0), "-"))
                            gclsDbVal.AddData("MdlIndex", IIf(Len(strIndexSave(1)) > 0, strIndexSave(1), "-"))
                            gclsDbVal.AddData("SmlIndex", "-")
                            gclsDbVal.AddUpdate()
                        End If
                    End If

ReProc:

                    ' Renumbers over the range chosen above, possibly widened by the empty-parent
                    ' checks. Grid positions are captured before the combo handler is invoked
                    ' directly so they can be put back after it runs.
                    ResetIndexOrder(intResetFrom, intResetTo, 0, 0, 0, True, 0)

                    For intWork = 0 To 2
                        gRow(intWork) = gGrid(intWork).Row : gTopRow(intWork) = gGrid(intWork).TopRow
                    Next

                    cboTopValIndex_SelectedIndexChanged(cboTopValIndex, Nothing)

                    ' Restores only the grids up to the level acted on, and only when the saved
                    ' row still exists; after a middle deletion the small grid keeps whatever
                    ' position the handler left it.
                    For intWork = 0 To intGrid
                        If gGrid(intWork).Rows.Count > gRow(intWork) Then
                            gGrid(intWork).Row = gRow(intWork) : gGrid(intWork).TopRow = gTopRow(intWork)
                        End If
                    Next
                End If

                ' Reached only after the user confirmed, so any completed deletion flags the data
                ' as changed.
                gbNeedSave = True

                If Err.Number <> 0 Then Err.Clear()

            End If
        End With

    End Sub
    '------------------------------------------------------------------------------------
    '項目の上下　移動
    '------------------------------------------------------------------------------------
    Private Sub cmdIndexUpperLower_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
                                                Handles cmdIndexUpper1.Click, cmdIndexUpper2.Click, cmdIndexUpper3.Click _
                                                    , cmdIndexLower1.Click, cmdIndexLower2.Click, cmdIndexLower3.Click
        ' Errors resume at the next statement, so a failed swap step does not stop the later
        ' updates or the grid refresh.
        On Error Resume Next

        Dim intGrid, intId, intFrom, intIdx As Integer
        Dim strIndex(1) As String
        Dim strStartCode As String = ""
        Dim strEndCode As String = ""
        Dim gTopRow(2), gRow(2) As Integer
        Dim gGrid(2) As C1FlexGrid
        Dim blnUp As Boolean, Base As Integer
        Dim rBigIndex As String
        Dim rMdlIndex As String

        ' Same hash-code identification of the button; Case Else covers the small-heading down
        ' button.
        Select Case sender.GetHashCode
            Case cmdIndexUpper1.GetHashCode
                intGrid = 0 : blnUp = True
            Case cmdIndexUpper2.GetHashCode
                intGrid = 1 : blnUp = True
            Case cmdIndexUpper3.GetHashCode
                intGrid = 2 : blnUp = True

            Case cmdIndexLower1.GetHashCode
                intGrid = 0 : blnUp = False
            Case cmdIndexLower2.GetHashCode
                intGrid = 1 : blnUp = False
            Case Else
                intGrid = 2 : blnUp = False
        End Select

        gGrid(0) = gridBigValIndex
        gGrid(1) = gridMdlValIndex
        gGrid(2) = gridSmlValIndex


        ' Moving up needs a data row above the current one. Moving down needs a non-fixed current
        ' row with a row below it.
        With gGrid(intGrid)
            If blnUp Then
                If .Row <= .Rows.Fixed Then Exit Sub
            Else
                If .Row < .Rows.Fixed Or .Row >= .Rows.Count - 1 Then Exit Sub
            End If
        End With

        intId = gGrid(intGrid).Item(gGrid(intGrid).Row, 0)

        ' intFrom..intIdx is the half-open block being moved and Base its size. Big 30001 gives
        ' [30001, 40000) and 10000. Middle 30201 gives [30201, 30300) and 100. Small 30205 gives
        ' [30205, 30206) and 1. Moving up negates Base, so the neighbour is the block before.
        Select Case intGrid
            Case 0
                intFrom = CInt(Int(intId * 0.0001)) * 10000 + 1 : intIdx = intFrom + 9999
                Base = 10000
            Case 1
                intFrom = CInt(Int(intId * 0.01)) * 100 + 1 : intIdx = intFrom + 99
                Base = 100
            Case 2
                intFrom = intId : intIdx = intId + 1
                Base = 1
        End Select

        If blnUp Then Base = Base * -1

        ' The swap runs in three steps through negative IDs so the two blocks never share an ID
        ' mid-way. For moving middle 30201 down: 30301..30399 first becomes -30201..-30299, then
        ' 30201..30299 becomes 30301..30399, and finally the negatives flip to 30201..30299.
        gclsDbVal.Execute("UPDATE Val160_Ind SET [ID]=([ID]-(" & Base.ToString & "))*(-1)  " _
                        & "WHERE [ID]>=" & intFrom + Base & " AND [ID]<" & intIdx + Base & ";")

        gclsDbVal.Execute("UPDATE Val160_Ind SET [ID]=[ID]+" & Base.ToString & "  " _
                        & "WHERE [ID]>=" & intFrom & " AND  [ID]<" & intIdx & ";")

        ' Flips every negative ID in the table, so the swap assumes no other rows hold negative
        ' IDs. Moving small 30205 up (Base -1): 30204 becomes -30205, 30205 becomes 30204, then
        ' -30205 becomes 30205.
        gclsDbVal.Execute("UPDATE Val160_Ind SET [ID]=[ID]*-1  " _
                        & "WHERE [ID]<0;")

        ' After the swap, intFrom is the earlier of the two positions and intId the later one, in
        ' either direction. Up from 30205: intFrom 30204 (the moved entry), intId 30205. Down from
        ' 30205: intFrom 30205 (the neighbour), intId 30206.
        If blnUp Then
            intId = intFrom : intFrom = intFrom + Base
        Else
            intId = intFrom + Base : intFrom = intFrom
        End If

        '2018/01/25　目次変更時、大分類と中分類の更新処理を追加
        If intGrid = 1 Then
            rBigIndex = gclsDbVal.ExecuteScalarStr("SELECT BigIndex FROM Val160_Ind WHERE [ID]=" & intId)
            If rBigIndex.Length > 0 Then
                Call gclsDbVal.Execute("UPDATE Val160_Ind SET [BigIndex]='' WHERE [ID]=" & intId)
                Call gclsDbVal.Execute("UPDATE Val160_Ind SET [BigIndex]='" & rBigIndex.Replace("'", "''") & "' WHERE [ID]=" & intFrom)
            End If
        ElseIf intGrid = 2 Then
            rBigIndex = gclsDbVal.ExecuteScalarStr("SELECT BigIndex FROM Val160_Ind WHERE [ID]=" & intId)
            If rBigIndex.Length > 0 Then
                Call gclsDbVal.Execute("UPDATE Val160_Ind SET [BigIndex]='' WHERE [ID]=" & intId)
                Call gclsDbVal.Execute("UPDATE Val160_Ind SET [BigIndex]='" & rBigIndex.Replace("'", "''") & "' WHERE [ID]=" & intFrom)
            End If
            rMdlIndex = gclsDbVal.ExecuteScalarStr("SELECT MdlIndex FROM Val160_Ind WHERE [ID]=" & intId)
            If rMdlIndex.Length > 0 Then
                Call gclsDbVal.Execute("UPDATE Val160_Ind SET [MdlIndex]='' WHERE [ID]=" & intId)
                Call gclsDbVal.Execute("UPDATE Val160_Ind SET [MdlIndex]='" & rMdlIndex.Replace("'", "''") & "' WHERE [ID]=" & intFrom)
            End If
        End If

        ' Positions are saved before the handlers run. The moved grid's row shifts by one so the
        ' selection follows the moved entry.
        For intIdx = 0 To 2
            gRow(intIdx) = gGrid(intIdx).Row : gTopRow(intIdx) = gGrid(intIdx).TopRow
        Next

        If blnUp Then gRow(intGrid) = gRow(intGrid) - 1 Else gRow(intGrid) = gRow(intGrid) + 1

        ' The grid handlers are called directly with a range from cell (0,0) to the current row,
        ' column 1. A big move first goes through the combo handler, a middle move re-runs the big
        ' and middle handlers, and a small move only the middle one.
        If intGrid = 0 Then
            cboTopValIndex_SelectedIndexChanged(cboTopValIndex, Nothing)
            gridBigValIndex_AfterRowColChange(gridBigValIndex, New RangeEventArgs(gridBigValIndex.GetCellRange(0, 0), gridBigValIndex.GetCellRange(gridBigValIndex.Row, 1)))
            gridMdlValIndex_AfterRowColChange(gridMdlValIndex, New RangeEventArgs(gridMdlValIndex.GetCellRange(0, 0), gridMdlValIndex.GetCellRange(gridMdlValIndex.Row, 1)))
        ElseIf intGrid = 1 Then
            gridBigValIndex_AfterRowColChange(gridBigValIndex, New RangeEventArgs(gridBigValIndex.GetCellRange(0, 0), gridBigValIndex.GetCellRange(gridBigValIndex.Row, 1)))
            gridMdlValIndex_AfterRowColChange(gridMdlValIndex, New RangeEventArgs(gridMdlValIndex.GetCellRange(0, 0), gridMdlValIndex.GetCellRange(gridMdlValIndex.Row, 1)))
        Else
            gridMdlValIndex_AfterRowColChange(gridMdlValIndex, New RangeEventArgs(gridMdlValIndex.GetCellRange(0, 0), gridMdlValIndex.GetCellRange(gridMdlValIndex.Row, 1)))
        End If

        ' Restores the moved grid and the levels below it, skipping any grid whose saved row no
        ' longer exists.
        For intIdx = intGrid To 2
            If gGrid(intIdx).Rows.Count > gRow(intIdx) Then
                gGrid(intIdx).Row = gRow(intIdx) : gGrid(intIdx).TopRow = gTopRow(intIdx)
            End If
        Next


        If Err.Number <> 0 Then Err.Clear()

    End Sub
    '------------------------------------------------------------------------------------
    Private Function ConvertReferenceDisplay(s As String) As String
        ' Turns stored text into display text: after normalising, the one '|' left becomes a line
        ' break, so "a|b|c" shows as "a", a new line, then "b c".
        On Error Resume Next
        Dim strRet As String = ConvertReferenceNewLine(s).Replace("|", vbNewLine)
        If Err.Number <> 0 Then Err.Clear()
        Return strRet
    End Function

    Private Function ConvertReferenceSave(s As String) As String
        ' The reverse for saving: CR+LF pairs become '|' first, so three lines a, b, c are stored
        ' as "a|b c". Only one line break survives a round trip, and a bare LF is not converted.
        On Error Resume Next
        Dim strRet As String = ConvertReferenceNewLine(s.Replace(vbNewLine, "|"))
        If Err.Number <> 0 Then Err.Clear()
        Return strRet
    End Function

    Private Function ConvertReferenceNewLine(s As String) As String
        ' Keeps the first '|' and turns each later one into a space, so "a|b|c|d" becomes "a|b c
        ' d". Text without '|' comes back unchanged, and "" returns "".
        On Error Resume Next

        Dim dtl As String() = s.Split("|"c)
        Dim strRet As String = dtl(0)
        If dtl.Length > 1 Then
            strRet &= "|" & dtl(1)
            For i As Integer = 2 To dtl.Length - 1
                strRet &= " " & dtl(i)
            Next
        End If

        If Err.Number <> 0 Then Err.Clear()
        Return strRet
    End Function
End Class
