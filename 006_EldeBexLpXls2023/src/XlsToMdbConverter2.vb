''' <summary>
''' Reads an estimate workbook into the estimating database, and supplies the fixed lists and names
''' the conversion host asks for before reading. The setup routines hand back constant arrays and
''' strings, and XlsToMdbInitType writes four PdfStreamHead rows, keyed eDaika1 to eDaika4, before
''' any sheet is read. XlsToMdb is then called once per sheet: it finds that sheet's index, reports
''' progress and picks a reader by the exact sheet name. Each reader walks its sheet in fixed row
''' blocks and fills a 42-slot string array per record, with slots 18, 19 and 27 to 32 preset to
''' "0". It passes that array to SaveDBLineData together with a report id, report number, line
''' number and page. The two unit-price readers number their reports from the highest ReportNo
''' already stored, so they depend on the rows written at init.
''' </summary>
Public Class XlsToMdbConverter2

    '本モジュールは、エクセルと積算システムのデータベース間のデータ変換と
    'データの正規化を行うカスタマイズモジュールです。
    'このモジュールは、エクセルをデータベースに変換(Xls2DB)する時に呼び出されます。
    'また、データベースのデータをエクセルやイメージファイル、PDFファイルに
    '変換する(DB2Xls)時に呼び出されます。
    'EXCELファイルからデータベースの正規化を行うには、GetFileNames関数で必要な
    'エクセルファイルのリストを作成します。次に、データベースを正規化する場合は、
    'GetDocumentNames関数で必要なドキュメントのリストを作成します。
    'データベースをエクセルファイルに変換する場合は、GetSheetNames関数で
    '必要なシート名のリストを作成します。

    '注意）コメントの記述は変更しないでください。

    '**************************************************************
    'Function Name :GetFileNames
    'Argunments    : (Out)sFileNames()   ファイル名の配列
    'Content       : エクセルファイル(フルパス)の配列を返す
    '**************************************************************
    Public Sub GetFileNames(ByRef sFileNames() As String)

        ' Any failing statement is skipped, and the Err check below clears the error, so the
        ' caller gets no error back from this routine.
        On Error Resume Next

        'ファイル数分の配列定義をする
        ReDim sFileNames(0)

        'ファイル名を設定する
        sFileNames(0) = ""

        ' The ByRef array passed in is replaced by a one-element array whose only entry is an
        ' empty string.
        If Err.Number Then
            Err.Clear()
        End If

    End Sub

    '**************************************************************
    'Function Name :GetSheetNames
    'Argunments    : (Out)sSheetNames()  シート名の配列
    'Content       : シート名の配列を返す
    '**************************************************************
    Public Sub GetSheetNames(ByRef sSheetNames() As String)

        ' Same error handling as GetFileNames: failures are skipped and the error is cleared
        ' before returning.
        On Error Resume Next

        ' ReDim discards the caller's array, so the returned list has exactly one slot, index 0.
        ReDim sSheetNames(0)
        ' The whole sheet list is the single entry "*".
        sSheetNames(0) = "*"

        If Err.Number Then
            Err.Clear()
        End If

    End Sub

    '**************************************************************
    'Function Name :GetDocumentNames
    'Argunments    : (Out)sDocumentNames(,)  ドキュメント名の配列
    'Content       : ドキュメント名の配列を返す
    '**************************************************************
    Public Sub GetDocumentNames(ByRef sDocumentNames(,) As String)

        ' The array is not resized here, so the caller must pass one of at least 2 rows by 8
        ' columns. Under Resume Next, each assignment whose index is out of range is skipped on
        ' its own, and the later ones still run.
        On Error Resume Next

        ' Column 4 gets only a row-0 name. Columns 6 and 7 get a base name in row 0 and the same
        ' name followed by " ,号" in row 1. Other cells are left as the caller passed them.
        sDocumentNames(0, 4) = "内訳表"
        sDocumentNames(0, 6) = "施工歩掛表"
        ' These row-1 strings are identical to the hName values that XlsToMdbInitType writes for
        ' eDaika1 and eDaika2.
        sDocumentNames(1, 6) = "施工歩掛表 ,号"
        sDocumentNames(0, 7) = "単価表 SJ"
        sDocumentNames(1, 7) = "単価表 SJ ,号"

        If Err.Number Then
            Err.Clear()
        End If

    End Sub

    '**************************************************************
    'Function Name :GetConvertPackageName
    'Argunments    : (Out)sConvertPackageName  変換パッケージ名
    '               (Out)sConvertSpecialName  拡張設計書
    'Content       : 変換パッケージ名を返す
    '             ：特殊処理用
    '**************************************************************
    Public Sub GetConvertPackageName(ByRef sConvertPackageName As String, ByRef sConvertSpecialName As String)

        ' Both outputs are set to empty strings, and errors are swallowed as in the other setup
        ' routines.
        On Error Resume Next

        sConvertPackageName = ""
        sConvertSpecialName = ""

        If Err.Number Then
            Err.Clear()
        End If

    End Sub

    '**************************************************************
    'Function Name : XlsToMdbInitType
    'Argunments    : 
    'Content       : Xls2DBメニューを開始後、最初に1度だけ呼び出されます。
    '          : 一度取り込んだ内容や、ファイル名をユーザー固有の情報としてデータベースに書き込む
    '          :　場合に、デフォルト値としてPdfStreamHeadテーブルに書き込みます。
    '          戻り値(値 = 処理の実行レベル）
    '     -1:次に関数が呼び出された時に引数にはPdfStreamDetailに書き込まれた値が渡ります
    '      0:処理の実行レベルが上がりますが、同じ処理を継続します
    '    >=1:XlsToMdbが呼び出されます。1シートに対し1回づつ呼び出されます。
    '**************************************************************
    Public Function XlsToMdbInitType() As Integer

        ' No return value is assigned, so the function returns 0, the Integer default.
        On Error Resume Next

        Dim lErr As Integer

        'PdfStreamHead更新
        gclsDbWork.AddNew("PdfStreamHead")
        ' Each block stages one PdfStreamHead row by calling AddNew, then AddData per column, then
        ' AddUpdate, in that order. The four blocks differ only in ReportId (eDaika1 to eDaika4)
        ' and hName.
        gclsDbWork.AddData("ReportId", genumReport.eDaika1)
        ' ReportNo -1 matters for numbering in XlsToMdbDaika. If this is the only eDaika1 row, its
        ' MAX(ReportNo) query yields -1, nReportNo starts at 0, and the first table header found
        ' is saved as report 1.
        gclsDbWork.AddData("ReportNo", (-1))
        gclsDbWork.AddData("LineNo", (-1))
        gclsDbWork.AddData("PageNo", (-1))
        ' Every one of the four rows carries the same Level3 value "UserCodeFormat"; only the
        ' hName text tells them apart.
        gclsDbWork.AddData("Level3", ("UserCodeFormat"))
        gclsDbWork.AddData("hName", "施工歩掛表 ,号")
        gclsDbWork.AddUpdate()

        gclsDbWork.AddNew("PdfStreamHead")
        gclsDbWork.AddData("ReportId", genumReport.eDaika2)
        gclsDbWork.AddData("ReportNo", (-1))
        gclsDbWork.AddData("LineNo", (-1))
        gclsDbWork.AddData("PageNo", (-1))
        gclsDbWork.AddData("Level3", ("UserCodeFormat"))
        gclsDbWork.AddData("hName", "単価表 SJ ,号")
        gclsDbWork.AddUpdate()

        gclsDbWork.AddNew("PdfStreamHead")
        gclsDbWork.AddData("ReportId", genumReport.eDaika3)
        gclsDbWork.AddData("ReportNo", (-1))
        gclsDbWork.AddData("LineNo", (-1))
        gclsDbWork.AddData("PageNo", (-1))
        gclsDbWork.AddData("Level3", ("UserCodeFormat"))
        ' "単価表 F ,号" and "施工P単価表 ,号" have no matching entry in GetDocumentNames; only the eDaika1
        ' and eDaika2 names appear there.
        gclsDbWork.AddData("hName", "単価表 F ,号")
        gclsDbWork.AddUpdate()

        gclsDbWork.AddNew("PdfStreamHead")
        gclsDbWork.AddData("ReportId", genumReport.eDaika4)
        gclsDbWork.AddData("ReportNo", (-1))
        gclsDbWork.AddData("LineNo", (-1))
        gclsDbWork.AddData("PageNo", (-1))
        gclsDbWork.AddData("Level3", ("UserCodeFormat"))
        gclsDbWork.AddData("hName", "施工P単価表 ,号")
        gclsDbWork.AddUpdate()

        If Err.Number Then
            Err.Clear()
        End If

    End Function
    '**************************************************************
    'Function Name :XlsToMdb
    'Argunments    : (Input)xlsBook  エクセルブックオブジェクト
    '               (Input)sSheetName シート名
    'Content       : 読み込むSheet名配列をセットし読み込み内容をDBへ書き込む
    'Note3         : DBへの書き込みはSaveDBLineData()を呼ぶ
    '**************************************************************
    Public Function XlsToMdb(ByRef xlsBook As C1.C1Excel.C1XLBook, ByRef sSheetName As String) As Integer

        ' Errors raised here or left pending by a reader are reported through ShowError at the end
        ' and then cleared.
        On Error Resume Next

        Dim lCtr As Integer
        Dim lErr As Integer
        Dim sSheetNames() As String
        Dim nUserCode As Integer
        Dim eUserCodeType As genumReport

        '該当シートの項目読込み
        For lCtr = 0 To xlsBook.Sheets.Count - 1
            ' If no sheet has this name, the loop runs to completion and lCtr ends equal to
            ' Sheets.Count, one past the last index.
            If xlsBook.Sheets(lCtr).Name = sSheetName Then
                Exit For
            End If
        Next

        ' Progress is 10 + Int(lCtr / Max(1, Count - 1) * 80). With 5 sheets and a match at index
        ' 2 it is 10 + Int(2 / 4 * 80) = 50; index 4 gives 90. Max(1, ...) keeps a one-sheet book
        ' from dividing by zero, giving 10. The count shown in the text is zero-based.
        gclsXls.RaiseEventProgress(lCtr.ToString & "シート目を読込中...", "", CInt(10 + Int((lCtr / Math.Max(1, xlsBook.Sheets.Count - 1)) * 80)))

        ' Dispatch needs an exact, full sheet-name match. Any other sheet is not read, lErr stays
        ' 0, and only a trapped error can make the result nonzero.
        If sSheetName = "設計書鏡" Then
            gclsXls.RaiseEventProgress("工事情報を読込中...", "3/4", 10)
            lErr = XlsToMdbHyousi(xlsBook, sSheetName)
        ElseIf sSheetName = "内訳表" Then
            gclsXls.RaiseEventProgress("内訳表を読込中...", "3/4", 20)
            ' The sheet index is passed on as the starting page number for the records that are
            ' saved.
            lErr = XlsToMdbUtiwake(xlsBook, sSheetName, lCtr)
        ElseIf sSheetName = "単価表（施工単価）" Then
            gclsXls.RaiseEventProgress("単価表（施工単価）を読込中...", "3/4", 40)
            ' The 施工単価 sheet is saved under eDaika1, and the 未登録代価 sheet below under eDaika2, each
            ' by its own reader because their column layouts differ.
            lErr = XlsToMdbDaika(xlsBook, sSheetName, lCtr, genumReport.eDaika1)
        ElseIf sSheetName = "単価表（未登録代価）" Then
            gclsXls.RaiseEventProgress("単価表（未登録代価）を読込中...", "3/4", 60)
            lErr = XlsToMdbDaika2(xlsBook, sSheetName, lCtr, genumReport.eDaika2)
        End If

        ' A reader's nonzero result takes priority. Only when the reader returned 0 is an error
        ' trapped in this routine itself returned instead.
        If lErr = 0 Then lErr = Err.Number
        XlsToMdb = lErr

        ' The error is cleared after it is shown, so the next per-sheet call starts with Err at 0.
        If Err.Number Then
            Call ShowError()
            Err.Clear()
        End If

    End Function


    ''=============================================================================
    ''   XLS --> MDB変換 Cover表用

    Private Function XlsToMdbHyousi(ByRef xlsBook As C1.C1Excel.C1XLBook, ByVal sSheetName As String) As Integer

        On Error Resume Next

        Dim sData(41) As String
        Dim xlsSheet As C1.C1Excel.XLSheet

        ' The sheet is fetched by name; Item(row, column) indexes below are zero-based.
        xlsSheet = xlsBook.Sheets.Item(sSheetName)

        With xlsSheet

            ' A sheet whose cell at row 2, column 2 reads "工事番号" produces no record. Any other
            ' content saves exactly one cover line.
            If ThatsNull(.Item(2, 2).Text) = "工事番号" Then
                'no op
            Else

                ' The buffer is reused, so it is cleared before the defaults are set; slots not
                ' set stay Nothing.
                Array.Clear(sData, 0, sData.Length)

                sData(18) = "0"
                sData(19) = "0"
                sData(27) = "0"
                sData(28) = "0"
                sData(29) = "0"
                sData(30) = "0"
                sData(31) = "0"
                sData(32) = "0"
                sData(33) = "0"
                sData(34) = "0"

                sData(24) = ThatsNull(.Item(1, 4).Text) '工事名
                sData(25) = ThatsNull(.Item(4, 4).Text) '摘要

                ' Quantity "1" overwrites the "0" default, and unit "式" is stored with it. Group
                ' rows in XlsToMdbUtiwake use the same pair.
                sData(27) = "1"
                sData(26) = "式"

                Call SaveDBLineData(genumReport.eCover, 1, 0, 0, sData)
            End If

        End With

        xlsSheet = Nothing

        ' The error number is captured as the result before the block below clears it, so XlsToMdb
        ' still sees the failure.
        XlsToMdbHyousi = Err.Number

        If Err.Number Then
            Call ShowError()
            Err.Clear()
        End If

    End Function

    ''=============================================================================
    ''   XLS --> MDB変換 内訳表用

    Private Function XlsToMdbUtiwake(ByRef xlsBook As C1.C1Excel.C1XLBook, ByVal sSheetName As String, ByVal lSheetNumber As Integer) As Integer

        Dim sData(41) As String
        Dim xlsSheet As C1.C1Excel.XLSheet
        Dim i As Integer
        Dim j As Integer
        Dim nRows As Integer
        Dim lErr As Integer
        Dim nPage As Integer
        Dim nCol As Integer
        Dim nUserCode As Integer
        Dim eUserCodeType As genumReport

        ' Unlike the other readers, this function has no On Error Resume Next, so the Err checks
        ' at its end only see an error number that is already set.
        xlsSheet = xlsBook.Sheets.Item(sSheetName)

        With xlsSheet

            nRows = .Rows.Count         '行数取得
            ' The page number is the zero-based sheet index and stays fixed for every record read
            ' from this sheet.
            nPage = lSheetNumber

            ' j is the line number. It starts at 1 and advances only when a record is saved.
            j = 1 'lineNo

            ' Looks for the 名称 header in column 1 after removing full-width and half-width spaces;
            ' data starts two rows below it. If there is no header, i ends at nRows - 1, the main
            ' loop never runs and nothing is saved.
            For i = 0 To nRows - 2
                If ThatsNull(.Item(i, 1).Text).Replace("　", "").Replace(" ", "") = "名称" Then
                    i = i + 2
                    Exit For
                End If
            Next

            ' Each entry takes a 4-row block. Reading stops at the 直接工事費計 row or when i reaches
            ' nRows - 1.
            Do While i < nRows - 1
                Array.Clear(sData, 0, sData.Length)

                sData(18) = "0"
                sData(19) = "0"
                sData(27) = "0"
                sData(28) = "0"
                sData(29) = "0"
                sData(30) = "0"
                sData(31) = "0"
                sData(32) = "0"
                sData(33) = "0"
                sData(34) = "0"

                ' Line breaks are removed from the name, but leading spaces are kept because the
                ' indent decides the level below.
                Dim sItemName As String = ThatsNull(.Item(i, 2).Text).Replace(vbLf, "").Replace(vbCr, "")
                ' The spec text joins column 6 of this row and the next one.
                Dim sSpec As String = (ThatsNull(.Item(i, 6).Text).Replace(vbLf, "").Replace(vbCr, "")) + (ThatsNull(.Item(i + 1, 6).Text).Replace(vbLf, "").Replace(vbCr, ""))

                If sItemName = "直接工事費計" Then
                    Exit Do
                ElseIf sSpec <> "" AndAlso sItemName = "" Then
                    ' 名称しかない行は工事追記行
                    sData(24) = Trim(sSpec)
                    ' A row with spec text but no name is a detail record (nCol 4); its trimmed
                    ' spec goes to slot 24.
                    nCol = 4
                ElseIf Left(sItemName, Len("      ")) = "      " OrElse Left(sItemName, Len("     ")) = "     " Then
                    ' 名称にスペースが入る場合は大工種
                    sData(23) = Trim(sItemName)
                    ' Longer indents are tested first, because a six-space prefix also starts with
                    ' four and two spaces. Five or more spaces give level 3, four give level 2,
                    ' and two or three give level 1.
                    nCol = 3
                ElseIf Left(sItemName, Len("    ")) = "    " Then
                    ' 名称にスペースが入る場合は中科目
                    sData(22) = Trim(sItemName)
                    nCol = 2
                ElseIf Left(sItemName, Len("  ")) = "  " Then
                    ' 名称にスペースが入る場合は中科目
                    sData(21) = Trim(sItemName)
                    nCol = 1
                Else
                    ' A name with exactly one leading space gets nCol -1 and is skipped. A row
                    ' with both name and spec empty has no leading space, so it is saved as level
                    ' 0 with an empty slot 20.
                    If Left(sItemName, 1) <> " " Then
                        sData(20) = Trim(sItemName)
                        nCol = 0
                    Else
                        nCol = -1
                    End If
                End If

                ' Only rows with a level of 0 or more are saved and numbered.
                If nCol >= 0 Then
                    ' Levels 0 to 3 are saved as one lump sum (式 × 1). Only detail rows read a
                    ' quantity, unit and user code, and they read them from the block's fourth row
                    ' (i + 3).
                    If nCol < 4 Then
                        ' 大工種・中科目・中項目あたりにも式数量が入っている場合がある
                        sData(26) = "式"
                        sData(27) = "1"
                    Else
                        ' The detail text joins column 6 of rows i + 2 and i + 3. Unit comes from
                        ' column 8, quantity from column 7, and the user code from column 13.
                        sData(25) = ThatsNull(.Item(i + 2, 6).Text).Replace(vbLf, "").Replace(vbCr, "") + ThatsNull(.Item(i + 3, 6).Text).Replace(vbLf, "").Replace(vbCr, "")
                        sData(26) = ThatsNull(.Item(i + 3, 8).Text)
                        sData(27) = CStr(ThatsNullNum(.Item(i + 3, 7).Text))
                        GetUserCode(ThatsNull(.Item(i + 3, 13).Text), nUserCode, eUserCodeType)
                        ' A nonzero code is true here. The code and its type are stored in slots
                        ' 33 and 34 as their numeric text.
                        If nUserCode Then
                            sData(33) = nUserCode
                            sData(34) = eUserCodeType
                        End If
                    End If
                    ' Every record from this sheet goes into eUtiwake report 1. The line number j
                    ' runs across all pages read in this call.
                    Call SaveDBLineData(genumReport.eUtiwake, 1, j, nPage, sData)
                    j = j + 1
                End If

                ' The block is consumed whether or not a record was saved.
                i = i + 4

                ' After every 8 saved lines (j = 9, 17, ...), scanning jumps to the next 名称
                ' header. Skipped rows never trigger the jump.
                If nCol >= 0 AndAlso (j - 1) Mod 8 = 0 Then
                    ' 数量が書き込まれていないと1行幅で保存されるため、調整
                    ' 8行ごとに要素がリセットされます
                    Do While i < nRows - 1
                        ' Searching resumes at the next 名称 header. If none is found, i reaches
                        ' nRows - 1 and the main loop ends.
                        If ThatsNull(.Item(i, 1).Text).Replace("　", "").Replace(" ", "") = "名称" Then
                            i = i + 2
                            Exit Do
                        End If
                        i = i + 1
                    Loop
                End If
            Loop

        End With

        xlsSheet = Nothing

        ' The current error number becomes the result before ShowError is called and the error is
        ' cleared.
        XlsToMdbUtiwake = Err.Number

        If Err.Number Then
            Call ShowError()
        End If

        If Err.Number Then
            Err.Clear()
        End If

    End Function

    ''' <summary>
    ''' Extracts the number from an outline text such as "単価表(SJ12)". Here IndexOf("(SJ") is 3, so
    ''' the digits start at 6, and ")" is at 8, giving Substring(6, 2) = "12". The result is 12 with
    ''' type eDaika2. The other prefixes read the text between the first "-" and the first ")".
    ''' </summary>
    Private Function GetUserCode(ByVal sOutline As String, ByRef nUserCode As Integer, ByRef eUserCodeType As genumReport) As Integer
        Dim sFrom As String
        Dim sTo As String

        ' Outputs are reset first, so an unknown prefix returns 0 with eNone.
        eUserCodeType = genumReport.eNone
        nUserCode = 0
        If sOutline.StartsWith("施工歩掛表(") Then
            eUserCodeType = genumReport.eDaika1
            sFrom = "-"
            sTo = ")"
        ElseIf sOutline.StartsWith("単価表(SJ") Then
            eUserCodeType = genumReport.eDaika2
            sFrom = "(SJ"
            sTo = ")"
        ElseIf sOutline.StartsWith("単価表(F") Then
            eUserCodeType = genumReport.eDaika3
            sFrom = "-"
            sTo = ")"
        ElseIf sOutline.StartsWith("施工P単価表(") Then
            eUserCodeType = genumReport.eDaika4
            sFrom = "-"
            sTo = ")"
        Else
            sFrom = ""
            sTo = ""
        End If
        If sFrom <> "" Then
            ' Only the first occurrence of each delimiter counts. If there is no ")", the length
            ' is negative and Substring throws. With no handler here, the exception goes to the
            ' caller with nUserCode already 0 and the type eNone.
            nUserCode = ThatsNullInt(sOutline.Substring(sOutline.IndexOf(sFrom) + sFrom.Length, sOutline.IndexOf(sTo) - sOutline.IndexOf(sFrom) - sFrom.Length))
        End If
        ' A zero code also resets the type, so callers need to test only nUserCode.
        If nUserCode = 0 Then
            eUserCodeType = genumReport.eNone
        End If
        GetUserCode = nUserCode
    End Function

    ''=============================================================================
    ''   XLS --> MDB変換 単価表（施工単価）用
    Private Function XlsToMdbDaika(ByRef xlsBook As C1.C1Excel.C1XLBook, ByVal sSheetName As String, ByVal lSheetNumber As Integer, ByVal eReport As genumReport) As Integer

        Dim sData(41) As String
        Dim xlsSheet As C1.C1Excel.XLSheet
        Dim i As Integer
        Dim j As Integer
        Dim nRows As Integer
        Dim lErr As Integer
        Dim nUserCode As Integer
        Dim nPage As Integer
        Dim eUserCodeType As genumReport
        Dim nReportNo As Integer
        Dim nLineNo As Integer

        xlsSheet = xlsBook.Sheets.Item(sSheetName)

        With xlsSheet

            nRows = .Rows.Count         '行数取得
            ' Report numbers continue from the highest ReportNo stored for eDaika1. This value is
            ' one below the first number used, because it is incremented again at each new report
            ' header.
            nReportNo = gclsDbWork.ExecuteScalarInteger("SELECT MAX(ReportNo) FROM PdfStreamHead WHERE ReportId=" + ThatsNullNum(genumReport.eDaika1).ToString) + 1
            ' nPage is incremented at every header, so the first table on a sheet with index 2 is
            ' saved as page 3.
            nPage = lSheetNumber

            nLineNo = 1 'lineNo

            ' The "TEMP" start value makes the first header found open a new report.
            Dim sLastUserCode = "TEMP"

            i = 1
            ' bLimit is False while scanning row by row for a "名称・規格" header, and True while
            ' reading the 4-row item blocks of that table.
            Dim bLimit As Boolean
            Do While i < nRows
                If bLimit = False Then
                    If ATrim(.Item(i, 1).Text) = "名称・規格" Then
                        bLimit = True
                        ' The table's user code is read two rows above the header, in column 7.
                        Call GetUserCode(ThatsNull(.Item(i - 2, 7).Text).Trim, nUserCode, eUserCodeType)
                        ' A table with the same code as the previous one is treated as a
                        ' continuation. It gets only a new page, and nLineNo is not reset, so its
                        ' lines follow on from the previous table's.
                        If sLastUserCode = ThatsNull(nUserCode) Then
                            nPage += 1
                        Else
                            nPage += 1
                            nReportNo += 1
                            nLineNo = 1
                            Array.Clear(sData, 0, sData.Length)

                            sData(18) = "0"
                            sData(19) = "0"
                            sData(27) = "0"
                            sData(28) = "0"
                            sData(29) = "0"
                            sData(30) = "0"
                            sData(31) = "0"
                            sData(32) = "0"

                            sData(24) = ThatsNull(.Item(i - 2, 1).Text).Trim
                            sData(25) = (ThatsNull(.Item(i - 1, 1).Text).Trim + " " + ThatsNull(.Item(i - 1, 6).Text).Trim).Trim
                            sData(27) = ThatsNull(.Item(i - 1, 7).Text).Trim
                            sData(26) = ThatsNull(.Item(i - 1, 8).Text).Trim
                            sData(34) = ThatsNull(CInt(eReport))
                            sData(33) = ThatsNull(nUserCode)
                            Call SaveDBLineData(eReport, nReportNo, 0, nPage, sData)
                            ' The saved code text is kept for the continuation check at the next
                            ' header.
                            sLastUserCode = sData(33)
                        End If
                    End If
                    i = i + 1
                Else
                    Dim sItemName = ThatsNull(.Item(i, 1).Text)
                    ' Column 1 of the block's third row (i + 2) holds the item's spec text. A "合計"
                    ' or "単位当り" there ends the table and switches back to header search.
                    Dim sTaisyou = ThatsNull(.Item(i + 2, 1).Text)

                    If ATrim(sTaisyou) = "合計" OrElse ATrim(sTaisyou) = "単位当り" Then
                        bLimit = False
                    Else
                        Array.Clear(sData, 0, sData.Length)

                        sData(18) = "0"
                        sData(19) = "0"
                        sData(27) = "0"
                        sData(28) = "0"
                        sData(29) = "0"
                        sData(30) = "0"
                        sData(31) = "0"
                        sData(32) = "0"
                        sData(33) = "0"
                        sData(34) = "0"

                        If sItemName <> "" Then
                            sData(24) = sItemName
                            sData(25) = sTaisyou
                            ' In this layout the unit is in column 3 and the quantity in column 2
                            ' of row i + 2.
                            sData(26) = ThatsNull(.Item(i + 2, 3).Text).Trim
                            sData(27) = CStr(ThatsNullNum(.Item(i + 2, 2).Text))
                            ' Column 7 of the block's last row may hold a reference code; if that
                            ' cell is empty, slots 33 to 35 keep their defaults.
                            If ThatsNull(.Item(i + 3, 7).Text) <> "" Then
                                Call GetUserCode(ThatsNull(.Item(i + 3, 7).Text), nUserCode, eUserCodeType)
                                ' Without a code, slot 35 joins the column 7 text of all four
                                ' rows. With a code, row i + 3 holds the code, so only the first
                                ' three rows are joined, and the code and type fill slots 33 and
                                ' 34.
                                If nUserCode = 0 Then
                                    ' UserCodeがないなら名前をいれるなど
                                    sData(35) = (((ThatsNull(.Item(i + 0, 7).Text) + " " + ThatsNull(.Item(i + 1, 7).Text)).Trim + " " + ThatsNull(.Item(i + 2, 7).Text)).Trim + " " + ThatsNull(.Item(i + 3, 7).Text)).Trim
                                Else
                                    sData(35) = ((ThatsNull(.Item(i + 0, 7).Text) + " " + ThatsNull(.Item(i + 1, 7).Text)).Trim + " " + ThatsNull(.Item(i + 2, 7).Text)).Trim
                                    sData(33) = nUserCode
                                    sData(34) = eUserCodeType
                                End If
                            End If
                            Call SaveDBLineData(eReport, nReportNo, nLineNo, nPage, sData)
                        End If
                    End If
                    ' The line counter and the 4-row step also run for the closing 合計/単位当り block,
                    ' so the scan resumes below it.
                    nLineNo += 1
                    i = i + 4
                End If
            Loop

        End With

        xlsSheet = Nothing

        ' The error number is returned before the block below clears it.
        XlsToMdbDaika = Err.Number

        If Err.Number Then
            Call ShowError()
            Err.Clear()
        End If

    End Function
    ''=============================================================================
    ''   XLS --> MDB変換 単価表（未登録代価）用
    Private Function XlsToMdbDaika2(ByRef xlsBook As C1.C1Excel.C1XLBook, ByVal sSheetName As String, ByVal lSheetNumber As Integer, ByVal eReport As genumReport) As Integer

        Dim sData(41) As String
        Dim xlsSheet As C1.C1Excel.XLSheet
        Dim i As Integer
        Dim j As Integer
        Dim nRows As Integer
        Dim lErr As Integer
        Dim nUserCode As Integer
        Dim nPage As Integer
        Dim eUserCodeType As genumReport
        Dim nReportNo As Integer
        Dim nLineNo As Integer

        ' Same scan as XlsToMdbDaika with the columns moved one to the left. The code is in column
        ' 6, and the header's spec, quantity and unit are in columns 5, 6 and 7.
        xlsSheet = xlsBook.Sheets.Item(sSheetName)

        With xlsSheet

            nRows = .Rows.Count         '行数取得
            ' The query uses the eDaika1 maximum, even though the records below are saved under
            ' the report id passed in.
            nReportNo = gclsDbWork.ExecuteScalarInteger("SELECT MAX(ReportNo) FROM PdfStreamHead WHERE ReportId=" + ThatsNullNum(genumReport.eDaika1).ToString) + 1
            nPage = lSheetNumber

            nLineNo = 1 'lineNo

            ' Starts as an empty string rather than "TEMP", so the first header is compared with
            ' an empty value.
            Dim sLastUserCode As String = ""

            i = 1
            Dim bLimit As Boolean
            Do While i < nRows
                If Not bLimit Then
                    If ATrim(.Item(i, 1).Text) = "名称・規格" Then
                        bLimit = True
                        Call GetUserCode(ThatsNull(.Item(i - 2, 6).Text).Trim, nUserCode, eUserCodeType)
                        If sLastUserCode = ThatsNull(nUserCode) Then
                            nPage += 1
                        Else
                            nPage += 1
                            nReportNo += 1
                            nLineNo = 1

                            Array.Clear(sData, 0, sData.Length)
                            sData(18) = "0"
                            sData(19) = "0"
                            sData(27) = "0"
                            sData(28) = "0"
                            sData(29) = "0"
                            sData(30) = "0"
                            sData(31) = "0"
                            sData(32) = "0"
                            ' Unlike XlsToMdbDaika, slot 33 is also preset here, but it is
                            ' overwritten with the user code before saving.
                            sData(33) = "0"

                            sData(24) = ThatsNull(.Item(i - 2, 1).Text).Trim
                            sData(25) = (ThatsNull(.Item(i - 1, 1).Text).Trim + " " + ThatsNull(.Item(i - 1, 5).Text).Trim).Trim
                            sData(27) = ThatsNull(.Item(i - 1, 6).Text).Trim
                            sData(26) = ThatsNull(.Item(i - 1, 7).Text).Trim
                            sData(34) = ThatsNull(CInt(eReport))
                            sData(33) = ThatsNull(nUserCode)
                            Call SaveDBLineData(eReport, nReportNo, 0, nPage, sData)
                            sLastUserCode = sData(33)
                        End If
                    End If
                    i = i + 1
                Else
                    Dim sItemName = ThatsNull(.Item(i, 1).Text)
                    Dim sTaisyou = ThatsNull(.Item(i + 2, 1).Text)

                    ' A "合計" or "単位当り" in the third row ends the table exactly as in
                    ' XlsToMdbDaika.
                    If ATrim(sTaisyou) = "合計" OrElse ATrim(sTaisyou) = "単位当り" Then
                        bLimit = False
                    Else
                        Array.Clear(sData, 0, sData.Length)
                        sData(18) = "0"
                        sData(19) = "0"
                        sData(27) = "0"
                        sData(28) = "0"
                        sData(29) = "0"
                        sData(30) = "0"
                        sData(31) = "0"
                        sData(32) = "0"
                        sData(33) = "0"
                        sData(34) = "0"
                        If sItemName <> "" Then
                            sData(24) = sItemName
                            sData(25) = sTaisyou
                            sData(26) = ThatsNull(.Item(i + 2, 3).Text).Trim
                            sData(27) = CStr(ThatsNullNum(.Item(i + 2, 2).Text))
                            ' The item's reference code is read from column 6 of the block's last
                            ' row.
                            If ThatsNull(.Item(i + 3, 6).Text) <> "" Then
                                Call GetUserCode(ThatsNull(.Item(i + 3, 6).Text), nUserCode, eUserCodeType)
                                ' The slot-35 text follows the same rule as XlsToMdbDaika, but
                                ' uses column 6.
                                If nUserCode = 0 Then
                                    ' UserCodeがないなら名前をいれるなど
                                    sData(35) = (((ThatsNull(.Item(i + 0, 6).Text) + " " + ThatsNull(.Item(i + 1, 6).Text)).Trim + " " + ThatsNull(.Item(i + 2, 6).Text)).Trim + " " + ThatsNull(.Item(i + 3, 6).Text)).Trim
                                Else
                                    sData(35) = ((ThatsNull(.Item(i + 0, 6).Text) + " " + ThatsNull(.Item(i + 1, 6).Text)).Trim + " " + ThatsNull(.Item(i + 2, 6).Text)).Trim
                                    sData(33) = nUserCode
                                    sData(34) = eUserCodeType
                                End If
                            End If
                            Call SaveDBLineData(eReport, nReportNo, nLineNo, nPage, sData)
                        End If
                    End If
                    ' The line number still advances for unsaved and closing blocks, so saved line
                    ' numbers can have gaps.
                    nLineNo += 1
                    i = i + 4
                End If
            Loop

        End With

        xlsSheet = Nothing

        ' The error number is the result, and it is shown and then cleared below.
        XlsToMdbDaika2 = Err.Number

        If Err.Number Then
            Call ShowError()
            Err.Clear()
        End If

    End Function

End Class
