' Converts worksheets of a workbook read through C1Excel into rows of the PdfStreamHead table,
' written through the shared gclsDbWork object. XlsToMdbInitType first writes one seed header row
' for each of the six priced report types. XlsToMdb is then called once per sheet name: it finds
' the sheet's index, reports progress through gclsXls and picks a parser by a substring of the
' name. XlsToMdbUtiwake writes rows directly, while XlsToMdbMeisai and XlsToMdbDaika hand them to
' SaveDBLineData; all three read three-row item blocks at fixed columns into a 42-slot array whose
' slots 18 to 40 become the columns named by gsColName. Every method except GetValNumber runs
' under On Error Resume Next, so a failing statement is skipped and the method still runs to its
' end.
Imports C1.C1Excel
Imports System.Math
Public Class ExcelReportConverter


    '''=======================================================================
    ''' <summary>
    ''' 変換プロパティ情報を取得する
    ''' </summary>
    ''' <param name="sFileNames"></param>
    ''' <remarks></remarks>
    '''=======================================================================
    Public Sub GetFileNames(ByRef sFileNames() As String)
        ' The caller's array is replaced by a one-element array holding an empty string, so the
        ' caller gets one entry and never an empty array.
        On Error Resume Next

        ReDim sFileNames(0)
        sFileNames(0) = ""
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    '''=======================================================================
    ''' <summary>
    ''' シート名称配列情報を取得する
    ''' </summary>
    ''' <param name="sSheetNames"></param>
    ''' <remarks></remarks>
    '''=======================================================================
    Public Sub GetSheetNames(ByRef sSheetNames() As String)
        On Error Resume Next

        ' ReDim(2) makes three elements, indexes 0 to 2; only index 0 is set, to "*", and the
        ' other two stay Nothing.
        ReDim sSheetNames(2)
        sSheetNames(0) = "*"
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    '''=======================================================================
    ''' <summary>
    ''' ドキュメント一覧を作成する
    ''' </summary>
    ''' <param name="sDocumentNames"></param>
    ''' <remarks></remarks>
    '''=======================================================================
    Public Sub GetDocumentNames(ByRef sDocumentNames(,) As String)
        ' Writes into fixed cells of the caller's array, so it must already have at least 2 rows
        ' and 11 columns. Under On Error Resume Next an out-of-range assignment is skipped on its
        ' own and the rest still run. Columns 0 to 3 are left as they are.
        On Error Resume Next

        ' Row 0 holds a display name and row 1 the matching "prefix,号" text used as hName in
        ' XlsToMdbInitType. Column 4 has no row 1 entry.
        sDocumentNames(0, 4) = "内訳表"
        sDocumentNames(0, 5) = "Ａ代価"
        sDocumentNames(1, 5) = "Ａ,号"
        sDocumentNames(0, 6) = "Ｂ代価"
        sDocumentNames(1, 6) = "Ｂ,号"
        sDocumentNames(0, 7) = "Ｃ代価"
        sDocumentNames(1, 7) = "Ｃ,号"
        sDocumentNames(0, 8) = "特殊単価表"
        sDocumentNames(1, 8) = "特,号"
        sDocumentNames(0, 9) = "施工単価表"
        sDocumentNames(1, 9) = "単,号"
        ' Columns 9 and 10 share the same name and differ only in prefix, matching the Sxxx and
        ' Jxxx split in XlsToMdb.
        sDocumentNames(0, 10) = "施工単価表"
        sDocumentNames(1, 10) = "J,号"

        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    '''=======================================================================
    '''<summary>
    ''' データ変換プロパティのUPDATE条件を作成する
    '''</summary>
    ''' <param name="sConvertPackageName"></param>
    ''' <param name="sConvertSpecialName"></param>
    '''<remarks></remarks>
    '''=======================================================================
    Public Sub GetConvertPackageName(ByRef sConvertPackageName As String, ByRef sConvertSpecialName As String)
        On Error Resume Next

        ' Both outputs are set to empty whatever the caller passed in.
        sConvertPackageName = ""
        sConvertSpecialName = ""

        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' データベーススキーマ初期化(帳票毎)
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function XlsToMdbInitType() As Integer
        ' Seeds one PdfStreamHead row per type, eMeisai and eDaika1 to eDaika5, and none for
        ' eUtiwake. Each hName is the same prefix that GetDocumentNames puts in row 1.
        On Error Resume Next

        'ヘッダー変換
        gclsDbWork.AddNew("PdfStreamHead")              '明細ヘッダー
        gclsDbWork.AddData("ReportId", genumReport.eMeisai)
        ' The parsers start numbering from the stored MAX and raise any result of 0 or below to 1,
        ' so these -1 values never raise the starting number.
        gclsDbWork.AddData("ReportNo", -1)
        gclsDbWork.AddData("LineNo", -1)
        gclsDbWork.AddData("PageNo", -1)
        gclsDbWork.AddData("Level3", "UserCodeFormat")
        gclsDbWork.AddData("hName", "Ａ,号")
        gclsDbWork.AddUpdate()

        gclsDbWork.AddNew("PdfStreamHead")              '代価1
        gclsDbWork.AddData("ReportId", genumReport.eDaika1)
        gclsDbWork.AddData("ReportNo", -1)
        gclsDbWork.AddData("LineNo", -1)
        gclsDbWork.AddData("PageNo", -1)
        gclsDbWork.AddData("Level3", "UserCodeFormat")
        gclsDbWork.AddData("hName", "Ｂ,号")
        gclsDbWork.AddUpdate()

        gclsDbWork.AddNew("PdfStreamHead")              '代価2
        gclsDbWork.AddData("ReportId", genumReport.eDaika2)
        gclsDbWork.AddData("ReportNo", -1)
        gclsDbWork.AddData("LineNo", -1)
        gclsDbWork.AddData("PageNo", -1)
        gclsDbWork.AddData("Level3", "UserCodeFormat")
        gclsDbWork.AddData("hName", "Ｃ,号")
        gclsDbWork.AddUpdate()

        gclsDbWork.AddNew("PdfStreamHead")              '代価3
        gclsDbWork.AddData("ReportId", genumReport.eDaika3)
        gclsDbWork.AddData("ReportNo", -1)
        gclsDbWork.AddData("LineNo", -1)
        gclsDbWork.AddData("PageNo", -1)
        gclsDbWork.AddData("Level3", "UserCodeFormat")
        gclsDbWork.AddData("hName", "特,号")
        gclsDbWork.AddUpdate()

        gclsDbWork.AddNew("PdfStreamHead")              '代価4
        gclsDbWork.AddData("ReportId", genumReport.eDaika4)
        gclsDbWork.AddData("ReportNo", -1)
        gclsDbWork.AddData("LineNo", -1)
        gclsDbWork.AddData("PageNo", -1)
        gclsDbWork.AddData("Level3", "UserCodeFormat")
        gclsDbWork.AddData("hName", "単,号")
        gclsDbWork.AddUpdate()

        gclsDbWork.AddNew("PdfStreamHead")              '代価5
        gclsDbWork.AddData("ReportId", genumReport.eDaika5)
        gclsDbWork.AddData("ReportNo", -1)
        gclsDbWork.AddData("LineNo", -1)
        gclsDbWork.AddData("PageNo", -1)
        gclsDbWork.AddData("Level3", "UserCodeFormat")
        gclsDbWork.AddData("hName", "J,号")
        gclsDbWork.AddUpdate()

        If Err.Number <> 0 Then
            Err.Clear()
        End If
        ' Returns 0 even when an AddData or AddUpdate call failed, since the error is cleared
        ' above.
        Return 0
    End Function

    ''' <summary>
    ''' Xlsシートの指定データ範囲を取得し、DBに格納
    ''' </summary>
    ''' <param name="xlsBook">紐付け元SHEET</param> 
    ''' <param name="sSheetName">SHEET InDex</param> 
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function XlsToMdb(ByRef xlsBook As C1XLBook, ByVal sSheetName As String) As Integer
        On Error Resume Next

        ' An empty name returns 0 before any sheet lookup or database write.
        If sSheetName.Length = 0 Then Return 0
        ' A name containing 一覧 after its first character is skipped with 0 and nothing is written.
        If sSheetName.IndexOf("一覧") > 0 Then Return 0

        Dim iRtn As Integer
        Dim i As Integer
        ' Linear search by name. If nothing matches, i ends at Sheets.Count. The parsers reopen
        ' the sheet by name and use i only as the sheet number they store.
        For i = 0 To xlsBook.Sheets.Count - 1
            If xlsBook.Sheets(i).Name = sSheetName Then Exit For
        Next i
        ' Maps the sheet index onto 10 to 90 percent; for example, index 2 of 5 sheets gives 10 +
        ' Int(2 / 4 * 80) = 50.
        gclsXls.RaiseEventProgress(i.ToString & "シート目を読込中...", "", CInt(10 + Int((i / (xlsBook.Sheets.Count - 1)) * 80)))
        ' Branches are tested in order and the first substring match wins. A 施工単価表 sheet is
        ' converted only if its name also holds Sxxx or Jxxx. A name matching no branch leaves
        ' iRtn at 0 and writes no rows.
        If sSheetName.IndexOf("本工事費内訳書") > -1 Then
            iRtn = XlsToMdbUtiwake(xlsBook, sSheetName, i)
        ElseIf sSheetName.IndexOf("Ａ代価") > -1 Then
            iRtn = XlsToMdbMeisai(xlsBook, sSheetName, i)
        ElseIf sSheetName.IndexOf("Ｂ代価") > -1 Then
            iRtn = XlsToMdbDaika(xlsBook, sSheetName, i, genumReport.eDaika1)
        ElseIf sSheetName.IndexOf("Ｃ代価") > -1 Then
            iRtn = XlsToMdbDaika(xlsBook, sSheetName, i, genumReport.eDaika2)
        ElseIf sSheetName.IndexOf("特殊単価表") > -1 Then
            iRtn = XlsToMdbDaika(xlsBook, sSheetName, i, genumReport.eDaika3)
        ElseIf sSheetName.IndexOf("施工単価表") > -1 AndAlso sSheetName.IndexOf("Sxxx") > -1 Then
            iRtn = XlsToMdbDaika(xlsBook, sSheetName, i, genumReport.eDaika4)
        ElseIf sSheetName.IndexOf("施工単価表") > -1 AndAlso sSheetName.IndexOf("Jxxx") > -1 Then
            iRtn = XlsToMdbDaika(xlsBook, sSheetName, i, genumReport.eDaika5)
        End If

        'ヘッダー編集(起動時と同じに戻す)
        SetMdbStreamHeadUpperStand(genumReport.eMeisai)
        ' Together with the call above, these six calls run for every sheet that passed the name
        ' checks, whichever parser ran and also when none did.
        SetMdbStreamHeadUpperStand(genumReport.eDaika1)
        SetMdbStreamHeadUpperStand(genumReport.eDaika2)
        SetMdbStreamHeadUpperStand(genumReport.eDaika3)
        SetMdbStreamHeadUpperStand(genumReport.eDaika4)
        SetMdbStreamHeadUpperStand(genumReport.eDaika5)

        ' iRtn holds the parser's own returned error number; an error raised in this dispatcher
        ' itself is shown and cleared but not returned.
        If Err.Number <> 0 Then
            ShowError()
            Err.Clear()
        End If
        Return iRtn
    End Function

    '''<summary>
    ''' 内訳変換
    '''</summary>
    '''<param name="xlsBook">紐つけシート</param>
    '''<param name="sSheetName">紐つけシート名称</param>
    '''<remarks></remarks>
    '''<returns>Integer(0：成功　0以外：失敗)</returns>
    Private Function XlsToMdbUtiwake(ByRef xlsBook As C1XLBook, ByVal sSheetName As String, ByVal lSheetNumber As Integer) As Integer
        ' Reads the breakdown sheet as three-row items starting at row 3. An item's depth in the
        ' breakdown is judged by the leading spaces of its name cell.
        On Error Resume Next

        Dim xlSheet As XLSheet  'Excel.Worksheet
        Dim i As Integer
        Dim lMaxRow As Integer
        Dim sMoji As String
        Dim sItemArr(41) As String
        Dim lSPos As Integer         'データスペースSPOS
        Dim lHPos As Integer         'HPOS(TOP-DOWN)
        Dim lTPos As Integer         'TPOS(COLUMN MOVED)
        Dim lPageNo As Integer
        Dim lReportNo As Integer
        Dim lSpaceNumber As Integer
        Dim bFirst As Boolean

        xlSheet = xlsBook.Sheets(sSheetName)

        With xlSheet
            lMaxRow = .Rows.Count

            ' First pass: finds the deepest indentation, at most 10 spaces, among the column-0
            ' cells above the 直接工事費計 row. That depth later marks the leaf rows.
            lSpaceNumber = 0    '現場分を空けて、"　"２文字を列目を捜し、内訳書からスペースを数える。

            For lHPos = 0 To lMaxRow - 1
                '内訳行のスペース数を調査
                sMoji = .Item(lHPos, 0).Text
                If InStr(sMoji, "直接工事費計") > 0 Then
                    Exit For
                End If
                ' Every length from 10 down to 0 is tested and the largest all-space prefix is
                ' kept. A cell shorter than lTPos cannot match, because Left returns it whole;
                ' length 0 always matches.
                For lTPos = 10 To 0 Step -1
                    If Left(sMoji, lTPos) = Space(lTPos) Then
                        If lSpaceNumber < lTPos Then
                            lSpaceNumber = lTPos
                        End If
                    End If
                Next
            Next

            ' ReportNo is 1 for every row this method writes.
            lSPos = 1     '0=L.S, 1=C.O.A, 2=空行
            ' The PageNo column receives the sheet's index in the workbook.
            lPageNo = lSheetNumber '現場="0"扱い、"1"、"2"、・・・に並び直し

            ' LineNo continues after the largest already stored for eUtiwake; for example, a
            ' stored maximum of 57 makes the first row 58, and 0 or below becomes 1.
            lReportNo = gclsDbWork.ExecuteScalarInteger("SELECT MAX(LineNo) FROM PdfStreamHead WHERE ReportId=" & genumReport.eUtiwake) + 1
            If lReportNo <= 0 Then lReportNo = 1

            'シートをチェック
            lHPos = 3
            bFirst = True
            ' An item spans rows lHPos to lHPos+2. Column 6 of all three rows forms the remark.
            ' Row lHPos+1 holds the name, and row lHPos+2 holds the code, quantity, unit and
            ' reference in columns 0, 1, 2 and 5. The exit test looks one row ahead, so the item
            ' whose name is 直接工事費計 is not written.
            Do While (lHPos < lMaxRow)
                If InStr(.Item(lHPos + 1, 0).Text, "直接工事費計") > 0 Then Exit Do
                'データ作成

                '要素クリア
                Array.Clear(sItemArr, 0, sItemArr.Length)

                'デフォルトは0
                sItemArr(18) = "0" 'IDX
                ' Array.Clear leaves every slot Nothing; these defaults give zero-valued columns
                ' "0" instead, while slots 36 to 40 stay Nothing.
                sItemArr(19) = "0" '未使用項目

                sItemArr(27) = "0" '未使用項目
                sItemArr(28) = "0" '未使用項目
                sItemArr(29) = "0" '未使用項目
                sItemArr(30) = "0" '未使用項目
                sItemArr(31) = "0" '未使用項目
                sItemArr(32) = "0" '未使用項目
                sItemArr(33) = "0" '未使用項目
                sItemArr(34) = "0" '備考

                sMoji = .Item(lHPos + 1, 0).Text
                ' With lSpaceNumber 8: 8 or more leading spaces go to slot 24; 6 or 7 to 23; 4 or
                ' 5 to 22; 2 or 3 to 21; none to 20. If lSpaceNumber is 0 the first test matches
                ' every row, and if it is 6 or less, deeper rows are caught before the fixed
                ' levels.
                If Left(sMoji, lSpaceNumber) = Space(lSpaceNumber) Then
                    '内訳行
                    sItemArr(24) = Trim(sMoji)
                ElseIf Left(sMoji, 6) = Space(6) Then
                    'Ｂ代価名
                    sItemArr(23) = Trim(sMoji)
                ElseIf Left(sMoji, 4) = Space(4) Then
                    'Ｃ代価名
                    sItemArr(22) = Trim(sMoji)
                ElseIf Left(sMoji, 2) = Space(2) Then
                    'Ａ代価名
                    sItemArr(21) = Trim(sMoji)
                ElseIf Left(sMoji, 1) <> Space(1) Then
                    '本工事費内訳書行
                    sItemArr(20) = Trim(sMoji)
                Else
                    ' Only a name with exactly one leading space reaches here; it is stored like a
                    ' leaf row.
                    sItemArr(24) = Trim(sMoji)
                End If

                ' The code and unit are read from the third row of the item.
                sItemArr(25) = Trim(.Item(lHPos + 2, 0).Text) '％＃コード
                sItemArr(26) = .Item(lHPos + 2, 2).Text '単位
                ' Replaces the "0" default set above with the sheet's quantity.
                sItemArr(27) = ThatsNullNum(.Item(lHPos + 2, 1).Text) '数量

                'B 預備項目
                sItemArr(35) = Trim(.Item(lHPos, 6).Text & " " & .Item(lHPos + 1, 6).Text & " " & .Item(lHPos + 2, 6).Text) '備考

                '注文請書区分／発行番号Ａ,Ｂ,Ｃを置き換える
                sMoji = ThatsNull(.Item(lHPos + 2, 5).Text)
                ' A reference such as "Ｂ…号", written with full-width letters, points at another
                ' report. Slot 34 gets that report's type and slot 33 the number encoded by
                ' GetValNumber. Text that matches no pattern keeps both defaults of "0".
                If sMoji.Length > 0 Then
                    ' GetValNumber runs before the pattern test, so it also runs for text that
                    ' matches no pattern.
                    Dim sWK As String = GetValNumber(sMoji)
                    If sMoji Like "Ａ*号" Then
                        sItemArr(33) = sWK
                        sItemArr(34) = CStr(genumReport.eMeisai)
                    ElseIf sMoji Like "Ｂ*号" Then
                        sItemArr(33) = sWK
                        sItemArr(34) = CStr(genumReport.eDaika1)
                    ElseIf sMoji Like "Ｃ*号" Then
                        sItemArr(33) = sWK
                        sItemArr(34) = CStr(genumReport.eDaika2)
                    ElseIf sMoji Like "特*号" Then
                        sItemArr(33) = sWK
                        sItemArr(34) = CStr(genumReport.eDaika3)
                    ElseIf sMoji Like "単*号" Then
                        sItemArr(33) = sWK
                        sItemArr(34) = CStr(genumReport.eDaika4)
                    ElseIf sMoji Like "Ｊ*号" Then
                        sItemArr(33) = sWK
                        sItemArr(34) = CStr(genumReport.eDaika5)
                    End If
                End If

                '登録
                gclsDbWork.AddNew("PdfStreamHead")
                gclsDbWork.AddData("ReportId", genumReport.eUtiwake)
                gclsDbWork.AddData("ReportNo", lSPos)
                gclsDbWork.AddData("LineNo", lReportNo)
                gclsDbWork.AddData("PageNo", lPageNo)

                ' Slots 18 to 40 map to the columns named by gsColName. Slot 26, the unit, is
                ' stored untouched, while every other slot is trimmed and passed through
                ' DeleteDoubleSpace. Slots 0 to 17 and 41 are never written.
                For i = 18 To 40
                    If i = 26 Then
                        gclsDbWork.AddData(gsColName(i), sItemArr(i))
                    Else
                        gclsDbWork.AddData(gsColName(i), DeleteDoubleSpace(Trim(sItemArr(i))))
                    End If
                Next
                ' Only the first row written in each call, one per sheet, gets the head-top body
                ' delimiter.
                If bFirst = True Then
                    gclsDbWork.AddData("BodyDelimiter", glBODYDELIMITER_HEADTOP)
                    bFirst = False
                End If
                gclsDbWork.AddUpdate()

                lReportNo = lReportNo + 1
                lHPos = lHPos + 3
                ' Pages are 40 rows long and items sit at page offsets 3, 6 … 36, twelve per page.
                ' After 36, lHPos becomes 39, and 39 + 1 = 40 jumps it to 43, offset 3 of the next
                ' page.
                If (lHPos + 1) Mod 40 = 0 Then lHPos = lHPos + 4 '改ページバッグ
            Loop
        End With

        'Excel.Worksheet OBJECT解放
        xlSheet = Nothing

        ' The error number is saved before Err.Clear resets it, so the caller still sees whether
        ' something failed.
        Dim iRtn As Integer = Err.Number
        If Err.Number <> 0 Then
            ShowError()
            Err.Clear()
        End If
        Return iRtn
    End Function

    '''<summary>
    ''' Ａ代価変換
    '''</summary>
    '''<param name="xlsBook">紐つけシート</param>
    '''<param name="sSheetName">紐つけシート名称</param>
    '''<remarks></remarks>
    '''<returns>Integer(0：成功　0以外：失敗)</returns>
    Private Function XlsToMdbMeisai(ByRef xlsBook As C1XLBook, ByVal sSheetName As String, ByVal lSheetNumber As Integer) As Integer
        ' Reads a sheet laid out in 42-row pages. A header block starts each page and three-row
        ' detail items follow from page offset 5.
        On Error Resume Next

        Dim xlSheet As XLSheet 'Excel.Worksheet
        Dim lMaxRow As Integer
        Dim sItemArr(41) As String
        Dim lSPos As Integer                'データスペースSPOS
        Dim lHPos As Integer                'HPOS(TOP-DOWN)
        Dim lReportNo As Integer
        Dim lPageNo As Integer
        Dim sWkBlockName As String
        Dim sBuff As String
        Dim sWkV6() As String
        Dim eReport As genumReport

        xlSheet = xlsBook.Sheets(sSheetName)

        With xlSheet
            lMaxRow = .Rows.Count

            ' ReportNo continues from the stored maximum for eMeisai. A new block adds one more
            ' below, so the first block gets MAX+2, or 2 when the maximum is 0 or below.
            lReportNo = gclsDbWork.ExecuteScalarInteger("SELECT MAX(ReportNo) FROM PdfStreamHead WHERE ReportId=" & ThatsNullNum(genumReport.eMeisai).ToString)
            If lReportNo <= 0 Then
                lReportNo = 1
            Else
                lReportNo = lReportNo + 1
            End If
            ' lSPos stores the sheet index. lPageNo counts detail rows inside a block and restarts
            ' at 1 for each new block.
            lSPos = lSheetNumber '位置ＮＯ=現場に対応
            lPageNo = 1 'ページＮＯそのまま
            'シートをチェック
            lHPos = 0
            sWkBlockName = ""
            Do While (lHPos < lMaxRow)
                ' A total row sends lHPos to the first row of the next page; for example, lHPos 20
                ' gives Int(21 / 42) * 42 + 42 = 42, and 50 gives 84.
                If InStr(.Item(lHPos + 1, 0).Text, "        計") > 0 Then
                    ' 計行が存在するのと、その前に４行の空行が存在する
                    lHPos = Int((lHPos + 1) / 42) * 42 + 43 - 1
                    If lHPos >= lMaxRow Then Exit Do
                End If

                'データ作成
                If (lHPos + 1) Mod 42 = 1 Then
                    '要素クリア
                    Array.Clear(sItemArr, 0, sItemArr.Length)

                    'デフォルトは0
                    sItemArr(18) = "0" 'IDX
                    sItemArr(19) = "0" '未使用項目

                    sItemArr(27) = "0" '未使用項目
                    sItemArr(28) = "0" '未使用項目
                    sItemArr(29) = "0" '未使用項目
                    sItemArr(30) = "0" '未使用項目
                    sItemArr(31) = "0" '未使用項目
                    sItemArr(32) = "0" '未使用項目
                    sItemArr(33) = "0" '未使用項目

                    ' This header part runs only when lHPos is a multiple of 42, the first row of
                    ' a page. Header rows carry the report type in slot 34, unlike the detail
                    ' rows.
                    sItemArr(34) = CStr(genumReport.eMeisai) '帳票区分

                    sItemArr(24) = Trim(.Item(lHPos + 2, 0).Text) '品名
                    sBuff = ThatsNull(.Item(lHPos + 2, 6).Text) '備考
                    ' The loop runs while a double space occurs after index 0, and each Replace
                    ' removes every double space then present, so repeated spaces shrink to one.
                    Do While sBuff.IndexOf("  ") > 0
                        sBuff = Replace(sBuff, "  ", " ")
                    Loop
                    sWkV6 = Split(sBuff, " ")
                    ' Extends the split to three elements so that slot 1 exists, as Nothing, when
                    ' the remark has one word; for "X Y Z" the key is "Y".
                    ReDim Preserve sWkV6(2)
                    sItemArr(26) = sWkV6(1) '摘要キー
                    sItemArr(27) = GetNumInText(.Item(lHPos + 2, 6).Text) '摘要No.
                    ' The block key is the GetValNumber encoding of the row above the name. Equal
                    ' keys on consecutive pages mark a block that continues.
                    sItemArr(33) = GetValNumber(Trim(.Item(lHPos + 1, 0).Text)) '次行の備考

                    ' On a continuation page no header row is written, and ReportNo and the detail
                    ' counter carry on. A new key takes the next ReportNo, restarts the counter
                    ' and saves the header with PageNo 0.
                    If sWkBlockName = sItemArr(33) Then
                        '次行のが同じだった場合、増やさない
                    Else
                        lReportNo = lReportNo + 1
                        lPageNo = 1
                        eReport = genumReport.eMeisai
                        SaveDBLineData(eReport, lReportNo, 0, lSPos, sItemArr)
                        sWkBlockName = sItemArr(33)
                    End If

                    ' The header occupies page offsets 0 to 4, so the first detail item starts at
                    ' offset 5.
                    lHPos = lHPos + 5
                End If

                '要素クリア
                Array.Clear(sItemArr, 0, sItemArr.Length)

                'デフォルトは0
                sItemArr(18) = "0" 'IDX
                sItemArr(19) = "0" '未使用項目

                sItemArr(27) = "0" '未使用項目
                sItemArr(28) = "0" '未使用項目
                sItemArr(29) = "0" '未使用項目
                sItemArr(30) = "0" '未使用項目
                sItemArr(31) = "0" '未使用項目
                sItemArr(32) = "0" '未使用項目
                sItemArr(33) = "0" '未使用項目
                sItemArr(34) = "0" '未使用項目

                ' In a detail item, row lHPos+1 gives the specification and row lHPos+2 gives the
                ' name, unit and quantity. Column 6 of all three rows forms the remark.
                sItemArr(24) = Trim(.Item(lHPos + 1, 0).Text) '仕様
                sItemArr(25) = Trim(.Item(lHPos + 2, 0).Text) '品名
                sItemArr(26) = Trim(.Item(lHPos + 2, 2).Text) '単位
                sItemArr(27) = ThatsNullNum(Trim(.Item(lHPos + 2, 1).Text)) '数量

                sItemArr(35) =
                    Trim(.Item(lHPos, 6).Text & " " & .Item(lHPos + 1, 6).Text & " " & .Item(lHPos + 2, 6).Text) '備考

                '注文請書区分／発行番号Ａ,Ｂ,Ｃを置き換える
                sBuff = ThatsNull(.Item(lHPos + 2, 5).Text)
                If sBuff.Length > 0 Then
                    Dim sWK As String = GetValNumber(sBuff)
                    If sBuff Like "Ａ*号" Then
                        sItemArr(33) = sWK
                        sItemArr(34) = CStr(genumReport.eMeisai)
                    ElseIf sBuff Like "Ｂ*号" Then
                        sItemArr(33) = sWK
                        sItemArr(34) = CStr(genumReport.eDaika1)
                    ElseIf sBuff Like "Ｃ*号" Then
                        sItemArr(33) = sWK
                        sItemArr(34) = CStr(genumReport.eDaika2)
                    ElseIf sBuff Like "特*号" Then
                        sItemArr(33) = sWK
                        sItemArr(34) = CStr(genumReport.eDaika3)
                    ElseIf sBuff Like "単*号" Then
                        sItemArr(33) = sWK
                        sItemArr(34) = CStr(genumReport.eDaika4)
                    ElseIf sBuff Like "Ｊ*号" Then
                        sItemArr(33) = sWK
                        sItemArr(34) = CStr(genumReport.eDaika5)
                    End If
                End If

                '登録
                eReport = genumReport.eMeisai
                ' PageNo here is the detail counter, so details of one block are numbered 1, 2, 3
                ' … across continuation pages.
                SaveDBLineData(eReport, lReportNo, lPageNo, lSPos, sItemArr)

                lPageNo = lPageNo + 1
                lHPos = lHPos + 3
                ' Details sit at page offsets 5, 8 … 38, twelve per page; after 38, lHPos becomes
                ' 41 and steps to 42, the next page's header row.
                If (lHPos + 1) Mod 42 = 0 Then lHPos = lHPos + 1 '改ページバッグ
            Loop
        End With

        'Excel.Worksheet OBJECT解放
        xlSheet = Nothing

        ' The error number is saved before clearing so that XlsToMdb can return it.
        Dim iRtn As Integer = Err.Number
        If Err.Number <> 0 Then
            ShowError()
            Err.Clear()
        End If
        Return iRtn
    End Function

    '''<summary>
    ''' Ａ,Ｂ,Ｃ代価変換
    '''</summary>
    '''<param name="xlsBook">紐つけシート</param>
    '''<param name="sSheetName">紐つけシート名称</param>
    '''<param name="eReport">帳票No</param>
    '''<remarks></remarks>
    '''<returns>Integer(0：成功　0以外：失敗)</returns>
    Private Function XlsToMdbDaika(ByRef xlsBook As C1XLBook, ByVal sSheetName As String, ByVal lSheetNumber As Integer, ByVal eReport As genumReport) As Integer
        ' Same page and item layout as XlsToMdbMeisai, for the report type passed in. The header
        ' also fills slot 25 from the row below the name.
        On Error Resume Next

        Dim xlSheet As XLSheet 'Excel.Worksheet
        Dim lMaxRow As Integer
        Dim sItemArr(41) As String
        Dim lSPos As Integer                'SPOS(L.S/C.O.A//C.O.W)
        Dim lHPos As Integer                'HPOS(TOP-DOWN)
        Dim lReportNo As Integer
        Dim lPageNo As Integer
        Dim sWkBlockName As String
        Dim sBuff As String
        Dim sWkV6() As String

        xlSheet = xlsBook.Sheets(sSheetName)

        With xlSheet
            lMaxRow = .Rows.Count

            ' Numbering is kept per report type, from that type's stored maximum ReportNo.
            lReportNo = gclsDbWork.ExecuteScalarInteger("SELECT MAX(ReportNo) FROM PdfStreamHead WHERE ReportId=" & ThatsNullNum(eReport).ToString)
            If lReportNo <= 0 Then
                lReportNo = 1
            Else
                lReportNo = lReportNo + 1
            End If
            lSPos = lSheetNumber         '工事情報
            lPageNo = 1
            'シートをチェック
            lHPos = 0
            sWkBlockName = ""
            Do While (lHPos < lMaxRow)
                ' Same total-row jump as in XlsToMdbMeisai: lHPos moves to the first row of the
                ' next 42-row page.
                If InStr(.Item(lHPos + 1, 0).Text, "        計") > 0 Then
                    ' 計行が存在するのと、その前に４行の空行が存在する
                    lHPos = Int((lHPos + 1) / 42) * 42 + 43 - 1
                    If lHPos >= lMaxRow Then Exit Do
                End If
                'データ作成
                If (lHPos + 1) Mod 42 = 1 Then
                    '要素クリア
                    Array.Clear(sItemArr, 0, sItemArr.Length)

                    'デフォルトは0
                    sItemArr(18) = "0" 'IDX
                    sItemArr(19) = "0" '未使用項目

                    sItemArr(27) = "0" '未使用項目
                    sItemArr(28) = "0" '未使用項目
                    sItemArr(29) = "0" '未使用項目
                    sItemArr(30) = "0" '未使用項目
                    sItemArr(31) = "0" '未使用項目
                    sItemArr(32) = "0" '未使用項目
                    sItemArr(33) = "0" '未使用項目

                    sItemArr(34) = CStr(eReport) '帳票区分

                    sItemArr(24) = Trim(.Item(lHPos + 2, 0).Text) '品名
                    sBuff = Trim(.Item(lHPos + 3, 0).Text)

                    '見出しのカッコを取り除く処理
                    If sBuff.Length > 0 Then
                        ' Removes full-width brackets that enclose the whole text, then a trailing
                        ' comma; for example "（abc ,）" becomes "abc".
                        If sBuff.Substring(0, 1) = "（" AndAlso sBuff.Substring(sBuff.Length - 1, 1) = "）" Then
                            sBuff = Trim(sBuff.Substring(1, sBuff.Length - 2))
                            If sBuff.Substring(sBuff.Length - 1, 1) = "," Then
                                sBuff = Trim(sBuff.Substring(0, sBuff.Length - 1))
                            End If
                        End If
                    End If

                    ' Header slot 25 is the bracket-free subtitle; XlsToMdbMeisai leaves this slot
                    ' empty.
                    sItemArr(25) = sBuff
                    sBuff = ThatsNull(.Item(lHPos + 2, 6).Text) '備考
                    Do While sBuff.IndexOf("  ") > 0
                        sBuff = Replace(sBuff, "  ", " ")
                    Loop
                    sWkV6 = Split(sBuff, " ")
                    ReDim Preserve sWkV6(2)
                    ' The second word of the collapsed remark is the key, as in XlsToMdbMeisai.
                    sItemArr(26) = sWkV6(1) '摘要キー
                    sItemArr(27) = GetNumInText(.Item(lHPos + 2, 6).Text) '摘要No.
                    sItemArr(33) = GetValNumber(Trim(.Item(lHPos + 1, 0).Text)) '次行の備考

                    ' Consecutive pages with the same block key are treated as one block, so no
                    ' new header row or ReportNo is written.
                    If sWkBlockName = sItemArr(33) Then
                        '次行のが同じだった場合、増やさない
                    Else
                        lReportNo = lReportNo + 1
                        lPageNo = 1
                        ' The header row is saved with PageNo 0, so it comes before the details
                        ' numbered from 1.
                        SaveDBLineData(eReport, lReportNo, 0, lSPos, sItemArr)
                        sWkBlockName = sItemArr(33)
                    End If

                    ' The first detail item starts at page offset 5, below the five header rows.
                    lHPos = lHPos + 5
                End If
                '要素クリア
                Array.Clear(sItemArr, 0, sItemArr.Length)

                'デフォルトは0
                sItemArr(18) = "0" 'IDX
                sItemArr(19) = "0" '未使用項目

                sItemArr(27) = "0" '未使用項目
                sItemArr(28) = "0" '未使用項目
                sItemArr(29) = "0" '未使用項目
                sItemArr(30) = "0" '未使用項目
                sItemArr(31) = "0" '未使用項目
                sItemArr(32) = "0" '未使用項目
                sItemArr(33) = "0" '未使用項目
                sItemArr(34) = "0" '未使用項目

                ' The detail mapping is the same as in XlsToMdbMeisai; slot 34 holds "0" unless
                ' the reference cell names a report.
                sItemArr(24) = Trim(.Item(lHPos + 1, 0).Text) '仕様
                sItemArr(25) = Trim(.Item(lHPos + 2, 0).Text) '品名
                sItemArr(26) = Trim(.Item(lHPos + 2, 2).Text) '単位
                sItemArr(27) = ThatsNullNum(Trim(.Item(lHPos + 2, 1).Text)) '数量

                sItemArr(35) =
                    Trim(.Item(lHPos, 6).Text & " " & .Item(lHPos + 1, 6).Text & " " & .Item(lHPos + 2, 6).Text) '備考

                '注文請書区分／発行番号Ａ,Ｂ,Ｃを置き換える
                sBuff = ThatsNull(.Item(lHPos + 2, 5).Text)
                If sBuff.Length > 0 Then
                    Dim sWK As String = GetValNumber(sBuff)
                    If sBuff Like "Ａ*号" Then
                        sItemArr(33) = sWK
                        sItemArr(34) = CStr(genumReport.eMeisai)
                    ElseIf sBuff Like "Ｂ*号" Then
                        sItemArr(33) = sWK
                        sItemArr(34) = CStr(genumReport.eDaika1)
                    ElseIf sBuff Like "Ｃ*号" Then
                        sItemArr(33) = sWK
                        sItemArr(34) = CStr(genumReport.eDaika2)
                    ElseIf sBuff Like "特*号" Then
                        sItemArr(33) = sWK
                        sItemArr(34) = CStr(genumReport.eDaika3)
                    ElseIf sBuff Like "単*号" Then
                        sItemArr(33) = sWK
                        sItemArr(34) = CStr(genumReport.eDaika4)
                    ElseIf sBuff Like "Ｊ*号" Then
                        sItemArr(33) = sWK
                        sItemArr(34) = CStr(genumReport.eDaika5)
                    End If
                End If

                '登録
                SaveDBLineData(eReport, lReportNo, lPageNo, lSPos, sItemArr)

                ' The counter runs on across continuation pages and is reset only when a new block
                ' starts.
                lPageNo = lPageNo + 1
                lHPos = lHPos + 3
                ' After offset 38, lHPos becomes 41 and steps to 42, so the next loop pass reads
                ' the next page's header.
                If (lHPos + 1) Mod 42 = 0 Then lHPos = lHPos + 1 '改ページバッグ
            Loop
        End With

        'Excel.Worksheet OBJECT解放
        xlSheet = Nothing

        ' The error number is saved before Err.Clear so that the dispatcher can return it.
        Dim iRtn As Integer = Err.Number
        If Err.Number <> 0 Then
            ShowError()
            Err.Clear()
        End If
        Return iRtn
    End Function

    ''' <summary>
    ''' Encodes a "first-second" reference as first × 1000 + second. It has no error handler of its
    ''' own, so a conversion failure is raised into the calling method's On Error Resume Next.
    ''' </summary>
    Private Function GetValNumber(ByVal s As String) As String
        Dim sParts() As String = Split(s, "-")
        ' Keeps two elements so that index 1 exists, as Nothing, when the text has no hyphen.
        ReDim Preserve sParts(1)
        Dim lFirst As Integer = Convert.ToInt32(GetNumInText(sParts(0)))
        Dim lSecond As Integer = Convert.ToInt32(GetNumInText(sParts(1)))

        ' For example, if GetNumInText yields 12 and 3, the result is "12003".
        Return CStr(lFirst * 1000 + lSecond)
    End Function

End Class
