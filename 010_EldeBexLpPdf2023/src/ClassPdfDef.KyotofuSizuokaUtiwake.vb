' Rewrites, in place, the rows of the shared header table gdtHead that belong to one report, given
' as eTargetReport, so the headings and item names can be laid out in the style the header
' comments name for each region. Each routine selects its rows by ReportId. Most also filter on
' ReportNo>-1 and sort by ReportNo,LineNo. They then merge the Level0–Level3 and hName columns,
' move text between hName, hStand, hUnit, Quantity1 and Outline1, and delete rows that are no
' longer needed. The routines never call one another and share only gdtHead and the
' ThatsNull/DeleteCrLf helpers. Under On Error Resume Next a failing statement is skipped and the
' rest still runs.
Partial Friend Class ClassPdfDef

    ''' <summary>
    ''' Works in three passes over the report's rows. A forward pass fills empty names from the
    ''' block above. A backward pass joins Temp1 onto names, collapses the Level columns into one
    ''' cell, and folds unnamed rows into the named row before them. A final pass renumbers LineNo,
    ''' strips line breaks and markers, and deletes rows that carry cost-summary labels.
    ''' </summary>
    Private Sub SetMdbStreamHeadSpecialKyotofuUtiwake3(ByVal eTargetReport As EnumReport) '+++++適用:福島県　京都府　
        On Error Resume Next
        ' strNy, strSu, dblSu and strB hold the standard, unit, quantity and Outline1 of a deleted
        ' unnamed row until the backward pass reaches a named row. strLev0 is the remembered name
        ' in the first pass and a scratch buffer in the second.
        Dim strLev0 As String = "", strNy As String = "", strSu As String = "", dblSu As Decimal = 0, strB As String = ""
        Dim drWk() As DataRow, intI As Integer
        '名称前空白
        drWk = gdtHead.Select("ReportId=" & CInt(eTargetReport) & " AND ReportNo>-1", "ReportNo,LineNo")
        If Not drWk Is Nothing Then
            If drWk.Length > 0 Then
                ' Only rows with no Level0–2 and no unit take part. A Level3 or hName value is
                ' remembered, and a later row with neither gets that value as hName. For example,
                ' rows with hName "A", "", "" become "A", "A", "A".
                For intI = 0 To drWk.Length - 1
                    If drWk(intI)("ReportNo") > 0 Then
                        If ThatsNull(drWk(intI)("Level0")).Length = 0 Then
                            If ThatsNull(drWk(intI)("Level1")).Length = 0 Then
                                If ThatsNull(drWk(intI)("Level2")).Length = 0 Then
                                    If ThatsNull(drWk(intI)("hUnit")).Length = 0 Then
                                        If ThatsNull(drWk(intI)("Level3")).Length > 0 Then
                                            strLev0 = ThatsNull(drWk(intI)("Level3"))
                                        Else
                                            If ThatsNull(drWk(intI)("hName")).Length > 0 Then
                                                strLev0 = ThatsNull(drWk(intI)("hName"))
                                            Else
                                                '名称が無いときは前のブロックを踏襲する
                                                drWk(intI)("hName") = strLev0
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                Next intI
                ' Runs backward so that a row deleted at a higher index has its values held when
                ' the preceding named row is reached.
                For intI = drWk.Length - 1 To 0 Step -1
                    If drWk(intI)("ReportNo") > 0 Then
                        ' When hName is set, Temp1 is appended to it and the same leading text is
                        ' cut from hStand. For example, hName "X", Temp1 "(1)" and hStand "(1)abc"
                        ' give "X(1)" and "abc". Temp1 is cleared either way.
                        If ThatsNull(drWk(intI)("Temp1")).Length > 0 Then
                            '名称前 条件の名称に付加
                            If ThatsNull(drWk(intI)("hName")).Length > 0 Then
                                drWk(intI)("hName") = drWk(intI)("hName") & ThatsNull(drWk(intI)("Temp1"))
                                '規格の先頭にある重複を削除する
                                If ThatsNull(drWk(intI)("hStand")).StartsWith(ThatsNull(drWk(intI)("Temp1"))) Then
                                    If ThatsNull(drWk(intI)("hStand")) = ThatsNull(drWk(intI)("Temp1")) Then
                                        drWk(intI)("hStand") = ""
                                    Else
                                        drWk(intI)("hStand") = ThatsNull(drWk(intI)("hStand")).Substring(ThatsNull(drWk(intI)("Temp1")).Length)
                                    End If
                                End If
                            End If
                            drWk(intI)("Temp1") = ""
                        End If
                        ' Only the highest non-empty level receives the joined text; the lower
                        ' levels and hName are blanked. For example, Level1 "B", Level2 "C" and
                        ' hName "D" leave Level1 "BCD" and the rest empty.
                        If ThatsNull(drWk(intI)("Level0")).Length > 0 Then
                            '大分類が有るとき
                            '大分類 - 中分類 - 小分類 - 工種名の１行に集約
                            strLev0 = drWk(intI)("Level0")
                            strLev0 = strLev0 & ThatsNull(drWk(intI)("Level1"))
                            strLev0 = strLev0 & ThatsNull(drWk(intI)("Level2"))
                            strLev0 = strLev0 & ThatsNull(drWk(intI)("Level3"))
                            strLev0 = strLev0 & ThatsNull(drWk(intI)("hName"))
                            drWk(intI)("Level0") = strLev0
                            drWk(intI)("Level1") = ""
                            drWk(intI)("Level2") = ""
                            drWk(intI)("Level3") = ""
                            drWk(intI)("hName") = ""
                            '中分類が有るとき
                            '中分類 - 小分類 - 工種名の１行に集約
                        ElseIf ThatsNull(drWk(intI)("Level1")).Length > 0 Then
                            strLev0 = drWk(intI)("Level1")
                            strLev0 = strLev0 & ThatsNull(drWk(intI)("Level2"))
                            strLev0 = strLev0 & ThatsNull(drWk(intI)("Level3"))
                            strLev0 = strLev0 & ThatsNull(drWk(intI)("hName"))
                            drWk(intI)("Level1") = strLev0
                            drWk(intI)("Level2") = ""
                            drWk(intI)("Level3") = ""
                            drWk(intI)("hName") = ""
                            '小分類が有るとき
                            '小分類-工種名の１行に集約
                        ElseIf ThatsNull(drWk(intI)("Level2")).Length > 0 Then
                            strLev0 = drWk(intI)("Level2")
                            strLev0 = strLev0 & ThatsNull(drWk(intI)("Level3"))
                            strLev0 = strLev0 & ThatsNull(drWk(intI)("hName"))
                            drWk(intI)("Level2") = strLev0
                            drWk(intI)("Level3") = ""
                            drWk(intI)("hName") = ""
                            'Level3が有るとき
                        ElseIf ThatsNull(drWk(intI)("Level3")).Length > 0 Then
                            strLev0 = drWk(intI)("Level3")
                            strLev0 = strLev0 & ThatsNull(drWk(intI)("hName"))
                            drWk(intI)("Level3") = strLev0
                            drWk(intI)("hName") = ""
                        Else
                            '小分類,大分類,中分類がないとき......
                            If ThatsNull(drWk(intI)("hName")).Length() > 0 Then
                                '工種名があるとき
                                If strSu.Length() > 0 Then
                                    '名称が下段 規格の先頭に下段規格＋宮付け名 上段規格＋上段単位 上段数量
                                    drWk(intI)("hStand") = ThatsNull(drWk(intI)("hStand")) & strNy
                                    ' The held row's values are moved only when its unit was
                                    ' non-empty. The standard and Outline1 are appended, while the
                                    ' unit and quantity replace what was there.
                                    drWk(intI)("hUnit") = strSu
                                    drWk(intI)("Quantity1") = dblSu
                                    drWk(intI)("Outline1") = ThatsNull(drWk(intI)("Outline1")) & strB
                                    strNy = "" : strSu = "" : dblSu = 0
                                End If
                                '規格の改行を削除
                                drWk(intI)("hStand") = DeleteCrLf(ThatsNull(drWk(intI)("hStand")))
                            Else
                                ' A row with no levels and no name is held and deleted only when
                                ' UserCodeType is 0. Other such rows are left unchanged.
                                If drWk(intI)("UserCodeType") = 0 Then
                                    '名称が上段 上段規格 上段単位 上段数量を保持
                                    strNy = ThatsNull(drWk(intI)("hStand"))
                                    strSu = ThatsNull(drWk(intI)("hUnit"))
                                    dblSu = ThatsNullNum(drWk(intI)("Quantity1"))
                                    strB = ThatsNull(drWk(intI)("Outline1"))
                                    ' Marks the row deleted. DataTable.Select returns current rows
                                    ' by default, so the reselect below no longer sees it.
                                    drWk(intI).Delete()
                                End If
                            End If
                        End If
                    End If
                Next intI
            End If
        End If
        '改めてソート
        drWk = gdtHead.Select("ReportId=" & CInt(eTargetReport), "ReportNo,LineNo")
        If Not drWk Is Nothing Then
            If drWk.Length > 0 Then
                ' LineNo is rewritten as a running count that restarts after each row whose LineNo
                ' is 0 or below. For example, 0, 3, 5, 9 becomes 0, 1, 2, 3. Numbering happens
                ' before the summary check, so a row deleted there has already taken a number.
                intI = 1
                For intR As Integer = 0 To drWk.Length - 1
                    If drWk(intR)("LineNo") <= 0 Then
                        intI = 1
                    Else
                        drWk(intR)("LineNo") = intI
                        intI = intI + 1
                    End If
                    ' Drops CrLf and the "_|_" marker text before DeleteCrLfAuto runs.
                    drWk(intR)("Level0") = DeleteCrLfAuto(ThatsNull(drWk(intR)("Level0")).Replace(vbCrLf, "").Replace("_|_", ""))
                    drWk(intR)("Level1") = DeleteCrLfAuto(ThatsNull(drWk(intR)("Level1")).Replace(vbCrLf, "").Replace("_|_", ""))
                    drWk(intR)("Level2") = DeleteCrLfAuto(ThatsNull(drWk(intR)("Level2")).Replace(vbCrLf, "").Replace("_|_", ""))
                    drWk(intR)("Level3") = DeleteCrLfAuto(ThatsNull(drWk(intR)("Level3")).Replace(vbCrLf, "").Replace("_|_", ""))
                    drWk(intR)("hName") = DeleteCrLfAuto(ThatsNull(drWk(intR)("hName")).Replace(vbCrLf, "").Replace("_|_", ""))
                    ' One Replace pass turns each pair of spaces into a single space, so four
                    ' spaces become two.
                    drWk(intR)("hStand") = DeleteCrLfAuto(ThatsNull(drWk(intR)("hStand")).Replace(vbCrLf, "").Replace("_|_", "")).Replace("  ", " ")
                    ' A row is deleted when Level1, Level2, Level3 or hName exactly equals one of
                    ' these totals labels. Level0 is not compared.
                    Dim astrLabel() As String = {"Level1", "Level2", "Level3", "hName"}, astrComp() As String = {"工事費計", "消費税相当額", "工事価格", "一般管理費対象額", "一般管理費", "一般管理費等", "工事費（施工箇所点在工事）", "工事原価（合計）"}
                    For intK As Integer = 0 To astrLabel.Length - 1
                        Dim intJ As Integer = 0
                        Do While intJ <= astrComp.Length - 1
                            If drWk(intR)(astrLabel(intK)) = astrComp(intJ) Then
                                drWk(intR).Delete()
                                ' Exit For leaves the intK loop, not only the Do loop, so the
                                ' deleted row is not read again.
                                Exit For
                            End If
                            intJ = intJ + 1
                        Loop
                        If intJ <= astrComp.Length - 1 Then
                            Exit For
                        End If
                    Next
                Next
            End If
        End If
        ' Any error left by a skipped statement is cleared without being reported.
        If Err.Number Then
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' In the first pass, for the opening rows of each report before a "[条件]" standard, the first
    ''' line of hStand becomes hName when hName is empty. The second pass appends each heading row's
    ''' TEMP3 text to the standards of rows with a matching UserCode.
    ''' </summary>
    Private Sub SetMdbStreamHeadSpecialKyotofuUtiwake4(ByVal eTargetReport As EnumReport) '+++++適用（2019優先）:京都府
        On Error Resume Next
        Dim drWk() As DataRow, intI As Integer, intI2 As Integer
        Dim bBreak As Boolean
        Dim strData As String
        '名称前空行
        drWk = gdtHead.Select("ReportId=" & CInt(eTargetReport) & " AND ReportNo>-1", "ReportNo,LineNo")
        If Not drWk Is Nothing Then
            If drWk.Length > 0 Then
                For intI = 0 To drWk.Length - 1
                    ' A change of ReportNo starts a new block in which splitting is on. A "[条件]"
                    ' standard turns it off for the rest of that report, and the check runs before
                    ' that row is split. intI2 starts at 0, so rows of ReportNo 0 are never split.
                    If Not intI2 = drWk(intI)("ReportNo") Then
                        intI2 = drWk(intI)("ReportNo")
                        bBreak = True
                    Else
                        If ThatsNull(drWk(intI)("hStand")).StartsWith("[条件]") Then
                            bBreak = False
                        End If
                    End If
                    If bBreak Then
                        If Len(ThatsNull(drWk(intI)("hName"))) = 0 Then
                            If Len(ThatsNull(drWk(intI)("hStand"))) > 0 Then
                                strData = ThatsNull(drWk(intI)("hStand"))
                                Dim strHead As String = strData, strTail As String = ""
                                ' hStand "A" CrLf "B" CrLf "C" gives hName "A" and hStand "B" CrLf
                                ' "C". With no CrLf, all the text moves to hName and hStand
                                ' becomes empty.
                                Dim intPos As Integer = strHead.IndexOf(vbCrLf)    '最初の改行位置
                                If intPos > -1 Then
                                    strTail = strHead.Substring(intPos + 2)
                                    strHead = strHead.Substring(0, intPos)
                                End If
                                drWk(intI)("hName") = strHead
                                drWk(intI)("hStand") = strTail
                            End If
                        End If
                    End If
                Next
            End If
        End If
        ' Only rows with LineNo=0, the report heading rows, are read here.
        drWk = gdtHead.Select("ReportId=" & CInt(eTargetReport) & " AND ReportNo>-1 AND LineNo=0", "ReportNo")
        If Not drWk Is Nothing Then
            If drWk.Length > 0 Then
                For intI = 0 To drWk.Length - 1
                    strData = ThatsNull(drWk(intI)("TEMP3"))
                    If Not strData = "" Then
                        ' Only one leading comma is removed. A TEMP3 of "," therefore appends
                        ' nothing, but TEMP3 is still cleared.
                        If strData.StartsWith(",") Then
                            strData = strData.Substring(1)
                        End If
                        If Not strData = "" Then
                            Dim drWk2() As DataRow
                            ' Targets are matched on UserCode and UserCodeType alone, across all
                            ' ReportIds. Trim removes the leading space when hStand was empty, so
                            ' "" plus "A" gives "A".
                            drWk2 = gdtHead.Select("LineNo>0 AND UserCode=" & drWk(intI)("UserCode").ToString & " AND UserCodeType=" & drWk(intI)("UserCodeType").ToString, "")
                            For intI2 = 0 To drWk2.Length - 1
                                drWk2(intI2)("hStand") = (ThatsNull(drWk2(intI2)("hStand")) & " " & strData).Trim
                            Next
                        End If
                        drWk(intI)("TEMP3") = ""
                    End If
                Next
            End If
        End If
        If Err.Number Then
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' For rows with ReportNo&gt;0 and a Level2, the text in Level1 is looked for in hName, then in
    ''' Level3, then in Level2. At the first match, only that column keeps its text and the other
    ''' three of Level1–Level3/hName are blanked. Level0 is never changed, and rows with no match
    ''' stay as they are.
    ''' </summary>
    Private Sub SetMdbStreamHeadSpecialSizuokakenUtiwake(ByVal eTargetReport As EnumReport) '+++++適用:静岡県　茨城県　内訳書
        On Error Resume Next
        Dim drWk() As DataRow, strFind As String
        drWk = gdtHead.Select("ReportId=" & CInt(eTargetReport) & " AND ReportNo>-1", "ReportNo,LineNo")
        If Not drWk Is Nothing Then
            If drWk.Length > 0 Then
                For intI As Integer = 0 To drWk.Length - 1
                    If drWk(intI)("ReportNo") > 0 Then
                        If Len(ThatsNull(drWk(intI)("Level2"))) > 0 Then
                            strFind = ThatsNull(drWk(intI)("Level1"))
                            ' For example, Level1 "X", Level2 "Y", Level3 "Z" and hName "X" leave
                            ' only hName "X". If hName were "W" and Level3 "X", only Level3 "X"
                            ' would remain.
                            If strFind = ThatsNull(drWk(intI)("hName")) Then
                                drWk(intI)("Level1") = ""
                                drWk(intI)("Level2") = ""
                                drWk(intI)("Level3") = ""
                            ElseIf strFind = ThatsNull(drWk(intI)("Level3")) Then
                                drWk(intI)("Level1") = ""
                                drWk(intI)("Level2") = ""
                                drWk(intI)("hName") = ""
                            ElseIf strFind = drWk(intI)("Level2") Then
                                drWk(intI)("Level1") = ""
                                drWk(intI)("Level3") = ""
                                drWk(intI)("hName") = ""
                            End If
                        End If
                    End If
                Next intI
            End If
        End If
        If Err.Number Then
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' For rows with a positive UserCode and UserCodeType, the first non-empty column among
    ''' Level0–Level3 replaces hName and all four levels are blanked. Level1 "X" and Level2 "Y"
    ''' therefore give hName "X", and "Y" is dropped.
    ''' </summary>
    Private Sub SetMdbStreamHeadSpecialLevelToUsercode(ByVal eTargetReport As EnumReport) '+++++適用:山形県　
        On Error Resume Next
        Dim drWk() As DataRow, strFind As String = "", intLev As Integer
        Dim bBreak As Boolean
        ' No sort order is given, because each row is handled on its own.
        drWk = gdtHead.Select("ReportId=" & CInt(eTargetReport) & " AND ReportNo>-1 AND UserCode>0 AND UserCodeType>0")
        If Not drWk Is Nothing Then
            If drWk.Length > 0 Then
                For intI As Integer = 0 To drWk.Length - 1
                    bBreak = False
                    ' Column names are built as "Level" plus the index, 0 to 3. strFind keeps the
                    ' first non-empty value found.
                    For intLev = 0 To 3
                        strFind = ThatsNull(drWk(intI)("Level" & intLev))
                        If Len(strFind) > 0 Then
                            bBreak = True
                            Exit For
                        End If
                    Next
                    If bBreak Then
                        For intLev = 0 To 3
                            drWk(intI)("Level" & intLev) = ""
                            drWk(intI)("hName") = strFind
                        Next
                    End If
                Next intI
            End If
        End If
        ' Unlike the other routines, this one reports a pending error through ShowError before
        ' clearing it.
        If Err.Number Then
            Call ShowError()
        End If
        If Err.Number Then
            Err.Clear()
        End If
    End Sub

End Class
