' Adds a new index entry to the Cri_Ind table at one of three levels, chosen by which of three
' buttons was clicked. The entry goes into the first free ID slot inside the numeric block of the
' row selected in that level's grid. The ID arithmetic treats the ten-thousand block as a top
' entry, the hundred block as a middle one and the last two digits as a small one. The handler
' reads the selected ID and queries existing IDs to find a gap. It moves the parent's
' BigIndex/MdlIndex text onto the new record, inserts it, and calls ResetCriIndexOrder. It then
' re-runs gridGroup_AfterRowColChange while keeping each grid's selected row and scroll position,
' and marks the form as needing a save.
Partial Friend Class formTop
    Inherits System.Windows.Forms.Form

    Private Sub cmdIndexAdd_Click(sender As System.Object, eventArgs As System.EventArgs) Handles _cmdIndexAdd_1.Click, _cmdIndexAdd_2.Click, _cmdIndexAdd_3.Click

        ' Any runtime error, including a failed query or update, is skipped and the next statement
        ' runs, so the insert and the grid refresh can go ahead on partial results.
        On Error Resume Next

        Dim intLevel As Integer
        Dim intMySelectRow As Integer
        Dim intParentOldID As Integer
        Dim intStrIndex As Integer
        Dim intEndIndex As Integer
        Dim intParentID As Integer

        Dim strStrtCode As String = ""
        Dim strEndCode As String = ""
        Dim strOrderCode(2) As String
        Dim MaxID As Integer
        Dim intOrder(2) As Integer
        Dim intTopRow(2) As Integer

        Dim gridGroup(3) As C1.Win.C1FlexGrid.C1FlexGrid

        Dim intCnt As Integer
        Dim strSQL As String

        'コードの割り当て
        Select Case sender.GetHashCode
            ' The sender is matched by hash code against the first two buttons; any other sender
            ' falls through to level 3.
            Case _cmdIndexAdd_1.GetHashCode : intLevel = 1
            Case _cmdIndexAdd_2.GetHashCode : intLevel = 2
            Case Else : intLevel = 3
        End Select

        ' Index 0 holds gridGroup0, so gridGroup(intLevel - 1) further down names the grid one
        ' level above the target, which is gridGroup0 for level 1.
        gridGroup(0) = gridGroup0
        gridGroup(1) = gridGroup1
        gridGroup(2) = gridGroup2
        gridGroup(3) = gridGroup3

        ' When the grid has data rows, the current row must be a data row and not a fixed header
        ' row, or nothing happens.
        If gridGroup(intLevel).Rows.Count > gridGroup(intLevel).Rows.Fixed Then
            If gridGroup(intLevel).Row < gridGroup(intLevel).Rows.Fixed Then Exit Sub
        Else
            ' An empty target grid at any level falls back to adding a top-level entry, seeded
            ' into gridGroup1 so the ID lookup below has a selected row.
            intLevel = 1
            MaxID = gclsDbCri.ExecuteScalarInt("SELECT MAX([ID]) FROM Cri_Ind;")
            ' Rounds the largest ID down to its ten-thousand block and moves one block up to that
            ' block's first slot, e.g. 30205 gives 3*10000+10001 = 40001.
            MaxID = CInt(Int(MaxID * 0.0001)) * 10000 + 10001

            With gridGroup(intLevel)
                .AddItem(MaxID)
                .Row = .Rows.Count - 1
            End With
        End If

        intMySelectRow = gridGroup(intLevel).Row
        ' Column 0 of the selected row holds the Cri_Ind ID that is the base for the slot search.
        intParentOldID = CInt(gridGroup(intLevel).Item(gridGroup(intLevel).Row, 0))

        'コードの割り当て
        Select Case intLevel
            Case 1
                ' Starts at slot 1 of the parent's ten-thousand block, e.g. 30205 gives 30001; top
                ' entries are IDs ending in 0001, spaced 10000 apart.
                intStrIndex = CInt(Int(intParentOldID * 0.0001)) * 10000 + 1
                intEndIndex = 9999999
                strOrderCode(0) = "-"
                strOrderCode(1) = "-"
                strOrderCode(2) = "-"
                intCnt = 0
                ' Preset so that when the query returns no rows, the first slot intStrIndex is
                ' used.
                intParentID = intStrIndex + intCnt * 10000
                strSQL = "SELECT [ID] FROM Cri_Ind WHERE [ID] BETWEEN " & intStrIndex & " AND " & intEndIndex & " AND ([ID] MOD 10000=1);"
                Using rs As DataTable = gclsDbCri.DataTable(strSQL)
                    If Not rs Is Nothing AndAlso rs.Rows.Count > 0 Then
                        ' Takes the first missing slot from intStrIndex upward; if all 1000 are
                        ' taken, the loop leaves intCnt at 1000, which the check below rejects.
                        For intCnt = 0 To 999
                            Dim aryRows() As DataRow = rs.Select("ID=" & intStrIndex + intCnt * 10000)
                            If aryRows Is Nothing OrElse aryRows.Length = 0 Then
                                intParentID = intStrIndex + intCnt * 10000
                                Exit For
                            End If
                        Next intCnt
                    End If
                End Using
                If intCnt > 999 Then
                    MsgBox("大目次の数が上限を超えているため、目次を追加できません", MsgBoxStyle.OkOnly, "確認メッセージ")
                    Exit Sub
                End If

            Case 2
                ' Middle entries share the parent's ten-thousand block and end in 01, spaced 100
                ' apart: 30205 searches 30001, 30101 and so on up to 39901, within 30001 to 39999.
                intStrIndex = CInt(Int(intParentOldID * 0.0001)) * 10000 + 1
                intEndIndex = intStrIndex + 9998
                strOrderCode(0) = ""
                strOrderCode(1) = "-"
                strOrderCode(2) = "-"

                strSQL = "SELECT [ID] FROM Cri_Ind WHERE [ID] BETWEEN " & intStrIndex & " AND " & intEndIndex & " AND ([ID] MOD 100=1);"
                Using rs As DataTable = gclsDbCri.DataTable(strSQL)
                    If Not rs Is Nothing AndAlso rs.Rows.Count > 0 Then
                        ' The first candidate is the block's own top slot, so a new middle entry
                        ' normally lands in the first free hundred after it.
                        For intCnt = 0 To 99
                            Dim aryRows() As DataRow = rs.Select("ID=" & intStrIndex + intCnt * 100)
                            If aryRows Is Nothing OrElse aryRows.Length = 0 Then
                                intParentID = intStrIndex + intCnt * 100
                                Exit For
                            End If
                        Next intCnt
                    End If
                End Using
                ' intCnt reaches 100 only when all 100 candidates already exist.
                If intCnt > 99 Then
                    MsgBox("中目次の数が上限を超えているため、目次を追加できません", MsgBoxStyle.OkOnly, "確認メッセージ")
                    Exit Sub
                End If

                ' When the parent's BigIndex is non-empty, that text is carried onto the new
                ' record and blanked on the parent; otherwise the new record's BigIndex stays "".
                strSQL = "SELECT [ID],BigIndex FROM Cri_Ind WHERE [ID] = " & intParentOldID & ";"
                Using rs As DataTable = gclsDbCri.DataTable(strSQL)
                    If Not rs Is Nothing AndAlso rs.Rows.Count > 0 Then
                        If Len(ThatsNull(rs.Rows(0)("BigIndex"))) > 0 Then
                            '大目次クリア
                            strOrderCode(0) = ThatsNull(rs.Rows(0)("BigIndex"))
                            strSQL = "UPDATE Cri_Ind SET BigIndex='' "
                            strSQL = strSQL & "WHERE [ID]=" & ThatsNull(rs.Rows(0)("ID"))
                            gclsDbCri.Execute(strSQL)
                        End If
                    End If
                End Using

            Case 3
                ' Small entries fill the parent's hundred block one ID at a time: 30205 searches
                ' 30201 through 30299.
                intStrIndex = CInt(Int(intParentOldID * 0.01)) * 100 + 1
                intEndIndex = intStrIndex + 98
                strOrderCode(0) = ""
                strOrderCode(1) = ""
                strOrderCode(2) = "-"

                strSQL = "SELECT [ID] FROM Cri_Ind WHERE [ID] BETWEEN " & intStrIndex & " AND " & intEndIndex & ";"
                Using rs As DataTable = gclsDbCri.DataTable(strSQL)
                    If Not rs Is Nothing AndAlso rs.Rows.Count > 0 Then
                        For intCnt = 0 To 98
                            Dim aryRows() As DataRow = rs.Select("ID=" & intStrIndex + intCnt)
                            If aryRows Is Nothing OrElse aryRows.Length = 0 Then
                                intParentID = intStrIndex + intCnt
                                Exit For
                            End If
                        Next intCnt
                    End If
                End Using
                ' intCnt reaches 99 only when all 99 slots are in use.
                If intCnt > 98 Then
                    MsgBox("小目次の数が上限を超えているため、目次を追加できません", MsgBoxStyle.OkOnly, "確認メッセージ")
                    Exit Sub
                End If

                ' BigIndex and MdlIndex are each moved from the parent to the new record and
                ' blanked on the parent, but only when non-empty; a blank one leaves "" on the new
                ' record.
                strSQL = "SELECT [ID],BigIndex,MdlIndex FROM Cri_Ind WHERE [ID] = " & intParentOldID & ";"
                Using rs As DataTable = gclsDbCri.DataTable(strSQL)
                    If Not rs Is Nothing AndAlso rs.Rows.Count > 0 Then
                        If Len(ThatsNull(rs.Rows(0)("BigIndex"))) > 0 Then
                            '大目次クリア
                            strOrderCode(0) = ThatsNull(rs.Rows(0)("BigIndex"))
                            strSQL = "UPDATE Cri_Ind SET BigIndex='' "
                            strSQL = strSQL & "WHERE [ID]=" & ThatsNull(rs.Rows(0)("ID"))
                            gclsDbCri.Execute(strSQL)
                        End If
                        If Len(ThatsNull(rs.Rows(0)("MdlIndex"))) > 0 Then
                            '中目次クリア
                            strOrderCode(1) = ThatsNull(rs.Rows(0)("MdlIndex"))
                            strSQL = "UPDATE Cri_Ind SET MdlIndex='' "
                            strSQL = strSQL & "WHERE [ID]=" & ThatsNull(rs.Rows(0)("ID"))
                            gclsDbCri.Execute(strSQL)
                        End If
                    End If
                End Using
        End Select

        ' The two code strings handed over here are the values written to StrtCode and EndCode
        ' below.
        GetNewUserCodeRange(strStrtCode, strEndCode)

        With gclsDbCri
            ' Inserts the record with "-" in its own level's column and in every column below it,
            ' and the parent's moved text or "" in the columns above.
            .AddNew("Cri_Ind")
            .AddData("ID", intParentID)
            .AddData("StrtCode", strStrtCode)
            .AddData("EndCode", strEndCode)
            .AddData("BigIndex", strOrderCode(0))
            .AddData("MdlIndex", strOrderCode(1))
            .AddData("SmlIndex", strOrderCode(2))
            .AddUpdate()
        End With

        ' Runs only after the insert, with the searched ID range, the new ID, the parent ID and
        ' the level that was added.
        ResetCriIndexOrder(intStrIndex, intEndIndex, intParentID, intParentID, intParentOldID, True, intLevel)

        '各レベルの目次 のフォーカスを保持するため
        For intCnt = 1 To 3
            ' The Row and TopRow of the three child grids are saved here, so they can be put back
            ' after the refresh started from gridGroup0.
            intOrder(intCnt - 1) = gridGroup(intCnt).Row
            intTopRow(intCnt - 1) = gridGroup(intCnt).TopRow
        Next
        'グリッド表示再設定
        Call gridGroup_AfterRowColChange(Me.gridGroup0, New C1.Win.C1FlexGrid.RangeEventArgs(Me.gridGroup0.GetCellRange(0, 0), Me.gridGroup0.GetCellRange(Me.gridGroup0.Row, 1)))

        '再選択
        For intCnt = 1 To 3
            ' A saved row is restored only if the reloaded grid still has enough rows to hold it.
            If gridGroup(intCnt).Rows.Count > intOrder(intCnt - 1) Then
                gridGroup(intCnt).Row = intOrder(intCnt - 1)
            End If
        Next

        ' Runs the same row-change handler for the grid one level up, using its current row; for
        ' level 1 this is gridGroup0 again.
        If gridGroup(intLevel - 1).Rows.Count > gridGroup(intLevel - 1).Rows.Fixed Then
            gridGroup_AfterRowColChange(gridGroup(intLevel - 1), New C1.Win.C1FlexGrid.RangeEventArgs(gridGroup(intLevel - 1).GetCellRange(0, 0), gridGroup(intLevel - 1).GetCellRange(gridGroup(intLevel - 1).Row, 1)))
        End If

        If gridGroup(intLevel).Rows.Count > gridGroup(intLevel).Rows.Fixed Then
            ' Reselects the row that was selected at the click, or the last row if the grid is now
            ' shorter.
            If (gridGroup(intLevel).Rows.Count - 1) < intMySelectRow Then
                gridGroup(intLevel).Row = gridGroup(intLevel).Rows.Count - 1
            Else
                gridGroup(intLevel).Row = intMySelectRow
            End If
        End If

        For intCnt = 1 To 3
            ' Scroll positions are restored last, after every row change has been made.
            gridGroup(intCnt).TopRow = intTopRow(intCnt - 1)
        Next

        ' Flags the form as having unsaved changes.
        gbNeedSave = True

    End Sub

End Class
