' Okayama-style and Yamanashi-style report adjustments, each rewriting rows of the shared gdtHead
' table in place. Every routine filters gdtHead with DataTable.Select and edits the returned rows.
' Because Select returns a snapshot array, rows can be added or deleted during a loop without
' upsetting the loop. Temp1 carries "[内訳]" breakdown text into
' SetMdbStreamHeadSpecialOkayamasiMakeVal, which blanks Temp1 on every row when it finishes, so it
' must run while that text is still present. Temp3 is scratch space that
' SetMdbStreamHeadSpecialLinkUserCode fills and empties itself.
Partial Friend Class ClassPdfDef

    ''' <summary>
    ''' Turns each unlinked head-definition row whose Temp1 holds "[内訳]" into a new Daika2 report:
    ''' one header row at LineNo 0, then one detail row per following text line. The source row is
    ''' linked to the new report through a fresh UserCode.
    ''' </summary>
    Private Sub SetMdbStreamHeadSpecialOkayamasiMakeVal() ' 岡山市用工種設定
        On Error Resume Next

        Dim pS As String
        Dim p1 As String
        Dim pNextS As String = ""
        Dim p2 As String
        Dim pTmpMusi As String
        Dim rRow As DataRow
        Dim p4 As Integer
        Dim p5 As String
        Dim nT As Integer

        Dim rsHead As DataRow()
        Dim tmpPageNo As Integer
        Dim tmpHName As String
        Dim p6 As Integer
        Dim i1 As Integer

        Dim tmpReportNo As Integer = 0
        Dim tmpUserCode As Integer = 0
        Dim astr() As String

        ' New report numbers and user codes must not collide with the Syouhizei report, so
        ' counting starts from its highest ReportNo and UserCode. If that report has no rows, the
        ' method stops and creates nothing.
        rsHead = gdtHead.Select("ReportId=" & EnumReport.erepSyouhizei)
        If rsHead IsNot Nothing AndAlso rsHead.Length > 0 Then
            For i1 = 0 To rsHead.Length - 1
                If tmpUserCode < ThatsNullNum(rsHead(i1)!UserCode) Then tmpUserCode = ThatsNullNum(rsHead(i1)!UserCode)
                If tmpReportNo < ThatsNullNum(rsHead(i1)!ReportNo) Then tmpReportNo = ThatsNullNum(rsHead(i1)!ReportNo)
            Next
        Else
            ShowError()
            Exit Sub
        End If
        If tmpUserCode < 0 Then tmpUserCode = 0
        If tmpReportNo < 0 Then tmpReportNo = 0
        ' 仮設建物の中から"[内訳]"を含んだ小件名を抽出し、代価としUserDef設定
        rsHead = gdtHead.Select("ReportId=" & EnumReport.erepHeadDef & " AND UserCode=0", "ReportNo,LineNo")
        ' The rows are in ReportNo,LineNo order, so each matching row gets ReportNo and UserCode
        ' one higher than the row before it.
        If rsHead IsNot Nothing AndAlso rsHead.Length > 0 Then
            For i1 = 0 To rsHead.Length - 1
                If ThatsNull(rsHead(i1)!Temp1).Contains("[内訳]") Then
                    tmpReportNo = tmpReportNo + 1
                    tmpUserCode = tmpUserCode + 1
                    tmpPageNo = ThatsNullNum(rsHead(i1)!PageNo)
                    tmpHName = ThatsNull(rsHead(i1)!hName)

                    p1 = ThatsNull(rsHead(i1)!Temp1)

                    p1 = Trim(p1)
                    p2 = ""
                    ' Any text before the marker becomes the specification (p2), written to both
                    ' the source row and the new header. When the marker is the first character,
                    ' p2 stays empty.
                    p4 = InStr(p1, "[内訳]")
                    If p4 > 1 Then
                        pS = Left(p1, p4 - 1)
                        p2 = TrimSpCrLf(pS)
                        p1 = CutLeftStr(p1, p4 - 1)
                    End If

                    rsHead(i1)!hStand = p2
                    rsHead(i1)!UserCode = tmpUserCode
                    rsHead(i1)!UserCodeType = EnumReport.erepDaika2

                    astr = Split(p1, vbCrLf)
                    astr(0) = Trim(astr(0))
                    astr(0) = CutLeftStr(astr(0), 4)
                    astr(0) = CutRightStr(astr(0), 2)
                    astr(0) = Trim(astr(0))
                    pTmpMusi = ""
                    p5 = ""
                    nT = Len(astr(0))
                    ' Collects the leading run of digits, commas, hyphens and dots as the
                    ' quantity. p4 stops on the first other character, or at nT+1 if there is
                    ' none.
                    p4 = 1
                    Do While p4 <= nT
                        pNextS = Mid$(astr(0), p4, 1)
                        Select Case pNextS
                            Case "0" To "9", ",", "-", "."
                                pTmpMusi = pTmpMusi & pNextS
                            Case Else
                                Exit Do
                        End Select
                        p4 = p4 + 1
                    Loop
                    ' Everything from p4 onward is the unit. For example, "10m2" gives quantity
                    ' "10" and p4=3, so Right takes 4-3+1=2 characters, giving "m2".
                    p5 = Right(astr(0), Len(astr(0)) - p4 + 1)
                    p5 = Trim(p5)

                    ' An empty unit, or one longer than 12 characters, is reported and replaced by
                    ' a full-width space. A non-numeric quantity is reported and becomes "1".
                    If Len(p5) = 0 Or Len(p5) > 12 Then
                        ShowError()
                        p5 = "　"
                    End If
                    pTmpMusi = Trim(pTmpMusi)
                    If IsNumeric(pTmpMusi) = False Then
                        ShowError()
                        pTmpMusi = "1"
                    End If

                    ' The header row has LineNo 0, the same page offset by 1000, and UserCodeType
                    ' Daika2. Detail rows use UserCodeType 0.
                    rRow = gdtHead.NewRow
                    rRow!ReportId = EnumReport.erepDaika2
                    rRow!ReportNo = tmpReportNo
                    rRow!LineNo = 0
                    rRow!PageNo = tmpPageNo + 1000    '    代価に行き先変更の有り無しを保存
                    rRow!Musi = 0
                    rRow!hName = tmpHName
                    rRow!hStand = p2
                    rRow!hUnit = p5
                    rRow!Quantity1 = pTmpMusi
                    rRow!Quantity2 = 0
                    rRow!Price1 = 0
                    rRow!Price2 = 0
                    rRow!Total1 = 0
                    rRow!Total2 = 0
                    rRow!UserCode = tmpUserCode
                    rRow!UserCodeType = EnumReport.erepDaika2
                    gdtHead.Rows.Add(rRow)       ' これで追加
                    ' Detail rows take their LineNo from the index of the split line, so blank
                    ' lines still use up numbers.
                    For p4 = 1 To UBound(astr)
                        tmpHName = ""
                        pTmpMusi = ""
                        p5 = ""

                        astr(p4) = Trim(astr(p4))
                        p6 = Len(astr(p4))
                        ' Scans from the right up to the first space. Trailing non-digits build
                        ' the unit, but only one digit (or "一") may be taken, and only if it is
                        ' the last character. For "手間 一式", "式" becomes the unit and the scan stops
                        ' at "一".
                        Do While p6 >= 1
                            pNextS = Mid$(astr(p4), p6, 1)
                            If pNextS = " " Then Exit Do
                            If (pNextS >= "0" And pNextS <= "9") Or pNextS = "一" Then
                                If Len(p5) = 0 Then
                                    p5 = pNextS & p5
                                Else
                                    Exit Do
                                End If
                            Else
                                p5 = pNextS & p5
                            End If
                            p6 = p6 - 1
                        Loop
                        ' A bare number after a space, as in "ボルト 3", becomes the quantity with a
                        ' blank unit. A second digit stops the scan before any space, as in "ボルト
                        ' 12"; then the quantity is 0 and the whole line becomes the name.
                        If IsNumeric(p5) Then
                            If pNextS = " " Then
                                pTmpMusi = p5
                                p5 = "　"
                            Else
                                pTmpMusi = "0"
                                p5 = "　"
                                p6 = Len(astr(p4))
                            End If
                        Else
                            ' Continues leftward from where the unit scan stopped and gathers the
                            ' quantity digits. For "コンクリート 2.5 m3", this gives quantity "2.5" with
                            ' p6 left on the space before it.
                            Do While p6 >= 1
                                pNextS = Mid$(astr(p4), p6, 1)
                                Select Case pNextS
                                    Case "0" To "9", ".", ","
                                        pTmpMusi = pNextS & pTmpMusi
                                    ' "一" stands for quantity 1. p6 moves past it so the name
                                    ' leaves it out; "手間 一式" gives name "手間", unit "式", quantity
                                    ' 1.
                                    Case "一" : pTmpMusi = 1 : p6 = p6 - 1 : Exit Do
                                    Case " " : If Len(pTmpMusi) <> 0 Then Exit Do

                                    ' Any other character means the line cannot be parsed. The
                                    ' whole line becomes the name, with a blank unit and quantity
                                    ' 0.
                                    Case Else : p5 = "　" : pTmpMusi = "0" : p6 = Len(astr(p4)) : Exit Do
                                End Select
                                p6 = p6 - 1
                            Loop
                        End If
                        ' p6 marks where the name ends, so the name is everything to the left of
                        ' the parsed quantity.
                        tmpHName = Trim(Left(astr(p4), p6))
                        If tmpHName = "" Then
                            ShowError()
                        End If
                        If Len(p5) = 0 Or Len(p5) > 12 Then
                            ShowError()
                        End If

                        rRow = gdtHead.NewRow
                        rRow!ReportId = EnumReport.erepDaika2
                        rRow!ReportNo = tmpReportNo
                        rRow!LineNo = p4
                        rRow!PageNo = tmpPageNo + 1000      '代価に行き先変更の有り無しを保存
                        rRow!Musi = 0
                        rRow!hName = tmpHName
                        rRow!hStand = ""
                        rRow!hUnit = p5
                        rRow!Quantity1 = pTmpMusi
                        rRow!Quantity2 = 0
                        rRow!Price1 = 0
                        rRow!Price2 = 0
                        rRow!Total1 = 0
                        rRow!Total2 = 0
                        rRow!UserCode = tmpUserCode
                        rRow!UserCodeType = 0
                        gdtHead.Rows.Add(rRow)       ' これで追加
                    Next
                End If
            Next
        End If

        ' Blanks Temp1 on every row, including the rows just added, so later steps never see the
        ' breakdown text again.
        For i1 = 0 To gdtHead.Rows.Count - 1
            gdtHead.Rows(i1)!Temp1 = ""   '    代価に行き先変更の有り無しを消去
        Next

        ' On Error Resume Next allows the method to run on past failures. Any error still pending
        ' is reported once here and then cleared.
        If (Err.Number) <> 0 Then ShowError()
        If (Err.Number) <> 0 Then Err.Clear()

    End Sub

    ''' <summary>
    ''' Removes line breaks from multi-line specifications on rows that are not linked to a
    ''' breakdown, meaning UserCode 0 or UserCodeType 0.
    ''' </summary>
    Private Sub SetMdbStreamHeadSpecialOkayamasiDelTankaLine() ' 岡山市特殊、単価の行以降を空白とする
        On Error Resume Next

        Dim rsHead As DataRow()
        Dim i1 As Integer

        ' LEN(hStand)>1 skips empty and one-character specifications, which cannot contain a CR+LF
        ' pair.
        rsHead = gdtHead.Select("LEN(hStand)>1 AND (UserCode=0 OR UserCodeType=0)")
        If Not (rsHead Is Nothing) Then
            If rsHead.Length > 0 Then
                For i1 = 0 To rsHead.Length - 1
                    If InStr(rsHead(i1)!hStand, vbCrLf) > 0 Then
                        rsHead(i1)!hStand = DeleteCrLf(rsHead(i1)!hStand)
                    End If
                Next
            End If
        End If

        If (Err.Number) <> 0 Then ShowError()
        If (Err.Number) <> 0 Then Err.Clear()

    End Sub

    ''' <summary>
    ''' Links unlinked head-definition rows to existing breakdown reports by matching name,
    ''' specification and unit, then copies that report's UserCode and UserCodeType.
    ''' </summary>
    Private Sub SetMdbStreamHeadSpecialLinkUserCode() ' 岡山市特殊
        On Error Resume Next
        Dim i1 As Integer
        Dim i2 As Integer
        Dim Joken2 As String
        Dim tmpHD As String, tmpHU As String, tmpHN As String
        Dim rsTmp(), rsTmp2() As DataRow

        ' Clears the Temp3 scratch column on the header rows of higher reports before it is
        ' refilled below.
        For i1 = 0 To gdtHead.Rows.Count - 1
            If gdtHead.Rows(i1)!ReportId > EnumReport.erepUtiwake AndAlso gdtHead.Rows(i1)!LineNo = 0 Then
                gdtHead.Rows(i1)!Temp3 = ""
            End If
        Next

        ' Each LineNo 0 row of a report above HeadDef stores a normalized specification in Temp3:
        ' narrow-width, with line breaks and spaces removed.
        Joken2 = "ReportId>" & EnumReport.erepHeadDef & " AND LineNo=0"
        rsTmp = gdtHead.Select(Joken2)
        If Not (rsTmp Is Nothing) Then
            If rsTmp.Length > 0 Then
                For i1 = 0 To rsTmp.Length - 1 ' 工種以下にする元名称と単位設定
                    tmpHD = ThatsNull(rsTmp(i1)!hStand)
                    tmpHD = StrConv(tmpHD, vbNarrow)
                    tmpHD = DeleteCrLf(tmpHD)
                    tmpHD = ReplaceText(tmpHD, " ", "")
                    rsTmp(i1)!Temp3 = tmpHD
                Next
            End If
        Else
            ShowError()
            Exit Sub
        End If

        rsTmp2 = gdtHead.Select("ReportId=" & EnumReport.erepHeadDef & " AND " & "LEN(hName)>0")
        If rsTmp2 IsNot Nothing Then
            If rsTmp2.Length > 0 Then
                For i1 = 0 To rsTmp2.Length - 1
                    ' The candidate's specification is normalized the same way as Temp3, so a
                    ' match does not depend on width, line breaks or spacing. Name and unit must
                    ' match exactly.
                    If rsTmp2(i1)!UserCode = 0 Or rsTmp2(i1)!UserCodeType = 0 Then
                        tmpHN = rsTmp2(i1)!hName
                        tmpHD = ThatsNull(rsTmp2(i1)!hStand)
                        tmpHD = StrConv(tmpHD, vbNarrow)
                        tmpHD = DeleteCrLf(tmpHD)
                        tmpHD = ReplaceText(tmpHD, " ", "")
                        tmpHU = ThatsNull(rsTmp2(i1)!hUnit)
                        For i2 = 0 To rsTmp.Length - 1
                            If rsTmp(i2)!hName = tmpHN And rsTmp(i2)!Temp3 = tmpHD And rsTmp(i2)!hUnit = tmpHU Then
                                rsTmp2(i1)!UserCode = rsTmp(i2)!UserCode
                                rsTmp2(i1)!UserCodeType = rsTmp(i2)!UserCodeType
                                Exit For
                            End If
                        Next
                        ' When the name ends with its own unit, as in "型枠 m2" with unit "m2", the
                        ' name is cut to "型枠" and matched again. A match here also rewrites hName,
                        ' and it overrides any match from the first search.
                        If StrConv((Right(tmpHN, Len(tmpHU))), vbNarrow) = StrConv(tmpHU, vbNarrow) Then
                            tmpHN = Trim(Left(tmpHN, Len(tmpHN) - Len(tmpHU)))
                            For i2 = 0 To rsTmp.Length - 1
                                If rsTmp(i2)!hName = tmpHN And rsTmp(i2)!Temp3 = tmpHD And rsTmp(i2)!hUnit = tmpHU Then
                                    rsTmp2(i1)!hName = tmpHN
                                    rsTmp2(i1)!UserCode = rsTmp(i2)!UserCode
                                    rsTmp2(i1)!UserCodeType = rsTmp(i2)!UserCodeType
                                    Exit For
                                End If
                            Next
                        End If
                    End If
                Next
            End If
        Else
            ShowError()
            Exit Sub
        End If

        ' Temp3 is only needed inside this method, so it is blanked on every row before leaving.
        For i1 = 0 To gdtHead.Rows.Count - 1 ' 設定したユニコード、UserDef を空に
            gdtHead.Rows(i1)!Temp3 = ""
        Next

        If (Err.Number) <> 0 Then ShowError()
        If (Err.Number) <> 0 Then Err.Clear()

    End Sub

    ''' <summary>
    ''' Within each report of the target type, if the bottom detail line has no unit and quantity 0,
    ''' the quantities of all other detail lines are zeroed.
    ''' </summary>
    Private Sub SetMdbStreamHeadSpecialYamanasiSinrin(ByVal eTargetReport As EnumReport) ' 山梨県林道 数量をSelect
        On Error Resume Next
        Dim rsHead() As DataRow
        Dim i As Integer
        Dim i1 As Integer
        Dim blDel, blFlg As Boolean


        SetMdbStreamHeadMusiDel()
        ' 設定したUserCode順に数量等を消す(LineNo<>0)
        rsHead = gdtHead.Select("ReportId=" & eTargetReport & " AND ReportNo>-1", "ReportNo,LineNo DESC")
        ' The sort puts LineNo in descending order, so the first row of each ReportNo group is its
        ' highest line. blFlg marks that row.
        If rsHead IsNot Nothing Then
            If rsHead.Length > 0 Then
                i = -1
                blDel = False
                blFlg = False
                For i1 = 0 To rsHead.Length - 1
                    If i <> ThatsNullNum((rsHead(i1)!ReportNo)) Then
                        blFlg = True
                        blDel = False
                        i = ThatsNullNum((rsHead(i1)!ReportNo))
                    End If
                    If rsHead(i1)!LineNo = 0 Then
                        blDel = False
                    Else
                        If blDel = True Then rsHead(i1)!Quantity1 = 0
                    End If
                    ' blDel is evaluated only after the first row has been processed, so that row
                    ' itself is never zeroed.
                    If blFlg = True Then
                        blDel = (Len(ThatsNull((rsHead(i1)!hUnit))) = 0 And rsHead(i1)!Quantity1 = 0)
                        blFlg = False
                    End If
                Next
            End If
        End If

        If (Err.Number) <> 0 Then Err.Clear()

    End Sub

    ''' <summary>
    ''' Per report, folds its "単位当り" and "合計" marker rows into the header, divides detail quantities
    ''' by any "割戻: ÷" divisor, and then deletes the marker rows and every row below them.
    ''' </summary>
    Private Sub SetMdbStreamHeadSpecialYamanasiSinrin2(ByVal eTargetReport As EnumReport) ' 山梨県林道 数量行を消去
        On Error Resume Next
        Dim rsHead() As DataRow
        Dim t_i As Integer
        Dim i1 As Integer
        Dim st As String = ""
        Dim d_t As Decimal
        Dim d_c As Decimal
        Dim blFlg As Boolean

        ' The descending LineNo order means each report's marker rows, which sit below the
        ' details, are read before the detail lines above them and before the header.
        rsHead = gdtHead.Select("ReportId=" & eTargetReport & " AND ReportNo>-1", "ReportNo,LineNo DESC")
        If rsHead IsNot Nothing Then
            If rsHead.Length > 0 Then
                t_i = -1
                ' At each new ReportNo, the divisor d_c, header quantity d_t and unit st are
                ' reset, so values never carry over from one report to the next.
                For i1 = 0 To rsHead.Length - 1
                    If t_i <> ThatsNullNum((rsHead(i1)!ReportNo)) Then
                        d_c = 1
                        d_t = 1
                        st = ""
                        t_i = ThatsNullNum((rsHead(i1)!ReportNo))
                    End If

                    Select Case ThatsNull(rsHead(i1)!hName)
                        ' "単位当り" sets the header unit and a quantity of 1. A divisor read from
                        ' Outline1 replaces d_c, with a result of 0 treated as 1.
                        Case "単位当り"
                            d_t = 1
                            st = ThatsNull(rsHead(i1)!hUnit)
                            If ThatsNull(rsHead(i1)!Outline1) Like "割戻: ÷*" Then
                                d_c = GetNumInText(ThatsNull(rsHead(i1)!Outline1))
                                If d_c = 0 Then
                                    d_c = 1
                                End If
                            End If
                            Continue For
                        ' "合計" supplies the header quantity. If a unit is already set, it does so
                        ' only when its unit matches; with no unit yet, it also supplies the unit.
                        Case "合 計", "合計"
                            If st.Length = 0 Then
                                d_t = ThatsNullNum(rsHead(i1)!Quantity1)
                                st = ThatsNull(rsHead(i1)!hUnit)
                            Else
                                If st = ThatsNull(rsHead(i1)!hUnit) Then
                                    d_t = ThatsNullNum(rsHead(i1)!Quantity1)
                                End If
                            End If
                            Continue For
                    End Select

                    ' The header is read last in its group, so it gets the final unit and
                    ' quantity. If GetNumInText returns 10, a detail quantity of 25 becomes 2.5,
                    ' rounded to 4 places.
                    If ThatsNullNum(rsHead(i1)!LineNo) = 0 Then
                        If st.Length > 0 Then
                            rsHead(i1)!hUnit = st
                            rsHead(i1)!Quantity1 = d_t
                        End If
                    Else
                        If d_c <> 1 Then
                            rsHead(i1)!Quantity1 = Math.Round(ThatsNullNum(rsHead(i1)!Quantity1) / d_c, 4)
                        End If
                    End If
                Next

                ' Walking the array backwards gives ascending LineNo within each report. Once a
                ' marker row is reached, it and every higher line of that report are deleted.
                For i1 = rsHead.Length - 1 To 0 Step -1
                    If t_i <> ThatsNullNum((rsHead(i1)!ReportNo)) Then
                        blFlg = False
                        t_i = ThatsNullNum((rsHead(i1)!ReportNo))
                    End If

                    Select Case ThatsNull(rsHead(i1)!hName)
                        Case "単位当り", "合 計", "合計"
                            blFlg = True
                        Case Else
                    End Select
                    ' Deletion happens in this second pass so the first pass can read the marker
                    ' rows' values before they are removed.
                    If blFlg Then rsHead(i1).Delete()
                Next
            End If
        End If

        ' Unlike the Okayama routines, pending errors are cleared here without calling ShowError.
        If (Err.Number) <> 0 Then Err.Clear()

    End Sub

End Class
