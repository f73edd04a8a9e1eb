' Reworks the detail rows of one report in the shared header table `ModuleDataBase.gdtHead` into a
' two-level structure of header rows and breakdown rows. Each row carries Level0–Level3 and hName,
' which are either all blank (a continuation row) or not. A first backward pass folds each run of
' continuation rows into the nearest row above that has a level or name, and deletes the folded
' rows. A second pass re-selects the rows and appends Outline1 to hName. It then turns every row
' with blank levels and a name into a report-6 header, one breakdown line per name line, and a
' report-6 header for each breakdown line. Name, unit and quantity line lists are aligned first,
' using the position numbers carried after the ";sep;" marker.
Option Strict Off
Option Explicit On

Partial Friend Class ClassPdfDef

    '＜特殊＞国土交通省形式の明細を作業用DBに登録
    Private Sub SetMdbStreamHeadSpecialKokudokoutuusyou(ByVal eTargetReport As EnumReport, ByVal bConvertVal As Boolean)

        ' Any failing statement is skipped and execution continues with the next one; the error is
        ' cleared before returning, so the caller never sees it.
        On Error Resume Next

        Dim nHeadNo As Integer
        Dim nLevel0HeadNo As Integer
        Dim iLineNo As Integer
        Dim iQuantity As Integer
        Dim strHinmei() As String
        Dim strKikaku() As String
        Dim strTani() As String
        Dim strSuuryou() As String
        Dim stHinmei As String
        Dim stSuuryou As String
        Dim istHinmei As Integer
        Dim istTani As Integer
        Dim istSuuryou As Integer
        ' Carry-over buffer filled from continuation rows: slot 0 spec (hStand), slots 1–3 the
        ' Temp1–Temp3 texts, slot 4 unit, slot 5 quantity. It persists across loop iterations
        ' until a main row consumes it.
        Dim strFukuHead(5) As String
        Dim gdrHead As System.Data.DataRow
        ' Temp texts have the form "lines;sep;tail", where the tail holds one "number,number"
        ' entry per line.
        Dim strSep As String = ";sep;"
        ' Digit written after the comma in a folded row's tail entries. It starts at 9 and drops
        ' by one per folded row in a run.
        Dim iTabFlg As Integer = 9
        ' Snapshot array ordered by ReportNo then LineNo. Rows added to gdtHead later do not
        ' appear in it.
        Dim row() As System.Data.DataRow = ModuleDataBase.gdtHead.Select("ReportId=" & CInt(eTargetReport), "ReportNo,LineNo")
        Dim i As Integer
        Dim j As Integer
        Dim stinputstr() As String
        Dim instr1() As String
        Dim instr2() As String
        Dim stinputstr2() As String
        Dim strNaiyou As String
        Dim strHinmeiChk() As String
        Dim strTaniChk() As String
        Dim strSuuryouChk() As String
        Dim stTani As String
        Dim K As Integer
        Dim strWork1() As String
        Dim iKikakuGyouBetu() As Integer
        Dim strWork2() As String
        Dim iMin As Integer
        Dim jm As Integer
        Dim jk As Integer
        Dim iIdx As Integer
        Dim iGyou As Integer
        Dim iGyou2 As Integer

        '分類・名称が空白の行は上の行に統合する
        If Not row Is Nothing AndAlso row.Length > 0 Then

            ' Walking upward means the continuation rows below a main row are all buffered before
            ' that main row is reached.
            For i = row.Length - 1 To 0 Step -1
                ' A leading ";st;" marker is dropped from Temp1 before the text is merged or
                ' parsed.
                If ThatsNull(row(i).Item("Temp1")).Length > 0 Then
                    If ThatsNull(row(i).Item("Temp1")).StartsWith(";st;") Then
                        row(i).Item("Temp1") = ThatsNull(row(i).Item("Temp1")).Substring(4)
                    End If
                End If
                'レベル
                '分類欄と名称が完全な空白ならば追加行とする
                If ThatsNull(row(i).Item("Level0")).Length + ThatsNull(row(i).Item("Level1")).Length + ThatsNull(row(i).Item("Level2")).Length + ThatsNull(row(i).Item("Level3")).Length + ThatsNull(row(i).Item("hName")).Length = 0 Then
                    '内容が何もなければ何もしない
                    If ThatsNull(row(i).Item("hStand")).Length <= 0 AndAlso ThatsNull(row(i).Item("Temp1")).Length <= 0 AndAlso ThatsNull(row(i).Item("Temp2")).Length <= 0 AndAlso ThatsNull(row(i).Item("Temp3")).Length <= 0 Then
                        ' A continuation row with nothing to contribute is left in place, not
                        ' deleted.
                        Continue For
                    End If
                    '規格
                    strFukuHead(0) = ThatsNull(row(i).Item("hStand"))
                    '単位
                    If ThatsNull(row(i).Item("hUnit")) <> "" Then
                        ' Unit and nonzero quantity overwrite any value buffered from rows further
                        ' down, so the continuation row nearest the main row wins. The spec slot
                        ' above is also overwritten, not appended.
                        strFukuHead(4) = ThatsNull(row(i).Item("hUnit"))
                    End If
                    '数量
                    If ThatsNullNum(row(i).Item("Quantity1")) <> 0 Then
                        strFukuHead(5) = ThatsNull(row(i).Item("Quantity1"))
                    End If
                    ' Slots 1–3 map to Temp1–Temp3.
                    For j = 1 To 3
                        If ThatsNull(strFukuHead(j)) = "" Then
                            ' First contribution for this slot since the buffer was last emptied.
                            stinputstr = Split(ThatsNull(row(i).Item("Temp" & j.ToString())), strSep, -1, CompareMethod.Binary)
                            ' Pads the split to two elements, so a text without a separator has a
                            ' Nothing tail, which VB compares equal to "".
                            ReDim Preserve stinputstr(0 To 1)
                            strFukuHead(j) = stinputstr(0)
                            If stinputstr(1) <> "" Then
                                '末部分改行
                                stinputstr(1) = stinputstr(1).Substring(0, stinputstr(1).LastIndexOf(vbCr))
                                ' The tail is cut at its last CR and the current iTabFlg is put
                                ' after each comma. For example, "3,12" with iTabFlg 9 becomes
                                ' "3,912".
                                strFukuHead(j) &= strSep & stinputstr(1).Replace(",", "," & iTabFlg.ToString())
                            End If
                        Else
                            ' The buffer already holds text from rows below. This row sits above
                            ' them, so its lines go first.
                            instr1 = Split(ThatsNull(row(i).Item("Temp" & j.ToString())), strSep, -1, CompareMethod.Binary)
                            instr2 = Split(ThatsNull(strFukuHead(j)), strSep, -1, CompareMethod.Binary)
                            ReDim Preserve instr1(0 To 1)
                            ReDim Preserve instr2(0 To 1)
                            ' Head parts are joined with CRLF, current row first.
                            strFukuHead(j) = instr1(0) & vbCrLf & instr2(0)
                            ' If both tails exist, the current row's tagged tail precedes the
                            ' buffered tail. If only the buffered tail exists, it is kept as is.
                            If instr2(1) <> "" AndAlso instr1(1) <> "" Then
                                '末部分改行
                                instr1(1) = instr1(1).Substring(0, instr1(1).LastIndexOf(vbCr))
                                strFukuHead(j) &= strSep & instr1(1).Replace(",", "," & iTabFlg.ToString()) & vbCrLf & instr2(1)
                            ElseIf instr2(1) <> "" Then
                                strFukuHead(j) &= strSep & instr2(1)
                            End If
                        End If
                    Next
                    '統合した行は削除
                    row(i).Delete()
                    ' `Delete` only marks the row deleted; the snapshot still holds it, but the
                    ' later Select no longer returns it. The next folded row in the run gets the
                    ' next lower digit.
                    iTabFlg = iTabFlg - 1
                Else
                    '統合するデータがなければ何もしない
                    If ThatsNull(strFukuHead(0)) = "" AndAlso ThatsNull(strFukuHead(1)) = "" AndAlso ThatsNull(strFukuHead(2)) = "" AndAlso ThatsNull(strFukuHead(3)) = "" Then
                        ' Only slots 0–3 decide whether a merge happens.
                        Continue For
                    End If

                    ' Spec text is appended; unit and quantity below replace the row's own values.
                    row(i).Item("hStand") = row(i).Item("hStand") & strFukuHead(0)
                    '単位がある場合はそのまま置き換える
                    If strFukuHead(4) <> "" Then row(i).Item("hUnit") = strFukuHead(4)
                    '数量がある場合はそのまま置き換える
                    If strFukuHead(5) <> "" Then
                        ' Quantity is stored as a number converted from the buffered text.
                        row(i).Item("Quantity1") = ThatsNullNum(strFukuHead(5))
                    End If

                    '統合後は配列を初期化
                    strFukuHead(0) = ""
                    ' Slots 0, 4 and 5 are emptied here; slots 1–3 are emptied inside the loop
                    ' below.
                    strFukuHead(4) = ""
                    strFukuHead(5) = ""

                    For j = 1 To 3
                        If ThatsNull(row(i).Item("Temp" & j.ToString())) = "" Then
                            ' An empty Temp simply takes the buffered text, including its tagged
                            ' tail.
                            row(i).Item("Temp" & j.ToString()) = strFukuHead(j)
                        Else
                            '統合するデータ
                            stinputstr = Split(ThatsNull(strFukuHead(j)), strSep, -1, CompareMethod.Binary)
                            '行のデータ
                            stinputstr2 = Split(ThatsNull(row(i).Item("Temp" & j.ToString())), strSep, -1, CompareMethod.Binary)
                            ReDim Preserve stinputstr(0 To 1)
                            ReDim Preserve stinputstr2(0 To 1)
                            ' The row's own lines come first because the folded rows were below
                            ' it. Its own tail is not digit-tagged, so its numbers stay smaller
                            ' than the tagged ones.
                            row(i).Item("Temp" & j.ToString()) = stinputstr2(0) & vbCrLf & stinputstr(0)
                            ' The buffered tail is appended only when the row has a tail of its
                            ' own.
                            If stinputstr2(1) <> "" Then
                                '末部分改行
                                stinputstr2(1) = stinputstr2(1).Substring(0, stinputstr2(1).LastIndexOf(vbCr))
                                row(i).Item("Temp" & j.ToString()) &= strSep & stinputstr2(1) & vbCrLf & stinputstr(1)
                            End If
                        End If
                        ' After this loop the buffer is empty again, ready for the next run
                        ' further up.
                        strFukuHead(j) = ""
                    Next
                    ' The digit tag restarts at 9 for the next run of continuation rows.
                    iTabFlg = 9
                End If
            Next
        End If

        ' Selecting again drops the rows deleted above; Select returns current rows only.
        row = ModuleDataBase.gdtHead.Select("ReportId=" & CInt(eTargetReport), "ReportNo,LineNo")
        If Not row Is Nothing AndAlso row.Length > 0 Then
            'アウトラインを名称に結合
            For i = 0 To row.Length - 1
                If ThatsNull(row(i).Item("Outline1")).Length > 0 Then
                    ' For example, hName "Pipe" with Outline1 "DN50" becomes "Pipe DN50". Outline1
                    ' is then cleared so it is not appended twice.
                    row(i).Item("hName") = Trim(ThatsNull(row(i).Item("hName")) & " " & ThatsNull(row(i).Item("Outline1")))
                    row(i).Item("Outline1") = ""
                End If
            Next

            '分類が空白で名称がある行から内訳行を作成
            For i = 0 To row.Length - 1
                'レベル
                If ThatsNull(row(i).Item("Level0")).Length + ThatsNull(row(i).Item("Level1")).Length + ThatsNull(row(i).Item("Level2")).Length + ThatsNull(row(i).Item("Level3")).Length = 0 Then

                    ' Only rows with blank levels and a name become headers; rows with a level are
                    ' left untouched.
                    If ThatsNull(row(i).Item("hName")).Length > 0 Then

                        'インクリメント
                        nLevel0HeadNo = nLevel0HeadNo + 1
                        ' One counter numbers both headers and their breakdown lines. A header
                        ' takes the next value, and each breakdown line after it takes one more.
                        nHeadNo = nLevel0HeadNo

                        ' stHinmei and stSuuryou hold the tails of Temp1 and Temp3 for line
                        ' alignment. stTani is not reset here.
                        stHinmei = ""
                        stSuuryou = ""

                        '名称
                        strNaiyou = ThatsNull(row(i).Item("Temp1"))
                        If strNaiyou.Length > 0 Then
                            ' When the separator is present, the head part gives the lines and the
                            ' part after it is kept as the tail.
                            If strNaiyou.IndexOf(strSep) > -1 Then
                                strHinmeiChk = Split(strNaiyou, strSep, -1, CompareMethod.Binary)
                                strHinmei = Split(strHinmeiChk(0), vbCrLf, -1, CompareMethod.Binary)
                                stHinmei = strHinmeiChk(1)
                            Else
                                strHinmei = Split(strNaiyou, vbCrLf, -1, CompareMethod.Binary)
                            End If
                        Else
                            ' An empty field yields a one-element array holding Nothing. Index 0
                            ' then exists, and its length counts as 0.
                            strHinmei = New String(0) {}
                        End If

                        '単位
                        strNaiyou = ThatsNull(row(i).Item("Temp2"))
                        If strNaiyou.Length > 0 Then
                            If strNaiyou.IndexOf(strSep) > -1 Then
                                strTaniChk = Split(strNaiyou, strSep, -1, CompareMethod.Binary)
                                strTani = Split(strTaniChk(0), vbCrLf, -1, CompareMethod.Binary)
                                stTani = strTaniChk(1)
                            Else
                                strTani = Split(strNaiyou, vbCrLf, -1, CompareMethod.Binary)
                            End If
                        Else
                            strTani = New String(0) {}
                        End If

                        '数量
                        strNaiyou = ThatsNull(row(i).Item("Temp3"))
                        If strNaiyou.Length > 0 Then
                            If strNaiyou.IndexOf(strSep) > -1 Then
                                strSuuryouChk = Split(strNaiyou, strSep, -1, CompareMethod.Binary)
                                strSuuryou = Split(strSuuryouChk(0), vbCrLf, -1, CompareMethod.Binary)
                                stSuuryou = strSuuryouChk(1)
                            Else
                                strSuuryou = Split(strNaiyou, vbCrLf, -1, CompareMethod.Binary)
                            End If
                        Else
                            strSuuryou = New String(0) {}
                        End If

                        istHinmei = 0
                        istTani = 0
                        istSuuryou = 0
                        ' One spec slot per name line, so the two arrays can be shifted together
                        ' when lines are merged.
                        strKikaku = New String(strHinmei.Length - 1) {}
                        For K = 0 To strKikaku.Length - 1
                            strKikaku(K) = ""
                        Next

                        If Left(strHinmei(0), 1) = "＜" Then
                            iQuantity = Convert.ToInt32(ModulePdfProc.GetNumInText(strHinmei(0)))
                            istHinmei = istHinmei + 1
                        Else
                            ' Otherwise the header quantity is the row's Quantity1 when the first
                            ' quantity line is nonzero, or else 1.
                            If ThatsNullNum(strSuuryou(0)) <> 0 Then
                                iQuantity = CInt(row(i).Item("Quantity1"))
                            Else
                                iQuantity = 1
                            End If
                        End If

                        '名称と数量の行数が合わない場合は名称の行を調整
                        If strHinmei.Length - istHinmei <> strSuuryou.Length Then
                            ' The name lines excluding any "＜" line should match the quantity
                            ' lines one to one. With a name tail, lines are matched by the numbers
                            ' in the tails; without one, text markers are used.
                            If stHinmei.Length > 0 Then
                                strWork1 = Split(stHinmei, vbCrLf, -1, CompareMethod.Binary)
                                iKikakuGyouBetu = New Integer(strWork1.Length - 1) {}
                                strWork2 = Split(stSuuryou, vbCrLf, -1, CompareMethod.Binary)
                                ' Tracks the smallest number before the comma in the name tail. A
                                ' name line with a larger one is treated as continuing the line
                                ' above.
                                iMin = 99999
                                For K = 0 To strWork1.Length - 1
                                    ' Reads the part before the comma as an integer, defaulting to
                                    ' 0.
                                    iKikakuGyouBetu(K) = ModuleProc.ThatsNullInt(strWork1(K).Split(","c)(0), 0)
                                    If iMin > iKikakuGyouBetu(K) Then
                                        iMin = iKikakuGyouBetu(K)
                                    End If
                                    ' Keeps the number after the comma, used below as the line's
                                    ' position.
                                    strWork1(K) = strWork1(K).Split(","c)(1)
                                Next
                                For K = 0 To strWork2.Length - 1
                                    If strWork2(K).IndexOf(",") > -1 Then
                                        ' Quantity tail entries without a comma get position "0".
                                        strWork2(K) = strWork2(K).Split(","c)(1)
                                    Else
                                        strWork2(K) = "0"
                                    End If
                                Next
                                ' Runs from the bottom so that removing a line does not shift the
                                ' indexes still to be visited.
                                For jm = strHinmei.Length - 1 To istHinmei Step -1
                                    iGyou = CInt(strWork1(jm))
                                    For jk = 0 To strWork2.Length - 1
                                        iGyou2 = CInt(strWork2(jk))
                                        ' Finds the first quantity position not below the name
                                        ' line's position. If none is, jk ends past the end and
                                        ' iGyou2 keeps the last position.
                                        If CInt(strWork2(jk)) >= iGyou Then
                                            Exit For
                                        End If
                                    Next
                                    If Math.Abs(iGyou - iGyou2) > 2 Then
                                        If strHinmei(jm).Trim().StartsWith("【") Then
                                            '単位と数量に空行を挿入
                                            ReDim Preserve strTani(strTani.Length)
                                            ReDim Preserve strSuuryou(strSuuryou.Length)
                                            ReDim Preserve strWork2(strWork2.Length)
                                            ' Shifts entries from jk onward down one slot; when jk
                                            ' is past the old end, the new slot is simply the
                                            ' last.
                                            For iIdx = strTani.Length - 1 To jk + 1 Step -1
                                                strTani(iIdx) = strTani(iIdx - 1)
                                            Next
                                            strTani(jk) = "　"
                                            For iIdx = strSuuryou.Length - 1 To jk + 1 Step -1
                                                strSuuryou(iIdx) = strSuuryou(iIdx - 1)
                                            Next
                                            strSuuryou(jk) = "0"
                                            For iIdx = strWork2.Length - 1 To jk + 1 Step -1
                                                strWork2(iIdx) = strWork2(iIdx - 1)
                                            Next
                                            strWork2(jk) = CStr(iGyou)
                                        ElseIf strHinmei(jm).StartsWith("　") OrElse iKikakuGyouBetu(jm) <> iMin Then
                                            If jm > istHinmei Then
                                                '前の行の規格に移動
                                                strKikaku(jm - 1) = strHinmei(jm).TrimStart() & strKikaku(jm)
                                                For iIdx = jm + 1 To strHinmei.Length - 1
                                                    strHinmei(iIdx - 1) = strHinmei(iIdx)
                                                    strKikaku(iIdx - 1) = strKikaku(iIdx)
                                                Next
                                                ' Both arrays shrink together so name and spec
                                                ' indexes stay aligned.
                                                ReDim Preserve strHinmei(strHinmei.Length - 2)
                                                ReDim Preserve strKikaku(strKikaku.Length - 2)
                                            End If
                                        ElseIf jm < strHinmei.Length - 1 Then
                                            '次の行の名称に結合
                                            strHinmei(jm + 1) = strHinmei(jm) & strHinmei(jm + 1)
                                            ' Any other unmatched line, unless it is the last, is
                                            ' prefixed onto the next name line, and the arrays
                                            ' close the gap.
                                            For iIdx = jm + 1 To strHinmei.Length - 1
                                                strHinmei(iIdx - 1) = strHinmei(iIdx)
                                                strKikaku(iIdx - 1) = strKikaku(iIdx)
                                            Next
                                            ReDim Preserve strHinmei(strHinmei.Length - 2)
                                            ReDim Preserve strKikaku(strKikaku.Length - 2)
                                        End If
                                    End If
                                Next
                            Else
                                ' Without a name tail, lines containing ";" are folded into the
                                ' spec of the line above. The loop visits every line once the
                                ' counts differ, not stopping when they match.
                                If strHinmei.Length - istHinmei <> strSuuryou.Length Then
                                    For jm = strHinmei.Length - 1 To istHinmei + 1 Step -1
                                        If strHinmei(jm).IndexOf(";"c) > -1 Then
                                            strKikaku(jm - 1) = strHinmei(jm) & strKikaku(jm)
                                            For iIdx = jm + 1 To strHinmei.Length - 1
                                                strHinmei(iIdx - 1) = strHinmei(iIdx)
                                                strKikaku(iIdx - 1) = strKikaku(iIdx)
                                            Next
                                            ReDim Preserve strHinmei(strHinmei.Length - 2)
                                            ReDim Preserve strKikaku(strKikaku.Length - 2)
                                        End If
                                    Next
                                End If
                                ' If the counts still differ, lines containing a half-width space
                                ' are folded the same way.
                                If strHinmei.Length - istHinmei <> strSuuryou.Length Then
                                    For jm = strHinmei.Length - 1 To istHinmei + 1 Step -1
                                        If strHinmei(jm).IndexOf(" "c) > -1 Then
                                            strKikaku(jm - 1) = strHinmei(jm) & strKikaku(jm)
                                            For iIdx = jm + 1 To strHinmei.Length - 1
                                                strHinmei(iIdx - 1) = strHinmei(iIdx)
                                                strKikaku(iIdx - 1) = strKikaku(iIdx)
                                            Next
                                            ReDim Preserve strHinmei(strHinmei.Length - 2)
                                            ReDim Preserve strKikaku(strKikaku.Length - 2)
                                        End If
                                    Next
                                End If
                            End If
                        End If

                        ' The source row is tagged with its header number and its Temp fields are
                        ' cleared, since their content now lives in the new rows.
                        row(i).Item("UserCode") = nHeadNo
                        row(i).Item("UserCodeType") = 6
                        row(i).Item("Temp1") = ""
                        row(i).Item("Temp2") = ""
                        row(i).Item("Temp3") = ""

                        'ヘッダー行を登録
                        gdrHead = ModuleDataBase.gdtHead.NewRow()
                        ' The header row is added under report 6 with LineNo 0, and its ReportNo
                        ' equals its own number.
                        gdrHead.Item("ReportId") = 6
                        gdrHead.Item("ReportNo") = nHeadNo
                        gdrHead.Item("PageNo") = 0
                        gdrHead.Item("LineNo") = 0
                        gdrHead.Item("Musi") = 0
                        gdrHead.Item("hName") = row(i).Item("hName")
                        gdrHead.Item("hStand") = row(i).Item("hStand")
                        gdrHead.Item("hUnit") = row(i).Item("hUnit")
                        gdrHead.Item("Quantity1") = iQuantity
                        gdrHead.Item("Quantity2") = 0
                        gdrHead.Item("Price1") = 0
                        gdrHead.Item("Price2") = 0
                        gdrHead.Item("Total1") = 0
                        gdrHead.Item("Total2") = 0
                        gdrHead.Item("UserCode") = nHeadNo
                        gdrHead.Item("UserCodeType") = 6
                        ModuleDataBase.gdtHead.Rows.Add(gdrHead)

                        '内訳行を登録
                        If Len(strHinmei(istHinmei)) > 0 Then
                            ' Runs only when the first breakdown name is non-empty. Breakdown
                            ' lines are numbered 1, 2, … under the header.
                            iLineNo = 1
                            ' The name, unit and quantity indexes all advance together, even on
                            ' empty name lines, so units and quantities stay paired by position.
                            Do While istHinmei <= UBound(strHinmei)
                                If Len(strHinmei(istHinmei)) > 0 Then
                                    ' Each breakdown line takes the next number. For example,
                                    ' header 1 with two lines gives lines coded 2 and 3, and the
                                    ' next header becomes 4.
                                    nLevel0HeadNo = nLevel0HeadNo + 1
                                    gdrHead = ModuleDataBase.gdtHead.NewRow()
                                    gdrHead.Item("ReportId") = 6
                                    gdrHead.Item("ReportNo") = nHeadNo
                                    gdrHead.Item("LineNo") = iLineNo
                                    gdrHead.Item("PageNo") = 0
                                    gdrHead.Item("Musi") = 0
                                    gdrHead.Item("hName") = strHinmei(istHinmei)
                                    gdrHead.Item("hStand") = ThatsNull(strKikaku(istHinmei))
                                    ' Missing units become "・" and missing quantities 0.
                                    If istTani <= UBound(strTani) Then
                                        gdrHead.Item("hUnit") = strTani(istTani)
                                    Else
                                        gdrHead.Item("hUnit") = "・"
                                    End If
                                    If istSuuryou <= UBound(strSuuryou) Then
                                        gdrHead.Item("Quantity1") = ThatsNullNum(strSuuryou(istSuuryou))
                                    Else
                                        gdrHead.Item("Quantity1") = 0
                                    End If
                                    gdrHead.Item("Quantity2") = 0
                                    gdrHead.Item("Price1") = 0
                                    gdrHead.Item("Price2") = 0
                                    gdrHead.Item("Total1") = 0
                                    gdrHead.Item("Total2") = 0
                                    ' UserCode links the breakdown line to its own header added
                                    ' next.
                                    gdrHead.Item("UserCode") = nLevel0HeadNo
                                    gdrHead.Item("UserCodeType") = 6
                                    ModuleDataBase.gdtHead.Rows.Add(gdrHead)
                                    iLineNo = iLineNo + 1

                                    '内訳のヘッダー行を登録
                                    gdrHead = ModuleDataBase.gdtHead.NewRow()
                                    gdrHead.Item("ReportId") = 6
                                    ' Each breakdown line is also a report-6 header, with ReportNo
                                    ' equal to its code and quantity 1.
                                    gdrHead.Item("ReportNo") = nLevel0HeadNo
                                    gdrHead.Item("LineNo") = 0
                                    gdrHead.Item("PageNo") = 0
                                    gdrHead.Item("Musi") = 0
                                    gdrHead.Item("hName") = strHinmei(istHinmei)
                                    gdrHead.Item("hStand") = ThatsNull(strKikaku(istHinmei))
                                    If istTani <= UBound(strTani) Then
                                        gdrHead.Item("hUnit") = strTani(istTani)
                                    Else
                                        gdrHead.Item("hUnit") = "・"
                                    End If
                                    gdrHead.Item("Quantity1") = 1
                                    gdrHead.Item("Quantity2") = 0
                                    gdrHead.Item("Price1") = 0
                                    gdrHead.Item("Price2") = 0
                                    gdrHead.Item("Total1") = 0
                                    gdrHead.Item("Total2") = 0
                                    gdrHead.Item("UserCode") = nLevel0HeadNo
                                    gdrHead.Item("UserCodeType") = 6
                                    ' When conversion is on, a spec with both ";" and "=" is
                                    ' marked as a package, and its ";"-separated parts are stored
                                    ' as lines in Temp2.
                                    If bConvertVal Then
                                        If ThatsNull(strKikaku(istHinmei)).IndexOf(";") > -1 Then
                                            If ThatsNull(strKikaku(istHinmei)).IndexOf("=") > -1 Then
                                                gdrHead.Item("Temp2") = ThatsNull(strKikaku(istHinmei)).Replace(";", vbCrLf)
                                                gdrHead.Item("IsPackage") = True
                                            End If
                                        End If
                                    End If
                                    ModuleDataBase.gdtHead.Rows.Add(gdrHead)
                                End If
                                ' Empty name lines still consume their unit and quantity entries.
                                istHinmei = istHinmei + 1
                                istTani = istTani + 1
                                istSuuryou = istSuuryou + 1
                            Loop
                        End If
                    End If
                End If
            Next
        End If

        ' Discards any error skipped by On Error Resume Next.
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub


End Class
