' Reads an estimate workbook opened with C1Excel and writes its rows to the database through
' gclsDbWork and SaveDBLineData. XlsToMdb is called once per sheet. It gives that sheet its share
' of a 0–100 progress range using mlCalcSheetCount, then passes the sheet by name to one of three
' readers: one for "経費計算", one for "内訳書", and one that treats any other sheet as a 代価表. Each
' reader walks a fixed page layout at two rows per entry, fills a 42-slot field array, and saves
' one header record per group plus one record per entry. XlsToMdbInitType seeds PdfStreamHead rows
' with ReportNo -1, a value the 代価表 reader's MAX(ReportNo) lookup can return and then maps to 0.
Imports C1.C1Excel

Public Class ExcelToDbConverter
    ''' <summary>
    ''' Counts the sheets already passed to XlsToMdb on this instance. Only the constructor resets
    ''' it, so the progress ranges assume one call per sheet, in sheet order.
    ''' </summary>
    Private mlCalcSheetCount As Integer
    ''' <summary>
    ''' Hands back a one-element array holding an empty string; the ReDim discards whatever array
    ''' the caller passed in.
    ''' </summary>
    Public Sub GetFileNames(ByRef sFileNames() As String)
        On Error Resume Next

        ReDim sFileNames(0)
        sFileNames(0) = ""

        'エラー処理
        If Err.Number Then
            Err.Clear()
        End If
    End Sub
    ''' <summary>
    ''' Hands back a one-element array whose only entry is "*".
    ''' </summary>
    Public Sub GetSheetNames(ByRef sSheetNames() As String)
        On Error Resume Next

        ReDim sSheetNames(0)
        sSheetNames(0) = "*"

        'エラー処理
        If Err.Number Then
            Err.Clear()
        End If
    End Sub
    ''' <summary>
    ''' Writes into an array the caller has already sized. Row 0 holds the title and row 1 a
    ''' "第,号..." text with a comma between prefix and suffix. If the array is too small, the writes
    ''' that fall out of range are skipped silently by On Error Resume Next.
    ''' </summary>
    Public Sub GetDocumentNames(ByRef sDocumentNames(,) As String)
        On Error Resume Next

        sDocumentNames(0, genumReport.eKeihi) = "経費計算書"
        sDocumentNames(0, genumReport.eDaika1) = "内訳書"
        sDocumentNames(1, genumReport.eDaika1) = "第,号内訳書"
        sDocumentNames(0, genumReport.eDaika2) = "代価表"
        sDocumentNames(1, genumReport.eDaika2) = "第,号代価表"

        'エラー処理
        If Err.Number Then
            Err.Clear()
        End If
    End Sub
    ''' <summary>
    ''' Both outputs are always set to empty strings.
    ''' </summary>
    Public Sub GetConvertPackageName(ByRef sConvertPackageName As String, ByRef sConvertSpecialName As String)
        On Error Resume Next

        sConvertPackageName = ""
        sConvertSpecialName = ""

        'エラー処理
        If Err.Number Then
            Err.Clear()
        End If
    End Sub
    ''' <summary>
    ''' Adds one PdfStreamHead row each for eDaika1 and eDaika2, with -1 as ReportNo, LineNo and
    ''' PageNo. If these rows exist before the 代価表 sheets are read, the MAX(ReportNo) lookup in
    ''' XlsToMdbDaika returns at least -1, which it turns into 0, so numbering starts at 1.
    ''' </summary>
    Public Function XlsToMdbInitType() As Integer
        On Error Resume Next

        With gclsDbWork
            .AddNew("PdfStreamHead")
            .AddData("ReportId", genumReport.eDaika1)
            .AddData("ReportNo", -1)
            .AddData("LineNo", -1)
            .AddData("PageNo", -1)
            .AddData("Level3", "UserCodeFormat")
            .AddData("hName", "第,号内訳書")
            .AddUpdate()

            .AddNew("PdfStreamHead")
            .AddData("ReportId", genumReport.eDaika2)
            .AddData("ReportNo", -1)
            .AddData("LineNo", -1)
            .AddData("PageNo", -1)
            .AddData("Level3", "UserCodeFormat")
            .AddData("hName", "第,号代価表")
            .AddUpdate()
        End With

        'エラー処理
        If Err.Number Then
            Err.Clear()
        End If
    End Function
    ''' <summary>
    ''' Converts one named sheet and returns the error number reported by the reader it chose. The
    ''' progress bar and mlCalcSheetCount advance even when the reader exits early.
    ''' </summary>
    Public Function XlsToMdb(ByRef xlsBook As C1XLBook, ByRef sSheetName As String) As Integer
        On Error Resume Next

        Dim lErrorNumber As Integer
        Dim lMsgStart As Integer
        Dim lMsgEnd As Integer

        ' Character replacement runs on the whole sheet before any reader looks at cell text.
        ReplaceNotReadUnicode(xlsBook.Sheets.Item(sSheetName), 13221, "m3")
        ReplaceNotReadUnicode(xlsBook.Sheets.Item(sSheetName), 8467, "L")  'リットル

        ' With 3 sheets, Int(100 / 3) is 33, so the calls get 0–33, 33–66 and 66–100. The last
        ' sheet is stretched to 100 so rounding leaves no gap.
        lMsgStart = Int(100 / xlsBook.Sheets.Count) * mlCalcSheetCount
        If mlCalcSheetCount + 1 = xlsBook.Sheets.Count Then
            lMsgEnd = 100
        Else
            lMsgEnd = Int(100 / xlsBook.Sheets.Count) * (mlCalcSheetCount + 1)
        End If
        ' Incremented only after both bounds are computed, so the first call uses index 0.
        mlCalcSheetCount += 1

        ' Names must match exactly. Any unmatched sheet goes to XlsToMdbDaika, which itself skips
        ' sheets whose cell (0,8) is not "代価表".
        If sSheetName = "経費計算" Then
            lErrorNumber = XlsToMdbKeihi(xlsBook, "経費計算書を読込中...", "3/4", lMsgStart, lMsgEnd)
        ElseIf sSheetName = "内訳書" Then
            lErrorNumber = XlsToMdbUtiwake(xlsBook, "内訳書を読込中...", "3/4", lMsgStart, lMsgEnd)
        Else
            lErrorNumber = XlsToMdbDaika(xlsBook, sSheetName, "代価表を読込中...", "3/4", lMsgStart, lMsgEnd)
        End If

        XlsToMdb = lErrorNumber

        'エラー処理
        If Err.Number Then
            ShowError()
        End If

        'エラー処理
        If Err.Number Then
            Err.Clear()
        End If
    End Function
    ''' <summary>
    ''' Reads "経費計算" entries two rows at a time, starting at row 3. It stops at the "共通仮設費" entry or
    ''' at the end of the sheet, and saves each entry that has text in column 2 under eUtiwake,
    ''' number 1.
    ''' </summary>
    Private Function XlsToMdbKeihi(ByRef xlsBook As C1XLBook, ByVal sMsg1 As String, ByVal sMsg2 As String, ByVal lMsgStart As Integer, ByVal lMsgEnd As Integer) As Integer
        On Error Resume Next

        Dim xlsSheet As XLSheet
        Dim l1 As Integer

        Dim sFields(41) As String

        Dim lPageNo As Integer
        Dim lLineNo As Integer
        Dim lRowMax As Integer
        Dim s As String

        gclsXls.RaiseEventProgress(sMsg1, sMsg2, lMsgStart)

        xlsSheet = xlsBook.Sheets.Item("経費計算")
        With xlsSheet
            lRowMax = .Rows.Count
            lPageNo = 1
            lLineNo = 1
            l1 = 3      '開始行
            Do While l1 < lRowMax
                ' Spaces are stripped after joining both rows, so a title spaced out or split
                ' across the two rows still matches and ends the read before that entry.
                If InStr(Replace(.Item(l1, 2).Text & .Item(l1 + 1, 2).Text, " ", ""), "共通仮設費") > 0 Then Exit Do

                ' The array is cleared for every entry so that no value carries over from the
                ' previous one; the fixed slots are then refilled with "0".
                Array.Clear(sFields, 0, sFields.Length)

                sFields(18) = "0"   '消費税表示なし
                sFields(19) = "0"
                sFields(27) = "0"

                sFields(28) = "0"
                sFields(29) = "0"
                sFields(30) = "0"
                sFields(31) = "0"
                sFields(32) = "0"
                sFields(33) = "0"
                sFields(34) = "0"

                ' Column 1 takes priority. When it has text, DataCol4 stays empty, so the entry is
                ' not saved below but still uses up a line number.
                If (.Item(l1, 1).Text & .Item(l1 + 1, 1).Text) <> "" Then
                    sFields(genumDaikaInputColumn.DataCol1) = Trim(.Item(l1, 1).Text & " " & .Item(l1 + 1, 1).Text)
                ElseIf (.Item(l1, 2).Text & .Item(l1 + 1, 2).Text) <> "" Then
                    sFields(genumDaikaInputColumn.DataCol4) = Trim(.Item(l1, 2).Text & " " & .Item(l1 + 1, 2).Text)
                End If

                ' Only this exact spaced spelling is normalized; other spacings pass through
                ' unchanged.
                Select Case sFields(genumDaikaInputColumn.DataCol4)
                    Case "直  接  工  事  費"
                        sFields(genumDaikaInputColumn.DataCol4) = "直接工事費"
                End Select

                sFields(genumDaikaInputColumn.DataCol5) = Trim(.Item(l1, 3).Text & " " & .Item(l1 + 1, 3).Text)
                sFields(genumDaikaInputColumn.DataCol6) = Trim(.Item(l1 + 1, 4).Text)        '数量
                sFields(genumDaikaInputColumn.DataCol7) = ThatsNullNum(.Item(l1 + 1, 6).Text)    '金額

                ' Column 15 of the second row holds the cross-reference. An entry that matches
                ' neither pattern leaves ValCol5 and CodeNo5 empty.
                s = Trim(.Item(l1 + 1, 15).Text)
                If s Like "第*号内訳書" Then
                    '内訳書の場合
                    s = GetNumInText(s)
                    sFields(genumDaikaInputColumn.ValCol5) = s
                    sFields(genumDaikaInputColumn.CodeNo5) = 6
                ElseIf s Like "第*号代価表" Then
                    '代価表の場合
                    s = Replace(s, "-", "")
                    s = GetNumInText(s)
                    sFields(genumDaikaInputColumn.ValCol5) = s
                    sFields(genumDaikaInputColumn.CodeNo5) = 7
                End If

                sFields(genumDaikaInputColumn.Biko) = ""

                '摘要がなければ行登録をしない
                If sFields(genumDaikaInputColumn.DataCol4) <> "" Then
                    SaveDBLineData(genumReport.eUtiwake, 1, lLineNo, lPageNo, sFields)
                End If
                ' The line number advances for every entry, saved or not, and is not reset at a
                ' page break.
                lLineNo = lLineNo + 1

                l1 = l1 + 2
                ' Entries run from row 3 to row 30 of a 32-row page. After 29 the index reaches the
                ' blank row 31, and 4 more rows put it on row 3 of the next page.
                If l1 Mod 32 = 31 Then       '下に余白が1行
                    lPageNo = lPageNo + 1
                    l1 = l1 + 4
                End If
            Loop
        End With
        xlsSheet = Nothing

        ' The error number is captured before it is shown and cleared, so the caller still
        ' receives it.
        XlsToMdbKeihi = Err.Number

        'エラー処理
        If Err.Number Then
            ShowError()
        End If

        'エラー処理
        If Err.Number Then
            Err.Clear()
        End If
    End Function
    ''' <summary>
    ''' Reads "内訳書" in 42-row pages. Row 0 of each page is a header whose column-3 code identifies
    ''' the group, and entries are two rows each from page row 7 through row 39, which gives 17 per
    ''' page.
    ''' </summary>
    Private Function XlsToMdbUtiwake(ByRef xlsBook As C1XLBook, ByVal sMsg1 As String, ByVal sMsg2 As String, ByVal lMsgStart As Integer, ByVal lMsgEnd As Integer) As Integer
        On Error Resume Next

        Dim xlsSheet As XLSheet
        Dim l1 As Integer

        Dim sFields(41) As String

        Dim lPageNo As Integer
        Dim lDaikaNo As Integer
        Dim lLineNo As Integer
        Dim i As Integer
        Dim lRowMax As Integer

        Dim s As String
        Dim sKey As String
        Dim sSplit() As String
        Dim lNum As Integer

        gclsXls.RaiseEventProgress(sMsg1, sMsg2, lMsgStart)

        xlsSheet = xlsBook.Sheets.Item("内訳書")
        With xlsSheet
            lRowMax = .Rows.Count
            lLineNo = 1
            lPageNo = 1
            l1 = 0
            sKey = ""
            lDaikaNo = 0
            Do While l1 < lRowMax
                ' Offset 0 within a 42-row page marks a header. The body is entered right after
                ' it, because l1 has just moved past the header rows.
                If l1 Mod 42 = 0 Then
                    ' With a range of 33–66, l1 = 420 and lRowMax = 840, this gives Int(0.5 * 33)
                    ' + 33 = 49.
                    gclsXls.RaiseEventProgress(sMsg1, sMsg2, Int(l1 / lRowMax * (lMsgEnd - lMsgStart)) + lMsgStart)

                    Array.Clear(sFields, 0, sFields.Length)

                    sFields(18) = "0"   '消費税表示なし
                    sFields(19) = "0"
                    sFields(27) = "0"

                    sFields(28) = "0"
                    sFields(29) = "0"
                    sFields(30) = "0"
                    sFields(31) = "0"
                    sFields(32) = "0"
                    sFields(33) = "0"
                    sFields(34) = 6     '代価表区分種別

                    sFields(genumDaikaInputColumn.DataCol4) = .Item(l1 + 2, 1).Text
                    sFields(genumDaikaInputColumn.DataCol6) = .Item(l1 + 4, 19).Text                            '数量
                    sFields(genumDaikaInputColumn.DataCol7) = ThatsNullNum(.Item(l1 + 4, 18).Text)              '金額
                    ' The header code becomes the group key. Consecutive pages with the same code
                    ' are treated as one group.
                    sFields(genumDaikaInputColumn.ValCol5) = ThatsNullNum(.Item(l1, 3).Text)    '項目とNOの入った列

                    ' On a repeated key, only lLineNo moves. A new key starts a group: it takes
                    ' the next lDaikaNo, restarts lPageNo at 1 and saves the header record with 0
                    ' as its third argument.
                    If sKey = sFields(genumDaikaInputColumn.ValCol5) Then
                        lLineNo = lLineNo + 1
                    Else
                        lLineNo = lLineNo + 1
                        lDaikaNo = lDaikaNo + 1
                        lPageNo = 1
                        SaveDBLineData(genumReport.eDaika1, lDaikaNo, 0, lLineNo, sFields)
                        sKey = sFields(genumDaikaInputColumn.ValCol5)
                    End If

                    ' Skips header rows 0–6, so the body starts at page row 7.
                    l1 = l1 + 7
                End If

                Array.Clear(sFields, 0, sFields.Length)

                sFields(18) = "0"   '消費税表示なし
                sFields(19) = "0"
                sFields(27) = "0"

                sFields(28) = "0"
                sFields(29) = "0"
                sFields(30) = "0"
                sFields(31) = "0"
                sFields(32) = "0"
                sFields(33) = "0"
                sFields(34) = "0"   '代価表区分種別

                sFields(genumDaikaInputColumn.DataCol4) = Trim(.Item(l1, 3).Text & " " & .Item(l1 + 1, 3).Text)
                sFields(genumDaikaInputColumn.DataCol5) = Trim(.Item(l1, 5).Text & " " & .Item(l1 + 1, 5).Text)
                sFields(genumDaikaInputColumn.DataCol6) = Trim(.Item(l1 + 1, 8).Text)
                sFields(genumDaikaInputColumn.DataCol7) = ThatsNullNum(.Item(l1 + 1, 10).Text)

                s = Trim(.Item(l1 + 1, 21).Text)
                ' The suffix is read from column 21 of the second row and the number from column
                ' 19.
                Select Case s
                    Case "号内訳書"
                        '内訳書の場合
                        s = GetNumInText(.Item(l1 + 1, 19).Text)
                        sFields(genumDaikaInputColumn.ValCol5) = s
                        sFields(genumDaikaInputColumn.CodeNo5) = 6

                    Case "号代価表"
                        '代価表の場合
                        sSplit = Split(Trim(.Item(l1 + 1, 19).Text), "-")
                        lNum = 0
                        For i = UBound(sSplit) To 0 Step -1
                            If IsNumeric(sSplit(i)) = True Then
                                lNum = lNum + ThatsNullInt(sSplit(i)) * CInt(100 ^ (Math.Abs(i - UBound(sSplit))))
                            Else
                                Select Case sSplit(i)
                                    Case "A"
                                        lNum = lNum + 10000
                                    Case "B"
                                        lNum = lNum + 20000
                                    Case "C"
                                        lNum = lNum + 30000
                                End Select
                            End If
                        Next
                        sFields(genumDaikaInputColumn.ValCol5) = lNum
                        sFields(genumDaikaInputColumn.CodeNo5) = 7

                End Select
                ' The remark comes from column 21 of the first row, the same column whose second
                ' row holds the reference suffix.
                sFields(genumDaikaInputColumn.Biko) = .Item(l1, 21).Text

                ' An entry is saved if either the name or the specification has text.
                If sFields(genumDaikaInputColumn.DataCol4) & sFields(genumDaikaInputColumn.DataCol5) <> "" Then
                    SaveDBLineData(genumReport.eDaika1, lDaikaNo, lPageNo, lLineNo, sFields)
                End If


                ' lPageNo counts entries within a group. It is reset only when a new group starts,
                ' so it keeps counting across continuation pages.
                lPageNo = lPageNo + 1
                l1 = l1 + 2
                ' After row 39, l1 is 41, the blank last row of the page. Stepping one more row
                ' lands on row 42, the next header, and lLineNo advances a second time for the
                ' page.
                If l1 Mod 42 = 41 Then
                    lLineNo = lLineNo + 1
                    l1 = l1 + 1
                    gclsXls.RaiseEventProgress(sMsg1, sMsg2, Int(l1 / lRowMax * (lMsgEnd - lMsgStart)) + lMsgStart)
                End If
            Loop
        End With
        xlsSheet = Nothing

        XlsToMdbUtiwake = Err.Number

        'エラー処理
        If Err.Number Then
            ShowError()
        End If

        'エラー処理
        If Err.Number Then
            Err.Clear()
        End If
    End Function
    ''' <summary>
    ''' Reads one 代価表 sheet in 42-row pages: a header at page row 0, then entries from row 7 through
    ''' row 33. Group numbers continue after those already stored for eDaika2, so several 代価表 sheets
    ''' get distinct numbers.
    ''' </summary>
    Private Function XlsToMdbDaika(ByRef xlsBook As C1XLBook, ByRef sSheetName As String, ByVal sMsg1 As String, ByVal sMsg2 As String, ByVal lMsgStart As Integer, ByVal lMsgEnd As Integer) As Integer
        On Error Resume Next

        Dim xlsSheet As XLSheet
        Dim l1 As Integer

        Dim sFields(41) As String

        Dim lPageNo As Integer
        Dim lDaikaNo As Integer
        Dim lLineNo As Integer
        Dim i As Integer
        Dim lRowMax As Integer

        Dim s As String
        Dim sKey As String
        Dim sSplit() As String
        Dim lNum As Integer

        gclsXls.RaiseEventProgress(sMsg1, sMsg2, lMsgStart)

        xlsSheet = xlsBook.Sheets.Item(sSheetName)
        With xlsSheet
            '代価表チェック
            If .Item(0, 8).Text <> "代価表" Then
                Exit Function
            End If

            lRowMax = .Rows.Count
            lLineNo = 1
            lPageNo = 1
            l1 = 0
            sKey = ""
            ' A result of -1, such as the row seeded by XlsToMdbInitType when nothing else exists,
            ' is mapped to 0, so the first group here is numbered 1.
            lDaikaNo = gclsDbWork.ExecuteScalarInteger("SELECT MAX(ReportNo) FROM PdfStreamHead WHERE ReportId=" & genumReport.eDaika2)
            If lDaikaNo = -1 Then
                lDaikaNo = 0
            End If
            Do While l1 < lRowMax
                ' True exactly when l1 Mod 42 is 0, which is the first row of a page.
                If (l1 + 1) Mod 42 = 1 Then
                    gclsXls.RaiseEventProgress(sMsg1, sMsg2, Int(l1 / lRowMax * (lMsgEnd - lMsgStart)) + lMsgStart)

                    Array.Clear(sFields, 0, sFields.Length)

                    sFields(18) = "0"   '消費税表示なし
                    sFields(19) = "0"
                    sFields(27) = "0"

                    sFields(28) = "0"
                    sFields(29) = "0"
                    sFields(30) = "0"
                    sFields(31) = "0"
                    sFields(32) = "0"
                    sFields(33) = "0"
                    ' The header record gets 7, the same value used as CodeNo5 for 号代価表
                    ' references.
                    sFields(34) = 7     '代価表区分種別

                    ' Unlike 内訳書, the title and specification here span page rows 1 and 2 in
                    ' columns 1 and 3.
                    sFields(genumDaikaInputColumn.DataCol4) = Trim(.Item(l1 + 1, 1).Text & " " & .Item(l1 + 2, 1).Text)
                    sFields(genumDaikaInputColumn.DataCol5) = Trim(.Item(l1 + 1, 3).Text & " " & .Item(l1 + 2, 3).Text)
                    sFields(genumDaikaInputColumn.DataCol6) = .Item(l1 + 4, 19).Text                        '単位
                    sFields(genumDaikaInputColumn.DataCol7) = ThatsNullNum(.Item(l1 + 4, 18).Text)          '金額

                    ' The group key is built from the column-3 code on row 0 with the same
                    ' base-100 scheme used for references, so "A-3-12" becomes 10312.
                    sSplit = Split(Trim(.Item(l1, 3).Text), "-")
                    lNum = 0
                    For i = UBound(sSplit) To 0 Step -1
                        If IsNumeric(sSplit(i)) = True Then
                            lNum = lNum + ThatsNullInt(sSplit(i)) * CInt(100 ^ (Math.Abs(i - UBound(sSplit))))
                        Else
                            Select Case sSplit(i)
                                Case "A"
                                    lNum = lNum + 10000
                                Case "B"
                                    lNum = lNum + 20000
                                Case "C"
                                    lNum = lNum + 30000
                            End Select
                        End If
                    Next
                    sFields(genumDaikaInputColumn.ValCol5) = lNum

                    ' The number converts to text when stored, so the key comparison is done on
                    ' strings.
                    If sKey = sFields(genumDaikaInputColumn.ValCol5) Then
                        lLineNo = lLineNo + 1
                    Else
                        lLineNo = lLineNo + 1
                        lDaikaNo = lDaikaNo + 1
                        lPageNo = 1
                        SaveDBLineData(genumReport.eDaika2, lDaikaNo, 0, lLineNo, sFields)
                        sKey = sFields(genumDaikaInputColumn.ValCol5)
                    End If

                    l1 = l1 + 7
                End If

                Array.Clear(sFields, 0, sFields.Length)

                sFields(18) = "0"   '消費税表示なし
                sFields(19) = "0"
                sFields(27) = "0"

                sFields(28) = "0"
                sFields(29) = "0"
                sFields(30) = "0"
                sFields(31) = "0"
                sFields(32) = "0"
                sFields(33) = "0"
                sFields(34) = "0"   '代価表区分種別

                sFields(genumDaikaInputColumn.DataCol4) = Trim(.Item(l1, 3).Text & " " & .Item(l1 + 1, 3).Text)
                sFields(genumDaikaInputColumn.DataCol5) = Trim(.Item(l1, 5).Text & " " & .Item(l1 + 1, 5).Text)
                sFields(genumDaikaInputColumn.DataCol6) = Trim(.Item(l1 + 1, 8).Text)
                sFields(genumDaikaInputColumn.DataCol7) = ThatsNullNum(.Item(l1 + 1, 10).Text)

                s = Trim(.Item(l1 + 1, 21).Text)
                Select Case s
                    Case "号内訳書"
                        '内訳書の場合
                        s = GetNumInText(.Item(l1 + 1, 19).Text)
                        sFields(genumDaikaInputColumn.ValCol5) = s
                        sFields(genumDaikaInputColumn.CodeNo5) = 6

                    Case "号代価表"
                        '代価表の場合
                        sSplit = Split(Trim(.Item(l1 + 1, 19).Text), "-")
                        lNum = 0
                        For i = UBound(sSplit) To 0 Step -1
                            If IsNumeric(sSplit(i)) = True Then
                                lNum = lNum + ThatsNullInt(sSplit(i)) * CInt(100 ^ (Math.Abs(i - UBound(sSplit))))
                            Else
                                Select Case sSplit(i)
                                    Case "A"
                                        lNum = lNum + 10000
                                    Case "B"
                                        lNum = lNum + 20000
                                    Case "C"
                                        lNum = lNum + 30000
                                End Select
                            End If
                        Next
                        sFields(genumDaikaInputColumn.ValCol5) = lNum
                        sFields(genumDaikaInputColumn.CodeNo5) = 7

                End Select

                sFields(genumDaikaInputColumn.Biko) = .Item(l1, 21).Text

                If sFields(genumDaikaInputColumn.DataCol4) & sFields(genumDaikaInputColumn.DataCol5) <> "" Then
                    SaveDBLineData(genumReport.eDaika2, lDaikaNo, lPageNo, lLineNo, sFields)
                End If


                ' As in XlsToMdbUtiwake, lPageNo counts entries within the group rather than sheet
                ' pages.
                lPageNo = lPageNo + 1
                l1 = l1 + 2
                ' After row 33, l1 is 35 and (35 + 1) Mod 42 = 36. Adding 7 then skips page rows
                ' 35–41 and lands on row 42, the next header, so each page holds 14 entries.
                If (l1 + 1) Mod 42 = 36 Then
                    lLineNo = lLineNo + 1
                    l1 = l1 + 7
                    gclsXls.RaiseEventProgress(sMsg1, sMsg2, Int(l1 / lRowMax * (lMsgEnd - lMsgStart)) + lMsgStart)
                ElseIf l1 Mod 42 = 0 Then
                    lLineNo = lLineNo + 1
                    l1 = l1 + 1
                    gclsXls.RaiseEventProgress(sMsg1, sMsg2, Int(l1 / lRowMax * (lMsgEnd - lMsgStart)) + lMsgStart)
                End If
            Loop
        End With
        xlsSheet = Nothing

        XlsToMdbDaika = Err.Number

        'エラー処理
        If Err.Number Then
            ShowError()
        End If

        'エラー処理
        If Err.Number Then
            Err.Clear()
        End If
    End Function
    ''' <summary>
    ''' Restarts the sheet counter used for progress ranges.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        mlCalcSheetCount = 0
    End Sub
    ''' <summary>
    ''' The constructor runs the reset, so a fresh instance starts its progress split at the first
    ''' sheet.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub
End Class
