' Post-processes the head rows of one report in the shared gdtHead table by moving text between
' the hierarchical Level0 to Level3 columns, hName, hStand, hUnit and Quantity1. Each routine
' filters gdtHead by ReportId and writes straight into the selected DataRows, so every change
' lands in the table the next routine reads. Rows with LineNo 0 mark the start of each ReportNo
' group, and detail lines have LineNo above 0. The routines read columns that other routines fill
' or clear, so the result depends on which of them ran before. Only KousyuToName calls another
' routine, and it runs SetMdbStreamHeadSpecialDeleteNullLine before it selects rows.
Option Explicit On

Imports System.Data
Imports System.Net.Security
Imports System.Security.Cryptography

Imports C1.Win.C1FlexGrid

Partial Friend Class ClassPdfDef

    ''' <summary>
    ''' Handles detail lines with a positive UserCodeType and an empty hName. The first non-empty
    ''' level, searched from Level0 to Level3, becomes hName, and then all four levels are emptied.
    ''' </summary>
    Private Sub SetMdbStreamHeadSpecialLevelToName(ByVal eTargetReport As EnumReport)
        'On Error Resume Next
        Dim dr() As DataRow
        Dim i As Integer
        Dim sLevel As String
        Dim decSub As Decimal

        ' The filter also admits ReportNo 0, so the check inside the loop is what limits the work
        ' to ReportNo above 0.
        dr = gdtHead.Select("ReportId=" & eTargetReport & " AND ReportNo>-1", "ReportNo,LineNo")
        If Not dr Is Nothing AndAlso dr.Length > 0 Then
            For i = 0 To dr.Length - 1
                ' VB's And is not short-circuiting, so LineNo is read even when ReportNo fails.
                If dr(i)("ReportNo") > 0 And dr(i)("LineNo") > 0 Then
                    decSub = ThatsNullNum(dr(i)("UserCodeType"))
                    If decSub > 0 Then
                        sLevel = ThatsNull(dr(i)("hName"))
                        If Len(sLevel) = 0 Then
                            If Len(ThatsNull(dr(i)("Level0"))) > 0 Then
                                dr(i)("hName") = dr(i)("Level0")
                            ElseIf Len(ThatsNull(dr(i)("Level1"))) > 0 Then
                                dr(i)("hName") = dr(i)("Level1")
                            ElseIf Len(ThatsNull(dr(i)("Level2"))) > 0 Then
                                dr(i)("hName") = dr(i)("Level2")
                            ElseIf Len(ThatsNull(dr(i)("Level3"))) > 0 Then
                                dr(i)("hName") = dr(i)("Level3")
                            End If
                            ' The levels are cleared even when none held text, because an empty
                            ' hName is the only condition checked here.
                            dr(i)("Level0") = ""
                            dr(i)("Level1") = ""
                            dr(i)("Level2") = ""
                            dr(i)("Level3") = ""
                        End If
                    End If
                End If
            Next i
        End If
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Works per ReportNo group. If every detail line of a report has a non-empty Level3, each of
    ''' those lines takes Level3 as hName, replacing any earlier hName, and Level3 is cleared. One
    ''' empty Level3 leaves the whole report unchanged.
    ''' </summary>
    Private Sub SetMdbStreamHeadSpecialLevel3ToName(ByVal eTargetReport As EnumReport)
        'On Error Resume Next
        Dim dr() As DataRow
        Dim drStream() As DataRow
        Dim i As Integer
        Dim j As Integer
        Dim sLevel3 As String
        Dim bCheck As Boolean

        i = 1
        bCheck = True
        dr = gdtHead.Select("ReportId=" & eTargetReport & " AND ReportNo>-1", "ReportNo,LineNo")
        If Not dr Is Nothing AndAlso dr.Length > 0 Then
            ' i holds the ReportNo of the group being scanned, and bCheck records whether all its
            ' lines so far had Level3. A leading ReportNo 0 makes i 0, so the i > 0 test skips
            ' that group.
            i = CInt(dr(0)("ReportNo"))
            For j = 0 To dr.Length - 1
                If dr(j)("ReportNo") > 0 Then
                    ' A change of ReportNo closes the previous group, so that group is committed
                    ' here before the new one starts with bCheck reset to True.
                    If (i <> dr(j)("ReportNo")) Then
                        If (bCheck = True) AndAlso i > 0 Then
                            drStream = gdtHead.Select("ReportId=" & eTargetReport & " AND ReportNo=" & i & " AND LineNo>0")
                            If (Not drStream Is Nothing) AndAlso drStream.Length > 0 Then
                                For k As Integer = 0 To drStream.Length - 1
                                    drStream(k)("hName") = drStream(k)("Level3")
                                    drStream(k)("Level3") = ""
                                Next k
                            End If
                        End If
                        i = CInt(dr(j)("ReportNo"))
                        bCheck = True
                    End If

                    If (dr(j)("LineNo") > 0) Then
                        ' 現在の行のLevel3が空の場合、作成したFlagをFalseと設定する
                        sLevel3 = ThatsNull(dr(j)("Level3"))
                        If (Len(sLevel3) = 0) Then
                            bCheck = False
                        End If
                    End If
                End If
            Next j
        End If

        ' 更新を行ったFlagがTrueだった場合にはFor以下の更新を行う
        If (bCheck) AndAlso i > 0 Then
            ' The last group has no following ReportNo change to close it, so it is committed
            ' after the loop. A group with no detail lines keeps bCheck True but selects no rows.
            drStream = gdtHead.Select("ReportId=" & eTargetReport & " AND ReportNo=" & i & " AND LineNo>0")
            If Not drStream Is Nothing AndAlso drStream.Length > 0 Then
                For j = 0 To drStream.Length - 1
                    drStream(j)("hName") = drStream(j)("Level3")
                    drStream(j)("Level3") = ""
                Next
            End If
        End If

        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' For each detail line with non-blank Level0 text, the trimmed Level0 is appended to every
    ''' non-empty Level1, Level2, Level3 and hName, and Level0 is cleared. Example: Level0 " X ",
    ''' Level1 "A ", hName "" gives Level1 "AX" and leaves hName empty.
    ''' </summary>
    Private Sub SetMdbStreamHeadSpecialLevel0ToName(ByVal eTargetReport As EnumReport)
        'On Error Resume Next
        Dim dr() As DataRow
        Dim i As Integer
        Dim sLevel As String

        dr = gdtHead.Select("ReportId=" & eTargetReport & " AND ReportNo>-1", "ReportNo,LineNo")
        If Not dr Is Nothing AndAlso dr.Length > 0 Then
            For i = 0 To dr.Length - 1
                If dr(i)("ReportNo") > 0 And dr(i)("LineNo") > 0 Then
                    sLevel = ThatsNull(dr(i)("Level0")).Trim()
                    If sLevel.Length > 0 Then
                        dr(i)("Level0") = ""
                        ' The length test uses the untrimmed value, so a whitespace-only Level1
                        ' still qualifies and becomes just the Level0 text.
                        If Len(ThatsNull(dr(i)("Level1"))) > 0 Then
                            dr(i)("Level1") = ThatsNull(dr(i)("Level1")).Trim() & sLevel
                        End If
                        If Len(ThatsNull(dr(i)("Level2"))) > 0 Then
                            dr(i)("Level2") = ThatsNull(dr(i)("Level2")).Trim() & sLevel
                        End If
                        If Len(ThatsNull(dr(i)("Level3"))) > 0 Then
                            dr(i)("Level3") = ThatsNull(dr(i)("Level3")).Trim() & sLevel
                        End If
                        If Len(ThatsNull(dr(i)("hName"))) > 0 Then
                            dr(i)("hName") = ThatsNull(dr(i)("hName")).Trim() & sLevel
                        End If
                    End If
                End If
            Next i
        End If
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' For any selected row, including LineNo 0 and ReportNo 0 rows, that has no level text and no
    ''' hName, hStand moves into hName and hStand is emptied.
    ''' </summary>
    Private Sub SetMdbStreamHeadSpecialStandToNoName(ByVal eTargetReport As EnumReport)
        'On Error Resume Next
        Dim dr() As DataRow
        Dim i As Integer
        Dim recount As Integer
        Dim sStand As String

        dr = gdtHead.Select("ReportId=" & eTargetReport & " AND ReportNo>-1", "ReportNo,LineNo")
        If Not dr Is Nothing AndAlso dr.Length > 0 Then
            For i = 0 To dr.Length - 1
                recount = Len(ThatsNull(dr(i)("Level0")))
                recount += Len(ThatsNull(dr(i)("Level1")))
                recount += Len(ThatsNull(dr(i)("Level2")))
                recount += Len(ThatsNull(dr(i)("Level3")))
                sStand = ThatsNull(dr(i)("hName"))
                If (recount + Len(sStand)) = 0 Then
                    sStand = ThatsNull(dr(i)("hStand"))
                    If Len(sStand) > 0 Then
                        dr(i)("hName") = dr(i)("hStand")
                        dr(i)("hStand") = ""
                    End If
                End If
            Next i
        End If
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    Private Sub SetMdbStreamHeadSpecialNameToStandNoUnit(ByVal eTargetReport As EnumReport)
        'On Error Resume Next
        Dim dr() As DataRow
        Dim i As Integer
        Dim recount As Integer
        Dim sStand As String
        Dim nSub As Integer

        sStand = ""
        nSub = -1
        dr = gdtHead.Select("ReportId=" & eTargetReport & " AND ReportNo>-1", "ReportNo,LineNo")
        If Not dr Is Nothing AndAlso dr.Length > 0 Then
            ' Walks backward, so a subtitle-like line is seen before the lines above it that may
            ' absorb its text.
            For i = dr.Length - 1 To 0 Step -1
                ' A LineNo 0 row is reached after all detail lines of its report. Dropping the
                ' held text here keeps it from passing into the previous report.
                If ThatsNullInt(dr(i)("LineNo"), 0) < 1 Then
                    sStand = ""
                    Continue For
                End If
                recount = Len(ThatsNull(dr(i)("Level0")))
                recount += Len(ThatsNull(dr(i)("Level1")))
                recount += Len(ThatsNull(dr(i)("Level2")))
                recount += Len(ThatsNull(dr(i)("Level3")))
                recount += Len(ThatsNull(dr(i)("hUnit")))
                ' A line with no level text and no unit is held as a subtitle only if it has a
                ' name and a zero quantity. A later such line replaces the held text and index, so
                ' the first one keeps its values.
                If recount = 0 Then
                    If Len(ThatsNull(dr(i)("hName"))) > 0 AndAlso ThatsNullNum(dr(i)("Quantity1")) = 0 Then
                        sStand = ThatsNull(dr(i)("hName")) & ThatsNull(dr(i)("hStand"))
                        nSub = i
                    End If
                ElseIf sStand.Length > 0 Then
                    ' Held text is only non-empty after a higher index in the same report was
                    ' visited, so the held row index is always in range. Example: row 5 hStand "S", row 6
                    ' hName "N", hStand "T": row 5 gets "SNT" and row 6 is emptied.
                    dr(i)("hStand") = dr(i)("hStand") & sStand
                    sStand = ""

                    ' サブタイトル行がある場合に仕様規格をクリア
                    dr(nSub)("hName") = ""
                    dr(nSub)("hStand") = ""
                End If
            Next i
        End If
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Sorted by LineNo descending within each report. Once a ReportNo changes, bFind makes the
    ''' next row decide bCleared: that row must have empty hName, hStand and hUnit and a zero
    ''' quantity. When it qualifies, every following detail row of the report gets Quantity1 0 until
    ''' the LineNo 0 row resets the flag.
    ''' </summary>
    Private Sub SetMdbStreamHeadSpecialKoutikenVal(ByVal eTargetReport As EnumReport)
        'On Error Resume Next
        Dim dr() As DataRow
        Dim i As Integer
        Dim bCleared As Boolean
        Dim bFind As Boolean
        Dim nRepNoMae As Integer

        nRepNoMae = -1
        bCleared = False
        bFind = False
        dr = gdtHead.Select("ReportId=" & eTargetReport & " AND ReportNo>-1", "ReportNo,LineNo DESC")
        If Not dr Is Nothing AndAlso dr.Length > 0 Then
            For i = 0 To dr.Length - 1
                If dr(i)("LineNo") = 0 Then
                    bCleared = False
                ElseIf bCleared = True Then
                    dr(i)("Quantity1") = 0
                End If
                If bFind = True Then
                    Dim iWork1 As Integer
                    Dim iWork2 As Integer
                    iWork1 = Len(ThatsNull(dr(i)("hName")))
                    iWork2 = Len(ThatsNull(dr(i)("hStand")))
                    bCleared = (iWork1 + iWork2 + Len(ThatsNull(dr(i)("hUnit"))) = 0)
                    bCleared = (bCleared And (dr(i)("Quantity1") = 0))
                    bFind = False
                End If
                ' nRepNoMae starts at -1, so the first row always counts as a change of ReportNo.
                If CDec(nRepNoMae) <> ThatsNullNum(dr(i)("ReportNo")) Then
                    bFind = True
                    nRepNoMae = Convert.ToInt32(ThatsNullNum(dr(i)("ReportNo")))
                End If
            Next i
        End If
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Any row whose unit is exactly "一式" gets the unit "式". A zero quantity becomes 1, so the
    ''' count moves from the unit text into Quantity1, and a non-zero quantity is kept.
    ''' </summary>
    Private Sub SetMdbStreamHeadSpecialSplitUnitIssiki(ByVal eTargetReport As EnumReport)
        'On Error Resume Next
        Dim dr() As DataRow
        Dim i As Integer

        dr = gdtHead.Select("ReportId=" & eTargetReport & " AND ReportNo>-1", "ReportNo,LineNo DESC")
        If Not dr Is Nothing AndAlso dr.Length > 0 Then
            For i = 0 To dr.Length - 1
                If ThatsNull(dr(i)("hUnit")) = "一式" Then
                    dr(i)("hUnit") = "式"
                    If ThatsNullNum(dr(i)("Quantity1")) = 0 Then
                        dr(i)("Quantity1") = 1
                    End If
                End If
            Next i
        End If
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Collapses a line's level text into hName when the next line is no deeper, meaning it has no
    ''' child lines. Example: Level1 "A", Level2 "B", Level2 "C" leaves "A" as a heading, and the
    ''' other two lines get hName "B" and "C" with their levels cleared.
    ''' </summary>
    Private Sub SetMdbStreamHeadSpecialKousyuToName(ByVal eTargetReport As EnumReport, ByVal nMethod As Integer)
        'On Error Resume Next
        Dim dr() As DataRow
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim nMaeLv As Integer
        Dim bCheck As Boolean

        SetMdbStreamHeadSpecialDeleteNullLine(eTargetReport)

        dr = gdtHead.Select("ReportId=" & eTargetReport & " AND ReportNo > 0 AND LineNo > 0 AND MUSI=0", "ReportNo,LineNo")
        If Not dr Is Nothing AndAlso dr.Length > 0 Then
            k = 0
            ' k is the index of the first non-empty level of the previous line, or 4 if it has
            ' none.
            Do While k <= 3
                If Len(ThatsNull(dr(0).Item("Level" & k))) > 0 Then
                    Exit Do
                End If
                k += 1
            Loop
            i = 0
            Do While i <= dr.Length - 1
                i += 1
                If i <= dr.Length - 1 Then
                    j = 0
                    Do While j <= 3
                        If Len(ThatsNull(dr(i).Item("Level" & j))) > 0 Then
                            Exit Do
                        End If
                        j += 1
                    Loop
                    ' A line with no level text and no name gets j -1, which passes j <= k, so a
                    ' blank line makes the line before it collapse.
                    If j = 4 Then
                        If Len(ThatsNull(dr(i).Item("hName"))) = 0 Then
                            j = -1
                        End If
                    End If
                    ' For other nMethod values bCheck keeps its earlier value, starting at False.
                    If nMethod = 1 Then
                        bCheck = (j <= k)
                    ElseIf nMethod = 2 Then
                        If dr(i)("Usercode") > 0 Then
                            bCheck = (j <= k)
                        Else
                            bCheck = (j < k)
                        End If
                    End If
                    ' Writes to the previous line, i - 1, using its own first level k. i is then
                    ' restored.
                    If (bCheck And j <= 3) And (k >= 0 And k <= 3) Then
                        i -= 1
                        dr(i)("hName") = dr(i)("Level" & k)
                        dr(i)("Level0") = ""
                        dr(i)("Level1") = ""
                        dr(i)("Level2") = ""
                        dr(i)("Level3") = ""
                        i += 1
                    End If
                    nMaeLv = k
                    k = j
                Else
                    ' Past the end, the last line collapses when its level equals the one before
                    ' it. With a single row, nMaeLv is still 0, so only a Level0 row collapses.
                    If (nMaeLv = k) And (k >= 0 And k <= 3) Then
                        i = dr.Length - 1
                        dr(i)("hName") = dr(i)("Level" & k)
                        dr(i)("Level0") = ""
                        dr(i)("Level1") = ""
                        dr(i)("Level2") = ""
                        dr(i)("Level3") = ""
                        i += 1
                    End If
                End If
            Loop
        End If
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' For detail lines with a zero or null UserCode, hStand is appended after a space to the first
    ''' non-empty level and then cleared. Example: Level2 "Pipe" and hStand "50A" give "Pipe 50A".
    ''' Lines with no level text are left unchanged.
    ''' </summary>
    Private Sub SetMdbStreamHeadSpecialKousyuAddStand(ByVal eTargetReport As EnumReport)
        'On Error Resume Next
        Dim dr() As DataRow
        Dim strField As String
        Dim nLevel As Integer
        Dim i As Integer

        dr = gdtHead.Select("ReportId=" & eTargetReport & " AND ReportNo > 0 AND LineNo > 0 AND MUSI=0", "ReportNo,LineNo")
        For i = 0 To dr.Length - 1
            nLevel = 0
            Do While nLevel <= 3
                If Len(ThatsNull(dr(i).Item("Level" & nLevel))) > 0 Then
                    Exit Do
                End If
                nLevel += 1
            Loop
            If nLevel < 4 Then
                If ThatsNullInt(dr(i).Item("UserCode"), 0) = 0 Then
                    strField = ThatsNull(dr(i).Item("hStand"))
                    If strField <> "" Then
                        dr(i).Item("Level" & nLevel) = ThatsNull(dr(i).Item("Level" & nLevel)) & " " & ThatsNull(dr(i).Item("hStand"))
                        dr(i).Item("hStand") = ""
                    End If
                End If
            End If
        Next i
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

End Class
