' Scans each report's text-showing objects page by page, in page, Y, X and object order, and uses
' CalcStack rules to find head and body start/end base points. Each completed range goes to
' SetMdbStreamTjToMdbStreamHeadDetail together with the "Musi" tracking arrays, which are shared
' across all reports for the whole run. Before the scan, one UserCodeFormat header row is added
' for each report that defines that rule, and only those reports advance the progress value. Base
' points below the configured page bottom carry over to the next page's top. Pending points are
' flushed on a page change and at the end of each report, and after that a fixed chain of header
' passes runs.
Option Strict Off
Option Explicit On

Partial Friend Class ClassPdfDef

    '''<summary>
    ''' 変換基本情報を作成
    ''' </summary>
    Friend Sub SetMdbStreamTjToMdbStreamHead()

        ' Any runtime error moves execution on to the next statement instead of leaving the
        ' routine. For example, a failing CDec leaves its target variable unchanged and scanning
        ' continues.
        On Error Resume Next
        Dim c As Integer
        Dim bPageChg As Boolean
        Dim v1 As Object
        Dim lBasePointCntMax As Integer
        Dim dRowHeight As Decimal
        Dim lBasePageCon As Integer
        Dim eRep As EnumReport
        Dim eCol As EnumCol
        Dim sText As String
        Dim p1 As Decimal
        Dim p2 As Decimal
        Dim p3 As Decimal
        Dim bMusiEndFlg As Boolean
        Dim s1 As String
        ' Base-point slots are indexed 0 = head start, 1 = head end, 2 = body start, 3 = body end,
        ' matching the section/column pairs set below. Every loop here touches only indexes 0 to
        ' 3.
        Dim eBasePoint(4) As EnumSection
        Dim eBasePointCol(4) As EnumCol
        Dim gbSaveBasePoint(4) As Boolean
        Dim i1 As Integer
        Dim i2 As Integer
        Dim dBasePageTop As Decimal
        Dim dBasePageBottom As Decimal
        ' -999 is used throughout as the "not set" sentinel. The TextY2 slots hold carry-over Y
        ' positions for the next page when a base point falls below the page bottom.
        Dim dSaveBasePointTextY2(4) As Decimal
        Dim dBasePointSa1 As Decimal
        Dim dBasePointSa2 As Decimal
        Dim sSaveBasePointTextAfter(4) As String
        Dim sSaveBasePointText(4) As String
        Dim dSaveBasePointTextY1(4) As Decimal
        Dim dSavePoint(4) As Decimal
        Dim dSaveBasePointLine(4) As Decimal
        Dim dSaveBasePointUpperStand(4) As Decimal
        Dim dSaveBasePointUnderStand(4) As Decimal
        ' These Musi arrays are created once and passed to every detail call for all reports, so
        ' their contents flow from one report to the next.
        Dim sMusiBefore(54) As String
        Dim sMusiBeforeAfter(54) As String
        Dim sMusiBeforeY1(54) As String
        Dim dMusiBeforeY2(54) As Decimal
        Dim vMusiBeforeObjIndex(54)
        Dim dMusiBeforeY2No1(54) As Decimal
        Dim dMusiBeforeY2No2(54) As Decimal

        ' Reused to hold the split result of a comma-separated CalcStack value; it is erased after
        ' each use.
        Dim sTjText() As String
        Dim dTjValue As Decimal
        Dim lProg1 As Integer
        Dim lProgBefore As Integer
        Dim lProg As Integer
        Dim lNo As Integer
        Dim lOldNo As Integer
        Dim iCnt As Integer
        Dim sRepId As String = ""
        Dim sMusiBeforeAfter2(54) As String

        Dim PageNoTmp As Integer
        Dim lGyoCnt As Integer
        Dim drNew As DataRow
        Dim drHead() As DataRow
        Dim pENo As Integer

        '進捗状況を更新
        gclsPdf.RaiseEventProgress("設計書ファイルを変換中...", "4/4", 0)

        eBasePoint(0) = EnumSection.esecHeadInfo
        eBasePoint(1) = EnumSection.esecHeadInfo
        eBasePoint(2) = EnumSection.esecBodyInfo
        eBasePoint(3) = EnumSection.esecBodyInfo
        eBasePointCol(0) = EnumCol.ecolBasePointStart
        eBasePointCol(1) = EnumCol.ecolBasePointEnd
        eBasePointCol(2) = EnumCol.ecolBasePointStart
        eBasePointCol(3) = EnumCol.ecolBasePointEnd

        ' Each string buffer is blanked, so the concatenations below start from an empty string
        ' rather than Nothing.
        For i As Integer = 0 To sSaveBasePointTextAfter.Length - 1
            sSaveBasePointTextAfter(i) = ""
        Next

        For i As Integer = 0 To sSaveBasePointText.Length - 1
            sSaveBasePointText(i) = ""
        Next

        For i As Integer = 0 To sMusiBefore.Length - 1
            sMusiBefore(i) = ""
        Next

        For i As Integer = 0 To sMusiBeforeAfter.Length - 1
            sMusiBeforeAfter(i) = ""
            sMusiBeforeY1(i) = ""
        Next

        For i As Integer = 0 To sMusiBeforeAfter2.Length - 1
            sMusiBeforeAfter2(i) = ""
        Next

        ' First pass: a report gets a header row only when its UserCodeFormat rule yields a value.
        ' Numeric keys are set to -1 and amounts to 0.
        For eRep = EnumReport.erepInfo To EnumReport.erepDaicho
            v1 = CalcStack(mtJokenValue, eRep, EnumSection.esecReport, EnumCol.ecolUserCodeFormat)
            If IsNothing(v1) = False Then
                drNew = gdtHead.NewRow
                With drNew
                    '管理コード
                    .Item("ReportId") = eRep
                    '帳票番号
                    .Item("ReportNo") = -1
                    'ﾗｲﾝNo
                    .Item("LineNo") = -1
                    '頁番号
                    .Item("PageNo") = -1
                    .Item("Musi") = 0
                    '処理行区分
                    .Item("Level3") = "UserCodeFormat"
                    '処理名
                    .Item("hName") = v1
                    .Item("Musi") = 0
                    .Item("BodyDelimiter") = 0
                    .Item("Quantity1") = 0
                    .Item("Quantity2") = 0
                    .Item("Price1") = 0
                    .Item("Price2") = 0
                    .Item("Total1") = 0
                    .Item("Total2") = 0
                    .Item("UserCode") = 0
                    .Item("UserCodeType") = 0
                End With
                '基本情報に追加
                gdtHead.Rows.Add(drNew)
                lProg1 = lProg1 + 1
                ' Ids are wrapped in commas, for example ",1,,3,", so the later IndexOf(",1,")
                ' cannot falsely match an id such as 11.
                sRepId = sRepId & "," & eRep & ","
            End If
        Next eRep

        ' The Y2 trackers start at -999 for every column enum value in this range. Unlike the
        ' per-report state, they are set only this once.
        For eCol = EnumCol.ecolNone To EnumCol.ecolUserCodePrice
            dMusiBeforeY2No1(eCol) = -999
            dMusiBeforeY2No2(eCol) = -999
            dMusiBeforeY2(eCol) = -999
        Next eCol

        ' Upper/under stand positions and first-line Y are initialised once for the whole run.
        ' Apart from this, they are reset only after a completed body range.
        For i1 = 0 To 3
            dSaveBasePointUpperStand(i1) = -999
            dSaveBasePointUnderStand(i1) = -999
            dSaveBasePointTextY1(i1) = -999
        Next i1

        bMusiEndFlg = False

        lProgBefore = 0
        ' Each user-code report gets an equal share of 80 progress points. For example, with 3
        ' reports, 80/3 - 0.5 = 26.17, which stores as 26 in the Integer. With none, the share
        ' defaults to 80.
        If lProg1 > 0 Then
            lProg = 80 / lProg1 - 0.5
        Else
            lProg = 80
        End If
        lNo = -1

        For eRep = EnumReport.erepInfo To EnumReport.erepDaicho

            ' c holds the page of the last non-empty text, so starting at 0 makes the first text
            ' of each report count as a page change.
            c = 0
            lBasePageCon = 0

            ' Each report starts with no armed base points and no pending carry-overs.
            For i1 = 0 To 3
                gbSaveBasePoint(i1) = False
                dSavePoint(i1) = -999
                dSaveBasePointLine(i1) = -999
                dSaveBasePointTextY2(i1) = -999
            Next i1

            '基本点数のMaxを求める
            lBasePointCntMax = CalcStack(mtJokenValue, eRep, EnumSection.esecReport, EnumCol.ecolBasePointCntMax)

            '行の高さを求める
            dRowHeight = CalcStack(mtJokenValue, eRep, EnumSection.esecBodyInfo, EnumCol.ecolRowHeight)

            ' If the page-bounds rule gives no value, top and bottom stay at -999. All bottom
            ' clamping and carry-over logic is then skipped, because each test requires the bottom
            ' to differ from -999.
            dBasePageTop = -999
            dBasePageBottom = -999

            v1 = CalcStack(mtJokenValue, eRep, EnumSection.esecReport, EnumCol.ecolBasePageCon)
            If IsNothing(v1) = False Then
                sTjText = Split(CStr(v1), ",")
                ' The value is read as "top,bottom". When CheckArray accepts the split, field 0
                ' becomes the page top and field 1 the page bottom.
                If CheckArray(sTjText, 1, True) = True Then
                    dBasePageTop = CDec(sTjText(0))
                    dBasePageBottom = CDec(sTjText(1))
                End If
                Erase sTjText
            End If

            ' Tj/TJ are the PDF text-showing operators, and S/F are stroke and fill. The text rows
            ' drive the scan, while the line objects are passed along for row and line analysis.
            drHead = gdtTj.Select("ReportId=" & eRep & " AND (Operator='Tj' OR Operator='TJ')", "PageNo,Y1,X1,ObjOrder")
            Dim TjObj() As DataRow
            TjObj = gdtTj.Select("ReportId=" & eRep & " AND (Operator='S' OR Operator='F')", "PageNo,Y1,X1,ObjOrder")

            If Not drHead Is Nothing Then
                If drHead.Length > 0 Then
                    '該当データがあった場合

                    For pENo = 0 To drHead.Length - 1
                        'データを取得
                        sText = drHead(pENo).Item("Text")
                        p1 = drHead(pENo).Item("X1")
                        p2 = drHead(pENo).Item("Y1")
                        p3 = drHead(pENo).Item("Tfs")

                        'ページ番号を取得
                        PageNoTmp = drHead(pENo).Item("PageNo")

                        ' iCnt is the report's total text count, used as the denominator for
                        ' progress within the report.
                        iCnt = drHead.Length
                        ' Empty texts are skipped entirely and do not update c, so they can
                        ' neither trigger nor mark a page change.
                        If Len(sText) > 0 Then
                            'ページが変更わったときは基本点情報をクリアする。
                            bPageChg = Not (c = PageNoTmp)
                            If bPageChg Then
                                ' On a page change, a range still open from the previous page is
                                ' flushed first. Its end lines are clamped to the page bottom so
                                ' the range stops at the old page.
                                If gbSaveBasePoint(0) = True Or gbSaveBasePoint(2) = True Then
                                    If dSaveBasePointLine(1) > dBasePageBottom And dBasePageBottom <> -999 Then
                                        dSaveBasePointLine(1) = dBasePageBottom
                                    End If
                                    If dSaveBasePointLine(3) > dBasePageBottom And dBasePageBottom <> -999 Then
                                        dSaveBasePointLine(3) = dBasePageBottom
                                    End If

                                    ' PageNoTmp - (PageNoTmp - c) equals c, so the flush is filed
                                    ' under the previous page. For example, if c = 3 and the new
                                    ' page is 4, page 3 is passed, with both offset arguments set
                                    ' to 0.
                                    Call SetMdbStreamTjToMdbStreamHeadDetail(eRep, PageNoTmp - (PageNoTmp - c), _
                                                                        dSavePoint, _
                                                                        dSaveBasePointLine, _
                                                                        gbSaveBasePoint, _
                                                                        0, _
                                                                        0, _
                                                                        dRowHeight, _
                                                                        lGyoCnt, _
                                                                        lBasePageCon, _
                                                                        vMusiBeforeObjIndex, _
                                                                        sMusiBefore, _
                                                                        dMusiBeforeY2No1, _
                                                                        dMusiBeforeY2No2, _
                                                                        bMusiEndFlg, _
                                                                        sMusiBeforeAfter2, _
                                                                        sMusiBeforeAfter, _
                                                                        dMusiBeforeY2, _
                                                                        sMusiBeforeY1, _
                                                                        drHead, _
                                                                        TjObj)

                                    ' If a body range was open but no carry-over was recorded for
                                    ' it and the page top is known, the body start continues at
                                    ' the top of the new page. Its body end is dropped.
                                    If gbSaveBasePoint(2) = True And dSaveBasePointTextY2(2) = -999 And _
                                        dBasePageTop <> -999 Then
                                        dSaveBasePointTextY2(2) = dBasePageTop
                                        gbSaveBasePoint(3) = False
                                    End If

                                    ' Slots with a carry-over are re-armed at the carried Y on the
                                    ' new page, and their carry-over is consumed. Slots without
                                    ' one are cleared.
                                    For i1 = 0 To 3
                                        If dSaveBasePointTextY2(i1) = -999 Then
                                            gbSaveBasePoint(i1) = False
                                            dSavePoint(i1) = -999
                                            dSaveBasePointLine(i1) = -999
                                        Else
                                            gbSaveBasePoint(i1) = True
                                            dSaveBasePointLine(i1) = dSaveBasePointTextY2(i1)
                                            dSaveBasePointTextY2(i1) = -999
                                        End If
                                    Next
                                End If

                                ' Head carry-overs never survive past one page change. These two
                                ' lines cover the case where no range was open and the loop above
                                ' did not run.
                                dSaveBasePointTextY2(0) = -999
                                dSaveBasePointTextY2(1) = -999

                                ' The row counter restarts on every page, so the base-point search
                                ' below can resume on each new page.
                                lGyoCnt = 0
                                ' When line capture or line output is on, the body row-analysis
                                ' rule is evaluated with the body-start line. A non-empty result
                                ' is handed to InitRowFromHorizontalLine for the new page along
                                ' with the stroke/fill objects.
                                If gbInitValueGetLine = True Or gbOutputLine = True Then
                                    s1 = CalcStack(mtJokenValue, eRep, EnumSection.esecBodyInfo, EnumCol.ecolRowAnalyzeHLineX, , , , , , , , , , , , -1, dSaveBasePointLine(2))
                                    If ThatsNull(s1).Length > 0 Then
                                        Call InitRowFromHorizontalLine(s1, 0, 9999, eRep, PageNoTmp, TjObj)
                                    End If
                                End If

                                If sRepId.IndexOf("," & eRep & ",") > -1 Then
                                    ' Progress inside a report is interpolated over its share. For
                                    ' example, with a previous total of 26, a share of 26, 100
                                    ' texts and index 50, the value is 26 + CInt(12.5), which is
                                    ' 26 + 12 = 38 under banker's rounding. An event is raised
                                    ' only when this value changes.
                                    lNo = lProgBefore + CInt(lProg / iCnt * pENo - 0.5)
                                    If lNo <> lOldNo Then
                                        '進捗状況を更新
                                        gclsPdf.RaiseEventProgress("設計書ファイルを変換中...", "4/4", lNo)
                                        lOldNo = lNo
                                    End If
                                End If

                            End If
                            ' Base points are searched only while the page's row count is below
                            ' the report's maximum from the BasePointCntMax rule.
                            If lGyoCnt < lBasePointCntMax Then
                                For i1 = 0 To 3
                                    ' Each slot's rule is evaluated against the current text, its
                                    ' position and font size. The rule also receives the slot's
                                    ' accumulated text, its first-line Y and its stand limits, so
                                    ' a marker split across several text objects can still be
                                    ' recognised.
                                    v1 = CalcStack(mtJokenValue, eRep, eBasePoint(i1), eBasePointCol(i1), sSaveBasePointTextAfter(i1), , _
                                                    dSaveBasePointUpperStand(i1), dSaveBasePointUnderStand(i1), , , _
                                                    sText, p1, p2, p3, , dRowHeight, , _
                                                    sSaveBasePointText(i1), dSaveBasePointTextY1(i1), PageNoTmp)

                                    If IsNothing(v1) = False Then
                                        sTjText = Split(CStr(v1), ",")
                                        ' A recognised pair gives the base point from field 0 and
                                        ' the line Y from field 1. An unrecognised value means the
                                        ' text only adds to the slot's pending context.
                                        If CheckArray(sTjText, 1, True) = True Then
                                            dTjValue = ThatsNullNum(sTjText(1))
                                            Select Case i1
                                                ' A new start point invalidates its own slot and
                                                ' every later slot. Head start clears slots 0 to 3,
                                                ' while body start clears only 2 and 3, so the head
                                                ' range survives.
                                                Case 0, 2
                                                    For i2 = i1 To 3
                                                        gbSaveBasePoint(i2) = False
                                                        dSavePoint(i2) = -999
                                                        dSaveBasePointLine(i2) = -999
                                                        dSaveBasePointTextY2(i2) = -999
                                                    Next
                                            End Select
                                            '開始座標があった場合は保存する。
                                            gbSaveBasePoint(i1) = True
                                            dSavePoint(i1) = CDec(sTjText(0))
                                            dSaveBasePointLine(i1) = dTjValue
                                            sSaveBasePointTextAfter(i1) = ""
                                            ' When the line lies below the page bottom, the
                                            ' overflow is moved onto the next page's top. For
                                            ' example, with top 100, bottom 700 and a line at 730,
                                            ' the carry-over is 730 - 700 + 100 = 130.
                                            If dTjValue > dBasePageBottom And dBasePageBottom <> -999 Then
                                                Select Case i1
                                                    Case 0
                                                        dSaveBasePointTextY2(0) = dTjValue - dBasePageBottom + dBasePageTop
                                                        ' Sa1 records the overflow: for head start it is the
                                                        ' amount below the bottom, and for head end it is
                                                        ' the distance from head start to the bottom. Both
                                                        ' Sa values are used only by the completed-range
                                                        ' call.
                                                        dBasePointSa1 = dTjValue - dBasePageBottom
                                                    Case 1
                                                        ' An end that overflows while its start has no
                                                        ' carry-over makes the start resume at the page top.
                                                        ' This keeps the pair consistent on the next page.
                                                        If dSaveBasePointTextY2(0) = -999 Then
                                                            dSaveBasePointTextY2(0) = dBasePageTop
                                                        End If
                                                        dSaveBasePointTextY2(1) = dTjValue - dBasePageBottom + dBasePageTop
                                                        dBasePointSa1 = dBasePageBottom - dSaveBasePointLine(0)
                                                    Case 2
                                                        dSaveBasePointTextY2(2) = dTjValue - dBasePageBottom + dBasePageTop
                                                    Case 3
                                                        If dSaveBasePointTextY2(2) = -999 Then
                                                            dSaveBasePointTextY2(2) = dBasePageTop
                                                        End If
                                                        dSaveBasePointTextY2(3) = dTjValue - dBasePageBottom + dBasePageTop
                                                        dBasePointSa2 = dBasePageBottom - dSaveBasePointLine(2)
                                                End Select
                                            End If
                                        Else
                                            ' All texts are appended in full, while the display
                                            ' text inserts a vbCrLf whenever Y changes. For
                                            ' example, "A" and "B" at Y 100 followed by "C" at Y
                                            ' 112 give "AB" then a new line with "C".
                                            sSaveBasePointTextAfter(i1) = sSaveBasePointTextAfter(i1) & sText

                                            '複数行への対応
                                            If p2 = dSaveBasePointTextY1(i1) Or _
                                                    dSaveBasePointTextY1(i1) = -999 Then
                                                sSaveBasePointText(i1) = sSaveBasePointText(i1) & sText
                                            Else
                                                '２行目か３行目
                                                sSaveBasePointText(i1) = sSaveBasePointText(i1) & vbCrLf & sText
                                            End If
                                            dSaveBasePointTextY1(i1) = p2
                                        End If
                                        Erase sTjText
                                    End If
                                Next i1

                            End If

                            '一式開始行且つ、一式終了行が見つかった場合
                            If gbSaveBasePoint(2) = True AndAlso gbSaveBasePoint(3) = True Then
                                If dSaveBasePointLine(1) > dBasePageBottom And dBasePageBottom <> -999 Then
                                    dSaveBasePointLine(1) = dBasePageBottom
                                End If
                                If dSaveBasePointLine(3) > dBasePageBottom AndAlso dBasePageBottom <> -999 Then
                                    dSaveBasePointLine(3) = dBasePageBottom
                                End If

                                Call SetMdbStreamTjToMdbStreamHeadDetail(eRep, PageNoTmp, _
                                                                        dSavePoint, _
                                                                        dSaveBasePointLine, _
                                                                        gbSaveBasePoint, _
                                                                        dBasePointSa1, _
                                                                        dBasePointSa2, _
                                                                        dRowHeight, _
                                                                        lGyoCnt, _
                                                                        lBasePageCon, _
                                                                        vMusiBeforeObjIndex, _
                                                                        sMusiBefore, _
                                                                        dMusiBeforeY2No1, _
                                                                        dMusiBeforeY2No2, _
                                                                        bMusiEndFlg, _
                                                                        sMusiBeforeAfter2, _
                                                                        sMusiBeforeAfter, _
                                                                        dMusiBeforeY2, _
                                                                        sMusiBeforeY1, _
                                                                        drHead, _
                                                                        TjObj)

                                ' After a completed range, every slot is fully reset, including
                                ' stand limits and accumulated texts, so the next range is matched
                                ' from scratch.
                                For i2 = 0 To 3
                                    gbSaveBasePoint(i2) = False
                                    dSavePoint(i2) = -999
                                    dSaveBasePointLine(i2) = -999
                                    dSaveBasePointTextY2(i2) = -999
                                    dSaveBasePointUpperStand(i2) = -999
                                    dSaveBasePointUnderStand(i2) = -999
                                    dSaveBasePointTextY1(i2) = -999
                                    sSaveBasePointTextAfter(i2) = ""
                                    sSaveBasePointText(i2) = ""
                                Next
                                dBasePointSa1 = 0
                                dBasePointSa2 = 0

                                If gbInitValueGetLine = True Or gbOutputLine = True Then
                                    s1 = CalcStack(mtJokenValue, eRep, EnumSection.esecBodyInfo, EnumCol.ecolRowAnalyzeHLineX, , , , , , , , , , , , -1, dSaveBasePointLine(2), , , PageNoTmp)
                                    If ThatsNull(s1).Length > 0 Then
                                        Call InitRowFromHorizontalLine(s1, 0, 9999, eRep, PageNoTmp, TjObj)
                                    End If
                                End If
                            End If

                            ' The page is recorded only here, after the text has been processed,
                            ' so the change test compares each text with the previous non-empty
                            ' text.
                            c = PageNoTmp
                        End If
                    Next pENo
                End If
            End If

            '残っているものを保存する(最終頁でさっきの処理にかからなかった場合)
                If (gbSaveBasePoint(0) = True Or gbSaveBasePoint(2) = True) Then
                    ' Whatever is still armed when the report's texts run out is flushed under the
                    ' last page seen. Because the flags are reset at the start of each report,
                    ' this fires only for ranges opened within this report.
                    If dSaveBasePointLine(1) > dBasePageBottom And dBasePageBottom <> -999 Then
                        dSaveBasePointLine(1) = dBasePageBottom
                    End If
                    If dSaveBasePointLine(3) > dBasePageBottom And dBasePageBottom <> -999 Then
                        dSaveBasePointLine(3) = dBasePageBottom
                    End If

                    Call SetMdbStreamTjToMdbStreamHeadDetail(eRep, PageNoTmp, _
                                                            dSavePoint, _
                                                            dSaveBasePointLine, _
                                                            gbSaveBasePoint, _
                                                            0, _
                                                            0, _
                                                            dRowHeight, _
                                                            lGyoCnt, _
                                                            lBasePageCon, _
                                                            vMusiBeforeObjIndex, _
                                                            sMusiBefore, _
                                                            dMusiBeforeY2No1, _
                                                            dMusiBeforeY2No2, _
                                                            bMusiEndFlg, _
                                                            sMusiBeforeAfter2, _
                                                            sMusiBeforeAfter, _
                                                            dMusiBeforeY2, _
                                                            sMusiBeforeY1, _
                                                            drHead, _
                                                            TjObj)
                End If

            ' Once a user-code report finishes, its whole share is added, so progress reaches the
            ' exact boundary even after rounding within the report.
            If sRepId.IndexOf("," & eRep & ",") > -1 Then
                lProgBefore = lProgBefore + lProg
                lNo = lProgBefore
                '進捗状況を更新
                gclsPdf.RaiseEventProgress("設計書ファイルを変換中...", "4/4", lNo)
            End If

        Next eRep

        If bMusiEndFlg = True Then
            bMusiEndFlg = False
        End If

        ' Array.Clear sets string elements to Nothing, so the loops that follow restore empty
        ' strings.
        Array.Clear(sSaveBasePointTextAfter, 0, sSaveBasePointTextAfter.Length)
        Array.Clear(sSaveBasePointText, 0, sSaveBasePointText.Length)
        Array.Clear(sMusiBeforeY1, 0, sMusiBeforeY1.Length)
        Array.Clear(dSaveBasePointTextY1, 0, dSaveBasePointTextY1.Length)

        For i As Integer = 0 To sSaveBasePointTextAfter.Length - 1
            sSaveBasePointTextAfter(i) = ""
        Next
        For i As Integer = 0 To sSaveBasePointText.Length - 1
            sSaveBasePointText(i) = ""
            sMusiBeforeY1(i) = ""
        Next

        Array.Clear(vMusiBeforeObjIndex, 0, vMusiBeforeObjIndex.Length)
        Array.Clear(sMusiBefore, 0, sMusiBefore.Length)
        Array.Clear(sMusiBeforeAfter, 0, sMusiBeforeAfter.Length)
        Array.Clear(dMusiBeforeY2, 0, dMusiBeforeY2.Length)

        For i As Integer = 0 To sMusiBefore.Length - 1
            sMusiBefore(i) = ""
        Next
        For i As Integer = 0 To sMusiBeforeAfter.Length - 1
            sMusiBeforeAfter(i) = ""
        Next

        ' The header-table passes run in this fixed order only after every report has been scanned
        ' and flushed.
        SetMdbStreamHeadMusiDelFirst()

        SetMdbStreamTjToMdbStreamHead2()

        SetMdbStreamHeadSpecial()

        SetMdbStreamHeadCheckMultipleBook()

        SetMdbStreamHeadUpperStand()

        SetMdbStreamHeadMusiDel()

        SetMdbStreamHeadCheckNullUnit()

        SetMdbStreamHeadCheckNullDaikaNum()

        SetMdbStreamHeadCheckSameDocNo()

        '進捗状況を更新
        gclsPdf.RaiseEventProgress("設計書ファイルを変換中...", "4/4", 100)

        ' Any error left pending by the resumed statements is cleared, so the caller sees no error
        ' state from this routine.
        If Err.Number <> 0 Then
            Err.Clear()
        End If

    End Sub

End Class
