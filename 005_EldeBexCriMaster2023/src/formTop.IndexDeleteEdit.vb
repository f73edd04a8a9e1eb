' Deletes and edits entries of a three-level table of contents stored in Cri_Ind and shown in
' gridGroup1 to gridGroup3, with gridGroup0 above them. An entry's ID encodes its place: the
' ten-thousands part selects the big group, the hundreds part the middle group, and the remainder
' the small entry, so each delete turns the selected ID into an ID range. Before deleting,
' headings are copied forward to the next row. The unit-price rows in Cri that fall inside each
' entry's StrtCode/EndCode span are removed from both databases. The user is then asked about any
' parent group left empty, ResetCriIndexOrder renumbers the entries, and the grids are rebuilt
' with their row and scroll positions kept. Editing only opens the in-place editor on the selected
' row.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Data.SqlClient

Partial Friend Class formTop
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the whole delete only after the user confirms; any early Exit Sub also skips setting
    ''' gbNeedSave at the end.
    ''' </summary>
    Private Sub cmdIndexDelete_Click(ByVal sender As Object, ByVal eventArgs As EventArgs) Handles _cmdIndexDelete_2.Click, _cmdIndexDelete_3.Click, _cmdIndexDelete_1.Click
        ' With On Error Resume Next, a failing statement is skipped and the remaining steps still
        ' run.
        On Error Resume Next
        Dim nRow As Integer, nID As Integer
        Dim Bottom As Integer, Top As Integer
        Dim lngStrtID As Integer = 0, lngEndID As Integer = 0
        Dim Answer As Integer, strIndex(1) As String
        Dim nStrtCode As Integer, nEndCode As Integer
        Dim bMsgDispd As Boolean, sSQL As String
        Dim sCode1 As String = "", sCode2 As String = ""
        Dim nLevel As Integer, nCnt As Integer
        Dim nRow_(2) As Integer, nTopRow_(2) As Integer
        Dim C1F(3) As C1.Win.C1FlexGrid.C1FlexGrid

        ' The Else branch catches the third button; nCnt is the grid column whose text the
        ' confirmation shows, which is column 3 for small entries.
        Select Case sender.GetHashCode
            Case _cmdIndexDelete_1.GetHashCode
                nLevel = 1: nCnt = 1

            Case _cmdIndexDelete_2.GetHashCode
                nLevel = 2: nCnt = 1

            Case Else
                nLevel = 3: nCnt = 3

        End Select

        C1F(0) = gridGroup0
        C1F(1) = gridGroup1
        C1F(2) = gridGroup2
        C1F(3) = gridGroup3

        With C1F(nLevel)
            ' A row inside the fixed header area means no entry is selected.
            If .Row < .Rows.Fixed Then Exit Sub

            Answer = MsgBox("目次「" & ThatsNull(.Item(.Row, nCnt)) & "」も削除してよろしいですか？", MsgBoxStyle.YesNo, "確認メッセージ")
            ' 7 is MsgBoxResult.No.
            If Answer = 7 Then Exit Sub

            nRow = .Row
            nID = .Item(.Row, 0)

            ' Bottom..Top is the ID range to delete, and lngStrtID..lngEndID is the range later
            ' passed to ResetCriIndexOrder. For nID=30512, level 1 deletes 30001–39999 and
            ' renumbers from 30001 upward; level 2 deletes 30501–30599 and renumbers 30001–39999;
            ' level 3 deletes only 30512 and renumbers 30501–30599.
            Select Case nLevel
                Case 1
                    lngStrtID = Int(nID * 0.0001) * 10000 + 1
                    lngEndID = 9999999
                    Bottom = Int(nID * 0.0001) * 10000 + 1
                    Top = Bottom + 9998

                Case 2
                    lngStrtID = Int(nID * 0.0001) * 10000 + 1
                    lngEndID = lngStrtID + 9998
                    Bottom = Int(nID * 0.01) * 100 + 1
                    Top = Bottom + 98

                    ' The loop walks the rows that share the first row's hundreds group and keeps
                    ' the last non-empty BigIndex. It stops at the first row of the next group,
                    ' and that row receives the big heading if it has none, so the heading
                    ' survives the deletion.
                    sSQL = "SELECT [ID],BigIndex FROM Cri_Ind" _
                        & " WHERE [ID] BETWEEN " & nID _
                        & " AND " & nID + 10000 _
                        & " ORDER BY [ID]"

                    Using cDT As DataTable = gclsDbCri.DataTable(sSQL)

                        If Not cDT Is Nothing AndAlso cDT.Rows.Count > 0 Then
                            Answer = Int(CDbl(ThatsNullNum(cDT.Rows(0)("ID"))) * 0.01) * 100 + 1

                            Dim I As Integer = 0

                            For I = 0 To cDT.Rows.Count - 1
                                If Answer <> Int(CDbl(ThatsNullNum(cDT.Rows(I)("ID"))) * 0.01) * 100 + 1 Then Exit For
                                If Len(ThatsNull(cDT.Rows(I)("BigIndex"))) > 0 Then strIndex(0) = ThatsNull(cDT.Rows(I)("BigIndex"))
                            Next
                            If I <= cDT.Rows.Count - 1 Then
                                If Len(strIndex(0)) > 0 And Len(ThatsNull(cDT.Rows(I)("BigIndex"))) = 0 Then
                                    sSQL = "UPDATE Cri_Ind SET BigIndex='" & Replace(strIndex(0), "'", "''") & "' "
                                    sSQL = sSQL & "WHERE [ID]=" & ThatsNull(cDT.Rows(I)("ID"))
                                    gclsDbCri.Execute(sSQL)
                                End If
                            End If
                        End If
                    End Using

                Case 3
                    lngStrtID = Int(nID * 0.01) * 100 + 1
                    lngEndID = lngStrtID + 98
                    Bottom = nID
                    Top = nID
                    ' Row 0 is the entry being deleted, when that entry exists, and row 1 is the
                    ' next entry within 100 IDs; row 1 inherits any big or middle heading it
                    ' lacks.
                    sSQL = "SELECT [ID],BigIndex,MdlIndex FROM Cri_Ind" _
                        & " WHERE [ID] BETWEEN " & nID _
                        & " AND " & nID + 100 _
                        & " ORDER BY [ID];"

                    Using cDT As DataTable = gclsDbCri.DataTable(sSQL)

                        If Not cDT Is Nothing AndAlso cDT.Rows.Count > 0 Then
                            strIndex(0) = ThatsNull(cDT.Rows(0)("BigIndex"))
                            strIndex(1) = ThatsNull(cDT.Rows(0)("MdlIndex"))

                            If cDT.Rows.Count > 1 Then
                                If Len(strIndex(0)) > 0 And Len(ThatsNull(cDT.Rows(1)("BigIndex"))) = 0 Then
                                    sSQL = "UPDATE Cri_Ind SET BigIndex='" & Replace(strIndex(0), "'", "''") & "' "
                                    sSQL = sSQL & "WHERE [ID]=" & ThatsNull(cDT.Rows(1)("ID"))
                                    gclsDbCri.Execute(sSQL)
                                End If

                                If Len(strIndex(1)) > 0 And Len(ThatsNull(cDT.Rows(1)("MdlIndex"))) = 0 Then
                                    sSQL = "UPDATE Cri_Ind SET MdlIndex='" & Replace(strIndex(1), "'", "''") & "' "
                                    sSQL = sSQL & "WHERE [ID]=" & ThatsNull(cDT.Rows(1)("ID"))
                                    gclsDbCri.Execute(sSQL)
                                End If
                            End If
                        End If
                    End Using
            End Select

            ' Answer is reused to count the Cri rows covered by the entries about to go. Each
            ' entry covers Codes from StrtCode inclusive to EndCode exclusive, and entries missing
            ' either bound are skipped.
            Answer = 0

            sSQL = "SELECT StrtCode,EndCode FROM Cri_Ind WHERE [ID] BETWEEN " _
                    & Bottom & " AND " & Top & ";"

            Using cDT As DataTable = gclsDbCri.DataTable(sSQL)

                If Not cDT Is Nothing AndAlso cDT.Rows.Count > 0 Then
                    For I As Integer = 0 To cDT.Rows.Count - 1
                        If Len(ThatsNull(cDT.Rows(I)("StrtCode"))) > 0 And Len(ThatsNull(cDT.Rows(I)("EndCode"))) > 0 Then
                            Answer = Answer + gclsDbCri.ExecuteScalarInt("SELECT COUNT(Code) FROM Cri WHERE Code>='" & Replace(ThatsNull(cDT.Rows(I)("StrtCode")), "'", "''") & "' AND Code<'" & Replace(ThatsNull(cDT.Rows(I)("EndCode")), "'", "''") & "';")
                        End If
                    Next
                End If
            End Using

            If Answer > 0 Then

                Answer = MsgBox("削除しようとする目次に " & Answer & "個の単価データが含まれています。" & vbCrLf _
                                & "目次を削除した場合、その目次に含まれる単価データはすべて削除され、復活することはできません。" & vbCrLf _
                                & "目次データと単価データを削除してもよろしいですか？" & vbCrLf & vbCrLf _
                                & "通常、単価データを削除するとゴミ箱に入りますが、目次データを削除したときにはゴミ箱に入りませんので、復活することができません。" _
                                , MsgBoxStyle.OkCancel, "確認メッセージ")
                ' 2 is Cancel. When the count is zero, no second prompt appears.
                If Answer = 2 Then Exit Sub

            End If
        End With

        ' Every level branch sets lngStrtID, and the value is positive for any non-negative ID.
        If lngStrtID > 0 Then
            sSQL = "SELECT StrtCode,EndCode FROM Cri_Ind WHERE [ID] BETWEEN " _
                    & Bottom & " AND " & Top & ";"

            Using cDT As DataTable = gclsDbCri.DataTable(sSQL)

                If Not cDT Is Nothing AndAlso cDT.Rows.Count > 0 Then
                    For I As Integer = 0 To cDT.Rows.Count - 1
                        If Len(ThatsNull(cDT.Rows(I)("StrtCode"))) > 0 And Len(ThatsNull(cDT.Rows(I)("EndCode"))) > 0 Then
                            ' The same Code span is removed from Cri in both gclsDbCri and
                            ' gclsDbBox.
                            gclsDbCri.Execute("DELETE FROM Cri WHERE Code>='" & Replace(ThatsNull(cDT.Rows(I)("StrtCode")), "'", "''") & "' AND Code<'" & Replace(ThatsNull(cDT.Rows(I)("EndCode")), "'", "''") & "';")
                            gclsDbBox.Execute("DELETE FROM Cri WHERE Code>='" & Replace(ThatsNull(cDT.Rows(I)("StrtCode")), "'", "''") & "' AND Code<'" & Replace(ThatsNull(cDT.Rows(I)("EndCode")), "'", "''") & "';")
                        End If
                    Next
                End If
            End Using

            ' The index rows are deleted only after the price rows, because the code spans are
            ' read from them.
            sSQL = "DELETE FROM Cri_Ind WHERE [ID] BETWEEN " & Bottom & " AND " & Top & ";"

            gclsDbCri.Execute(sSQL)

            If nLevel > 1 Then
                ' A value of -1 means no parent group was emptied. If the whole big group is now
                ' empty, nLevel becomes 2 and the renumber range widens to the big-group form.
                ' Answer then holds Yes or No, so the middle-group check below is skipped.
                Answer = -1

                nStrtCode = Int(nID * 0.0001) * 10000 + 1
                nEndCode = nStrtCode + 9998
                sSQL = "SELECT * FROM Cri_Ind WHERE [ID] BETWEEN " & nStrtCode & " AND " _
                        & nEndCode & ";"

                Using cDT As DataTable = gclsDbCri.DataTable(sSQL)

                    If cDT Is Nothing OrElse cDT.Rows.Count = 0 Then
                        Answer = MsgBox("大分類「" & ThatsNull(gridGroup1.Item(gridGroup1.Row, 1)) & "」の内容がなくなりました。" & vbCrLf _
                                        & "大分類「" & ThatsNull(gridGroup1.Item(gridGroup1.Row, 1)) & "」も削除してよろしいですか？" _
                                        , MsgBoxStyle.YesNo, "確認メッセージ")
                        nLevel = 2
                        lngStrtID = Int(nID * 0.0001) * 10000 + 1
                        lngEndID = 9999999
                    End If
                End Using

                ' The middle-group check runs only when a small entry was deleted and its big
                ' group still has rows.
                If Answer = -1 And nLevel > 2 Then
                    nStrtCode = Int(nID * 0.01) * 100 + 1
                    nEndCode = nStrtCode + 98
                    sSQL = "SELECT * FROM Cri_Ind WHERE [ID] BETWEEN " & nStrtCode _
                            & " AND " & nEndCode & ";"

                    Using cDT As DataTable = gclsDbCri.DataTable(sSQL)

                        If cDT Is Nothing OrElse cDT.Rows.Count = 0 Then
                            Answer = MsgBox("中分類「" & ThatsNull(gridGroup2.Item(gridGroup2.Row, 1)) & "」の内容がなくなりました。" & vbCrLf _
                                            & "中分類「" & ThatsNull(gridGroup2.Item(gridGroup2.Row, 1)) & "」も削除してよろしいですか？" _
                                            , MsgBoxStyle.YesNo, "確認メッセージ")
                            nLevel = 3
                        End If
                    End Using
                End If

                ' With -1, nothing more happens. With Yes (6), the parent stays deleted and
                ' bMsgDispd steers the refresh upward. With No, a placeholder row at ID Bottom
                ' keeps the parent group alive; it gets a fresh code range from
                ' GetNewUserCodeRange plus the saved headings, or "-" when none were saved.
                If Answer = -1 Then
                ElseIf Answer = 6 Then
                    bMsgDispd = True
                Else
                    GetNewUserCodeRange(sCode1, sCode2)

                    With gclsDbCri.AddNew("Cri_Ind")
                        .Item("ID") = Bottom
                        .Item("StrtCode") = sCode1
                        .Item("EndCode") = sCode2
                        .Item("BigIndex") = IIf(Len(strIndex(0)) > 0, strIndex(0), "-")
                        .Item("MdlIndex") = IIf(Len(strIndex(1)) > 0, strIndex(1), "-")
                        .Item("SmlIndex") = "-"

                    End With

                    gclsDbCri.AddUpdate()
                End If
            End If

            ResetCriIndexOrder(lngStrtID, lngEndID, 0, 0, 0, True, 0)

            ' Saves each grid's selected row and scroll position, because the rebuild below
            ' repopulates the grids.
            For I As Integer = 1 To 3
                nRow_(I - 1) = C1F(I).Row
                nTopRow_(I - 1) = C1F(I).TopRow
            Next

            ' Refreshing from gridGroup0 rebuilds the lower grids; a saved row is restored only
            ' where it still exists.
            gridGroup_AfterRowColChange(C1F(0), New C1.Win.C1FlexGrid.RangeEventArgs(C1F(0).GetCellRange(0, 0), C1F(0).GetCellRange(gridGroup0.Row, 1)))

            For I As Integer = 1 To 3
                If C1F(I).Rows.Count > nRow_(I - 1) Then
                    C1F(I).Row = nRow_(I - 1)
                End If
            Next

            ' Normally the parent grid is refreshed and the same row number is reselected at
            ' nLevel, clamped to the last row. For example, with one fixed row and 5 rows left,
            ' nRow=5 becomes row 4.
            If bMsgDispd = False Then
                If C1F(nLevel - 1).Rows.Count > C1F(nLevel - 1).Rows.Fixed Then
                    gridGroup_AfterRowColChange(C1F(nLevel - 1), New C1.Win.C1FlexGrid.RangeEventArgs(C1F(nLevel - 1).GetCellRange(0, 0), C1F(nLevel - 1).GetCellRange(C1F(nLevel - 1).Row, 1)))
                End If

                If C1F(nLevel).Rows.Count > C1F(nLevel).Rows.Fixed Then
                    If C1F(nLevel).Rows.Count - 1 >= nRow Then
                        C1F(nLevel).Row = nRow
                    Else
                        C1F(nLevel).Row = C1F(nLevel).Rows.Count - 1
                    End If
                End If
            Else
                ' The parent group was removed, so the grid two levels above nLevel is refreshed.
                ' For example, Yes on an emptied middle group after a small-entry delete refreshes
                ' gridGroup1.
                gridGroup_AfterRowColChange(C1F(nLevel - 2), New C1.Win.C1FlexGrid.RangeEventArgs(C1F(nLevel - 2).GetCellRange(0, 0), C1F(nLevel - 2).GetCellRange(C1F(nLevel - 2).Row, 1)))
            End If

            ' Restores the scroll positions last, after the row changes that may have scrolled the
            ' grids.
            For I As Integer = 1 To 3
                C1F(I).TopRow = nTopRow_(I - 1)
            Next
        End If

        gbNeedSave = True
    End Sub

    ''' <summary>
    ''' Picks the grid that matches the pressed button and starts in-place editing of its selected
    ''' row.
    ''' </summary>
    Private Sub cmdIndexEdit_Click(ByVal sender As Object, ByVal eventArgs As EventArgs) Handles _cmdIndexEdit_2.Click, _cmdIndexEdit_3.Click, _cmdIndexEdit_1.Click
        On Error Resume Next
        Dim Grid As C1.Win.C1FlexGrid.C1FlexGrid

        If sender Is _cmdIndexEdit_1 Then
            Grid = gridGroup1
        ElseIf sender Is _cmdIndexEdit_2 Then
            Grid = gridGroup2
        Else
            Grid = gridGroup3
            ' Small entries are edited in column 3, the same column whose text the delete
            ' confirmation shows.
            If gridGroup3.Col <> 3 Then gridGroup3.Col = 3
        End If

        ' Editing starts only on a data row, not a fixed header row.
        If Grid.Row >= Grid.Rows.Fixed Then
            Grid.StartEditing()
        End If

        ' Clears any error recorded while the handler ran under On Error Resume Next.
        If Err.Number <> 0 Then Err.Clear()

    End Sub

End Class
