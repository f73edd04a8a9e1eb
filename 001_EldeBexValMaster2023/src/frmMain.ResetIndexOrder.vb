' Renumbers a block of rows in Val160_Ind and can first move a contiguous ID range so it sits in
' front of a target ID. ResetIndexOrder loads the rows into a DataTable with an extra leading
' sort-key column and reorders them with ShellSort on that key. It then assigns new IDs in which a
' row with a column-4 value opens a new 10000 block and a row with a column-5 value opens a new
' 100 block. Before writing the values back through gclsDbVal, it negates the IDs in the database,
' and any IDs still negative afterwards are made positive again. Both methods suppress errors with
' On Error Resume Next.
Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The method does nothing unless lResetIDRange0 is positive. A move happens only when
    ''' lMoveSourceIDRange0 is positive. In that case, rows with IDs from lMoveSourceIDRange0 to
    ''' lMoveSourceIDRange1 are placed just before the first row whose ID is at least lMoveTargetID.
    ''' </summary>
    Private Sub ResetIndexOrder(lResetIDRange0 As Integer, lResetIDRange1 As Integer, Optional lMoveSourceIDRange0 As Integer = 0, Optional lMoveSourceIDRange1 As Integer = 0, Optional lMoveTargetID As Integer = 0, Optional bMoveSameLevel As Boolean = True, Optional lMoveIndexLevel As Integer = 0)
        On Error Resume Next

        Dim lIND As Integer, li As Integer
        Dim sTemp(1) As String
        Dim lTempsub(1) As Integer
        Dim sSQL As String
        Dim sID2 As Integer

        If lResetIDRange0 > 0 Then
            ' The caller's upper bound is ignored, so every row from lResetIDRange0 upward is
            ' renumbered.
            lResetIDRange1 = 9999999
            ' The constant 0.001 becomes column 0, which holds the sort key. As a result, [ID] is
            ' column 1 and the table's own columns are shifted right by one.
            sSQL = "SELECT 0.001,* FROM Val160_Ind WHERE [ID] BETWEEN " & lResetIDRange0 & " AND " & lResetIDRange1 & " ORDER BY [ID];"
            Using dt As DataTable = gclsDbVal.DataTable(sSQL)
                If Not dt Is Nothing Then
                    If dt.Rows.Count > 0 Then
                        If lMoveSourceIDRange0 > 0 Then
                            lIND = 0
                            For li = 0 To dt.Rows.Count - 1
                                dt.Rows(li)(lIND) = 0
                            Next
                            ' lTempsub(0) becomes the 1-based position of the first row whose ID
                            ' is at least lMoveTargetID.
                            lTempsub(0) = -1
                            For li = 0 To dt.Rows.Count - 1
                                dt.Rows(li)(lIND) = li + 1
                                If lTempsub(0) = -1 Then
                                    If ThatsNullInt(dt.Rows(li)(1)) = lMoveTargetID Then
                                        lTempsub(0) = li + 1
                                    ElseIf ThatsNullInt(dt.Rows(li)(1)) > lMoveTargetID Then
                                        lTempsub(0) = li + 1
                                    End If
                                End If
                            Next
                            ' If no row qualifies, li equals Rows.Count after the loop, so the
                            ' target position becomes Count+1 and the moved rows go to the end.
                            If lTempsub(0) = -1 Then lTempsub(0) = li + 1

                            For li = 0 To dt.Rows.Count - 1
                                If ThatsNullInt(dt.Rows(li)(1)) >= lMoveSourceIDRange0 And ThatsNullInt(dt.Rows(li)(1)) <= lMoveSourceIDRange1 Then
                                    ' Each moved row gets a key just below the target position, so
                                    ' with a target at position 5 the keys are 4.0001, 4.0002 and
                                    ' so on. This keeps the moved rows in their old order, between
                                    ' positions 4 and 5, as long as fewer than 10000 rows move.
                                    dt.Rows(li)(lIND) = lTempsub(0) - 1 + 0.0001 * (sID2 + 1)
                                    sID2 = sID2 + 1
                                    ' When the move changes level, column-4 values (level above 1)
                                    ' and column-5 values (level above 2) are taken from the moved
                                    ' rows. Only the last value found is kept.
                                    If Not bMoveSameLevel Then
                                        If (Len(ThatsNull(dt.Rows(li)(4))) > 0) And lMoveIndexLevel > 1 Then
                                            sTemp(0) = ThatsNull(dt.Rows(li)(4))
                                            dt.Rows(li)(4) = ""
                                        End If
                                        If (Len(ThatsNull(dt.Rows(li)(5))) > 0) And lMoveIndexLevel > 2 Then
                                            sTemp(1) = ThatsNull(dt.Rows(li)(5))
                                            dt.Rows(li)(5) = ""
                                        End If
                                    End If
                                ElseIf ThatsNullInt(dt.Rows(li)(1)) > lMoveSourceIDRange1 Then
                                    ' Only the first row past the source range is examined. It
                                    ' receives the taken values in any empty column 4 or 5, and
                                    ' then the loop stops.
                                    If Not bMoveSameLevel Then
                                        If Len(sTemp(0)) > 0 Then
                                            If Len(ThatsNull(dt.Rows(li)(4))) = 0 Then dt.Rows(li)(4) = sTemp(0)
                                        End If
                                        If Len(sTemp(1)) > 0 Then
                                            If Len(ThatsNull(dt.Rows(li)(5))) = 0 Then dt.Rows(li)(5) = sTemp(1)
                                        End If
                                    End If
                                    Exit For
                                End If
                            Next
                            ' The keys are unique, so the instability of the shell sort does not
                            ' matter here.
                            ShellSort(dt, dt.Rows.Count - 1 + 1, lIND)

                            ' The rows now carry their old IDs in sorted order. Each 10000 group
                            ' and each 100 group of those old IDs gets its column-4 or column-5
                            ' value moved onto its first row.
                            If bMoveSameLevel Then
                                lTempsub(0) = Int(ThatsNullNum(dt.Rows(dt.Rows.Count - 1)(1), 0) * 0.0001)
                                lTempsub(1) = Int(ThatsNullNum(dt.Rows(dt.Rows.Count - 1)(1), 0) * 0.01)
                                sTemp(0) = ""
                                sTemp(1) = ""
                                For li = dt.Rows.Count - 1 To 0 Step -1
                                    ' The walk runs backwards. When the group changes, row li+1 is
                                    ' the first row of the group just passed, so that row receives
                                    ' the value collected from that group.
                                    If Not lTempsub(0) = CInt(Int(ThatsNullNum(dt.Rows(li)(1), 0) * 0.0001)) Then
                                        lTempsub(0) = Int(ThatsNullNum(dt.Rows(li)(1), 0) * 0.0001)
                                        dt.Rows(li + 1)(4) = sTemp(0)
                                        sTemp(0) = ""
                                    End If
                                    If Not lTempsub(1) = CInt(Int(ThatsNullNum(dt.Rows(li)(1), 0) * 0.01)) Then
                                        lTempsub(1) = Int(ThatsNullNum(dt.Rows(li)(1), 0) * 0.01)
                                        dt.Rows(li + 1)(5) = sTemp(1)
                                        sTemp(1) = ""
                                    End If
                                    If Len(ThatsNull(dt.Rows(li)(4))) > 0 Then
                                        sTemp(0) = ThatsNull(dt.Rows(li)(4))
                                        dt.Rows(li)(4) = ""
                                    End If
                                    If Len(ThatsNull(dt.Rows(li)(5))) > 0 Then
                                        sTemp(1) = ThatsNull(dt.Rows(li)(5))
                                        dt.Rows(li)(5) = ""
                                    End If
                                Next
                                ' Row 0 starts the earliest group, so it receives whatever was
                                ' still collected when the walk finished.
                                dt.Rows(0)(4) = sTemp(0)
                                dt.Rows(0)(5) = sTemp(1)
                            End If
                        End If

                        ' The first row keeps the start ID. Every later row derives its ID from
                        ' the previous row's new ID.
                        sID2 = lResetIDRange0
                        Dim bFR As Boolean = True
                        For li = 0 To dt.Rows.Count - 1
                            If bFR Then
                                bFR = False
                            Else
                                If Len(ThatsNull(dt.Rows(li)(4))) > 0 Then
                                    ' This jumps to the next 10000 block plus one. For example,
                                    ' 10005 becomes Int(20005*0.0001)*10000+1, which is 20001.
                                    sID2 = CInt(Int((sID2 + 10000) * 0.0001)) * 10000 + 1
                                ElseIf Len(ThatsNull(dt.Rows(li)(5))) > 0 Then
                                    ' This jumps to the next 100 block plus one. For example,
                                    ' 10005 becomes Int(10105*0.01)*100+1, which is 10101.
                                    sID2 = CInt(Int((sID2 + 100) * 0.01)) * 100 + 1
                                Else
                                    sID2 = sID2 + 1
                                End If
                            End If
                            dt.Rows(li)(1) = sID2
                        Next

                        ' Negating the IDs in the range moves the old rows out of the positive ID
                        ' space while the new IDs are written.
                        sSQL = "UPDATE Val160_Ind SET [ID]=[ID]*-1 WHERE [ID] BETWEEN " & lResetIDRange0 & " AND " & lResetIDRange1 & ";"
                        gclsDbVal.Execute(sSQL)
                        sSQL = "SELECT * FROM Val160_Ind WHERE [ID] BETWEEN -" & lResetIDRange0 & " AND -" & lResetIDRange1 & " ORDER BY [ID];"
                        Using dt2 As DataTable = gclsDbVal.EditTable(sSQL)
                            If Not dt2 Is Nothing Then
                                If dt2.Rows.Count > 0 Then
                                    For lis As Integer = 0 To dt2.Rows.Count - 1
                                        ' Source column li matches target column li-1 because of
                                        ' the leading sort-key column in dt.
                                        For li = 1 To dt.Columns.Count - 1
                                            dt2.Rows(lis)(li - 1) = dt.Rows(lis)(li)
                                        Next
                                    Next
                                End If
                            End If
                        End Using
                        gclsDbVal.EditTableUpdate()

                    End If
                End If
            End Using
            ' Any row that was negated but not rewritten gets its positive ID back.
            If gclsDbVal.ExecuteScalarNum("SELECT COUNT([ID]) FROM Val160_Ind WHERE [ID]<0;") > 0 Then
                sSQL = "UPDATE Val160_Ind SET [ID]=[ID]*-1 WHERE [ID]<0;"
                gclsDbVal.Execute(sSQL)
            End If
        End If

        If Err.Number <> 0 Then Err.Clear()
    End Sub

    ''' <summary>
    ''' This is an ascending gap-halving shell sort on the numeric value of column nOrderIndex,
    ''' where nulls count as 0. Rows are swapped by copying every cell, since DataRows cannot be
    ''' reordered in place. nCount rows are sorted, starting from index 0.
    ''' </summary>
    Friend Sub ShellSort(ByRef dt As DataTable, nCount As Integer, nOrderIndex As Integer)
        On Error Resume Next

        Dim gap As Integer, i As Integer, j As Integer, k As Integer, ci As Integer
        Dim tmp0 As Object
        gap = nCount \ 2
        Do While gap > 0
            For i = 0 To gap - 1
                For j = i + gap To nCount - 1 Step gap
                    ' This is an insertion step along each gap chain. It stops at the first pair
                    ' already in order, because the elements before it in the chain are already
                    ' sorted.
                    For k = j - gap To i Step -gap
                        If ThatsNullNum(dt.Rows(k + gap).Item(nOrderIndex), 0) < ThatsNullNum(dt.Rows(k).Item(nOrderIndex), 0) Then
                            For ci = 0 To dt.Columns.Count - 1
                                tmp0 = dt.Rows.Item(k + gap).Item(ci)
                                dt.Rows.Item(k + gap).Item(ci) = dt.Rows.Item(k).Item(ci)
                                dt.Rows.Item(k).Item(ci) = tmp0
                            Next
                        Else
                            Exit For
                        End If
                    Next
                Next
            Next
            gap = gap \ 2
        Loop

        If Err.Number <> 0 Then Err.Clear()
    End Sub

End Class
