' Rewrites the rows of one report in the shared gdtHead table so that each package becomes a
' single heading row carrying its details as text. Most of the methods select that report's rows
' in ReportNo and LineNo order, treat a LineNo 0 or named row as the heading, and fold the detail
' rows beneath it into that heading's Temp2 column, then clear, delete or flag the detail rows.
' The Mie and first Shizuoka variants also renumber the surviving headings from 1. Column lookups
' by name ignore case, so TEMP2 and Temp2 reach the same column. Each method runs under On Error
' Resume Next, so a failing statement is skipped, the loop carries on, and the error is cleared on
' exit.
Imports C1.Win.C1FlexGrid

Partial Friend Class ClassPdfDef

    ''' <summary>
    ''' Walks each heading (LineNo 0) and its detail lines. Detail lines before the first total or
    ''' per-unit marker line are only cleared. The marker line and every line after it are flagged
    ''' Musi, and option lines among them are appended to the heading's TEMP2.
    ''' </summary>
    Private Sub SetMdbStreamHeadSpecialPackageChiba2021(ByVal eTargetReport As EnumReport)

        On Error Resume Next

        Dim nNameRow As Integer
        Dim bMusi As Boolean
        ' DataTable.Select returns only current rows, so rows deleted by an earlier pass are not
        ' seen here.
        Dim wDrTarget() As DataRow = gdtHead.Select("ReportId=" & eTargetReport, "ReportNo,LineNo")
        If wDrTarget IsNot Nothing AndAlso wDrTarget.Length > 0 Then
            nNameRow = -1
            For ii As Integer = 0 To wDrTarget.Length - 1
                ' Rows with ReportNo 0 or below are left untouched by every branch.
                If wDrTarget(ii).Item("ReportNo") > 0 Then
                    If wDrTarget(ii).Item("LineNo") = 0 Then
                        ' TEMP2 is built as a series of vbCrLf-prefixed pieces, so the previous
                        ' heading's leading line break is removed only once the next heading is
                        ' reached.
                        If nNameRow > -1 Then
                            If ThatsNull(wDrTarget(nNameRow).Item("TEMP2")).StartsWith(vbCrLf) Then
                                wDrTarget(nNameRow).Item("TEMP2") = wDrTarget(nNameRow).Item("TEMP2").Substring(2)
                            End If
                        End If
                        nNameRow = ii
                        ' TEMP3 is moved onto the end of hStand with a space. For example, "W100"
                        ' and "H50" become "W100 H50", and TEMP3 is then emptied.
                        If ThatsNull(wDrTarget(ii).Item("TEMP3")) <> "" Then
                            wDrTarget(ii).Item("hStand") = String.Concat(ThatsNull(wDrTarget(ii).Item("hStand")), " ", ThatsNull(wDrTarget(ii).Item("TEMP3"))).Trim
                            wDrTarget(ii).Item("TEMP3") = ""
                        End If
                        bMusi = False
                    Else
                        ' Detail rows that appear before any heading are skipped.
                        If nNameRow > -1 Then

                            ' ATrim is applied before the search, so the markers are still found
                            ' when padded. A row containing any of the three markers takes the
                            ' Else branch.
                            If ATrim(ThatsNull(wDrTarget(ii).Item("hName"))).IndexOf("＊合計＊") <= -1 AndAlso ATrim(ThatsNull(wDrTarget(ii).Item("hName"))).IndexOf("＊単位当たり＊") <= -1 _
                                AndAlso ATrim(ThatsNull(wDrTarget(ii).Item("hName"))).IndexOf("＊単位当り＊") <= -1 Then

                                ' bMusi is set only by a marker row under the current heading, so
                                ' only the lines after it are folded.
                                If bMusi Then
                                    wDrTarget(ii).Item("Musi") = 1
                                    If ThatsNull(wDrTarget(ii).Item("Level0")) <> "" Then
                                        Dim bFind As Boolean = False
                                        Dim tmpLevel0 As String = ThatsNull(wDrTarget(ii).Item("Level0")).Trim
                                        ' Tests for a leading letter from A to Z followed by "=".
                                        ' For example, "B=Red" matches, and "Red" or "1=Red" does
                                        ' not.
                                        For myLoop As Integer = 0 To 25
                                            If tmpLevel0.StartsWith(Chr(Asc("A") + myLoop) & "=") Then
                                                bFind = True
                                                Exit For
                                            End If
                                        Next
                                        If bFind Then
                                            ' Each non-empty part goes on its own line, in this
                                            ' order: Level0, Level1, Level2, Level3, Temp1, Temp2.
                                            ' For example, "A=Red" and Temp1 "Gloss" give vbCrLf &
                                            ' "A=Red" & vbCrLf & "Gloss".
                                            Dim tmpOption As String = vbCrLf & tmpLevel0
                                            If ThatsNull(wDrTarget(ii).Item("Level1")).Trim <> "" Then
                                                tmpOption = tmpOption & vbCrLf & ThatsNull(wDrTarget(ii).Item("Level1")).Trim
                                            End If
                                            If ThatsNull(wDrTarget(ii).Item("Level2")).Trim <> "" Then
                                                tmpOption = tmpOption & vbCrLf & ThatsNull(wDrTarget(ii).Item("Level2")).Trim
                                            End If
                                            If ThatsNull(wDrTarget(ii).Item("Level3")).Trim <> "" Then
                                                tmpOption = tmpOption & vbCrLf & ThatsNull(wDrTarget(ii).Item("Level3")).Trim
                                            End If
                                            If ThatsNull(wDrTarget(ii).Item("Temp1")).Trim <> "" Then
                                                tmpOption = tmpOption & vbCrLf & ThatsNull(wDrTarget(ii).Item("Temp1")).Trim
                                            End If
                                            If ThatsNull(wDrTarget(ii).Item("Temp2")).Trim <> "" Then
                                                tmpOption = tmpOption & vbCrLf & ThatsNull(wDrTarget(ii).Item("Temp2")).Trim
                                            End If
                                            If tmpOption.Length > 0 Then
                                                wDrTarget(nNameRow).Item("TEMP2") &= DeleteDoubleSpace(tmpOption)
                                            End If
                                        End If
                                    End If
                                End If
                            Else
                                ' The marker row itself is flagged Musi, but its text is not
                                ' folded into the heading.
                                wDrTarget(ii).Item("Musi") = 1
                                bMusi = True
                            End If

                            ' Every detail row under a heading loses these six columns, whether or
                            ' not its text was folded.
                            wDrTarget(ii).Item("Level0") = ""
                            wDrTarget(ii).Item("Level1") = ""
                            wDrTarget(ii).Item("Level2") = ""
                            wDrTarget(ii).Item("Level3") = ""
                            wDrTarget(ii).Item("Temp1") = ""
                            wDrTarget(ii).Item("Temp2") = ""
                        End If

                    End If
                End If
            Next
        End If
        ' The last heading has no later heading to trigger the trim inside the loop, so it is
        ' trimmed here.
        If nNameRow > -1 Then
            If ThatsNull(wDrTarget(nNameRow).Item("TEMP2")).StartsWith(vbCrLf) Then
                wDrTarget(nNameRow).Item("TEMP2") = wDrTarget(nNameRow).Item("TEMP2").Substring(2)
            End If
        End If

        If Err.Number <> 0 Then
            Err.Clear()
        End If

    End Sub

    ''' <summary>
    ''' Merges the rows of each package into the row that has a UserCode above zero, then renumbers
    ''' the remaining rows as headings.
    ''' </summary>
    Private Sub SetMdbStreamHeadSpecialPackageMie2021(ByVal eTargetReport As EnumReport)

        On Error Resume Next

        Dim tmpTemp2 As String = ""
        Dim tmpHStand As String = ""

        Dim wDrTarget() As DataRow = gdtHead.Select("ReportId=" & eTargetReport, "ReportNo,LineNo")
        If wDrTarget IsNot Nothing AndAlso wDrTarget.Length > 0 Then
            ' The loop runs backwards and prepends each row's "hName=Temp2" line, so the merged
            ' text stays in forward order. For example, X(UserCode 5, Temp2 "1", hStand "S")
            ' followed by Y(UserCode 0, Temp2 "2") gives Temp2 "X=1" & vbCrLf & "Y=2" and hName
            ' "S" & vbCrLf & "X=1" & vbCrLf & "Y=2".
            For ii As Integer = wDrTarget.Length - 1 To 0 Step -1
                If wDrTarget(ii).Item("ReportNo") > 0 Then
                    If ThatsNull(wDrTarget(ii).Item("hName")) <> "" Then
                        tmpTemp2 = vbCrLf & ThatsNull(wDrTarget(ii).Item("hName")) & "=" & ThatsNull(wDrTarget(ii).Item("Temp2")) & tmpTemp2
                    End If
                    If ThatsNull(wDrTarget(ii).Item("hStand")) <> "" Then
                        ' hStand is joined to the text gathered so far. At the owning row that
                        ' text already includes the owning row's own line.
                        tmpHStand = ThatsNull(wDrTarget(ii).Item("hStand")) & tmpTemp2
                    End If
                    ' A row with UserCode above zero closes the group and takes the merged text.
                    ' Rows with a UserCode of zero or below are deleted after their text has been
                    ' gathered.
                    If wDrTarget(ii).Item("UserCode") > 0 Then
                        If tmpTemp2 <> "" Then
                            ' Drops the leading vbCrLf added by the first prepend.
                            tmpTemp2 = tmpTemp2.Substring(2)
                        End If
                        wDrTarget(ii).Item("hName") = tmpHStand
                        wDrTarget(ii).Item("hStand") = ""
                        wDrTarget(ii).Item("Temp2") = tmpTemp2
                        wDrTarget(ii).Item("Level3") = ""
                        tmpTemp2 = ""
                    Else
                        wDrTarget(ii).Delete()
                    End If
                End If
            Next
        End If

        ' Selected again so that the deleted rows drop out. The survivors get consecutive ReportNo
        ' values starting at 1, all with LineNo 0.
        wDrTarget = gdtHead.Select("ReportId=" & eTargetReport, "ReportNo,LineNo")
        If wDrTarget IsNot Nothing AndAlso wDrTarget.Length > 0 Then
            Dim nRepNo As Integer = 1
            For ii As Integer = 0 To wDrTarget.Length - 1
                If wDrTarget(ii).Item("ReportNo") > 0 Then
                    wDrTarget(ii).Item("ReportNo") = nRepNo
                    wDrTarget(ii).Item("LineNo") = 0
                    wDrTarget(ii).Item("IsPackage") = 1
                    nRepNo += 1
                End If
            Next
        End If

        If Err.Number <> 0 Then
            Err.Clear()
        End If

    End Sub

    ''' <summary>
    ''' The first pass groups rows into headings by name and renumbers them. The second pass
    ''' rewrites each heading's Temp2 from a comma list into lines, applying an optional
    ''' "&amp;item=value" substitution.
    ''' </summary>
    Private Sub SetMdbStreamHeadSpecialPackageShizuoka2021(ByVal eTargetReport As EnumReport)

        On Error Resume Next

        Dim nNameRow As Integer
        Dim nRepNo As Integer
        Dim nUserCodeOld As Integer

        ' Only positive ReportNo rows are selected, ordered by LineNo alone, so each heading is
        ' followed by its continuation rows in line order.
        Dim wDrTarget() As DataRow = gdtHead.Select("ReportId=" & eTargetReport & " AND ReportNo>0", "LineNo")
        If wDrTarget IsNot Nothing AndAlso wDrTarget.Length > 0 Then
            nNameRow = -1
            nRepNo = 1
            nUserCodeOld = -1
            For ii As Integer = 0 To wDrTarget.Length - 1
                ' A row whose UserCode repeats the current heading's UserCode loses its name, so
                ' it is folded into that heading instead of starting a new one.
                If nUserCodeOld = ThatsNullInt(wDrTarget(ii).Item("UserCode"), 0) Then wDrTarget(ii).Item("hName") = ""
                ' Separator rows whose name starts with "--------" are dropped.
                If ThatsNull(wDrTarget(ii).Item("hName")).StartsWith("--------") Then
                    wDrTarget(ii).Delete()
                Else
                    If ThatsNull(wDrTarget(ii).Item("hName")) <> "" Then
                        wDrTarget(ii).Item("ReportNo") = nRepNo
                        wDrTarget(ii).Item("LineNo") = 0
                        wDrTarget(ii).Item("IsPackage") = 1
                        nRepNo += 1
                        nNameRow = ii
                        nUserCodeOld = ThatsNullInt(wDrTarget(ii).Item("UserCode"), 0)
                    ElseIf nNameRow > -1 Then
                        wDrTarget(nNameRow).Item("hStand") &= ThatsNull(wDrTarget(ii).Item("hStand"))
                        wDrTarget(nNameRow).Item("Temp2") &= ThatsNull(wDrTarget(ii).Item("Temp2"))
                        wDrTarget(ii).Delete()
                    End If
                End If
            Next
        End If

        wDrTarget = gdtHead.Select("ReportId=" & eTargetReport, "ReportNo,LineNo")
        If wDrTarget IsNot Nothing AndAlso wDrTarget.Length > 0 Then
            Dim tmpTemp2 As String
            Dim tmpOptList() As String
            Dim tmpOpt As String
            Dim tmpChgItem As String
            Dim tmpChgCon As String
            Dim nCode As Integer
            For ii As Integer = 0 To wDrTarget.Length - 1
                If wDrTarget(ii).Item("ReportNo") > 0 Then
                    tmpTemp2 = ""
                    tmpChgItem = ""
                    tmpChgCon = ""
                    tmpOpt = ThatsNull(wDrTarget(ii).Item("Temp2"))
                    ' Text after the first "&" is read as "item=value". A list entry whose value
                    ' starts with that item has its value replaced by the given value. The "&"
                    ' part is then cut off.
                    Dim nAmp As Integer = tmpOpt.IndexOf("&")
                    If nAmp > -1 Then
                        Dim tmpF As String = tmpOpt.Substring(nAmp + 1)
                        If tmpF.IndexOf("=") > -1 Then
                            tmpChgItem = tmpF.Substring(0, tmpF.IndexOf("="))
                            tmpChgCon = tmpF.Substring(tmpF.IndexOf("=") + 1)
                        End If
                        tmpOpt = tmpOpt.Substring(0, nAmp)
                    End If
                    ' Both "*" and "," separate entries. For example, "Size=S*M,10,20&S=Custom"
                    ' gives the entries "Size=S", "M", "10" and "20", with "Size=S" rewritten to
                    ' "Size=Custom".
                    tmpOptList = tmpOpt.Replace("*", ",").Split(",")
                    For ll = 0 To tmpOptList.Length - 1
                        If tmpOptList(ll) <> "" Then
                            If tmpChgItem <> "" Then
                                If tmpOptList(ll).IndexOf("=" & tmpChgItem) > -1 Then
                                    tmpOptList(ll) = tmpOptList(ll).Substring(0, tmpOptList(ll).IndexOf("=") + 1) & tmpChgCon
                                ElseIf tmpOptList(ll).IndexOf("の種類") > -1 AndAlso tmpOptList(ll).Replace("の種類", "規格").IndexOf("=" & tmpChgItem) > -1 Then
                                    tmpOptList(ll) = tmpOptList(ll).Substring(0, tmpOptList(ll).IndexOf("=") + 1) & tmpChgCon
                                ElseIf tmpOptList(ll).IndexOf(" 選択") > -1 AndAlso tmpOptList(ll).Replace(" 選択", "規格").IndexOf("=" & tmpChgItem) > -1 Then
                                    tmpOptList(ll) = tmpOptList(ll).Substring(0, tmpOptList(ll).IndexOf("=") + 1) & tmpChgCon
                                End If
                            End If
                            ' A number entry continues the previous line with a comma when the
                            ' previous entry ends in a digit, and otherwise starts a new line. An
                            ' entry without "=" is joined with a comma. Any other entry starts a
                            ' new line. The example above becomes "Size=Custom,M" & vbCrLf &
                            ' "10,20".
                            If IsNumeric(tmpOptList(ll).Substring(0, 1)) Then
                                If ll > 0 AndAlso tmpOptList(ll - 1) <> "" AndAlso IsNumeric(tmpOptList(ll - 1).Substring(tmpOptList(ll - 1).Length - 1, 1)) Then
                                    tmpTemp2 &= "," & tmpOptList(ll)
                                Else
                                    tmpTemp2 &= vbCrLf & tmpOptList(ll)
                                End If
                            ElseIf tmpOptList(ll).IndexOf("=") = -1 Then
                                tmpTemp2 &= "," & tmpOptList(ll)
                            Else
                                tmpTemp2 &= vbCrLf & tmpOptList(ll)
                            End If
                        End If
                    Next
                    If tmpTemp2.StartsWith(vbCrLf) Then tmpTemp2 = tmpTemp2.Substring(2)
                    wDrTarget(ii).Item("Temp2") = tmpTemp2
                    ' nCode starts at zero. When two consecutive selected rows share a UserCode,
                    ' the later row's text is also appended to the row before it.
                    If ii > 0 AndAlso nCode = wDrTarget(ii).Item("UserCode") Then
                        wDrTarget(ii - 1)("Temp2") &= tmpTemp2
                    End If
                    nCode = wDrTarget(ii).Item("UserCode")
                End If
            Next
        End If

        If Err.Number <> 0 Then
            Err.Clear()
        End If

    End Sub

    ''' <summary>
    ''' Applies the same "&amp;item=value" substitution and line layout as the second pass above,
    ''' but to the rows as they stand. Only "," separates entries, and a match needs the item
    ''' directly after "=".
    ''' </summary>
    Private Sub SetMdbStreamHeadSpecialPackageShizuoka2021B(ByVal eTargetReport As EnumReport)

        On Error Resume Next

        Dim nCode As Integer

        Dim wDrTarget() As DataRow = gdtHead.Select("ReportId=" & eTargetReport, "ReportNo,LineNo")
        If wDrTarget IsNot Nothing AndAlso wDrTarget.Length > 0 Then
            Dim tmpTemp2 As String
            Dim tmpOptList() As String
            Dim tmpOpt As String
            Dim tmpChgItem As String
            Dim tmpChgCon As String
            For ii As Integer = 0 To wDrTarget.Length - 1
                If wDrTarget(ii).Item("ReportNo") > 0 Then
                    tmpTemp2 = ""
                    tmpChgItem = ""
                    tmpChgCon = ""
                    tmpOpt = ThatsNull(wDrTarget(ii).Item("Temp2"))
                    Dim nAmp As Integer = tmpOpt.IndexOf("&")
                    If nAmp > -1 Then
                        Dim tmpF As String = tmpOpt.Substring(nAmp + 1)
                        If tmpF.IndexOf("=") > -1 Then
                            tmpChgItem = tmpF.Substring(0, tmpF.IndexOf("="))
                            tmpChgCon = tmpF.Substring(tmpF.IndexOf("=") + 1)
                        End If
                        tmpOpt = tmpOpt.Substring(0, nAmp)
                    End If
                    tmpOptList = tmpOpt.Split(",")
                    For ll = 0 To tmpOptList.Length - 1
                        If tmpOptList(ll) <> "" Then
                            If tmpChgItem <> "" AndAlso tmpOptList(ll).IndexOf("=" & tmpChgItem) > -1 Then
                                tmpOptList(ll) = tmpOptList(ll).Substring(0, tmpOptList(ll).IndexOf("=") + 1) & tmpChgCon
                            End If
                            If IsNumeric(tmpOptList(ll).Substring(0, 1)) Then
                                If ll > 0 AndAlso tmpOptList(ll - 1) <> "" AndAlso IsNumeric(tmpOptList(ll - 1).Substring(tmpOptList(ll - 1).Length - 1, 1)) Then
                                    tmpTemp2 &= "," & tmpOptList(ll)
                                Else
                                    tmpTemp2 &= vbCrLf & tmpOptList(ll)
                                End If
                            ElseIf tmpOptList(ll).IndexOf("=") = -1 Then
                                tmpTemp2 &= "," & tmpOptList(ll)
                            Else
                                tmpTemp2 &= vbCrLf & tmpOptList(ll)
                            End If
                        End If
                    Next
                    If tmpTemp2.StartsWith(vbCrLf) Then tmpTemp2 = tmpTemp2.Substring(2)
                    wDrTarget(ii).Item("Temp2") = tmpTemp2
                    If ii > 0 AndAlso nCode = wDrTarget(ii).Item("UserCode") Then
                        wDrTarget(ii - 1)("Temp2") &= tmpTemp2
                    End If
                    nCode = wDrTarget(ii).Item("UserCode")
                End If
            Next
        End If

        If Err.Number <> 0 Then
            Err.Clear()
        End If

    End Sub

    ''' <summary>
    ''' Flags matching detail rows of other reports as optional selections. Then, from the first
    ''' "[条件]" line under each heading onward, folds the condition text into the heading's Temp2 and
    ''' deletes those lines.
    ''' </summary>
    Private Sub SetMdbStreamHeadSpecialPackageShizuokasi2023(ByVal eTargetReport As EnumReport)
        On Error Resume Next

        Dim wDrTarget As DataRow() = gdtHead.Select(String.Concat("ReportId=", eTargetReport), "ReportNo,LineNo")
        If wDrTarget IsNot Nothing AndAlso wDrTarget.Length > 0 Then
            For i = 0 To wDrTarget.Length - 1
                ' For each heading of this report, any other report's detail rows (LineNo above
                ' zero) with the same UserCode get UserCodeType set to 任意選択. The ReportNo of the
                ' heading is not checked here.
                If wDrTarget(i).Item("LineNo") = 0 Then
                    For j = 0 To gdtHead.Rows.Count - 1
                        If gdtHead.Rows(j).Item("ReportId") <> eTargetReport Then
                            If gdtHead.Rows(j).Item("LineNo") > 0 AndAlso gdtHead.Rows(j).Item("UserCode") = wDrTarget(i).Item("UserCode") Then
                                gdtHead.Rows(j).Item("UserCodeType") = EnumHeadUserType.任意選択
                            End If
                        End If
                    Next
                End If
            Next
            Dim nNameRow As Integer = -1
            Dim bMusi As Boolean
            For ii As Integer = 0 To wDrTarget.Length - 1
                If wDrTarget(ii).Item("ReportNo") > 0 Then
                    If wDrTarget(ii).Item("LineNo") = 0 Then
                        nNameRow = ii
                        bMusi = False
                    Else
                        ' Lines before the first one whose Level1 starts with "[条件]" only have
                        ' their text cleared. From that line on, bMusi keeps the folding active
                        ' until the next heading.
                        If Not bMusi AndAlso Not ThatsNull(wDrTarget(ii).Item("Level1")).StartsWith("[条件]") Then
                            wDrTarget(ii).Item("Level0") = ""
                            wDrTarget(ii).Item("Level1") = ""
                            wDrTarget(ii).Item("Level2") = ""
                            wDrTarget(ii).Item("Level3") = ""
                            wDrTarget(ii).Item("Temp1") = ""
                            wDrTarget(ii).Item("Temp2") = ""
                        Else
                            bMusi = True
                            ' Temp1 and Temp2 hold vbCrLf-separated comparison and judgement
                            ' words. Each occurrence of these words is followed by a space in the
                            ' folded text.
                            Dim tmpHikaku() As String = ThatsNull(wDrTarget(ii).Item("Temp1")).Split(New String() {vbCrLf}, StringSplitOptions.None)
                            Dim tmpHantei() As String = ThatsNull(wDrTarget(ii).Item("Temp2")).Split(New String() {vbCrLf}, StringSplitOptions.None)
                            Dim tmpLevelNames() As String = {"Level0", "Level1", "Level2"}
                            Dim tmpJoken As String = ""
                            For jj = 0 To 2
                                Dim tmpJou As String = ThatsNull(wDrTarget(ii).Item(tmpLevelNames(jj)))
                                ' Parts that start with "[条件]" are the marker itself and are
                                ' skipped. In the other parts, each "[" starts a new line. For
                                ' example, with Temp1 "以上", "[幅]100以上" becomes vbCrLf & "[幅]100以上
                                ' ".
                                If Not tmpJou.StartsWith("[条件]") AndAlso tmpJou.Length > 0 Then
                                    tmpJou = tmpJou.Replace("[", vbCrLf & "[")
                                    For kk = 0 To tmpHikaku.Length - 1
                                        If tmpHikaku(kk).Length > 0 Then
                                            tmpJou = tmpJou.Replace(tmpHikaku(kk), tmpHikaku(kk) & " ")
                                        End If
                                    Next
                                    For kk = 0 To tmpHantei.Length - 1
                                        If tmpHantei(kk).Length > 0 Then
                                            tmpJou = tmpJou.Replace(tmpHantei(kk), tmpHantei(kk) & " ")
                                        End If
                                    Next
                                    If tmpJou <> "" Then
                                        tmpJoken &= tmpJou
                                    End If
                                End If
                            Next
                            ' The leading line break is removed from the combined text only. As a
                            ' result, it disappears only when the heading's Temp2 was empty before
                            ' this line.
                            Dim tmpTemp2 As String = ThatsNull(wDrTarget(nNameRow).Item("Temp2")) & tmpJoken
                            If tmpTemp2.StartsWith(ControlChars.CrLf) Then
                                tmpTemp2 = tmpTemp2.Substring(2)
                            End If
                            wDrTarget(nNameRow).Item("Temp2") = tmpTemp2
                            wDrTarget(ii).Delete()
                        End If
                    End If
                End If
            Next
        End If

        If Err.Number <> 0 Then
            Err.Clear()
        End If

    End Sub

End Class
