' Lets the user reorder rows of the Cri_Ind table from four linked group grids. Each ID encodes
' its place in the hierarchy: ID\10000 is the level-1 group and ID\100 is the level-2 group.
' ChangeCriIndexOrder turns a drag between grid rows into an ID range to renumber and a block of
' IDs to move. It passes these to ResetCriIndexOrder, which builds the new order in memory with
' ShellSort, writes fresh IDs back, and then refreshes the grids. The other helpers support the
' form: a code-range test, a price count, a duplicate HC check and the next free user code range.
Imports C1.Win.C1FlexGrid
Imports EldeBex.CriMaster2023.mdlMain
Imports EldeBex.CriMaster2023.mdlProc

Partial Friend Class formTop
	Inherits System.Windows.Forms.Form

    Private Function IsWood(ByVal sCode As String) As Boolean
        On Error Resume Next

        ' Codes are compared as strings, not numbers, so the order is character by character:
        ' "14100" falls inside because "1405" < "14100" < "142503".
        If geOyaType = genumOyaType.eMit Then
            If (sCode >= "1405" And sCode <= "142503") _
        Or (sCode >= "142504" And sCode <= "1425049") _
            Then
                IsWood = True
            Else
                IsWood = False
            End If
        Else
            IsWood = False
        End If

        If Err.Number Then Err.Clear()
    End Function

    Private Function GetPriceCount() As Integer
        On Error Resume Next

        If geCriKind = genumCriKind.ePref Then
            ' The price kinds in column 2 of the current gridGroup3 row are separated by ";".
            Dim sPriceKubunS() As String = Split(ThatsNull(gridGroup3.Item(gridGroup3.Row, 2)), ";")
            ' UBound is one less than the number of parts, so "a;b;c" gives 2.
            GetPriceCount = UBound(sPriceKubunS)
        Else
            GetPriceCount = 10  '市中単価件数は±5件
        End If
    End Function

    '============================================================================
    ' 機能      : 指定されたコード、HCナンバーで既に使用されていればTrue(重複あり)を返す
    '
    ' 返り値    : True - 重複する
    '
    ' 機能説明  : 
    '
    ' 備考      : 
    '============================================================================
    Friend Function CheckHCOverlap(ByVal sMyCode As String, ByVal sMyHCNum As String) As Boolean
        On Error Resume Next

        CheckHCOverlap = False

        Dim lLoop As Integer
        With gridList
            ' The loop stops at Count - 2, so the last grid row is never checked.
            For lLoop = .Rows.Fixed To .Rows.Count - 2
                ' A duplicate is a row with the same HC number but a different code, so the
                ' caller's own row never counts against itself.
                If ThatsNull(.Item(lLoop, "Code")) <> sMyCode And ThatsNull(.Item(lLoop, "HC")) = sMyHCNum Then
                    CheckHCOverlap = True
                    Exit For
                End If
            Next
        End With

        If Err.Number Then Err.Clear()
    End Function

    '============================================================================
    ' 機能      : ユーザー地区のコード範囲を作成する
    '
    ' 返り値    : 
    '
    ' 機能説明  : 
    '
    ' 備考      : 
    '============================================================================
    Private Sub GetNewUserCodeRange(ByRef sStartCode As String, ByRef sEndCode As String)
        On Error Resume Next

        'コード範囲を取得する(既存の整数コードの最大値)
        Dim dblMaxCode As Decimal
        ' Only user codes in [9890000000, 9900000000) are searched, compared as string literals.
        Dim sSql As String = "SELECT MAX(EndCode) FROM Cri_Ind WHERE EndCode>='9890000000' AND EndCode<'9900000000'"
        Using datas As DataTable = gclsDbCri.DataTable(sSql)
            If datas IsNot Nothing AndAlso datas.Rows.Count > 0 Then
                dblMaxCode = ThatsNullNum(datas.Rows(0)(0))
            Else
                dblMaxCode = 9890000000D
            End If
        End Using
        ' If no row is found or MAX gives null, ThatsNullNum yields 0, so the range falls back to
        ' starting at 9890000000.
        If dblMaxCode = 0 Then dblMaxCode = 9890000000D

        ' The end is 1000 above the current maximum, and the start is that maximum itself; for
        ' example, a maximum of 9890002000 gives the range "9890002000"-"9890003000".
        Dim dblAddCode As Decimal = dblMaxCode + 1000

        sStartCode = ThatsNull(dblMaxCode)
        sEndCode = ThatsNull(dblAddCode)

    End Sub

    '============================================================================
    ' 機能      : 単価IDの順序の更新
    '
    ' 返り値    : 
    '
    ' 機能説明  : 
    '
    ' 備考      : 
    '============================================================================
    Private Sub ResetCriIndexOrder(ByVal lResetIDRange0 As Integer, ByVal lResetIDRange1 As Integer, _
                                   Optional ByVal lMoveSourceIDRange0 As Integer = 0, _
                                   Optional ByVal lMoveSourceIDRange1 As Integer = 0, _
                                   Optional ByVal lMoveTargetID As Integer = 0, _
                                   Optional ByVal bMoveSameLevel As Boolean = True, _
                                   Optional ByVal lMoveIndexLevel As Integer = 0)
        On Error Resume Next

        Dim lLoop As Integer
        Dim l1IDCode As Integer
        Dim l2IDCode As Integer

        Dim nRangeIndex As Integer
        Dim sL(1) As String
        Dim lL(1) As Integer
        ' The upper bound passed in is replaced by 9999999, so every ID from lResetIDRange0 upward
        ' is renumbered, whatever range the caller computed.
        If lResetIDRange0 <= 0 Then Exit Sub
        lResetIDRange1 = 9999999
        ' The leading 0.001 adds column 0 as a scratch sort key, which shifts every table column
        ' right by one: column 1 is [ID], and columns 4 and 5 hold the level-1 and level-2
        ' subtotal headings that start new groups.
        Dim sSql As String = "SELECT 0.001,* FROM Cri_Ind WHERE [ID] BETWEEN " & lResetIDRange0 & " AND " & lResetIDRange1 & " ORDER BY [ID];"
        Using criIndDt As DataTable = gclsDbCri.DataTable(sSql)
            If criIndDt IsNot Nothing AndAlso criIndDt.Rows.Count > 0 Then

                If lMoveSourceIDRange0 > 0 Then
                    nRangeIndex = 0
                    For lLoop = 0 To criIndDt.Rows.Count - 1
                        criIndDt.Rows(lLoop)(nRangeIndex) = 0
                    Next
                    l2IDCode = -1
                    For lLoop = 0 To criIndDt.Rows.Count - 1
                        ' Before the move, each row's key is its 1-based position.
                        criIndDt.Rows(lLoop)(nRangeIndex) = lLoop + 1
                        If l2IDCode = -1 Then
                            If ThatsNullInt(criIndDt.Rows(lLoop)(1)) = lMoveTargetID Then
                                l2IDCode = lLoop + 1
                            ElseIf ThatsNullInt(criIndDt.Rows(lLoop)(1)) > lMoveTargetID Then
                                l2IDCode = lLoop + 1
                            End If
                        End If
                    Next
                    If l2IDCode = -1 Then l2IDCode = lLoop + 1
                    For lLoop = 0 To criIndDt.Rows.Count - 1
                        If ThatsNullInt(criIndDt.Rows(lLoop)(1)) >= lMoveSourceIDRange0 And ThatsNullInt(criIndDt.Rows(lLoop)(1)) <= lMoveSourceIDRange1 Then
                            ' Each source row gets a key just below the target position, so it
                            ' sorts after row l2IDCode-1 and keeps its original order. For
                            ' example, with the target at position 5 and sources at positions 8
                            ' and 9, the keys are 4.0008 and 4.0009. This holds while the table
                            ' has fewer than 10000 rows.
                            criIndDt.Rows(lLoop)(nRangeIndex) = l2IDCode - 1 + 0.0001 * (lLoop + 1)
                            ' When moving to another level, the source's group-start headings are
                            ' taken off the moved rows, but only for headings above the moved
                            ' level.
                            If Not bMoveSameLevel Then
                                '階層に変化がある場合の「小計(合計)」処理
                                If Len(ThatsNull(criIndDt.Rows(lLoop)(4))) > 0 And lMoveIndexLevel > 1 Then
                                    sL(0) = ThatsNull(criIndDt.Rows(lLoop)(4))
                                    criIndDt.Rows(lLoop)(4) = ""
                                End If
                                If Len(ThatsNull(criIndDt.Rows(lLoop)(5))) > 0 And lMoveIndexLevel > 2 Then
                                    sL(1) = ThatsNull(criIndDt.Rows(lLoop)(5))
                                    criIndDt.Rows(lLoop)(5) = ""
                                End If
                            End If
                        Else
                            ' The removed headings go to the first row after the source block,
                            ' unless it already has its own, so the group it leaves still starts
                            ' with a heading. The loop then stops, because source IDs are
                            ' contiguous in ID order.
                            If ThatsNullInt(criIndDt.Rows(lLoop)(1)) > lMoveSourceIDRange1 Then
                                '階層に変化がある場合の「小計(合計)」処理
                                If Not bMoveSameLevel Then
                                    If Len(sL(0)) > 0 Then
                                        If Len(ThatsNull(criIndDt.Rows(lLoop)(4))) = 0 Then criIndDt.Rows(lLoop)(4) = sL(0)
                                    End If
                                    If Len(sL(1)) > 0 Then
                                        If Len(ThatsNull(criIndDt.Rows(lLoop)(5))) = 0 Then criIndDt.Rows(lLoop)(5) = sL(1)
                                    End If
                                End If
                                Exit For
                            End If
                        End If
                    Next
                    ShellSort(criIndDt, criIndDt.Rows.Count - 1 + 1, nRangeIndex)

                    '階層がかわった場合、その最上階層レベルに「小計(合計)」配置する
                    If bMoveSameLevel Then
                        ' lL holds the level-1 and level-2 group numbers of the row being scanned,
                        ' starting from the last row.
                        lL(0) = CInt(Int(ThatsNullNum(criIndDt.Rows(criIndDt.Rows.Count - 1)(1)) * 0.0001))
                        lL(1) = CInt(Int(ThatsNullNum(criIndDt.Rows(criIndDt.Rows.Count - 1)(1)) * 0.01))
                        sL(0) = ""
                        sL(1) = ""
                        ' Walking upward, each heading found is lifted off its row. When the group
                        ' number changes, the heading is put on lLoop+1, the first row of the
                        ' group just passed. Each heading thus ends up on the top row of its
                        ' group's run in the new order, and any headings still held go to row 0.
                        For lLoop = criIndDt.Rows.Count - 1 To 0 Step -1
                            If lL(0) <> CInt(Int(ThatsNullNum(criIndDt.Rows(lLoop)(1)) * 0.0001)) Then
                                lL(0) = CInt(Int(ThatsNullNum(criIndDt.Rows(lLoop)(1)) * 0.0001))
                                criIndDt.Rows(lLoop + 1)(4) = sL(0)
                                sL(0) = ""
                            End If
                            If lL(1) <> CInt(Int(ThatsNullNum(criIndDt.Rows(lLoop)(1)) * 0.01)) Then
                                lL(1) = CInt(Int(ThatsNullNum(criIndDt.Rows(lLoop)(1)) * 0.01))
                                criIndDt.Rows(lLoop + 1)(5) = sL(1)
                                sL(1) = ""
                            End If
                            If Len(ThatsNull(criIndDt.Rows(lLoop)(4))) > 0 Then
                                sL(0) = ThatsNull(criIndDt.Rows(lLoop)(4))
                                criIndDt.Rows(lLoop)(4) = ""
                            End If
                            If Len(ThatsNull(criIndDt.Rows(lLoop)(5))) > 0 Then
                                sL(1) = ThatsNull(criIndDt.Rows(lLoop)(5))
                                criIndDt.Rows(lLoop)(5) = ""
                            End If
                        Next
                        criIndDt.Rows(0)(4) = sL(0)
                        criIndDt.Rows(0)(5) = sL(1)
                    End If
                End If

                'ID新番号付与
                l1IDCode = lResetIDRange0 '新番号
                Dim bFirstRow As Boolean = True
                For lLoop = 0 To criIndDt.Rows.Count - 1
                    ' The first row keeps lResetIDRange0. After that, a level-1 heading jumps to
                    ' the next multiple of 10000 plus 1, a level-2 heading to the next multiple of
                    ' 100 plus 1, and any other row adds 1. For example, starting at 10001 with
                    ' rows (none, none, level-2, level-1), the IDs are 10001, 10002, 10101, 20001.
                    If bFirstRow Then
                        bFirstRow = False
                    Else
                        If Len(ThatsNull(criIndDt.Rows(lLoop)(4))) > 0 Then
                            l1IDCode = CInt(Int((l1IDCode + 10000) * 0.0001)) * 10000 + 1
                        ElseIf Len(ThatsNull(criIndDt.Rows(lLoop)(5))) > 0 Then
                            l1IDCode = CInt(Int((l1IDCode + 100) * 0.01)) * 100 + 1
                        Else
                            l1IDCode = l1IDCode + 1
                        End If
                    End If
                    criIndDt.Rows(lLoop)(1) = l1IDCode
                Next
                ' Negating the affected IDs means the new positive IDs written below can never
                ' coincide with a row that still has its old ID.
                sSql = "UPDATE Cri_Ind SET [ID]=[ID]*-1 WHERE [ID] BETWEEN " & lResetIDRange0 & " AND " & lResetIDRange1 & ";"
                gclsDbCri.Execute(sSql)


                sSql = "SELECT * FROM Cri_Ind WHERE [ID] BETWEEN -" & lResetIDRange0 & " AND -" & lResetIDRange1 & " ORDER BY [ID];"
                Using rst2 As DataTable = gclsDbCri.EditTable(sSql)
                    If rst2 IsNot Nothing AndAlso rst2.Rows.Count > 0 Then
                        ' Every column of every row is overwritten, including [ID], from the
                        ' sorted table, so which stored row gets which new content does not matter
                        ' as long as the row counts match.
                        For l1IDCode = 0 To rst2.Rows.Count - 1
                            For l2IDCode = 1 To criIndDt.Columns.Count - 1
                                rst2.Rows(l1IDCode)(l2IDCode - 1) = criIndDt.Rows(l1IDCode)(l2IDCode)
                            Next
                        Next
                    End If
                End Using
                gclsDbCri.EditTableUpdate()

            End If
        End Using
        ' Any row still negative, for example because the rewrite did not run or only partly ran,
        ' gets its old ID back.
        If gclsDbCri.ExecuteScalarNum("SELECT COUNT([ID]) FROM Cri_Ind WHERE [ID]<0;") > 0 Then
            sSql = "UPDATE Cri_Ind SET [ID]=[ID]*-1 WHERE [ID]<0;"
            gclsDbCri.Execute(sSql)
        End If
    End Sub

    '============================================================================
    '機能      : シェルソート処理
    '
    '返り値    : 
    '
    '機能説明  : 
    '
    '備考      : 
    '============================================================================
    Friend Sub ShellSort(ByRef dt As DataTable, nCount As Integer, nOrderIndex As Integer)
        On Error Resume Next

        Dim i As Integer
        Dim j As Integer
        Dim nIndex As Integer
        Dim nValueA As Decimal
        Dim nValueB As Decimal
        Dim v As Object

        nIndex = nCount \ 2

        Do While nIndex > 0
            For i = 0 To nIndex - 1
                For j = i + nIndex To nCount - 1 Step nIndex

                    For k As Integer = j - nIndex To i Step -nIndex
                        nValueA = ThatsNullNum(dt.Rows(k + nIndex)(nOrderIndex))
                        nValueB = ThatsNullNum(dt.Rows(k)(nOrderIndex))

                        If nValueA < nValueB Then
                            For c As Integer = 0 To dt.Columns.Count - 1
                                v = dt.Rows(k + nIndex)(c)
                                dt.Rows(k + nIndex)(c) = dt.Rows(k)(c)
                                dt.Rows(k)(c) = v
                            Next
                        Else
                            ' Within one gap chain, the earlier elements are already sorted, so
                            ' the first pair in order ends the shift.
                            Exit For
                        End If
                    Next
                Next
            Next

            nIndex \= 2
        Loop
    End Sub

    '============================================================================
    ' 機能      : 単価IDの順序変更を実行する
    '
    ' 返り値    : 
    '
    ' 機能説明  : 
    '
    ' 備考      : 
    '============================================================================
    Private Sub ChangeCriIndexOrder(ByVal nSourceIndex As Integer, ByVal lSourceRow As Integer, ByVal nTargetIndex As Integer, ByVal lTargetRow As Integer)
        On Error Resume Next

        Dim lLoop As Integer
        Dim lSilentIDRange0 As Integer
        Dim lSilentIDRange1 As Integer
        Dim lMoveSourceIDRange0 As Integer
        Dim lMoveSourceIDRange1 As Integer
        Dim lSourceID As Integer
        Dim lTargetID As Integer
        Dim lSaveRowPos(2) As Integer
        Dim lSaveTopRowPos(2) As Integer

        ' gridGroup0 to gridGroup3 are indexed by hierarchy level, and column 0 of each holds the
        ' row's ID.
        Dim gridG(3) As C1FlexGrid
        gridG(0) = gridGroup0
        gridG(1) = gridGroup1
        gridG(2) = gridGroup2
        gridG(3) = gridGroup3

        If lSourceRow < 0 Or lTargetRow < 0 Then
            Exit Sub
        End If
        lSourceID = CInt(gridG(nSourceIndex).Item(lSourceRow, 0))
        lTargetID = CInt(gridG(nTargetIndex).Item(lTargetRow, 0))

        If lSourceID = lTargetID Then
            '同じ場合は何もしない
            Exit Sub
        End If

        ' A same-level move renumbers the scope that holds both items and moves the source's whole
        ' group. At level 1, the scope runs from the smaller group's start upward and the block is
        ' x0001-x9999. At level 2, the scope is the source's level-1 group and the block is its
        ' level-2 group, xx01-xx99. At level 3, the scope is the level-2 group and only the single
        ' ID moves. Level 0 and any other pairing leave lSilentIDRange0 at 0, so nothing happens.
        If nSourceIndex = nTargetIndex Then
            'つまり同じ階層の順序変更
            Select Case nSourceIndex
                Case 1
                    If lSourceID > lTargetID Then
                        lSilentIDRange0 = CInt(Int(lTargetID * 0.0001)) * 10000 + 1
                    Else
                        lSilentIDRange0 = CInt(Int(lSourceID * 0.0001)) * 10000 + 1
                    End If
                    lSilentIDRange1 = 9999999
                    lMoveSourceIDRange0 = CInt(Int(lSourceID * 0.0001)) * 10000 + 1
                    lMoveSourceIDRange1 = lMoveSourceIDRange0 + 9998
                Case 2
                    lSilentIDRange0 = CInt(Int(lSourceID * 0.0001)) * 10000 + 1
                    lSilentIDRange1 = lSilentIDRange0 + 9998
                    lMoveSourceIDRange0 = CInt(Int(lSourceID * 0.01)) * 100 + 1
                    lMoveSourceIDRange1 = lMoveSourceIDRange0 + 98
                Case 3
                    lSilentIDRange0 = CInt(Int(lSourceID * 0.01)) * 100 + 1
                    lSilentIDRange1 = lSilentIDRange0 + 98
                    lMoveSourceIDRange0 = lSourceID
                    lMoveSourceIDRange1 = lSourceID
            End Select
        ElseIf nSourceIndex - nTargetIndex = 1 Then
            Select Case nSourceIndex
                Case 2
                    If lSourceID > lTargetID Then
                        lSilentIDRange0 = CInt(Int(lTargetID * 0.0001)) * 10000 + 1
                        lSilentIDRange1 = CInt(Int(lSourceID * 0.0001)) * 10000 + 9999
                    Else
                        lSilentIDRange0 = CInt(Int(lSourceID * 0.0001)) * 10000 + 1
                        lSilentIDRange1 = CInt(Int(lTargetID * 0.0001)) * 10000 + 9999
                    End If
                    lMoveSourceIDRange0 = CInt(Int(lSourceID * 0.01)) * 100 + 1
                    lMoveSourceIDRange1 = lMoveSourceIDRange0 + 98
                    lTargetID = CInt(Int(lTargetID * 0.0001)) * 10000 + 9999 '追加された見出し
                Case 3
                    If lSourceID > lTargetID Then
                        lSilentIDRange0 = CInt(Int(lTargetID * 0.01)) * 100 + 1
                        lSilentIDRange1 = CInt(Int(lSourceID * 0.01)) * 100 + 99
                    Else
                        lSilentIDRange0 = CInt(Int(lSourceID * 0.01)) * 100 + 1
                        lSilentIDRange1 = CInt(Int(lTargetID * 0.01)) * 100 + 99
                    End If
                    lMoveSourceIDRange0 = lSourceID
                    lMoveSourceIDRange1 = lSourceID
                    lTargetID = CInt(Int(lTargetID * 0.01)) * 100 + 99 '追加された見出し
            End Select
        End If

        If lSilentIDRange0 > 0 Then
            ResetCriIndexOrder(lSilentIDRange0, lSilentIDRange1, lMoveSourceIDRange0, lMoveSourceIDRange1, _
                               lTargetID, _
                               (nSourceIndex = nTargetIndex), nSourceIndex)

            ' The row and scroll position of grids 1-3 are saved, because re-running the
            ' gridGroup0 row-change handler below can reset them.
            For lLoop = 1 To 3
                lSaveRowPos(lLoop - 1) = gridG(lLoop).Row
                lSaveTopRowPos(lLoop - 1) = gridG(lLoop).TopRow
            Next

            Call gridGroup_AfterRowColChange(gridGroup0, New RangeEventArgs(gridGroup0.GetCellRange(0, 0), gridGroup0.GetCellRange(gridGroup0.Row, 1)))

            For lLoop = 1 To 3
                ' A saved row is restored only if it still exists in the refreshed grid.
                If gridG(lLoop).Rows.Count > lSaveRowPos(lLoop - 1) Then
                    gridG(lLoop).Row = lSaveRowPos(lLoop - 1)
                End If
            Next

            If nSourceIndex = nTargetIndex Then
                Call gridGroup_AfterRowColChange(gridG(nSourceIndex - 1), New RangeEventArgs(gridG(nSourceIndex - 1).GetCellRange(0, 0), gridG(nSourceIndex - 1).GetCellRange(gridG(nSourceIndex - 1).Row, 1)))
                ' When the item moves down, the rows between shift up by one once it leaves, so it
                ' lands at lTargetRow - 1. When it moves up, it takes lTargetRow.
                If lSourceRow > lTargetRow Then
                    gridG(nSourceIndex).Row = lTargetRow
                Else
                    gridG(nSourceIndex).Row = lTargetRow - 1
                End If
            ElseIf nSourceIndex - nTargetIndex = 1 Then
                ' For a move to the parent level, the target row is selected, clamped to the last
                ' row. The child grid then selects its last row, where the moved block was
                ' appended.
                If gridG(nTargetIndex).Rows.Count > gridG(nTargetIndex).Rows.Fixed Then
                    If gridG(nTargetIndex).Rows.Count - 1 > lTargetRow Then
                        gridG(nTargetIndex).Row = lTargetRow
                    Else
                        gridG(nTargetIndex).Row = gridG(nTargetIndex).Rows.Count - 1
                    End If

                    gridG(nSourceIndex).Row = gridG(nSourceIndex).Rows.Count - 1
                End If
            End If

            For lLoop = 1 To 3
                gridG(lLoop).TopRow = lSaveTopRowPos(lLoop - 1)
            Next
        End If
    End Sub


End Class
