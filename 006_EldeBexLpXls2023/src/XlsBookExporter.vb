''' <summary>
''' Reads the two supported worksheets of a C1Excel workbook and stores their rows in the database
''' through SaveDBLineData and gclsDbWork. XlsToMdb checks the sheet name and hands the sheet to
''' XlsToMdb2. XlsToMdb2 walks the sheet in 43-row pages from row 86 and sends each page to
''' XlsToMdbUtiwake, XlsToMdbDaika or XlsToMdbKousyu, depending on the code text at column 2, two
''' rows below the page start. State between pages travels through ByRef arguments: the last code
''' seen or "END", line and report counters, and the bEndKousyu and bValUnitIsNull flags. Each
''' parser fills a 42-slot string buffer per record; slot 27 holds the quantity, 26 the unit, and
''' 33/34 a referenced number and kind (5 or 6). XlsToMdbInitType writes two default PdfStreamHead
''' records.
''' </summary>
Public Class XlsBookExporter

    Sub GetFileNames(ByRef sFileNames() As String)
        '''''''''''''''''''''''''''''''''''''''''''''''''''''
        '   名称取得モジュール                              
        '''''''''''''''''''''''''''''''''''''''''''''''''''''
        On Error Resume Next                            'エラーでもスルー
  
        ' ReDim throws away whatever array the caller passed, so the result is always a single
        ' empty entry.
        ReDim sFileNames(0)
        sFileNames(0) = ""

        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub
    

    Sub GetSheetNames(ByRef sSheetNames() As String)
        '''''''''''''''''''''''''''''''''''''''''''''''''''''
        '   シート名称取得モジュール
        '''''''''''''''''''''''''''''''''''''''''''''''''''''
        On Error Resume Next                            'エラーでもスルー

        ' These two names are the only ones XlsToMdb accepts, so the list and the test in XlsToMdb
        ' must change together.
        ReDim sSheetNames(1)
        sSheetNames(0) = "金抜設計書"
        sSheetNames(1) = "積算書（金抜）"

        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub
    
    ''' <summary>
    ''' The caller must allocate the array with at least 2 rows and 7 columns; with On Error Resume
    ''' Next, an out-of-range assignment is silently skipped. Columns 5 and 6 match the kind numbers
    ''' that the row parsers store in slot 34 for 内訳書 and 代価表 references, and row 1 holds the same
    ''' "第,号" templates that XlsToMdbInitType writes.
    ''' </summary>
    Sub GetDocumentNames(ByRef sDocumentNames(,) As String)
        '''''''''''''''''''''''''''''''''''''''''''''''''''''
        '   報告書・様式名称取得モジュール
        '''''''''''''''''''''''''''''''''''''''''''''''''''''
        On Error Resume Next

        sDocumentNames(0, 4) = "本工事費内訳書"
        sDocumentNames(0, 5) = "内訳書"
        sDocumentNames(1, 5) = "第,号内訳書"
        sDocumentNames(0, 6) = "代価表"
        sDocumentNames(1, 6) = "第,号代価表"

        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub


    Sub GetConvertPackageName(ByRef sConvertPackageName As String, ByRef sConvertSpecialName As String)
        '''''''''''''''''''''''''''''''''''''''''''''''''''''
        '   PDF分冊取得モジュール
        '''''''''''''''''''''''''''''''''''''''''''''''''''''
        On Error Resume Next
        ' Both outputs are cleared to empty strings; no other value is ever produced.
        sConvertPackageName = ""
        sConvertSpecialName = ""

        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub


    ''' <summary>
    ''' Adds one PdfStreamHead record each for eMeisai and eDaika1, with ReportNo, LineNo and PageNo
    ''' set to -1 and hName set to the comma-split "第,号" template. The function never assigns its
    ''' result, so it returns 0.
    ''' </summary>
    Public Function XlsToMdbInitType() As Integer
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        '   EXCELデータ＞ＤＢ格納処理（初期化関連）
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        On Error Resume Next                           'エラーでもスルー

        '規定値セット
        gclsDbWork.AddNew("PdfStreamHead")
        gclsDbWork.AddData("ReportId", genumReport.eMeisai)
        gclsDbWork.AddData("ReportNo", -1)
        gclsDbWork.AddData("LineNo", -1)
        gclsDbWork.AddData("PageNo", -1)
        gclsDbWork.AddData("Level3", "UserCodeFormat")
        gclsDbWork.AddData("hName", "第,号内訳書")
        ' AddUpdate commits the first record before the second AddNew starts.
        gclsDbWork.AddUpdate()

        '規定値セット
        gclsDbWork.AddNew("PdfStreamHead")
        gclsDbWork.AddData("ReportId", genumReport.eDaika1)
        gclsDbWork.AddData("ReportNo", -1)
        gclsDbWork.AddData("LineNo", -1)
        gclsDbWork.AddData("PageNo", -1)
        gclsDbWork.AddData("Level3", "UserCodeFormat")
        gclsDbWork.AddData("hName", "第,号代価表")
        gclsDbWork.AddUpdate()


        If Err.Number <> 0 Then
            Err.Clear()
        End If

    End Function

