' Converts an estimate workbook read through C1Excel into rows of the PdfStreamHead table through
' the shared gclsDbWork object, and answers name queries from a host converter. XlsToMdb is the
' per-sheet entry point: it finds the sheet, reports progress and picks the cover, breakdown,
' detail, unit-price or package unit-price routine by sheet name. Each of those routines walks the
' sheet in fixed row strides and passes a 42-slot string array to SaveDBLineData. The unit-price
' routines read back the highest ReportNo already stored, so sheets converted earlier shape the
' numbers given later. Everything runs under On Error Resume Next, so a failing statement is
' skipped and shows up only as a returned or cleared error number.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Public Class EstimateWorkbookExporter

    ''' <summary>
    ''' Set by the first cover sheet converted on this instance; later sheets whose names start with
    ''' "見積参考資料" then write nothing, so at most one cover record comes from one instance.
    ''' </summary>
    Dim mbMakedCover As Boolean

    '============================================================================
    '   pbm_get_file_names

    '   解説
    '       PowerBuilder アシスト シート変換DLLから呼ばれる関数｡
    '       変換元エクセル(*.xls)のファイル名一覧を返す｡

    '   機能
    '       C++　→　BC++(PoererBuilder)　のリレー用関数｡

    '   引数
    '       ByRef sFileNames(0)   As String      ファイル名一覧の配列

    '   戻り値
    '       なし
    '============================================================================
    Public Sub GetFileNames(ByRef sFileNames As String())
        ' Errors are skipped statement by statement and cleared at the end; the caller gets back a
        ' one-element array holding an empty string, whatever array it passed in.
        On Error Resume Next
        ReDim sFileNames(0)
        sFileNames(0) = ""
        If Err().Number <> 0 Then Err().Clear()
    End Sub

    '============================================================================
    '	pbm_get_sheet_names

    '   解説
    '       PowerBuilder アシスト シート変換DLLから呼ばれる関数｡
    '       変換元エクセル(*.xls)のシート名一覧を返す｡

    '   機能
    '       C++　→　BC++(PoererBuilder)　のリレー用関数｡

    '   引数
    '       ByRef sSheetNames(0) As String　シート名一覧の配列

    '   戻り値
    '       なし
    '============================================================================
    Public Sub GetSheetNames(ByRef sSheetNames As String())
        On Error Resume Next

        ' Resizes the caller's array to four slots; only the first is set, to "*", and the other
        ' three stay Nothing.
        ReDim sSheetNames(3)

        ' シート名一覧
        sSheetNames(0) = "*"
        If Err().Number <> 0 Then Err().Clear()
    End Sub

    '****************************************************************************
    '　GetDocumentNames
    '
    '　機能： 帳票シート名番号と帳票の名前の配列を返す
    '
    '　戻り値：なし
    '
    '　機能説明：
    '　　帳票シート名番号はGetSheetNamesでの返されたシート名の配列の添え字と同一。
    '　　帳票No.は添え字0から始まるものとする。
    '****************************************************************************
    '
    Public Sub GetDocumentNames(ByRef sDocumentNames(,) As String)
        ' The caller must pass an array sized at least 2 by 8. Under Resume Next an out-of-range
        ' assignment is skipped and the next one still runs, so a smaller array receives only the
        ' entries that fit. The second index is the sheet number; row 0 holds the report name and
        ' row 1 the numbered-table title, written as 第 and 号表 split by a comma.
        On Error Resume Next

        ' データベース帳票の帳票名
        sDocumentNames(0, 4) = "工事内訳表"
        sDocumentNames(0, 5) = "工種明細表"
        sDocumentNames(1, 5) = "工種第,号表"
        sDocumentNames(0, 6) = "施工内訳表"
        sDocumentNames(1, 6) = "施工第,号表"
        sDocumentNames(0, 7) = "施工内訳表（施工パッケージ）"
        sDocumentNames(1, 7) = "施工第,号表"


        If Err().Number <> 0 Then Err().Clear()
    End Sub

    '============================================================================
    ' DB変換用の様式を返す機能　2022仕様
    ' 　GetConvertPackageName
    '
    ' 機能： DlgConvert********PackageName.frm のDB IDを標準から得る
    '
    ' 戻り :nothing
    '============================================================================
    Public Sub GetConvertPackageName(ByRef sConvertPackageName As String, ByRef sConvertSpecialName As String)
        ' Both outputs get the same fixed identifier, and the caller reads them back through the
        ' ByRef parameters.
        On Error Resume Next

        ' フォーマットパッケージ(DBID)名　バージョン　固定部
        sConvertPackageName = "Okayama2022"
        sConvertSpecialName = "Okayama2022"

        If Err().Number <> 0 Then Err().Clear()
    End Sub


    '============================================================================
    '   COM_XLS_to_MDB_INITIAL

    '   解説
    '       PowerBuilder アシスト シート変換DLLから呼ばれる関数｡
    '       第,号表の書式をデータベースへ書込む

    '   機能
    '       C++　→　BC++(PoererBuilder)　のリレー用関数｡

    '   引数
    '       なし

    '   戻り値
    '	       なし
    '============================================================================
    Public Function XlsToMdbInitType() As Integer
        ' Writes one format row for each numbered report type: eMeisai, eDaika1 and eDaika2.
        ' ReportNo, LineNo and PageNo are -1, below any number the conversion routines assign. No
        ' return value is assigned, so the caller receives 0.
        On Error Resume Next

        ' Each record follows the AddNew, AddData, AddUpdate sequence. The three blocks differ
        ' only in ReportId and in the title, and eDaika1 and eDaika2 share "施工 第,号表".
        gclsDbWork.AddNew("PdfStreamHead")
        gclsDbWork.AddData("ReportId", genumReport.eMeisai)
        gclsDbWork.AddData("ReportNo", -1)
        gclsDbWork.AddData("LineNo", -1)
        gclsDbWork.AddData("PageNo", -1)
        gclsDbWork.AddData("Level3", "UserCodeFormat")
        gclsDbWork.AddData("hName", "工種 第,号表")
        gclsDbWork.AddUpdate()

        gclsDbWork.AddNew("PdfStreamHead")
        gclsDbWork.AddData("ReportId", genumReport.eDaika1)
        gclsDbWork.AddData("ReportNo", -1)
        gclsDbWork.AddData("LineNo", -1)
        gclsDbWork.AddData("PageNo", -1)
        gclsDbWork.AddData("Level3", "UserCodeFormat")
        gclsDbWork.AddData("hName", "施工 第,号表")
        gclsDbWork.AddUpdate()

        gclsDbWork.AddNew("PdfStreamHead")
        gclsDbWork.AddData("ReportId", genumReport.eDaika2)
        gclsDbWork.AddData("ReportNo", -1)
        gclsDbWork.AddData("LineNo", -1)
        gclsDbWork.AddData("PageNo", -1)
        gclsDbWork.AddData("Level3", "UserCodeFormat")
        gclsDbWork.AddData("hName", "施工 第,号表")
        gclsDbWork.AddUpdate()
        If Err().Number <> 0 Then Err().Clear()
    End Function

    '============================================================================
    '   XLS_to_MDB

    '   解説
    '       Xlsを読込、Mdbを書き込む処理をコールするルーチン

    '   機能
    '       C++　→　BC++(PoererBuilder)　のリレー用関数｡

    '   引数
    '       ByRef xlsBook As C1XLBook  Xlsファイルのブック
    '       ByRef sSheetName As String  変換するシート名

    '   戻り値
    '	       Integer 各シート変換処理の戻り値

    '   履歴：2006.03
    '============================================================================
    Public Function XlsToMdb(
    ByRef xlsBook As C1.C1Excel.C1XLBook,
       ByRef sSheetName As String) As Integer
        ' Returns the error number reported by the chosen routine, or 0 when the sheet name
        ' matches none of the branches.
        On Error Resume Next

        Dim i As Integer
        Dim lRetSheetCount As Integer

        ' The loop leaves i at the matching sheet's index, or at Sheets.Count when no name
        ' matches; i is then passed on as the starting page number.
        For i = 0 To xlsBook.Sheets.Count - 1
            If xlsBook.Sheets(i).Name = sSheetName Then Exit For
        Next
        ' Progress runs from 10 to 90 across the book: with five sheets and i = 2 the value is 10
        ' + Int(2 / 4 * 80) = 50.
        gclsXls.RaiseEventProgress(i.ToString & "シート目を読込中...", "", 10 + Int((i / (xlsBook.Sheets.Count - 1)) * 80))

        ' Branch order matters here. The package test must come before the plain "施工代価表" prefix
        ' test, because every package sheet name also starts with that prefix.
        If sSheetName.StartsWith("見積参考資料") Then
            lRetSheetCount = XlsToMdbHyousi(xlsBook, sSheetName)
        ElseIf sSheetName = "工事内訳表" Then
            lRetSheetCount = XlsToMdbUtiwake(xlsBook, sSheetName, i)
        ElseIf sSheetName = "工種明細表" Then
            lRetSheetCount = XlsToMdbMeisai(xlsBook, sSheetName, i)
        ElseIf sSheetName.StartsWith("施工代価表（施工パッケージ）") Then
            lRetSheetCount = XlsToMdbDaikaPackage(xlsBook, sSheetName, i, genumReport.eDaika2)

            ' After a package sheet, detail rows (LineNo > 0) still tagged with UserCodeType
            ' eDaika1 are retagged to eDaika2 when their UserCode equals a package header's
            ' UserCode. Only rows already stored are reached, so rows from sheets converted later
            ' are not retagged here.
            Dim dt As DataTable = gclsDbWork.DataTable("SELECT UserCode FROM PdfStreamHead WHERE ReportId=" & ThatsNullNum(genumReport.eDaika2).ToString _
                                                   & " AND LineNo=0;")
            For iRow As Integer = 0 To dt.Rows.Count - 1
                gclsDbWork.Execute("UPDATE PdfStreamHead SET UserCodeType=" & ThatsNullNum(genumReport.eDaika2).ToString _
                                   & " WHERE LineNo>0" _
                                   & " AND UserCodeType=" & ThatsNullNum(genumReport.eDaika1).ToString _
                                   & " AND UserCode=" & ThatsNull(dt.Rows(iRow)(0)))
            Next

        ElseIf sSheetName.StartsWith("施工代価表") Then
            lRetSheetCount = XlsToMdbDaika(xlsBook, sSheetName, i, genumReport.eDaika1)
        End If

        XlsToMdb = lRetSheetCount

        If Err().Number <> 0 Then
            ' The error is shown and cleared here, but its number has already been copied into the
            ' return value.
            ShowError()
            Err().Clear()
        End If
    End Function

    '============================================================================
    ' XlsToMdbHyousi(Cover)
    '   機能：見積参考資料の表紙情報をデータベースに入れる
    '
    '   機能説明：見出し項目の入った行を検索し、項目毎にデータベースに入れる
    '
    '   履歴：2005.01
    Private Function XlsToMdbHyousi(
    ByRef xlsBook As C1.C1Excel.C1XLBook,
                 ByVal sSheetName As String) As Integer
        On Error Resume Next

        If mbMakedCover Then Exit Function
        mbMakedCover = True

        Dim sLine(41) As String

        Dim xlsSheet As C1.C1Excel.XLSheet
        xlsSheet = xlsBook.Sheets(sSheetName)
        With xlsSheet
            ' Every record array starts cleared, with slots 18, 19 and 27 to 34 preset to "0". All
            ' routines here use the same pattern before filling the slots they need.
            Array.Clear(sLine, 0, sLine.Length)
            sLine(18) = "0"
            sLine(19) = "0"
            sLine(27) = "0"
            sLine(28) = "0"
            sLine(29) = "0"
            sLine(30) = "0"
            sLine(31) = "0"
            sLine(32) = "0"
            sLine(33) = "0"
            sLine(34) = "0"

            sLine(24) = ThatsNull(.Item(8, 12).Text).Replace("　", " ").Replace("  ", " ") & " " & _
            ThatsNull(.Item(13, 12).Text).Replace("　", " ").Replace("  ", " ")
            sLine(25) = ThatsNull(.Item(18, 12).Text).Replace("　", " ").Replace("  ", " ")
            sLine(27) = "1"

            ' Quantity slot 27 was set to "1" above, and slot 35 gets "式" just before the single
            ' save.
            sLine(35) = "式" : SaveDBLineData(genumReport.eCover, 1, 0, 0, sLine)

        End With
        xlsSheet = Nothing

        XlsToMdbHyousi = Err().Number
        If Err().Number <> 0 Then
            ShowError()
            Err().Clear()
        End If
    End Function

    '============================================================================
    ' XlsToMdbUtiwake
    '   機能：内訳書[見積り書] のデータベース変換
    '
    '   機能説明：表紙を作成し、項目欄を作成する
    '
    '   履歴：2005.10
    Private Function XlsToMdbUtiwake(
    ByRef xlsBook As C1.C1Excel.C1XLBook,
       ByVal sSheetName As String,
       ByVal lSheetNumber As Integer) As Integer
        ' Walks the breakdown sheet in four-row slots from row 9 and writes eUtiwake records under
        ' report number 1. The column holding the text decides the level: columns 4, 6, 8, 10 and
        ' 14 give levels 0 to 4. Text in column 8 or 10 is instead stored as a level-4 item when
        ' the cell three rows down in column 116 starts with "工種".
        On Error Resume Next

        Dim sLine(41) As String
        Dim xlsSheet As C1.C1Excel.XLSheet

        Dim total As Integer

        xlsSheet = xlsBook.Sheets(sSheetName)
        With xlsSheet
            Dim nRows As Integer
            nRows = .Rows.Count

            Dim nPage_Number As Integer
            ' Page numbers start at the sheet's index in the book and rise by one at each page
            ' break in the loop below.
            nPage_Number = lSheetNumber

            Dim nDisplay_Seq_No As Integer
            ' Counts every slot visited, skipped ones included, so saved records keep their
            ' position in the sheet and line numbers can have gaps.
            nDisplay_Seq_No = 1

            Dim y As Integer
            y = 9

            Dim bFlgKamokuAdd As Boolean = True

            Dim bStartPass As Boolean
            Dim bFirst As Boolean = True

            Do While y < nRows
                If bStartPass Then
                    bStartPass = False
                    bFlgKamokuAdd = True
                End If

                ' Skipping rule: a row mentioning "直接工事費" turns adding off, and it stays off until
                ' a row mentioning "本工事費". That row is skipped too, and the end of the same
                ' iteration turns adding back on through bStartPass.
                If ThatsNull(.Item(y, 2).Value).IndexOf("直接工事費") > -1 Then
                    bFlgKamokuAdd = False       '条件により追加しない
                ElseIf ThatsNull(.Item(y, 2).Value).IndexOf("本工事費") > -1 Then
                    bStartPass = True
                    bFlgKamokuAdd = False       '条件により追加しない
                End If

                Dim lReportNo As Integer = -1

                If bFlgKamokuAdd = True Then
                    '   工種

                    Array.Clear(sLine, 0, sLine.Length)
                    sLine(18) = "0"
                    sLine(19) = "0"
                    sLine(27) = "0"
                    sLine(28) = "0"
                    sLine(29) = "0"
                    sLine(30) = "0"
                    sLine(31) = "0"
                    sLine(32) = "0"
                    sLine(33) = "0"
                    sLine(34) = "0"

                    If ThatsNull(xlsSheet(y, 4).Text) <> "" Then
                        '科目
                        lReportNo = 0
                        sLine(20) = ThatsNull(xlsSheet(y, 4).Text)
                    ElseIf ThatsNull(xlsSheet(y, 6).Text) <> "" Then
                        '契約名称
                        lReportNo = 1
                        sLine(21) = ThatsNull(xlsSheet(y, 6).Text)
                    ElseIf ThatsNull(xlsSheet(y, 8).Text) <> "" Then

                        ' A "工種" reference in column 116 of the slot's last row turns the row into
                        ' an item with a reference. It gets unit "式", its quantity from column 54,
                        ' the reference number in slot 33 and kind 5 in slot 34.
                        If Not ThatsNull(xlsSheet(y + 3, 116).Text).StartsWith("工種") Then
                            lReportNo = 2
                            sLine(22) = ThatsNull(xlsSheet(y, 8).Text)
                        Else

                            lReportNo = 4
                            sLine(24) = ThatsNull(xlsSheet(y, 8).Text)
                            sLine(26) = "式"
                            sLine(27) = ThatsNullNum(xlsSheet(y + 3, 54).Text)
                            ' Remarks join column 117 of the slot's first three rows. The inner
                            ' and outer Trim drop separators left by empty cells, so "A", "", ""
                            ' gives "A" rather than "A  ".
                            sLine(35) = (ThatsNull(xlsSheet(y, 117).Text) & " " & (ThatsNull(xlsSheet(y + 1, 117).Text) & " " & ThatsNull(xlsSheet(y + 2, 117).Text)).Trim).Trim

                            ' Hyphens are removed before the number is extracted, so a reference
                            ' such as "工種 1-2" reaches GetNumInTextInt as "工種 12".
                            total = GetNumInTextInt(ThatsNull(xlsSheet(y + 3, 116).Text).Replace("-", ""))

                            sLine(33) = total
                            sLine(34) = 5     '内訳

                        End If


                    ElseIf ThatsNull(xlsSheet(y, 10).Text) <> "" Then

                        If Not ThatsNull(xlsSheet(y + 3, 116).Text).StartsWith("工種") Then
                            lReportNo = 3
                            sLine(23) = ThatsNull(xlsSheet(y, 10).Text)
                        Else

                            lReportNo = 4
                            sLine(24) = ThatsNull(xlsSheet(y, 10).Text)
                            sLine(26) = "式"
                            sLine(27) = ThatsNullNum(xlsSheet(y + 3, 54).Text)
                            sLine(35) = (ThatsNull(xlsSheet(y, 117).Text) & " " & (ThatsNull(xlsSheet(y + 1, 117).Text) & " " & ThatsNull(xlsSheet(y + 2, 117).Text)).Trim).Trim

                            total = GetNumInTextInt(ThatsNull(xlsSheet(y + 3, 116).Text).Replace("-", ""))

                            sLine(33) = total
                            sLine(34) = 5     '内訳

                        End If

                    ElseIf ThatsNull(xlsSheet(y, 14).Text) <> "" Then

                        lReportNo = 4
                        sLine(24) = ThatsNull(xlsSheet(y, 14).Text)
                        ' The description puts row y+1 on its own line, followed by rows y+2 and
                        ' y+3 joined by a space.
                        sLine(25) = ThatsNull(xlsSheet(y + 1, 14).Text) & vbCrLf & (ThatsNull(xlsSheet(y + 2, 14).Text) & " " & ThatsNull(xlsSheet(y + 3, 14).Text)).Trim
                        sLine(26) = ThatsNull(xlsSheet(y + 3, 69).Text).Trim
                        sLine(27) = ThatsNullNum(xlsSheet(y + 3, 54).Text)

                        sLine(35) = (ThatsNull(xlsSheet(y, 117).Text) & " " & (ThatsNull(xlsSheet(y + 1, 117).Text) & " " & ThatsNull(xlsSheet(y + 2, 117).Text)).Trim).Trim

                        ' A reference is stored only when it begins with "施工", and it then gets
                        ' kind 6. A row without one keeps the preset "0" in slots 33 and 34.
                        If ThatsNull(xlsSheet(y + 3, 116).Text).StartsWith("施工") Then
                            total = GetNumInTextInt(ThatsNull(xlsSheet(y + 3, 116).Text).Replace("-", ""))

                            sLine(33) = total
                            sLine(34) = 6     '内訳
                        End If
                    End If

                    ' lReportNo stays -1 when none of the text columns has text, so blank slots
                    ' write nothing.
                    If lReportNo >= 0 AndAlso lReportNo <= 4 Then
                        If bFirst Then
                            ' Only the first record saved from this sheet gets "1" in slot 19.
                            sLine(19) = "1"     '代価表タイトル表示
                            bFirst = False
                        End If

                        ' Saved under report 1, with the slot counter as line number and the
                        ' current page.
                        SaveDBLineData(genumReport.eUtiwake, 1, nDisplay_Seq_No, nPage_Number, sLine)
                    End If
                End If

                nDisplay_Seq_No = nDisplay_Seq_No + 1   '項目数

                ' A page is 47 rows, and its items start at row 9. With four-row steps, y goes
                ' from 41 to 45; 45 Mod 47 is 45, and adding 11 gives 56, which is row 9 of the
                ' next page.
                y = y + 4
                If y Mod 47 >= 45 Then
                    nPage_Number = nPage_Number + 1     '頁加算

                    y = y + 11
                End If

                If bStartPass Then
                    bFlgKamokuAdd = True
                    bStartPass = False
                End If
            Loop

        End With
        xlsSheet = Nothing

        ' Returns the last error number left by Resume Next, or 0 when every statement succeeded.
        XlsToMdbUtiwake = Err().Number
        If Err().Number <> 0 Then
            ShowError()
            Err().Clear()
        End If
    End Function


    '============================================================================
    ' XlsToMdbMeisai
    '   機能：工種明細書のデータベース変換
    Private Function XlsToMdbMeisai(
    ByRef xlsBook As C1.C1Excel.C1XLBook,
       ByVal sSheetName As String,
       ByVal lSheetNumber As Integer) As Integer
        On Error Resume Next

        Dim sLine(41) As String
        ' nPage starts at 0 and becomes 1 at the first header, so report numbers in this sheet run
        ' 1, 2, 3 in order of new table numbers.
        Dim nPage As Integer
        Dim xlsSheet As C1.C1Excel.XLSheet

        Dim total As Integer

        xlsSheet = xlsBook.Sheets(sSheetName)
        With xlsSheet
            Dim nRows As Integer
            nRows = .Rows.Count

            Dim nPage_Number As Integer
            nPage_Number = lSheetNumber

            Dim nRow_Number As Integer
            nRow_Number = 1

            Dim y As Integer
            y = 9

            Dim bFlgKamokuAdd As Boolean = True

            Dim temp_title As String = ""


            Do While y < nRows

                ' With the stepping below, this is true for the first item row of every page: 9,
                ' 56, 103 and so on.
                If y Mod 47 = 9 Then
                    '科目名取得
                    Array.Clear(sLine, 0, sLine.Length)
                    sLine(18) = "0"
                    sLine(19) = "0"
                    sLine(27) = "0"
                    sLine(28) = "0"
                    sLine(29) = "0"
                    sLine(30) = "0"
                    sLine(31) = "0"
                    sLine(32) = "0"
                    sLine(33) = "0"
                    sLine(24) = ThatsNull(.Item(y - 5, 2).Text)
                    sLine(25) = ""     '特記事項があれば表示
                    sLine(27) = "1"    '内訳表枚数
                    sLine(26) = "式"   '内訳表数量単位
                    sLine(34) = 5      '代価表区分 = 内訳

                    ' 基本代価表番号
                    sLine(33) = GetNumInTextStr(.Item(y - 3, 119).Text)

                    ' temp_title holds the previous header's number. A table spanning several
                    ' pages is therefore written once, and its rows keep the same running line
                    ' count.
                    If temp_title = sLine(33) Then
                        nPage_Number = nPage_Number + 1     '複数頁加算
                    Else
                        nPage_Number = nPage_Number + 1     '頁加算
                        nPage = nPage + 1
                        nRow_Number = 1
                        bFlgKamokuAdd = True
                        SaveDBLineData(genumReport.eMeisai, nPage, 0, nPage_Number, sLine)
                        temp_title = sLine(33)
                    End If

                End If

                '単位当りがあったら、以降は追加しない
                If ThatsNull(.Item(y, 2).Value).IndexOf("単位当り") > -1 Then
                    bFlgKamokuAdd = False       '条件により追加しない
                End If

                Dim lReportNo As Integer = -1

                If bFlgKamokuAdd = True Then
                    '   工種

                    Array.Clear(sLine, 0, sLine.Length)
                    sLine(18) = "0"
                    sLine(19) = "0"
                    sLine(27) = "0"
                    sLine(28) = "0"
                    sLine(29) = "0"
                    sLine(30) = "0"
                    sLine(31) = "0"
                    sLine(32) = "0"
                    sLine(33) = "0"
                    sLine(34) = "0"

                    If ThatsNull(xlsSheet(y, 4).Text) <> "" Then
                        '科目
                        lReportNo = 0
                        sLine(20) = ThatsNull(xlsSheet(y, 4).Text)
                    ElseIf ThatsNull(xlsSheet(y, 6).Text) <> "" Then
                        '契約名称
                        lReportNo = 1
                        sLine(21) = ThatsNull(xlsSheet(y, 6).Text)
                    ElseIf ThatsNull(xlsSheet(y, 8).Text) <> "" Then
                        '欄が混在している場合の処理(例:構造物)
                        If Not ThatsNull(xlsSheet(y + 3, 116).Text).StartsWith("工種") Then
                            lReportNo = 2
                            sLine(22) = ThatsNull(xlsSheet(y, 8).Text)
                        Else

                            lReportNo = 4
                            sLine(24) = ThatsNull(xlsSheet(y, 8).Text)
                            sLine(26) = "式"
                            sLine(27) = ThatsNullNum(xlsSheet(y + 3, 54).Text)

                            sLine(35) = (ThatsNull(xlsSheet(y, 117).Text) & " " & (ThatsNull(xlsSheet(y + 1, 117).Text) & " " & ThatsNull(xlsSheet(y + 2, 117).Text)).Trim).Trim

                            total = GetNumInTextInt(ThatsNull(xlsSheet(y + 3, 116).Text).Replace("-", ""))

                            sLine(33) = total
                            sLine(34) = 5     '内訳

                        End If

                    ElseIf ThatsNull(xlsSheet(y, 10).Text) <> "" Then

                        '欄が混在している場合の処理(例:構造物)
                        If Not ThatsNull(xlsSheet(y + 3, 116).Text).StartsWith("工種") Then
                            lReportNo = 3
                            sLine(23) = ThatsNull(xlsSheet(y, 10).Text)
                        Else

                            lReportNo = 4
                            sLine(24) = ThatsNull(xlsSheet(y, 10).Text)
                            sLine(26) = "式"
                            sLine(27) = ThatsNullNum(xlsSheet(y + 3, 54).Text)

                            sLine(35) = (ThatsNull(xlsSheet(y, 117).Text) & " " & (ThatsNull(xlsSheet(y + 1, 117).Text) & " " & ThatsNull(xlsSheet(y + 2, 117).Text)).Trim).Trim

                            total = GetNumInTextInt(ThatsNull(xlsSheet(y + 3, 116).Text).Replace("-", ""))

                            sLine(33) = total
                            sLine(34) = 5     '内訳

                        End If

                    ElseIf ThatsNull(xlsSheet(y, 14).Text) <> "" Then

                        lReportNo = 4
                        sLine(24) = ThatsNull(xlsSheet(y, 14).Text)
                        sLine(25) = ThatsNull(xlsSheet(y + 1, 14).Text) & vbCrLf & (ThatsNull(xlsSheet(y + 2, 14).Text) & " " & ThatsNull(xlsSheet(y + 3, 14).Text)).Trim
                        sLine(26) = ThatsNull(xlsSheet(y + 3, 69).Text).Trim
                        sLine(27) = ThatsNullNum(xlsSheet(y + 3, 54).Text)

                        sLine(35) = (ThatsNull(xlsSheet(y, 117).Text) & " " & (ThatsNull(xlsSheet(y + 1, 117).Text) & " " & ThatsNull(xlsSheet(y + 2, 117).Text)).Trim).Trim

                        If ThatsNull(xlsSheet(y + 3, 116).Text).StartsWith("施工") Then
                            total = GetNumInTextInt(ThatsNull(xlsSheet(y + 3, 116).Text).Replace("-", ""))

                            sLine(33) = total
                            sLine(34) = 6     '内訳
                        End If
                    End If

                    If lReportNo >= 0 AndAlso lReportNo <= 4 Then
                        ' Rows go under the current table's report number nPage, with their
                        ' running line number and page.
                        SaveDBLineData(genumReport.eMeisai, nPage, nRow_Number, nPage_Number, sLine)
                    End If
                End If

                nRow_Number = nRow_Number + 1   '項目数

                y = y + 4
                If y Mod 47 >= 45 Then
                    nPage_Number = nPage_Number + 1     '頁加算
                    y = y + 11
                End If
            Loop

        End With
        xlsSheet = Nothing

        XlsToMdbMeisai = Err().Number
        If Err().Number <> 0 Then
            ShowError()
            Err().Clear()
        End If
    End Function


    '============================================================================
    ' XlsToMdbDaika
    '   機能：代価表のデータベース変換
    '
    '   機能説明：代価表を作成し、単位当り以降の摘要を条件として
    '             代価表の見出しに書き込む。
    '
    '   履歴　：2005.
    Private Function XlsToMdbDaika(
    ByRef xlsBook As C1.C1Excel.C1XLBook,
    ByVal sSheetName As String,
     ByVal lSheetNumber As Integer,
     ByVal eReport As genumReport) As Integer
        ' Converts a unit-price sheet in three-row slots from row 9. Each page top reads the table
        ' header. Rows are saved as eDaika1 items until a "単位当り" marker, and after that the rows
        ' are collected as condition text. That text goes into TEMP2 of the table's header once
        ' the table ends.
        On Error Resume Next

        Dim sLine(41) As String
        Dim s単位当り摘要 As String = ""

        Dim xlsSheet As C1.C1Excel.XLSheet

        Dim total As Integer

        xlsSheet = xlsBook.Sheets(sSheetName)
        With xlsSheet
            Dim nRows As Integer
            nRows = .Rows.Count

            '基本代価表
            Dim lReportNo As Integer
            ' Report numbers continue past the highest eDaika1 ReportNo already stored, so several
            ' unit-price sheets do not reuse numbers. The first header in this sheet gets that
            ' value plus one more.
            lReportNo = gclsDbWork.ExecuteScalarInteger($"SELECT MAX(ReportNo) FROM PdfStreamHead WHERE ReportId={ThatsNullNum(genumReport.eDaika1).ToString}") + 1

            Dim nPage_Number As Integer
            nPage_Number = lSheetNumber

            Dim nDisplay_Seq_No As Integer
            nDisplay_Seq_No = 1

            Dim y As Integer
            y = 9

            Dim bFlgKamokuAdd As Boolean = True

            Dim n前単位当り番号 As String = ""

            Do While y < nRows
                If y Mod 47 = 9 Then

                    Array.Clear(sLine, 0, sLine.Length)
                    sLine(18) = "0"
                    sLine(19) = "0"
                    sLine(27) = "0"
                    sLine(28) = "0"
                    sLine(29) = "0"
                    sLine(30) = "0"
                    sLine(31) = "0"
                    sLine(32) = "0"
                    sLine(33) = "0"

                    sLine(24) = ThatsNull(.Item(y - 3, 2).Text).Trim
                    sLine(25) = ThatsNull(.Item(y - 2, 2).Text).Trim & vbNewLine _
                                & (ThatsNull(.Item(y - 2, 44).Text).Trim & " " & ThatsNull(.Item(y - 2, 86).Text).Trim).Trim
                    sLine(27) = ThatsNull(.Item(y - 2, 126).Text).Trim   '数量
                    sLine(26) = ThatsNull(.Item(y - 2, 139).Text).Trim   '単位
                    ' Full-width parentheses around the unit are removed, so "（m3）" becomes "m3".
                    If sLine(26).StartsWith("（") AndAlso sLine(26).EndsWith("）") Then sLine(26) = sLine(26).Substring(1, sLine(26).Length - 2) '（ ）で囲まれていれば外す
                    sLine(34) = ThatsNull(6)   '施工代価表
                    ' The table number in slot 33 tells a new table from a continuation page. It
                    ' is also placed unquoted in the TEMP2 UPDATE, so it has to be numeric text.
                    sLine(33) = GetNumInTextStr(ThatsNull(.Item(y - 3, 106).Text).Replace("-", ""))        '代価表番号

                    If n前単位当り番号 = sLine(33) Then
                        nPage_Number = nPage_Number + 1     '複数頁加算
                    Else
                        nPage_Number = nPage_Number + 1     '頁加算
                        lReportNo = lReportNo + 1
                        nDisplay_Seq_No = 1                 '項目数初期化
                        bFlgKamokuAdd = True

                        SaveDBLineData(genumReport.eDaika1, lReportNo, 0, nPage_Number, sLine)

                        If s単位当り摘要 <> "" Then
                            'UserCode が 同じものに対する登録なので 最後に 登録する
                            gclsDbWork.Execute($"UPDATE PdfStreamHead SET TEMP2='{DeleteDoubleSpace(s単位当り摘要).Replace("'", "''")}' WHERE ReportId={ThatsNullNum(genumReport.eDaika1).ToString} AND LineNo=0 AND UserCode={n前単位当り番号}")
                        End If
                        s単位当り摘要 = ""
                        n前単位当り番号 = sLine(33)
                    End If

                End If

                '単位当りがあったら、以降は摘要として扱う
                If ThatsNull(.Item(y + 1, 4).Value).IndexOf("単位当り") > -1 Then
                    bFlgKamokuAdd = False       '条件により追加しない
                End If

                If bFlgKamokuAdd = True Then

                    Array.Clear(sLine, 0, sLine.Length)
                    sLine(18) = "0"
                    sLine(19) = "0"
                    sLine(27) = "0"
                    sLine(28) = "0"
                    sLine(29) = "0"
                    sLine(30) = "0"
                    sLine(31) = "0"
                    sLine(32) = "0"
                    sLine(33) = "0"
                    sLine(34) = "0"

                    If ThatsNull(xlsSheet(y, 4).Text) <> "" Then
                        '科目
                        sLine(24) = ThatsNull(xlsSheet(y, 4).Text)
                        sLine(25) = (ThatsNull(xlsSheet(y + 1, 6).Text) & " " & ThatsNull(xlsSheet(y + 2, 6).Text)).Trim
                        sLine(26) = ThatsNull(xlsSheet(y + 1, 62).Text).Trim
                        sLine(27) = ThatsNullNum(xlsSheet(y + 1, 48).Text)
                        sLine(35) = (ThatsNull(xlsSheet(y + 1, 111).Text) & " " & ThatsNull(xlsSheet(y + 2, 111).Text)).Trim
                        If ThatsNull(xlsSheet(y, 130).Text).StartsWith("施工") Then
                            total = GetNumInTextInt(ThatsNull(xlsSheet(y, 130).Text).Replace("-", ""))

                            sLine(33) = total
                            sLine(34) = 6     '内訳
                        End If

                        SaveDBLineData(genumReport.eDaika1, lReportNo, nDisplay_Seq_No, nPage_Number, sLine)

                    End If
                ElseIf ThatsNull(xlsSheet(y, 6).Text) <> "" Then

                    '摘要
                    If s単位当り摘要 <> "" Then s単位当り摘要 &= vbNewLine
                    ' This branch runs only while adding is off, so it collects condition text.
                    ' Each non-empty cell in columns 6 and 72 of the slot's three rows goes on its
                    ' own line, with a line break between slots.
                    s単位当り摘要 &= ThatsNull(xlsSheet(y, 6).Text)
                    If ThatsNull(xlsSheet(y, 72).Text) <> "" Then s単位当り摘要 &= vbNewLine & ThatsNull(xlsSheet(y, 72).Text)
                    If ThatsNull(xlsSheet(y + 1, 6).Text) <> "" Then s単位当り摘要 &= vbNewLine & ThatsNull(xlsSheet(y + 1, 6).Text)
                    If ThatsNull(xlsSheet(y + 1, 72).Text) <> "" Then s単位当り摘要 &= vbNewLine & ThatsNull(xlsSheet(y + 1, 72).Text)
                    If ThatsNull(xlsSheet(y + 2, 6).Text) <> "" Then s単位当り摘要 &= vbNewLine & ThatsNull(xlsSheet(y + 2, 6).Text)
                    If ThatsNull(xlsSheet(y + 2, 72).Text) <> "" Then s単位当り摘要 &= vbNewLine & ThatsNull(xlsSheet(y + 2, 72).Text)
                End If

                nDisplay_Seq_No = nDisplay_Seq_No + 1   '項目数

                ' Slots are three rows apart: 9, 12, ..., 42, 45. Row 45 crosses the page end, so
                ' y jumps to 56, which is row 9 of the next page.
                y = y + 3
                If y Mod 47 >= 45 Then
                    nPage_Number = nPage_Number + 1     '頁加算

                    y = y + 11
                End If
            Loop
            ' The last table's condition text is written after the loop, but only when some text
            ' was collected and a table number was seen.
            If s単位当り摘要 <> "" AndAlso n前単位当り番号 <> "" Then gclsDbWork.Execute($"UPDATE PdfStreamHead SET TEMP2='{DeleteDoubleSpace(s単位当り摘要).Replace("'", "''")}' WHERE ReportId={ThatsNullNum(genumReport.eDaika1).ToString} AND LineNo=0 AND UserCode={n前単位当り番号}")
        End With
        xlsSheet = Nothing

        XlsToMdbDaika = Err().Number
        If Err().Number <> 0 Then
            ShowError()
            Err().Clear()
        End If
    End Function

    '============================================================================
    ' XlsToMdbDaikaPackage
    '   機能：代価表（施工パッケージ）のデータベース変換

    '   機能説明：代価表を作成し、単位当り以降の摘要を条件として
    '             代価表の見出しに書き込む。

    '   履歴　：2005.10
    Private Function XlsToMdbDaikaPackage(
    ByRef xlsBook As C1.C1Excel.C1XLBook,
    ByVal sSheetName As String,
     ByVal lSheetNumber As Integer,
     ByVal eReport As genumReport) As Integer
        ' Walks package sheets the same way as XlsToMdbDaika, with four differences. Items start
        ' at row 10. Records are eDaika2. Header cells sit one row higher relative to y. And each
        ' finished table's header gets a TEMP2 value, which is "条件なし" when no condition text was
        ' collected.
        On Error Resume Next

        Dim sLine(41) As String
        Dim s単位当り摘要 As String = ""

        Dim xlsSheet As C1.C1Excel.XLSheet

        xlsSheet = xlsBook.Sheets(sSheetName)
        With xlsSheet
            Dim nRows As Integer
            nRows = .Rows.Count

            '基本代価表
            Dim lReportNo As Integer
            ' Numbering continues past the highest eDaika2 ReportNo already stored, on the same
            ' pattern as the plain unit-price routine.
            lReportNo = gclsDbWork.ExecuteScalarInteger($"SELECT MAX(ReportNo) FROM PdfStreamHead WHERE ReportId={ThatsNullNum(genumReport.eDaika2).ToString}") + 1

            Dim nPage_Number As Integer
            nPage_Number = lSheetNumber

            Dim nDisplay_Seq_No As Integer
            nDisplay_Seq_No = 1

            Dim y As Integer
            y = 10

            Dim bFlgKamokuAdd As Boolean = True

            Dim n前単位当り番号 As String = ""

            Do While y < nRows
                ' Offset 10 matches the start row. With three-row steps, y runs 10, 13, ..., 43,
                ' 46; the page break sends 46 to 57, and 57 Mod 47 is 10.
                If y Mod 47 = 10 Then

                    Array.Clear(sLine, 0, sLine.Length)
                    sLine(18) = "0"
                    sLine(19) = "0"
                    sLine(27) = "0"
                    sLine(28) = "0"
                    sLine(29) = "0"
                    sLine(30) = "0"
                    sLine(31) = "0"
                    sLine(32) = "0"
                    sLine(33) = "0"

                    sLine(24) = ThatsNull(.Item(y - 4, 2).Text).Trim
                    sLine(25) = ThatsNull(.Item(y - 3, 2).Text).Trim & vbNewLine _
                                & (ThatsNull(.Item(y - 3, 44).Text).Trim & " " & ThatsNull(.Item(y - 3, 86).Text).Trim).Trim
                    sLine(27) = ThatsNull(.Item(y - 3, 126).Text).Trim   '数量
                    sLine(26) = ThatsNull(.Item(y - 3, 139).Text).Trim   '単位
                    If sLine(26).StartsWith("（") AndAlso sLine(26).EndsWith("）") Then sLine(26) = sLine(26).Substring(1, sLine(26).Length - 2) '（ ）で囲まれていれば外す
                    sLine(34) = ThatsNull(7)   '施工代価表パッケージ
                    sLine(33) = GetNumInTextStr(ThatsNull(.Item(y - 4, 106).Text).Replace("-", ""))        '代価表番号
                    ' Slot 40 is set to "1" only on package headers.
                    sLine(40) = "1"

                    If n前単位当り番号 = sLine(33) Then
                        nPage_Number = nPage_Number + 1     '複数頁加算
                    Else
                        nPage_Number = nPage_Number + 1     '頁加算
                        lReportNo = lReportNo + 1
                        nDisplay_Seq_No = 1                 '項目数初期化
                        bFlgKamokuAdd = True
                        SaveDBLineData(genumReport.eDaika2, lReportNo, 0, nPage_Number, sLine)

                        ' Retags detail rows stored before this call that refer to this table
                        ' number, moving them from eDaika1 to eDaika2. The sweep in XlsToMdb
                        ' repeats this for every package header once the sheet is done.
                        gclsDbWork.Execute($"UPDATE PdfStreamHead SET UserCodeType={ThatsNullNum(genumReport.eDaika2).ToString}" _
                                                         & " WHERE LineNo>0" _
                                                         & $" AND UserCodeType={ThatsNullNum(genumReport.eDaika1).ToString}" _
                                                         & $" AND UserCode={sLine(33)}")

                        ' On the first header n前単位当り番号 is still empty, so no update runs, and the
                        ' placeholder is cleared on the following line.
                        If s単位当り摘要 = "" Then s単位当り摘要 = "条件なし"
                        'UserCode が 同じものに対する登録なので 最後に 登録する
                        If n前単位当り番号 <> "" Then gclsDbWork.Execute($"UPDATE PdfStreamHead SET TEMP2='{DeleteDoubleSpace(s単位当り摘要).Replace("'", "''")}' WHERE ReportId={ThatsNullNum(genumReport.eDaika2).ToString} AND LineNo=0 AND UserCode={n前単位当り番号}")
                        s単位当り摘要 = ""
                        n前単位当り番号 = sLine(33)
                    End If

                End If

                ' Adding stops at a row whose column 3 reads "積算単価", or at a "単位当り" marker in
                ' column 3 of the row below. The next new table header turns it back on.
                If ThatsNull(.Item(y, 3).Value).Trim = "積算単価" OrElse ThatsNull(.Item(y + 1, 3).Value).IndexOf("単位当り") > -1 Then
                    bFlgKamokuAdd = False       '条件により追加しない
                End If

                If bFlgKamokuAdd = True Then
                    'mdb 情報を詰める
                    Array.Clear(sLine, 0, sLine.Length)
                    sLine(18) = "0"
                    sLine(19) = "0"
                    sLine(27) = "0"
                    sLine(28) = "0"
                    sLine(29) = "0"
                    sLine(30) = "0"
                    sLine(31) = "0"
                    sLine(32) = "0"
                    sLine(33) = "0"
                    sLine(34) = "0"

                    ' Package items take the name from column 3, the description from column 5 of
                    ' the next two rows, and remarks from column 138. The unit is fixed to "％" and
                    ' the quantity to "0".
                    If ThatsNull(xlsSheet(y, 3).Text) <> "" Then
                        '科目
                        sLine(24) = ThatsNull(xlsSheet(y, 3).Text)
                        sLine(25) = (ThatsNull(xlsSheet(y + 1, 5).Text) & " " & ThatsNull(xlsSheet(y + 2, 5).Text)).Trim
                        sLine(26) = "％"
                        sLine(27) = "0"
                        sLine(35) = (ThatsNull(xlsSheet(y + 1, 138).Text) & " " & ThatsNull(xlsSheet(y + 2, 138).Text)).Trim

                        SaveDBLineData(genumReport.eDaika2, lReportNo, nDisplay_Seq_No, nPage_Number, sLine)
                    End If
                ElseIf ThatsNull(xlsSheet(y, 5).Text) <> "" Then

                    '摘要
                    If s単位当り摘要 <> "" Then s単位当り摘要 &= vbNewLine
                    ' Condition text here comes from columns 5 and 79, rather than the 6 and 72
                    ' used in plain unit-price sheets.
                    s単位当り摘要 &= ThatsNull(xlsSheet(y, 5).Text)
                    If ThatsNull(xlsSheet(y, 79).Text) <> "" Then s単位当り摘要 &= vbNewLine & ThatsNull(xlsSheet(y, 79).Text)
                    If ThatsNull(xlsSheet(y + 1, 5).Text) <> "" Then s単位当り摘要 &= vbNewLine & ThatsNull(xlsSheet(y + 1, 5).Text)
                    If ThatsNull(xlsSheet(y + 1, 79).Text) <> "" Then s単位当り摘要 &= vbNewLine & ThatsNull(xlsSheet(y + 1, 79).Text)
                    If ThatsNull(xlsSheet(y + 2, 5).Text) <> "" Then s単位当り摘要 &= vbNewLine & ThatsNull(xlsSheet(y + 2, 5).Text)
                    If ThatsNull(xlsSheet(y + 2, 79).Text) <> "" Then s単位当り摘要 &= vbNewLine & ThatsNull(xlsSheet(y + 2, 79).Text)
                End If

                nDisplay_Seq_No = nDisplay_Seq_No + 1   '項目数

                ' The page test uses 44 instead of 45 because the slots are offset by one row: 43
                ' stays on the page, while 46 moves on.
                y = y + 3
                If y Mod 47 >= 44 Then
                    nPage_Number = nPage_Number + 1     '頁加算

                    y = y + 11
                End If
            Loop
            ' Whenever a table number was seen, the last table's header gets its TEMP2 value here,
            ' with "条件なし" substituted for empty text.
            If s単位当り摘要 = "" Then s単位当り摘要 = "条件なし"
            'UserCode が 同じものに対する登録なので 最後に 登録する
            If n前単位当り番号 <> "" Then gclsDbWork.Execute($"UPDATE PdfStreamHead SET TEMP2='{DeleteDoubleSpace(s単位当り摘要).Replace("'", "''")}' WHERE ReportId={ThatsNullNum(genumReport.eDaika2).ToString} AND LineNo=0 AND UserCode={n前単位当り番号}")

        End With
        xlsSheet = Nothing

        XlsToMdbDaikaPackage = Err().Number
        If Err().Number <> 0 Then
            ShowError()
            Err().Clear()
        End If
    End Function
End Class