#Region "EXCEL-MDB"
    ''' <summary>
    ''' For any sheet name other than the two accepted ones, vntRet keeps its default of 0 and
    ''' nothing is read.
    ''' </summary>
    Public Function XlsToMdb(ByRef xlsBook As C1.C1Excel.C1XLBook, ByRef sSheetName As String) As Integer
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        '   EXCELデータ＞ＤＢ格納処理（各ブック処理）
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        On Error Resume Next                            'エラーでもスルー

        Dim vntRet As Integer

        If sSheetName = "金抜設計書" OrElse sSheetName = "積算書（金抜）" Then           'ワークシートかどうかチェック
            ' The progress bar for this sheet runs from 10 to 90 with the stage label "3/4".
            vntRet = XlsToMdb2(xlsBook, sSheetName, "金抜設計書を読込中...", "3/4", 10, 90)
        End If

        XlsToMdb = vntRet

        ' ShowError runs while Err still holds the failure; the error is cleared only after that.
        If Err.Number <> 0 Then ShowError()

        If Err.Number <> 0 Then
            Err.Clear()
        End If

    End Function

    'EXCELデータ＞ＤＢ格納処理（金抜設計書シート）
    Private Function XlsToMdb2(ByRef xlsBook As C1.C1Excel.C1XLBook, ByVal sSheetName As String, ByVal sMsg1 As String, ByVal sMsg2 As String, ByVal lMsgStart As Integer, ByVal lMsgEnd As Integer) As Integer
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        '   EXCELデータ＞ＤＢ格納処理（金抜設計書シート）
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        On Error Resume Next                               'エラーでもスルー

        Dim lMaxRow As Integer                             '最大行数
        Dim lSheetRow As Integer                           'シート行数
        Dim lPageNo As Integer                             'データページ番号
        Dim lLineNo As Integer                             'データ行番号
        Dim xlsSheet As C1.C1Excel.XLSheet                'ワークシート
        Dim sUserCode As String = ""                       'ユーザコード

        gclsXls.RaiseEventProgress(sMsg1, sMsg2, lMsgStart)  '進捗表示

        ' If the sheet name is missing from the book, the failing lookup is skipped by On Error
        ' Resume Next.
        xlsSheet = xlsBook.Sheets(sSheetName)              'ワークシートセット

        Dim bEndKousyu As Boolean
        Dim bValUnitIsNull As Boolean
        Dim lReportNo As Integer                           '内訳書番号
        Dim lDaikaNo As Integer                            '代価表番号

        With xlsSheet
            lMaxRow = .Rows.Count                          '最大行数取得
            lPageNo = 1                                    'データページ番号初期化
            lLineNo = 1                                    'データ行番号初期化
            ' This value is overwritten straight away by the For loop below.
            lSheetRow = 86                                 'シート行番号初期化
            bEndKousyu = False
            bValUnitIsNull = False
            lReportNo = 0
            lDaikaNo = 0

            ' Each page is 43 rows, and rows before 86 are never read. For example, with 300 rows
            ' the pages start at 86, 129, 172, 215 and 258.
            For lSheetRow = 86 To lMaxRow Step 43          'シート行番号インクリメント

                ' And binds tighter than Or, so a page goes here if its own code matches "第*号内訳書",
                ' or if its code cell is blank and the previous page's code matched (a
                ' continuation page).
                If (ThatsNull(.Item(lSheetRow + 2, 2).Text) Like "第*号内訳書") = True Or _
                    (.Item(lSheetRow + 2, 2).Text = "") And (sUserCode Like "第*号内訳書") = True Then
                    Call XlsToMdbUtiwake(xlsSheet, lSheetRow, lPageNo, lLineNo, lReportNo, sUserCode)
                ElseIf (.Item(lSheetRow + 2, 2).Text Like "第*号代価表") = True Or _
                    (.Item(lSheetRow + 2, 2).Text = "") And (sUserCode Like "第*号代価表") = True Then
                    ' This uses the same rule as the line above, but for "第*号代価表"; lDaikaNo
                    ' numbers these tables separately from lReportNo.
                    Call XlsToMdbDaika(xlsSheet, lSheetRow, lPageNo, lLineNo, lDaikaNo, sUserCode, bValUnitIsNull)
                Else
                    ' Once XlsToMdbKousyu has met a direct-cost total marker, any later page with
                    ' no matching code is ignored.
                    If bEndKousyu <> True Then
                        Call XlsToMdbKousyu(xlsSheet, lSheetRow, lPageNo, lLineNo, bEndKousyu)
                    End If
                End If

                ' The page number advances for every page, including pages that were skipped, so
                ' stored page numbers follow sheet position.
                lPageNo = lPageNo + 1
                ' The percentage is spread over lMsgStart to lMsgEnd. For example, row 129 of 430
                ' rows gives Int(0.3 × 80) + 10 = 34.
                gclsXls.RaiseEventProgress(sMsg1, sMsg2, CInt(Int(lSheetRow / lMaxRow * (lMsgEnd - lMsgStart)) + lMsgStart))
            Next
        End With

    End Function


    Private Function XlsToMdbKousyu(ByRef xlsSheet As C1.C1Excel.XLSheet, ByVal lSheetRow As Integer, ByVal lPageNo As Integer, ByRef lLineNo As Integer, ByRef bEndKousyu As Boolean) As Integer
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        '   EXCELデータ＞ＤＢ格納処理（内訳書）
        '   MEISAI_TBL
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

        Dim sDataArray(41) As String                       'データバッファ
        Dim sToriatuk As String
        Dim lCnt As Integer                                'Do While用カウンタ
        Dim lTmpLevel As Integer

        With xlsSheet

            ' Skips the 6 header rows; the 9 rows of 4 sheet rows each then fill rows 6 to 41 of
            ' the 43-row page.
            lSheetRow = lSheetRow + 6

            For lCnt = 0 To 8
                ' A column-0 total marker ends the section: the flag stops XlsToMdb2 from sending
                ' more pages here.
                Select Case ThatsNull(.Item(lSheetRow, 0).Text)
                    Case "＊直接工事費＊", "＊直接委託費＊"
                        bEndKousyu = True
                        Exit For
                End Select
                ' The buffer is cleared per row, then the numeric slots are seeded with 0, which
                ' is stored as the string "0".
                Call Array.Clear(sDataArray, 0, sDataArray.Length)

                sDataArray(18) = 0
                sDataArray(19) = 0
                sDataArray(27) = 0
                sDataArray(28) = 0
                sDataArray(29) = 0
                sDataArray(30) = 0
                sDataArray(31) = 0
                sDataArray(32) = 0
                sDataArray(33) = 0
                sDataArray(34) = 0

                '名称
                sDataArray(23) = .Item(lSheetRow, 0).Text
                ' lTmpLevel is not reset between rows, so a row with empty columns 0 and 1 keeps
                ' the previous row's level. A name gives level 3, and slot 20+3 is the name, so
                ' the next line sets level -1 (row not saved) only for a level-3 name starting
                ' with ＊.
                If Len(sDataArray(23)) > 0 Then lTmpLevel = 3             '工種のため階層デフォルト。工種名称がある場合小計
                If Left(sDataArray(20 + lTmpLevel), 1) = "＊" Then lTmpLevel = -1
                sDataArray(24) = .Item(lSheetRow, 1).Text                '摘要
                ' A 摘要 text in column 1 makes the row a detail row (level 4), even if the name
                ' started with ＊.
                If Len(sDataArray(24)) > 0 Then lTmpLevel = 4             '工種のため階層デフォルト。摘要がある場合明細扱い

                ' Spec text comes from column 6 on rows +1 to +3. The second line is joined with
                ' CRLF, and the third with CRLF only if no break exists yet, otherwise with a
                ' space. For example, "A","B","C" gives "A⏎B C", and "A","","C" gives "A⏎C".
                sDataArray(25) = DeleteDoubleSpace(.Item(lSheetRow + 1, 6).Text)
                If Len(.Item(lSheetRow + 2, 6).Text) > 0 Then
                    If Len(sDataArray(25)) = 0 Then
                        sDataArray(25) = .Item(lSheetRow + 2, 6).Text
                    Else
                        sDataArray(25) = sDataArray(25) & vbCrLf & .Item(lSheetRow + 2, 6).Text
                    End If
                End If
                If Len(.Item(lSheetRow + 3, 6).Text) > 0 Then
                    If Len(sDataArray(25)) = 0 Then
                        sDataArray(25) = .Item(lSheetRow + 3, 6).Text
                    ElseIf InStr(sDataArray(25), vbCrLf) = 0 Then
                        sDataArray(25) = sDataArray(25) & vbCrLf & .Item(lSheetRow + 3, 6).Text
                    Else
                        sDataArray(25) = sDataArray(25) & " " & .Item(lSheetRow + 3, 6).Text
                    End If
                End If

                ' For non-detail rows, the spec text is appended to the name with line breaks
                ' turned into spaces, and slot 25 is emptied.
                If lTmpLevel < 4 And Len(sDataArray(25)) > 0 Then
                    sDataArray(23) = sDataArray(23) & " " & Replace(sDataArray(25), vbCrLf, " ")
                    sDataArray(25) = ""
                End If

                ' Summary rows always get unit 式 and quantity 1. Detail rows read the unit from
                ' column 28 and the quantity from column 22 on row +3.
                If lTmpLevel < 4 Then
                    '数量
                    sDataArray(26) = "式"               '単位
                    sDataArray(27) = "1"                '数量
                Else
                    '数量
                    sDataArray(26) = DeleteDoubleSpace(.Item(lSheetRow + 3, 28).Text)           '単位
                    ' A blank unit is stored as a full-width space, not as an empty string.
                    If Len(sDataArray(26)) = 0 Then sDataArray(26) = ChrW(12288)
                    sDataArray(27) = Format(.Item(lSheetRow + 3, 22).Text, "")                        '内訳
                    ' Non-numeric quantity text, such as a blank cell, is stored as "0".
                    If IsNumeric(sDataArray(27)) = False Then sDataArray(27) = "0"
                End If

                ' Column 51 may name another report: a 内訳書 reference stores its number with kind
                ' 5, and a 代価表 reference stores its number with kind 6, with hyphens removed
                ' before the number is extracted. Without a match, slots 33 and 34 keep 0.
                sToriatuk = .Item(lSheetRow + 3, 51).Text
                If (sToriatuk Like "第*号内訳書") = True Then
                    sToriatuk = ThatsNull(GetNumInText(sToriatuk))
                    If IsNumeric(sToriatuk) = True Then
                        sDataArray(33) = sToriatuk
                        sDataArray(34) = ThatsNull(5)
                    End If
                ElseIf (sToriatuk Like "第*号代価表") = True Then
                    sToriatuk = Replace(sToriatuk, "-", "")
                    sToriatuk = ThatsNull(GetNumInText(sToriatuk))
                    If IsNumeric(sToriatuk) = True Then
                        sDataArray(33) = sToriatuk
                        sDataArray(34) = ThatsNull(6)
                    End If
                Else
                    sToriatuk = ""
                End If
                ' Column 44 of row +3 is copied as read.
                sDataArray(35) = .Item(lSheetRow + 3, 44).Text
                ' Rows at level -1 are not saved, but lLineNo still advances below, so saved line
                ' numbers can have gaps.
                If lTmpLevel >= 0 And lTmpLevel <= 4 Then
                    Call SaveDBLineData(genumReport.eUtiwake, 1, lLineNo, lPageNo, sDataArray)
                End If
                lLineNo = lLineNo + 1
                lSheetRow = lSheetRow + 4
            Next
        End With

        ' Returns the pending error number (0 if none), after which the error is shown and
        ' cleared.
        XlsToMdbKousyu = Err.Number

        If Err.Number <> 0 Then ShowError()

        If Err.Number <> 0 Then
            Call Err.Clear()
        End If

    End Function


    ''' <summary>
    ''' Handles one 内訳書 page. A page with its own code first writes a header record, then up to 9
    ''' detail rows of 4 sheet rows each. lReportNo, lLineNo and sUserCode are ByRef so that a
    ''' continuation page appends to the same report.
    ''' </summary>
    Private Function XlsToMdbUtiwake(ByRef xlsSheet As C1.C1Excel.XLSheet, ByVal lSheetRow As Integer, ByVal lPageNo As Integer, ByRef lLineNo As Integer, ByRef lReportNo As Integer, ByRef sUserCode As String) As Integer
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        '   EXCELデータ＞ＤＢ格納処理（内訳書）
        '   DAIKA_TBL
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        On Error Resume Next                               'エラーでもスルー

        Dim sDataArray(41) As String                       'データバッファ
        Dim sToriatuk As String = ""
        Dim lCnt As Integer                                'Do While用カウンタ

        With xlsSheet

            ' After a ＊＊ end marker set "END", a following page with a blank code is skipped
            ' completely.
            If sUserCode = "END" And xlsSheet.Item(lSheetRow + 2, 2).Text = "" Then
                Exit Function
            End If
            '(１）内訳書コード
            If Len(.Item(lSheetRow + 2, 2).Text) > 0 Then

            ' The header is built only when the page has its own code; continuation pages go
            ' straight to the detail rows and keep the current report and line numbers.
            Call Array.Clear(sDataArray, 0, sDataArray.Length)

            sDataArray(18) = 0
            sDataArray(19) = 0
            sDataArray(27) = 0
            sDataArray(28) = 0
            sDataArray(29) = 0
            sDataArray(30) = 0
            sDataArray(31) = 0
            sDataArray(32) = 0
            sDataArray(33) = 0
            ' The header is always marked with kind 5, and slot 33 gets the report's own number if
            ' one can be extracted.
            sDataArray(34) = ThatsNull(5)              '数量単位

            '（３）摘要
            sDataArray(24) = .Item(lSheetRow + 1, 16).Text
            ' A blank 摘要 is stored as a full-width space.
            If sDataArray(24) = "" Then sDataArray(24) = ChrW(12288)
            ' Same three-line joining rule as the Kousyu rows, but read from column 33.
            sDataArray(25) = DeleteDoubleSpace(.Item(lSheetRow + 1, 33).Text)
            If Len(.Item(lSheetRow + 2, 33).Text) > 0 Then
                If Len(sDataArray(25)) = 0 Then
                    sDataArray(25) = .Item(lSheetRow + 2, 33).Text
                Else
                    sDataArray(25) = sDataArray(25) & vbCrLf & .Item(lSheetRow + 2, 33).Text
                End If
            End If

            If Len(.Item(lSheetRow + 3, 33).Text) > 0 Then
                If Len(sDataArray(25)) = 0 Then
                    sDataArray(25) = .Item(lSheetRow + 3, 33).Text
                ElseIf InStr(sDataArray(25), vbCrLf) = 0 Then
                    sDataArray(25) = sDataArray(25) & vbCrLf & .Item(lSheetRow + 3, 33).Text
                Else
                    sDataArray(25) = sDataArray(25) & " " & .Item(lSheetRow + 3, 33).Text
                End If
            End If

            ' Storing the code here lets XlsToMdb2 treat the next blank-coded page as a
            ' continuation. sToriatuk starts empty, so a code with no extractable number leaves
            ' slot 33 at "0".
            sUserCode = .Item(lSheetRow + 2, 2).Text
            If (sUserCode Like "第*号内訳書") = True Then
                sToriatuk = ThatsNull(GetNumInText(sUserCode))
            End If
            If IsNumeric(sToriatuk) Then
                sDataArray(33) = sToriatuk
            End If

                '（１２）数量
                sDataArray(27) = "1"                '数量
                '（１３）単位
                sDataArray(26) = "式"               '単位

                lReportNo = lReportNo + 1
                lLineNo = 1
                Call SaveDBLineData(genumReport.eMeisai, lReportNo, 0, lPageNo, sDataArray)
            End If
                                                           'シート行番号インクリメント


            lSheetRow = lSheetRow + 6

            ' Up to 9 detail rows, each 4 sheet rows high, starting 6 rows below the page start.
            For lCnt = 0 To 8
                ' A "＊＊" marker in column 6 ends the report. "END" matches neither code pattern,
                ' so XlsToMdb2 will not send a later blank-coded page back here.
                If Left(.Item(lSheetRow + 2, 6).Text, 2) = "＊＊" Then
                    sUserCode = "END"
                    Exit For
                End If
                Call Array.Clear(sDataArray, 0, sDataArray.Length)

                sDataArray(18) = 0
                sDataArray(19) = 0
                sDataArray(27) = 0
                sDataArray(28) = 0
                sDataArray(29) = 0
                sDataArray(30) = 0
                sDataArray(31) = 0
                sDataArray(32) = 0
                sDataArray(33) = 0
                sDataArray(34) = 0

                '名称
                sDataArray(24) = .Item(lSheetRow, 1).Text
                '摘要
                sDataArray(25) = DeleteDoubleSpace(.Item(lSheetRow + 1, 2).Text)

                ' Detail spec text joins only two rows (rows +1 and +2 of column 2) with CRLF.
                If Len(.Item(lSheetRow + 2, 2).Text) > 0 Then
                    If Len(sDataArray(25)) = 0 Then
                        sDataArray(25) = .Item(lSheetRow + 2, 2).Text
                    Else
                        sDataArray(25) = sDataArray(25) & vbCrLf & .Item(lSheetRow + 2, 2).Text
                    End If
                End If

                '数量
                sDataArray(26) = DeleteDoubleSpace(.Item(lSheetRow + 3, 28).Text)           '単位
                If Len(sDataArray(26)) = 0 Then sDataArray(26) = ChrW(12288)
                ' The quantity comes from column 22 of row +3; non-numeric text becomes "0".
                sDataArray(27) = Format(.Item(lSheetRow + 3, 22).Text, "")                        '内訳
                If IsNumeric(sDataArray(27)) = False Then sDataArray(27) = "0"

                ' Reference handling is the same as in the Kousyu rows.
                sToriatuk = .Item(lSheetRow + 3, 51).Text
                If (sToriatuk Like "第*号内訳書") = True Then
                    sToriatuk = ThatsNull(GetNumInText(sToriatuk))
                    If IsNumeric(sToriatuk) = True Then
                        sDataArray(33) = sToriatuk
                        sDataArray(34) = ThatsNull(5)
                    End If
                ElseIf (sToriatuk Like "第*号代価表") = True Then
                    sToriatuk = Replace(sToriatuk, "-", "")
                    sToriatuk = ThatsNull(GetNumInText(sToriatuk))
                    If IsNumeric(sToriatuk) = True Then
                        sDataArray(33) = sToriatuk
                        sDataArray(34) = ThatsNull(6)
                    End If
                Else
                    ' With no reference, the spec text's line breaks are flattened to spaces;
                    ' referenced rows keep the break.
                    sDataArray(25) = Replace(sDataArray(25), vbCrLf, " ")
                End If
                ' This column is 46 here, where the Kousyu rows use 44.
                sDataArray(35) = .Item(lSheetRow + 3, 46).Text
                ' Rows with an empty name in column 1 are not saved, but still use up a line
                ' number.
                If Len(sDataArray(24)) > 0 Then
                    Call SaveDBLineData(genumReport.eMeisai, lReportNo, lLineNo, lPageNo, sDataArray)
                End If
                lLineNo = lLineNo + 1
                lSheetRow = lSheetRow + 4
            Next
        End With

        XlsToMdbUtiwake = Err.Number

        If Err.Number <> 0 Then ShowError()

        If Err.Number <> 0 Then
            Call Err.Clear()
        End If

    End Function

    ''' <summary>
    ''' Handles one 代価表 page in the same way as XlsToMdbUtiwake, with three differences: the
    ''' header's quantity and unit come from the table's total row, detail rows are 3 sheet rows
    ''' high (12 per page), and references are stored with kind 6. bValUnitIsNull carries the "total
    ''' has no quantity" state across continuation pages.
    ''' </summary>
    Private Function XlsToMdbDaika(ByRef xlsSheet As C1.C1Excel.XLSheet, ByVal lSheetRow As Integer, ByVal lPageNo As Integer, ByRef lLineNo As Integer, ByRef lReportNo As Integer, ByRef sUserCode As String, ByRef bValUnitIsNull As Boolean) As Integer
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        '   EXCELデータ＞ＤＢ格納処理（内訳書）
        '   DAIKA_TBL
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        On Error Resume Next                               'エラーでもスルー

        Dim sDataArray(41) As String                       'データバッファ
        Dim sToriatuk As String = ""
        Dim lCnt As Integer                                'Do While用カウンタ
        Dim lCnt2 As Integer

        With xlsSheet

            ' A blank-coded page after "END" is skipped, as in XlsToMdbUtiwake.
            If sUserCode = "END" And .Item(lSheetRow + 2, 2).Text = "" Then Exit Function

            '(１）内訳書コード
            If Len(.Item(lSheetRow + 2, 2).Text) > 0 Then

            ' The flag is reset only when a new table starts, so it keeps applying to the
            ' continuation pages of the same table.
            bValUnitIsNull = False
            Call Array.Clear(sDataArray, 0, sDataArray.Length)

            sDataArray(18) = 0
            sDataArray(19) = 0
            sDataArray(27) = 0
            sDataArray(28) = 0
            sDataArray(29) = 0
            sDataArray(30) = 0
            sDataArray(31) = 0
            sDataArray(32) = 0
            sDataArray(33) = 0
            ' The header is marked with kind 6; slot 33 later receives the table's own number.
            sDataArray(34) = ThatsNull(6)              '数量単位

            '（２）名称
            sDataArray(24) = .Item(lSheetRow + 1, 15).Text
            '（３）摘要
            sDataArray(25) = DeleteDoubleSpace(.Item(lSheetRow + 1, 33).Text)
            If Len(.Item(lSheetRow + 2, 33).Text) > 0 Then
                If Len(sDataArray(25)) = 0 Then
                    sDataArray(25) = .Item(lSheetRow + 2, 33).Text
                Else
                    sDataArray(25) = sDataArray(25) & vbCrLf & .Item(lSheetRow + 2, 33).Text
                End If
            End If

            ' The third spec line is read from column 52, not 33.
            If Len(.Item(lSheetRow + 3, 52).Text) > 0 Then
                If Len(sDataArray(25)) = 0 Then
                    sDataArray(25) = .Item(lSheetRow + 3, 52).Text
                ElseIf InStr(sDataArray(25), vbCrLf) = 0 Then
                    sDataArray(25) = sDataArray(25) & vbCrLf & .Item(lSheetRow + 3, 52).Text
                Else
                    sDataArray(25) = sDataArray(25) & " " & .Item(lSheetRow + 3, 52).Text
                End If
            End If

            ' Hyphens are removed from the code before the number is extracted, as for 代価表
            ' references.
            sUserCode = .Item(lSheetRow + 2, 2).Text
            If (sUserCode Like "第*号代価表") = True Then
                sToriatuk = Replace(sUserCode, "-", "")
                sToriatuk = ThatsNull(GetNumInText(sToriatuk))
            End If
            If IsNumeric(sToriatuk) Then
                sDataArray(33) = sToriatuk
            End If

                '（１２）数量
                sDataArray(27) = "1"                '数量
                '（１３）単位
                sDataArray(26) = ChrW(12288)

                ' Scans rows +7, +10, … +40 (12 rows) for the total or per-unit marker. A total
                ' row supplies the quantity from column 19 and the unit from column 25; a blank
                ' quantity sets bValUnitIsNull. A per-unit row supplies only the unit.
                For lCnt = 7 To 3 * 14 - 1 Step 3
                    If .Item(lSheetRow + lCnt, 1).Text = "＊＊＊合計＊＊＊" Then
                        If .Item(lSheetRow + lCnt, 19).Text <> "" Then
                            sDataArray(27) = .Item(lSheetRow + lCnt, 19).Text
                        Else
                            bValUnitIsNull = True
                        End If
                        sDataArray(26) = Trim(.Item(lSheetRow + lCnt, 25).Text)
                        Exit For
                    ElseIf .Item(lSheetRow + lCnt, 1).Text = "＊＊単位当り＊＊" Then
                        sDataArray(26) = Trim(.Item(lSheetRow + lCnt, 25).Text)
                        Exit For
                    End If
                Next

                ' If no marker was found, the loop ends with lCnt = 43, which is above 41. The
                ' search then continues on up to 5 following pages, at offsets 43 to 215; for
                ' example, a marker 10 rows into the next page is read at lSheetRow + 53.
                If lCnt > 3 * 14 - 1 Then '2頁目を参照する
                    For lCnt2 = 43 To 5 * 43 Step 43
                        For lCnt = 7 To 3 * 14 - 1 Step 3
                            If .Item(lSheetRow + lCnt2 + lCnt, 1).Text = "＊＊＊合計＊＊＊" Then
                                ' On the following pages the quantity goes through FormatToString,
                                ' and a blank value does not set bValUnitIsNull.
                                sDataArray(27) = FormatToString(.Item(lSheetRow + lCnt2 + lCnt, 19).Text)
                                sDataArray(26) = Trim(.Item(lSheetRow + lCnt2 + lCnt, 25).Text)
                                Exit For
                            ElseIf .Item(lSheetRow + lCnt2 + lCnt, 1).Text = "＊＊単位当り＊＊" Then
                                sDataArray(26) = Trim(.Item(lSheetRow + lCnt2 + lCnt, 25).Text)
                                Exit For
                            End If
                        Next

                        ' lCnt ≤ 41 means the inner loop stopped on a marker, so later pages are
                        ' not searched.
                        If lCnt <= 3 * 14 - 1 Then Exit For
                    Next
                End If

                lReportNo = lReportNo + 1
                lLineNo = 1
                Call SaveDBLineData(genumReport.eDaika1, lReportNo, 0, lPageNo, sDataArray)
            End If
            'シート行番号インクリメント
            lSheetRow = lSheetRow + 6

            ' 12 detail rows of 3 sheet rows each, covering rows 6 to 41 of the page.
            For lCnt = 0 To 11
                Call Array.Clear(sDataArray, 0, sDataArray.Length)

                sDataArray(18) = 0
                sDataArray(19) = 0
                sDataArray(27) = 0
                sDataArray(28) = 0
                sDataArray(29) = 0
                sDataArray(30) = 0
                sDataArray(31) = 0
                sDataArray(32) = 0
                sDataArray(33) = 0
                sDataArray(34) = 0

                '名称
                sDataArray(24) = .Item(lSheetRow, 1).Text
                '摘要
                sDataArray(25) = DeleteDoubleSpace(.Item(lSheetRow + 1, 2).Text)

                If Len(.Item(lSheetRow + 2, 2).Text) > 0 Then
                    If Len(sDataArray(25)) = 0 Then
                        sDataArray(25) = .Item(lSheetRow + 2, 2).Text
                    Else
                        sDataArray(25) = sDataArray(25) & vbCrLf & .Item(lSheetRow + 2, 2).Text
                    End If
                End If

                '数量
                sDataArray(26) = DeleteDoubleSpace(.Item(lSheetRow + 1, 25).Text)           '単位
                ' A blank unit is stored as a full-width space; both unit and quantity come from
                ' row +1 (columns 25 and 19).
                If Len(sDataArray(26)) = 0 Then sDataArray(26) = ChrW(12288)
                sDataArray(27) = Format(.Item(lSheetRow + 1, 19).Text, "")                        '内訳

                If IsNumeric(sDataArray(27)) = False Then sDataArray(27) = "0"
                ' When the table's total had no quantity, every detail quantity is stored as 0,
                ' including on continuation pages.
                If bValUnitIsNull = True Then sDataArray(27) = "0"

                ' The reference is read on the row itself at column 50, unlike the row +3, column
                ' 51 cell used for 内訳書 pages.
                sToriatuk = .Item(lSheetRow, 50).Text
                If (sToriatuk Like "第*号内訳書") = True Then
                    sToriatuk = ThatsNull(GetNumInText(sToriatuk))
                    If IsNumeric(sToriatuk) = True Then
                        sDataArray(33) = sToriatuk
                        sDataArray(34) = ThatsNull(5)
                    End If
                ElseIf (sToriatuk Like "第*号代価表") = True Then
                    sToriatuk = Replace(sToriatuk, "-", "")
                    sToriatuk = ThatsNull(GetNumInText(sToriatuk))
                    If IsNumeric(sToriatuk) = True Then
                        sDataArray(33) = sToriatuk
                        sDataArray(34) = ThatsNull(6)
                    End If
                Else
                    sDataArray(25) = Replace(sDataArray(25), vbCrLf, " ")
                End If
                ' Column 44 is read from row +2 here.
                sDataArray(35) = .Item(lSheetRow + 2, 44).Text
                ' Rows with an empty name are not saved, but the line number still advances.
                If Len(sDataArray(24)) > 0 Then
                    Call SaveDBLineData(genumReport.eDaika1, lReportNo, lLineNo, lPageNo, sDataArray)
                End If
                lLineNo = lLineNo + 1
                lSheetRow = lSheetRow + 3
            Next
        End With

        ' Returns the pending error number, then the error is shown and cleared, as in the other
        ' parsers.
        XlsToMdbDaika = Err.Number

        If Err.Number <> 0 Then ShowError()

        If Err.Number <> 0 Then
            Call Err.Clear()
        End If

    End Function
#End Region

End Class
