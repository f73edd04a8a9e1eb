' Reads the sheets of a C1XLBook and writes their rows into the PdfStreamHead work table through
' gclsDbWork and SaveDBLineData. The caller first takes the file, sheet and document name tables
' and the package names from the Get methods. XlsToMdbInitType seeds the report-type rows, and
' XlsToMdb is then called once per sheet name. XlsToMdb finds the sheet's index and hands it to
' the reader that matches the name. Each reader walks its sheet in fixed row blocks, fills a
' 42-slot string array per item and saves it with a report id, report number, line number and page
' number. LineNo 0 marks a report header row and LineNo above 0 marks its detail rows, and the
' later UPDATE statements depend on that split.
Option Strict Off
Option Explicit On

Public Class XlsToMdbConverter5
    ''---------------------------------------------------------------------------
    Private mbMakedCover As Boolean        ''//総括情報表を作ったかどうか

    ''--------------------------------------------------------------------------------
    ''　機能:   ファイル名インデックスを返す
    ''
    ''　引数:   sFileNames    出力パラメタ. ファイル名インデックス
    ''
    ''　戻り値:　なし
    ''
    Public Sub GetFileNames(ByRef sFileNames() As String)

        On Error Resume Next
        ' Always hands back exactly one entry, an empty string, whatever array the caller passed
        ' in.
        ReDim sFileNames(0)
        sFileNames(0) = ""

        If Err.Number <> 0 Then
            Err.Clear()
        End If

    End Sub

    ''--------------------------------------------------------------------------------
    ''　機能:   シート名インデックスを返す
    ''
    ''　引数:   sSheetNames    出力パラメタ. シート名インデックス
    ''
    ''　戻り値:　なし
    ''
    Public Sub GetSheetNames(ByRef sSheetNames() As String)

        On Error Resume Next
        ' Leaves four slots, of which only slot 0 is filled (with "*"); slots 1 to 3 stay Nothing.
        ReDim sSheetNames(3)
        sSheetNames(0) = "*"    ''先頭一致

        If Err.Number <> 0 Then
            Err.Clear()
        End If

    End Sub

    ''--------------------------------------------------------------------------------
    ''　機能:   ドキュメント名インデックスを返す
    ''
    ''　引数:   sDocumentNames    出力パラメタ. ドキュメント名インデックス
    ''
    ''　戻り値:　なし
    ''
    Public Sub GetDocumentNames(ByRef sDocumentNames(,) As String)

        On Error Resume Next

        ' Writes into an array the caller has already sized, which needs at least 2 rows and 8
        ' columns. Row 0 holds the document name and row 1 its table label, for columns 4 to 7.
        ' With a smaller array each out-of-range assignment raises an error that On Error Resume
        ' Next skips, and the error is cleared below.
        sDocumentNames(0, 4) = "工事内訳表"
        sDocumentNames(0, 5) = "工種明細表"
        sDocumentNames(1, 5) = "工種第,号表"
        sDocumentNames(0, 6) = "施工内訳表"
        sDocumentNames(1, 6) = "施工第,号表"
        sDocumentNames(0, 7) = "施工内訳表（施工パッケージ）"
        sDocumentNames(1, 7) = "施工第,号表"

        If Err.Number <> 0 Then
            Err.Clear()
        End If

    End Sub

    Public Sub GetConvertPackageName(ByRef sConvertPackageName As String, ByRef sConvertSpecialName As String)
        On Error Resume Next
        ' Both outputs are fixed literals; neither depends on the workbook.
        sConvertPackageName = "Shimane2021"
        sConvertSpecialName = "Shimane2022" '2022/11～
        If Err.Number <> 0 Then
            Err.Clear()
        End If

    End Sub

    ''--------------------------------------------------------------------------------
    ''　機能:   帳票種別の初期データをMDBに書込む
    ''
    ''　返り値:   0=正常終了, 0以外エラー番号
    ''
    ''　機能説明:
    Public Function XlsToMdbInitType() As Integer
        On Error Resume Next

        ' Adds one PdfStreamHead row per report kind (eMeisai, eDaika1, eDaika2), each with
        ' ReportNo, LineNo and PageNo of -1 and Level3 "UserCodeFormat", so they cannot collide
        ' with sheet rows, whose line and page numbers are 0 or above. A failing step is skipped
        ' by On Error Resume Next and cleared at the end. The function never sets its result, so
        ' it returns the default 0.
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

        If Err.Number <> 0 Then
            Err.Clear()
        End If

    End Function


    ''--------------------------------------------------------------------------------
    ''　機能:   Xlsを読込みMDBに書込む
    ''
    ''　引数:   xlsBook    入力パラメタ. 対象となるBook
    ''　返り値:   0=正常終了, 0以外エラー番号
    ''
    ''　機能説明:
    Public Function XlsToMdb(ByRef xlsBook As C1.C1Excel.C1XLBook, ByRef sSheetName As String) As Integer
        On Error Resume Next

        Dim lReportId As Integer
        Dim lSheetNumber As Integer

        Dim lSheetMax As Integer     '' シート数

        ' Finds the zero-based index of the named sheet. If no name matches, the For loop runs out
        ' and leaves lSheetNumber at Sheets.Count.
        lSheetMax = xlsBook.Sheets.Count - 1
        For lSheetNumber = 0 To lSheetMax
            If xlsBook.Sheets(lSheetNumber).Name = sSheetName Then
                Exit For
            End If
        Next


        ' Progress runs from 10 to 90 as the index grows, computed as 10 + Int(index / last index
        ' * 80). For example, sheet 2 in a five-sheet book gives 10 + Int(2 / 4 * 80) = 50.
        gclsXls.RaiseEventProgress(lSheetNumber.ToString + "シート目を読込中...", "", 10 + Int(lSheetNumber / lSheetMax * (80)))

        ' Cover and both construction breakdown kinds match by prefix, while the work-type
        ' breakdown and detail sheets need an exact name. The package test must stay ahead of the
        ' plain breakdown test, because "施工内訳表" is a prefix of the package name and would
        ' otherwise capture those sheets. A name that matches no branch leaves the result at 0.
        If sSheetName.StartsWith("総括情報表") Then
            lReportId = XlsToMdbHyousi(xlsBook, sSheetName)

        ElseIf sSheetName = "工事内訳表" Then
            lReportId = XlsToMdbUtiwake(xlsBook, sSheetName, lSheetNumber)
        ElseIf sSheetName = "工種明細表" Then
            lReportId = XlsToMdbMeisai(xlsBook, sSheetName, lSheetNumber)
        ElseIf sSheetName.StartsWith("施工内訳表（施工パッケージ）") Then
            lReportId = XlsToMdbDaikaPackage(xlsBook, sSheetName, lSheetNumber, genumReport.eDaika2)
            '工種第,号表を作る
            Dim dtUserCode As DataTable = gclsDbWork.DataTable("SELECT UserCode FROM PdfStreamHead WHERE ReportId=" + ThatsNullNum(genumReport.eDaika2).ToString + " AND LineNo=0;")
            ' For every package header (LineNo 0) now in the table, including headers from earlier
            ' calls, detail rows that carry the same UserCode and an eDaika1 UserCodeType are
            ' moved to the eDaika2 type.
            For i As Integer = 0 To dtUserCode.Rows.Count - 1
                gclsDbWork.Execute("UPDATE PdfStreamHead SET UserCodeType=" + ThatsNullNum(genumReport.eDaika2).ToString + " WHERE LineNo>0 AND UserCodeType=" + ThatsNullNum(genumReport.eDaika1).ToString + " AND UserCode=" + ThatsNull(dtUserCode.Rows(i)(0)))
            Next

        ElseIf sSheetName.StartsWith("施工内訳表") Then
            lReportId = XlsToMdbDaika(xlsBook, sSheetName, lSheetNumber, genumReport.eDaika1)
        End If

        ' The value passed back is the reader's Err.Number (0 on success), not a report id.
        XlsToMdb = lReportId

        If Err.Number <> 0 Then
            ShowError() ''//処理中断する？確認
            Err.Clear()
        End If
    End Function
    ''-----------------------------------------------------------------------------
    ''　機能: 総括情報表を作る
    ''
    ''　返り値: 0=正常終了, 0以外エラー番号
    ''
    ''　機能説明:
    Private Function XlsToMdbHyousi(ByRef xlsBook As C1.C1Excel.C1XLBook, ByVal sSheetName As String) As Integer
        On Error Resume Next

        '//総括情報表データを作ったかどうかチェック
        If mbMakedCover Then
            Exit Function ''//MDB出力しない
        End If
        ' The flag is set before any cell is read, so a failing first cover still blocks every
        ' later cover sheet on this instance.
        mbMakedCover = True     ''///処理したシートについては処理済みとする

        ' Indices 0 to 41; each slot is one column handed to SaveDBLineData, and every reader uses
        ' the same slot layout.
        Dim strLine(41) As String

        Dim xlWSheet1 As C1.C1Excel.XLSheet
        xlWSheet1 = xlsBook.Sheets.Item(sSheetName)

        With xlWSheet1

            Array.Clear(strLine, 0, strLine.Length)

            ' Every reader seeds the same slots with "0" before filling an item, so issue and
            ' quantity fields are never empty when saved.
            strLine(18) = "0" '第,号表発行区分
            strLine(19) = "0" '第３，１２号表発行区分
            strLine(27) = "0" '数量
            strLine(28) = "0" ' 第1回内訳書, 第２回内訳書発行区分
            strLine(29) = "0" '第1回内訳書, 第２回内訳書 数量
            strLine(30) = "0" '第1回内訳書, 第２回内訳書 数量
            strLine(31) = "0" '第1回内訳書, 第２回内訳書 数量
            strLine(32) = "0" '第1回内訳書, 第２回内訳書 数量
            strLine(33) = "0" '第1回内訳書, 第２回内訳書 数量
            strLine(34) = "0" '第1回内訳書, 第２回内訳書 数量
            strLine(24) = ThatsNull(.Item(17, 29).Text)  '工事名
            ' Overrides the "0" set above, so the cover row is always saved with quantity 1 and
            ' unit "式".
            strLine(27) = "1" '1に仮設定
            strLine(35) = "式"

            SaveDBLineData(genumReport.eCover, 1, 0, 0, strLine)
        End With
        xlWSheet1 = Nothing

        XlsToMdbHyousi = Err.Number
        If Err.Number <> 0 Then
            ShowError() ''//処理中断する？確認
            Err.Clear()
        End If

    End Function

    ''-----------------------------------------------------------------------------
    ''　機能: 工事内訳表データを読込みMDBに書込む
    ''
    ''　引数:   lSheetNumber  シート番号
    ''
    ''　返り値: 0=正常終了, 0以外エラー番号
    ''
    ''　機能説明:
    ''　工種コードテーブルを作成する
    Private Function XlsToMdbUtiwake(ByRef xlsBook As C1.C1Excel.C1XLBook, ByVal sSheetName As String, ByVal lSheetNumber As Integer) As Integer
        On Error Resume Next

        Dim strLine(41) As String

        Dim xlWSheet1 As C1.C1Excel.XLSheet ''///工種用内訳表
        Dim lMaxRow As Integer

        Dim lLineNo As Integer
        Dim lPageNo As Integer
        Dim lRowNo As Integer
        Dim ii As Integer

        Dim bSyouel1 As Boolean
        Dim bSyoukei1 As Boolean
        Dim bFirst As Boolean

        xlWSheet1 = xlsBook.Sheets.Item(sSheetName)

        With xlWSheet1

            ' Data starts at row 9, and each item takes four sheet rows. Page numbers start at the
            ' sheet index, so different sheets do not share page numbers.
            lMaxRow = .Rows.Count ''//データ行数

            lPageNo = lSheetNumber
            lLineNo = 1
            lRowNo = 9
            bSyouel1 = True '小計行無表示
            bFirst = True
            Do While lRowNo < lMaxRow

                '// 小計行のチェック
                If bSyoukei1 Then
                    bSyoukei1 = False
                    bSyouel1 = True
                End If

                ' Capture stops at the row whose column 2 holds "直接工事費". The row holding "本工事費"
                ' sets bSyoukei1, and the check at the bottom of the loop turns capture back on,
                ' so every block from the first marker through the second is skipped and reading
                ' resumes at the next block.
                If ThatsNull(.Item(lRowNo, 2).Value).IndexOf("直接工事費") > -1 Then
                    bSyouel1 = False
                ElseIf ThatsNull(.Item(lRowNo, 2).Value).IndexOf("本工事費") > -1 Then
                    bSyoukei1 = True
                    bSyouel1 = False
                End If

                '// 対象行のチェック
                ii = -1
                ' ii records the outline level found: 0 to 3 for group levels and 4 for a leaf
                ' item. It stays -1 when the block has no text in the checked columns, and such a
                ' block is not saved.
                If bSyouel1 Then
                    '// 項目情報をテーブルに書き出す

                    Array.Clear(strLine, 0, strLine.Length)

                    strLine(18) = "0" '第,号表発行区分
                    strLine(19) = "0" '第３，１２号表発行区分
                    strLine(27) = "0" '数量
                    strLine(28) = "0" ' 第1回内訳書, 第２回内訳書発行区分
                    strLine(29) = "0" '第1回内訳書, 第２回内訳書 数量
                    strLine(30) = "0" '第1回内訳書, 第２回内訳書 数量
                    strLine(31) = "0" '第1回内訳書, 第２回内訳書 数量
                    strLine(32) = "0" '第1回内訳書, 第２回内訳書 数量
                    strLine(33) = "0" '第1回内訳書, 第２回内訳書 数量
                    strLine(34) = "0" '第1回内訳書, 第２回内訳書 数量

                    ' Only the leftmost non-empty column among 4, 6, 8, 10 and 14 counts, and it
                    ' picks the level slot 20 to 24. A name in column 8 or 10 is still treated as
                    ' a leaf when the cell three rows down in column 116 starts with "工種".
                    If ThatsNull(.Item(lRowNo, 4).Text) <> "" Then
                        ii = 0
                        strLine(20) = ThatsNull(.Item(lRowNo, 4).Text) '工種
                    ElseIf ThatsNull(.Item(lRowNo, 6).Text) <> "" Then
                        ii = 1
                        strLine(21) = ThatsNull(.Item(lRowNo, 6).Text) '工種
                    ElseIf ThatsNull(.Item(lRowNo, 8).Text) <> "" Then
                        ' Column 116 of the block's fourth row holds the code label. Its prefix
                        ' decides whether the row becomes a group level or a leaf that carries a
                        ' code.
                        If Not ThatsNull(.Item(lRowNo + 3, 116).Text).StartsWith("工種") Then
                            ii = 2
                            strLine(22) = ThatsNull(.Item(lRowNo, 8).Text) '工種
                        Else
                            ii = 4
                            strLine(24) = ThatsNull(.Item(lRowNo, 8).Text) '工種
                            strLine(26) = "式" '単位
                            strLine(27) = ThatsNullNum(.Item(lRowNo + 3, 54).Text) '数量
                            strLine(35) = (ThatsNull(.Item(lRowNo, 117).Text) + " " + (ThatsNull(.Item(lRowNo + 1, 117).Text) + " " + ThatsNull(.Item(lRowNo + 2, 117).Text)).Trim()).Trim() '項名
                            ' Hyphens are stripped before GetNumInTextInt reads the number, so a
                            ' label such as "工種1-2" is read from "工種12". The type stored with it
                            ' is 5.
                            Dim sUserCode2 As Integer = GetNumInTextInt(ThatsNull(.Item(lRowNo + 3, 116).Text).Replace("-", ""))
                            strLine(33) = sUserCode2 '工種コード
                            strLine(34) = 5 'UserCodeType
                        End If
                    ElseIf ThatsNull(.Item(lRowNo, 10).Text) <> "" Then
                        If Not ThatsNull(.Item(lRowNo + 3, 116).Text).StartsWith("工種") Then
                            ii = 3
                            strLine(23) = ThatsNull(.Item(lRowNo, 10).Text) '工種
                        Else
                            ii = 4
                            strLine(24) = ThatsNull(.Item(lRowNo, 10).Text) '工種
                            strLine(26) = "式" '単位
                            strLine(27) = ThatsNullNum(.Item(lRowNo + 3, 54).Text) '数量
                            strLine(35) = (ThatsNull(.Item(lRowNo, 117).Text) + " " + (ThatsNull(.Item(lRowNo + 1, 117).Text) + " " + ThatsNull(.Item(lRowNo + 2, 117).Text)).Trim()).Trim() '項名
                            Dim sUserCode2 As Integer = GetNumInTextInt(ThatsNull(.Item(lRowNo + 3, 116).Text).Replace("-", ""))
                            strLine(33) = sUserCode2 '工種コード
                            strLine(34) = 5 'UserCodeType
                        End If
                    ElseIf ThatsNull(.Item(lRowNo, 14).Text) <> "" Then
                        ii = 4
                        strLine(24) = ThatsNull(.Item(lRowNo, 14).Text) '工種
                        ' The item description is built from the three rows below the name. The
                        ' first row stays on its own line, and the second and third rows are
                        ' joined by a space.
                        strLine(25) = ThatsNull(.Item(lRowNo + 1, 14).Text) + vbCrLf + (ThatsNull(.Item(lRowNo + 2, 14).Text) + " " + ThatsNull(.Item(lRowNo + 3, 14).Text)).Trim() '項名
                        strLine(26) = ThatsNull(.Item(lRowNo + 3, 69).Text).Trim() '単位
                        strLine(27) = ThatsNullNum(.Item(lRowNo + 3, 54).Text) '数量
                        strLine(35) = (ThatsNull(.Item(lRowNo, 117).Text) + " " + (ThatsNull(.Item(lRowNo + 1, 117).Text) + " " + ThatsNull(.Item(lRowNo + 2, 117).Text)).Trim()).Trim() '項名
                        ' A leaf in column 14 gets a code only when its label starts with "施工",
                        ' and then it is tagged with type 6. Otherwise slots 33 and 34 keep their
                        ' "0".
                        If ThatsNull(.Item(lRowNo + 3, 116).Text).StartsWith("施工") Then
                            Dim sUserCode2 As Integer = GetNumInTextInt(ThatsNull(.Item(lRowNo + 3, 116).Text).Replace("-", ""))
                            strLine(33) = sUserCode2 '工種コード
                            strLine(34) = 6 'UserCodeType
                        End If
                    End If
                    If ii >= 0 AndAlso ii <= 4 Then
                        ' Only the first saved row of the sheet gets "1" in slot 19.
                        If bFirst Then
                            strLine(19) = "1" '1に仮設定
                            bFirst = False
                        End If
                        ' All rows from this sheet go into report 1, keyed by line and page.
                        ' lLineNo counts every 4-row block, skipped blocks included, so saved line
                        ' numbers can have gaps.
                        SaveDBLineData(genumReport.eUtiwake, 1, lLineNo, lPageNo, strLine)
                    End If
                End If
                ''///次の行に対応
                lLineNo = lLineNo + 1
                ' With a 47-row page, items sit at offsets 9, 13, ..., 41. From 41, the next block
                ' lands on 45, which triggers a page break, and 45 + 11 = 56 is offset 9 on the
                ' next page, so each page holds nine blocks.
                lRowNo = lRowNo + 4
                ''//改ページの判断
                If lRowNo Mod 47 >= 45 Then

                    lPageNo = lPageNo + 1   '//ページ数 + 1

                    lRowNo = lRowNo + 11
                End If
                ' Runs after the block holding "本工事費" has been skipped, so the block after it is
                ' read again.
                If bSyoukei1 Then
                    bSyouel1 = True ''//数量を拾い上げる
                    bSyoukei1 = False ''//小計を無視する
                End If
            Loop

        End With
        xlWSheet1 = Nothing

        XlsToMdbUtiwake = Err.Number
        If Err.Number <> 0 Then
            ShowError() ''//処理中断する？確認
            Err.Clear()
        End If

    End Function

    ''-----------------------------------------------------------------------------
    ''　機能: 工種明細表データを読込みMDBに書込む
    ''
    ''　引数:   lSheetNumber  シート番号
    ''
    ''　返り値: 0=正常終了, 0以外エラー番号
    ''
    ''　機能説明:
    ''　工種コードテーブルを作成する
    Private Function XlsToMdbMeisai(ByRef xlsBook As C1.C1Excel.C1XLBook, ByVal sSheetName As String, ByVal lSheetNumber As Integer) As Integer
        On Error Resume Next

        Dim strLine(41) As String

        Dim xlWSheet1 As C1.C1Excel.XLSheet ''///工種用内訳表
        Dim lMaxRow As Integer

        Dim lReportNo As Integer
        Dim lLineNo As Integer
        Dim lPageNo As Integer
        Dim lRowNo As Integer

        Dim ii As Integer

        Dim bSyouel As Boolean
        Dim sUserCode1 As String = ""

        xlWSheet1 = xlsBook.Sheets.Item(sSheetName)

        With xlWSheet1

            ' Same 4-row, 47-row-page layout as the work-type breakdown. Here, though, each page
            ' carries a header whose code decides whether a new report starts.
            lMaxRow = .Rows.Count ''//データ行数

            lPageNo = lSheetNumber
            lLineNo = 1
            lRowNo = 9
            bSyouel = True '小計行無表示

            Do While lRowNo < lMaxRow

                ' Offset 9 is the first item row on each page. The page title sits five rows above
                ' it and the code three rows above it, in column 119.
                If lRowNo Mod 47 = 9 Then
                    '//セルデータをラインデータに転記
                    Array.Clear(strLine, 0, strLine.Length)

                    strLine(18) = "0" '第,号表発行区分
                    strLine(19) = "0" '第３，１２号表発行区分
                    strLine(27) = "0" '数量
                    strLine(28) = "0" ' 第1回内訳書, 第２回内訳書発行区分
                    strLine(29) = "0" '第1回内訳書, 第２回内訳書 数量
                    strLine(30) = "0" '第1回内訳書, 第２回内訳書 数量
                    strLine(31) = "0" '第1回内訳書, 第２回内訳書 数量
                    strLine(32) = "0" '第1回内訳書, 第２回内訳書 数量
                    strLine(33) = "0" '第1回内訳書, 第２回内訳書 数量
                    strLine(24) = ThatsNull(.Item(lRowNo - 5, 2).Text) '細別
                    strLine(25) = ""
                    strLine(27) = "1" '1に仮設定
                    strLine(26) = "式" '単位
                    strLine(34) = 5
                    ' The code goes into slot 33 as text from GetNumInTextStr and is the key
                    ' compared below; the header's type is 5.
                    strLine(33) = GetNumInTextStr(.Item(lRowNo - 3, 119).Text) '大分類コード表示用

                    ' When the code repeats the previous page's code, the page continues the same
                    ' report and no header is saved. An empty code on the first page equals the
                    ' initial empty sUserCode1, so that page starts no report.
                    If sUserCode1 = strLine(33) Then
                        lPageNo = lPageNo + 1
                    Else
                        lPageNo = lPageNo + 1
                        lReportNo = lReportNo + 1
                        lLineNo = 1
                        bSyouel = True ''//数量を拾い上げる

                        SaveDBLineData(genumReport.eMeisai, lReportNo, 0, lPageNo, strLine)
                        sUserCode1 = strLine(33)
                    End If
                End If

                ' After the "単位当り" row, nothing is saved until the next page whose header carries
                ' a different code turns capture back on.
                If ThatsNull(.Item(lRowNo, 2).Value).IndexOf("単位当り") > -1 Then
                    bSyouel = False
                End If

                ii = -1
                If bSyouel Then
                    '// 項目情報をテーブルに書き出す

                    Array.Clear(strLine, 0, strLine.Length)

                    strLine(18) = "0" '第,号表発行区分
                    strLine(19) = "0" '第３，１２号表発行区分
                    strLine(27) = "0" '数量
                    strLine(28) = "0" ' 第1回内訳書, 第２回内訳書発行区分
                    strLine(29) = "0" '第1回内訳書, 第２回内訳書 数量
                    strLine(30) = "0" '第1回内訳書, 第２回内訳書 数量
                    strLine(31) = "0" '第1回内訳書, 第２回内訳書 数量
                    strLine(32) = "0" '第1回内訳書, 第２回内訳書 数量
                    strLine(33) = "0" '第1回内訳書, 第２回内訳書 数量
                    strLine(34) = "0" '第1回内訳書, 第２回内訳書 数量

                    If ThatsNull(.Item(lRowNo, 4).Text) <> "" Then
                        ii = 0
                        strLine(20) = ThatsNull(.Item(lRowNo, 4).Text) '工種
                    ElseIf ThatsNull(.Item(lRowNo, 6).Text) <> "" Then
                        ii = 1
                        strLine(21) = ThatsNull(.Item(lRowNo, 6).Text) '工種
                    ElseIf ThatsNull(.Item(lRowNo, 8).Text) <> "" Then
                        If Not ThatsNull(.Item(lRowNo + 3, 116).Text).StartsWith("工種") Then
                            ii = 2
                            strLine(22) = ThatsNull(.Item(lRowNo, 8).Text) '工種
                        Else
                            ii = 4
                            strLine(24) = ThatsNull(.Item(lRowNo, 8).Text) '工種
                            strLine(26) = "式" '単位
                            strLine(27) = ThatsNullNum(.Item(lRowNo + 3, 54).Text) '数量
                            strLine(35) = (ThatsNull(.Item(lRowNo, 117).Text) + " " + (ThatsNull(.Item(lRowNo + 1, 117).Text) + " " + ThatsNull(.Item(lRowNo + 2, 117).Text)).Trim()).Trim() '項名
                            Dim sUserCode2 As Integer = GetNumInTextInt(ThatsNull(.Item(lRowNo + 3, 116).Text).Replace("-", ""))
                            strLine(33) = sUserCode2 '工種コード
                            strLine(34) = 5 'UserCodeType
                        End If
                    ElseIf ThatsNull(.Item(lRowNo, 10).Text) <> "" Then
                        If Not ThatsNull(.Item(lRowNo + 3, 116).Text).StartsWith("工種") Then
                            ii = 3
                            strLine(23) = ThatsNull(.Item(lRowNo, 10).Text) '工種
                        Else
                            ii = 4
                            strLine(24) = ThatsNull(.Item(lRowNo, 10).Text) '工種
                            strLine(26) = "式" '単位
                            strLine(27) = ThatsNullNum(.Item(lRowNo + 3, 54).Text) '数量
                            strLine(35) = (ThatsNull(.Item(lRowNo, 117).Text) + " " + (ThatsNull(.Item(lRowNo + 1, 117).Text) + " " + ThatsNull(.Item(lRowNo + 2, 117).Text)).Trim()).Trim() '項名
                            Dim sUserCode2 As Integer = GetNumInTextInt(ThatsNull(.Item(lRowNo + 3, 116).Text).Replace("-", ""))
                            strLine(33) = sUserCode2 '工種コード
                            strLine(34) = 5 'UserCodeType
                        End If
                    ElseIf ThatsNull(.Item(lRowNo, 14).Text) <> "" Then
                        ii = 4
                        strLine(24) = ThatsNull(.Item(lRowNo, 14).Text) '工種
                        strLine(25) = ThatsNull(.Item(lRowNo + 1, 14).Text) + vbCrLf + (ThatsNull(.Item(lRowNo + 2, 14).Text) + " " + ThatsNull(.Item(lRowNo + 3, 14).Text)).Trim() '項名
                        strLine(26) = ThatsNull(.Item(lRowNo + 3, 69).Text).Trim() '単位
                        strLine(27) = ThatsNullNum(.Item(lRowNo + 3, 54).Text) '数量
                        strLine(35) = (ThatsNull(.Item(lRowNo, 117).Text) + " " + (ThatsNull(.Item(lRowNo + 1, 117).Text) + " " + ThatsNull(.Item(lRowNo + 2, 117).Text)).Trim()).Trim() '項名
                        If ThatsNull(.Item(lRowNo + 3, 116).Text).StartsWith("施工") Then
                            Dim sUserCode2 As Integer = GetNumInTextInt(ThatsNull(.Item(lRowNo + 3, 116).Text).Replace("-", ""))
                            strLine(33) = sUserCode2 '工種コード
                            strLine(34) = 6 'UserCodeType
                        End If
                    End If
                    If ii >= 0 AndAlso ii <= 4 Then
                        ' Detail rows use the same level logic as the work-type breakdown, filed
                        ' under the current report and page.
                        SaveDBLineData(genumReport.eMeisai, lReportNo, lLineNo, lPageNo, strLine)
                    End If
                End If
                '///次のラインへ
                lLineNo = lLineNo + 1
                ''//次の行に対応
                lRowNo = lRowNo + 4
                ''//改ページの判断
                If lRowNo Mod 47 >= 45 Then
                    ' Same page arithmetic as the breakdown reader: from offset 41 to 45, then
                    ' plus 11, lands on offset 9 of the next page.
                    lPageNo = lPageNo + 1   '//ページ数 + 1
                    lRowNo = lRowNo + 11
                End If
            Loop
        End With
        xlWSheet1 = Nothing

        XlsToMdbMeisai = Err.Number
        If Err.Number <> 0 Then
            ShowError() ''//処理中断する？確認
            Err.Clear()
        End If

    End Function

    ''-----------------------------------------------------------------------------
    ''　機能: 施工内訳表データを読込みMDBに書込む
    ''
    ''　引数:   lSheetNumber  シート番号
    ''
    ''　返り値: 0=正常終了, 0以外エラー番号
    ''
    ''　機能説明:
    Private Function XlsToMdbDaika(ByRef xlsBook As C1.C1Excel.C1XLBook, ByVal sSheetName As String, ByVal lSheetNumber As Integer, ByVal eReport As genumReport) As Integer
        On Error Resume Next

        Dim strLine(41) As String
        Dim TEMP2 As String = ""

        Dim xlWSheet1 As C1.C1Excel.XLSheet ''///施工内訳書
        Dim lMaxRow As Integer

        Dim lReportNo As Integer
        Dim lLineNo As Integer
        Dim lPageNo As Integer
        Dim lRowNo As Integer
        Dim bSyouel As Boolean
        Dim sUserCode1 As String = ""

        xlWSheet1 = xlsBook.Sheets.Item(sSheetName)

        With xlWSheet1

            lMaxRow = .Rows.Count ''//データ行数

            'レポート番号最大+1
            lReportNo = gclsDbWork.ExecuteScalarInteger("SELECT MAX(ReportNo) FROM PdfStreamHead WHERE ReportId=" & ThatsNullNum(genumReport.eDaika1).ToString) + 1

            ' lReportNo starts at one above the largest stored eDaika1 report number, and the
            ' first header adds one more. For example, a stored maximum of 3 makes the first new
            ' report 5.
            lPageNo = lSheetNumber
            lLineNo = 1
            lRowNo = 12
            bSyouel = True

            Do While lRowNo < lMaxRow

                ' Items here take three rows and begin at offset 12 of each 47-row page, so the
                ' page header is read at offset 12. The name and quantity come from four rows up,
                ' the description from three and two rows up, and the code from six rows up in
                ' column 106.
                If lRowNo Mod 47 = 12 Then
                    Array.Clear(strLine, 0, strLine.Length)
                    strLine(18) = "0" '第,号表発行区分
                    strLine(19) = "0" '第３，１２号表発行区分
                    strLine(27) = "0" '数量
                    strLine(28) = "0" ' 第1回内訳書, 第２回内訳書発行区分
                    strLine(29) = "0" '第1回内訳書, 第２回内訳書 数量
                    strLine(30) = "0" '第1回内訳書, 第２回内訳書 数量
                    strLine(31) = "0" '第1回内訳書, 第２回内訳書 数量
                    strLine(32) = "0" '第1回内訳書, 第２回内訳書 数量
                    strLine(33) = "0" '第1回内訳書, 第２回内訳書 数量
                    strLine(24) = ThatsNull(.Item(lRowNo - 4, 14).Text).Trim()
                    strLine(25) = ThatsNull(.Item(lRowNo - 3, 14).Text).Trim() + vbCrLf + (ThatsNull(.Item(lRowNo - 3, 89).Text).Trim() + " " + ThatsNull(.Item(lRowNo - 2, 14).Text).Trim()).Trim()
                    strLine(27) = ThatsNull(.Item(lRowNo - 4, 126).Text).Trim() '数量
                    strLine(26) = ThatsNull(.Item(lRowNo - 4, 139).Text).Trim() '単位
                    ' Headers are typed 6 and saved under eDaika1, whichever report kind the
                    ' caller passed in.
                    strLine(34) = ThatsNull(6)
                    strLine(33) = GetNumInTextStr(ThatsNull(.Item(lRowNo - 6, 106).Text).Replace("-", ""))

                    ' A new code ends the previous report. Its header is saved first, and then the
                    ' notes gathered for the old report are written to the old header. That is why
                    ' sUserCode1 is replaced only after the UPDATE.
                    If sUserCode1 = strLine(33) Then
                        lPageNo = lPageNo + 1
                    Else
                        lPageNo = lPageNo + 1
                        lReportNo = lReportNo + 1
                        lLineNo = 1

                        bSyouel = True '数量を拾い上げる

                        SaveDBLineData(genumReport.eDaika1, lReportNo, 0, lPageNo, strLine)

                        ' The notes text has its double spaces reduced by DeleteDoubleSpace, and
                        ' single quotes are doubled so it can sit inside the SQL string literal.
                        If TEMP2 <> "" Then
                            gclsDbWork.Execute("UPDATE PdfStreamHead SET TEMP2='" & Replace(DeleteDoubleSpace(TEMP2), "'", "''") & "' WHERE ReportId=" & ThatsNullNum(genumReport.eDaika1).ToString & " AND LineNo=0 AND UserCode=" + sUserCode1)
                        End If
                        TEMP2 = ""
                        sUserCode1 = strLine(33)
                    End If
                End If

                ' The marker is looked for one row below the block's first row, in column 4. From
                ' that block on, the reader switches from items to notes.
                If ThatsNull(.Item(lRowNo + 1, 4).Value).IndexOf("単位当り") > -1 Then
                    bSyouel = False
                End If

                '// 項目情報をテーブルに書き出す
                If bSyouel Then '数量を拾い上げるかチェック
                    ' While capturing, a block with text in column 4 becomes a detail row. A block
                    ' with column 4 empty is skipped rather than read as notes.
                    Array.Clear(strLine, 0, strLine.Length)

                    strLine(18) = "0" '第,号表発行区分
                    strLine(19) = "0" '第３，１２号表発行区分
                    strLine(27) = "0" '数量
                    strLine(28) = "0" ' 第1回内訳書, 第２回内訳書発行区分
                    strLine(29) = "0" '第1回内訳書, 第２回内訳書 数量
                    strLine(30) = "0" '第1回内訳書, 第２回内訳書 数量
                    strLine(31) = "0" '第1回内訳書, 第２回内訳書 数量
                    strLine(32) = "0" '第1回内訳書, 第２回内訳書 数量
                    strLine(33) = "0" '第1回内訳書, 第２回内訳書 数量
                    strLine(34) = "0" '第1回内訳書, 第２回内訳書 数量
                    If ThatsNull(.Item(lRowNo, 4).Text) <> "" Then
                        strLine(24) = ThatsNull(.Item(lRowNo, 4).Text) '工種
                        strLine(25) = (ThatsNull(.Item(lRowNo + 1, 6).Text) + " " + ThatsNull(.Item(lRowNo + 2, 6).Text)).Trim()
                        strLine(26) = ThatsNull(.Item(lRowNo + 1, 62).Text).Trim() '単位
                        strLine(27) = ThatsNullNum(.Item(lRowNo + 1, 48).Text) '数量
                        strLine(35) = (ThatsNull(.Item(lRowNo + 1, 111).Text) + " " + ThatsNull(.Item(lRowNo + 2, 111).Text)).Trim()
                        ' The item's code comes from column 130 of its first row. With a "施工"
                        ' label the row is typed 6; otherwise slots 33 and 34 stay "0".
                        If ThatsNull(.Item(lRowNo, 130).Text).StartsWith("施工") Then
                            Dim sUserCode2 As Integer = GetNumInTextInt(ThatsNull(.Item(lRowNo, 130).Text).Replace("-", ""))
                            strLine(33) = sUserCode2 '工種コード
                            strLine(34) = 6 'UserCodeType
                        End If

                        SaveDBLineData(genumReport.eDaika1, lReportNo, lLineNo, lPageNo, strLine)
                    End If
                ElseIf ThatsNull(.Item(lRowNo, 6).Text) <> "" Then
                    ' Notes are gathered only after capture stops. Columns 6 and 72 of the block's
                    ' three rows are appended in that order, with CRLF between non-empty pieces.
                    If TEMP2 <> "" Then
                        TEMP2 = TEMP2 + vbCrLf
                    End If
                    TEMP2 += ThatsNull(.Item(lRowNo, 6).Text)
                    If ThatsNull(.Item(lRowNo, 72).Text) <> "" Then
                        TEMP2 = TEMP2 + vbCrLf + ThatsNull(.Item(lRowNo, 72).Text)
                    End If
                    If ThatsNull(.Item(lRowNo + 1, 6).Text) <> "" Then
                        TEMP2 = TEMP2 + vbCrLf + ThatsNull(.Item(lRowNo + 1, 6).Text)
                    End If
                    If ThatsNull(.Item(lRowNo + 1, 72).Text) <> "" Then
                        TEMP2 = TEMP2 + vbCrLf + ThatsNull(.Item(lRowNo + 1, 72).Text)
                    End If
                    If ThatsNull(.Item(lRowNo + 2, 6).Text) <> "" Then
                        TEMP2 = TEMP2 + vbCrLf + ThatsNull(.Item(lRowNo + 2, 6).Text)
                    End If
                    If ThatsNull(.Item(lRowNo + 2, 72).Text) <> "" Then
                        TEMP2 = TEMP2 + vbCrLf + ThatsNull(.Item(lRowNo + 2, 72).Text)
                    End If
                End If
                '///次のラインへ
                lLineNo = lLineNo + 1
                ''//次の行に対応
                lRowNo = lRowNo + 3
                ''//改ページの判断
                If lRowNo Mod 47 >= 45 Then
                    ' Offsets run 12, 15, ..., 42, and 45 triggers a break. 45 + 14 = 59 is offset
                    ' 12 on the next page, giving eleven blocks per page.
                    lPageNo = lPageNo + 1   '//ページ数 + 1
                    lRowNo = lRowNo + 14
                End If
            Loop

            ' Writes the notes of the last report, which no later header change would flush.
            If TEMP2 <> "" AndAlso sUserCode1 <> "" Then
                gclsDbWork.Execute("UPDATE PdfStreamHead SET TEMP2='" & Replace(DeleteDoubleSpace(TEMP2), "'", "''") & "' WHERE ReportId=" & ThatsNullNum(genumReport.eDaika1).ToString & " AND LineNo=0 AND UserCode=" + sUserCode1)
            End If
        End With
        xlWSheet1 = Nothing

        XlsToMdbDaika = Err.Number
        If Err.Number <> 0 Then
            ShowError() ''//処理中断する？確認
            Err.Clear()
        End If

    End Function

    ''-----------------------------------------------------------------------------
    ''　機能: 施工内訳表（施工パッケージ）データを読込みMDBに書込む
    ''
    ''　引数:   lSheetNumber  シート番号
    ''
    ''　返り値: 0=正常終了, 0以外エラー番号
    ''
    ''　機能説明:
    Private Function XlsToMdbDaikaPackage(ByRef xlsBook As C1.C1Excel.C1XLBook, ByVal sSheetName As String, ByVal lSheetNumber As Integer, ByVal eReport As genumReport) As Integer
        On Error Resume Next

        Dim strLine(41) As String
        Dim TEMP2 As String = ""

        Dim xlWSheet1 As C1.C1Excel.XLSheet ''///施工内訳書
        Dim lMaxRow As Integer

        Dim lReportNo As Integer
        Dim lLineNo As Integer
        Dim lPageNo As Integer
        Dim lRowNo As Integer
        Dim bSyouel As Boolean
        Dim bKFirst As Boolean
        Dim bRFirst As Boolean
        Dim sUserCode1 As String = ""
        Dim sOutline1 As String = ""

        xlWSheet1 = xlsBook.Sheets.Item(sSheetName)

        With xlWSheet1

            lMaxRow = .Rows.Count ''//データ行数

            'レポート番号最大+1
            lReportNo = gclsDbWork.ExecuteScalarInteger("SELECT MAX(ReportNo) FROM PdfStreamHead WHERE ReportId=" & ThatsNullNum(genumReport.eDaika2).ToString) + 1

            ' Rows start at 11, with three rows per block. Report numbers continue above the
            ' stored eDaika2 maximum, in the same way as the plain breakdown reader.
            lPageNo = lSheetNumber
            lLineNo = 1
            lRowNo = 11
            bSyouel = True
            Do While lRowNo < lMaxRow

                ' The header is read at offset 11 of each page, typed 7 and flagged "1" in slot
                ' 40. Its code comes from five rows up in column 106.
                If lRowNo Mod 47 = 11 Then
                    Array.Clear(strLine, 0, strLine.Length)
                    strLine(18) = "0" '第,号表発行区分
                    strLine(19) = "0" '第３，１２号表発行区分
                    strLine(27) = "0" '数量
                    strLine(28) = "0" ' 第1回内訳書, 第２回内訳書発行区分
                    strLine(29) = "0" '第1回内訳書, 第２回内訳書 数量
                    strLine(30) = "0" '第1回内訳書, 第２回内訳書 数量
                    strLine(31) = "0" '第1回内訳書, 第２回内訳書 数量
                    strLine(32) = "0" '第1回内訳書, 第２回内訳書 数量
                    strLine(33) = "0" '第1回内訳書, 第２回内訳書 数量
                    strLine(24) = ThatsNull(.Item(lRowNo - 4, 13).Text).Trim()
                    strLine(25) = ThatsNull(.Item(lRowNo - 3, 13).Text).Trim() + vbCrLf + (ThatsNull(.Item(lRowNo - 3, 89).Text).Trim() + " " + ThatsNull(.Item(lRowNo - 3, 131).Text).Trim()).Trim()
                    strLine(27) = ThatsNull(.Item(lRowNo - 4, 126).Text).Trim() '数量
                    strLine(26) = ThatsNull(.Item(lRowNo - 4, 139).Text).Trim() '単位
                    strLine(34) = ThatsNull(7)
                    strLine(33) = GetNumInTextStr(ThatsNull(.Item(lRowNo - 5, 106).Text).Replace("-", ""))
                    strLine(40) = "1"
                    ' The four rate cells two rows above the first item are read with "%" removed.
                    ' For example, K "10%", R "0%", Z empty and S "5%" give "K:10,R:0,Z:,S:5,".
                    Dim sK As String = ThatsNull(.Item(lRowNo - 2, 17).Text).Trim().Replace("%", "")
                    Dim sR As String = ThatsNull(.Item(lRowNo - 2, 44).Text).Trim().Replace("%", "")

                    sOutline1 = "K:" + sK + ","
                    sOutline1 += "R:" + sR + ","
                    sOutline1 += "Z:" + ThatsNull(.Item(lRowNo - 2, 71).Text).Trim().Replace("%", "") + ","
                    sOutline1 += "S:" + ThatsNull(.Item(lRowNo - 2, 103).Text).Trim().Replace("%", "") + ","
                    strLine(35) = sOutline1
                    ' bKFirst is set when K is above zero; bRFirst is set only when K is zero and
                    ' R is above zero. At most one of them holds, and it decides which tag the
                    ' first item's quantity gets below.
                    bKFirst = ThatsNullNum(sK) > 0
                    bRFirst = ThatsNullNum(sK) = 0 AndAlso ThatsNullNum(sR) > 0

                    If sUserCode1 = strLine(33) Then
                        lPageNo = lPageNo + 1
                    Else
                        lPageNo = lPageNo + 1
                        lReportNo = lReportNo + 1
                        lLineNo = 1

                        bSyouel = True '数量を拾い上げる

                        SaveDBLineData(genumReport.eDaika2, lReportNo, 0, lPageNo, strLine)

                        ' As soon as a package header is saved, detail rows with the same UserCode
                        ' and an eDaika1 type are moved to the eDaika2 type. XlsToMdb repeats this
                        ' afterwards for every package header.
                        gclsDbWork.Execute("UPDATE PdfStreamHead SET UserCodeType=" & ThatsNullNum(genumReport.eDaika2).ToString & " WHERE LineNo>0 AND UserCodeType=" & ThatsNullNum(genumReport.eDaika1).ToString & " AND UserCode=" + strLine(33))
                        If TEMP2 <> "" Then
                            gclsDbWork.Execute("UPDATE PdfStreamHead SET TEMP2='" & Replace(DeleteDoubleSpace(TEMP2), "'", "''") & "' WHERE ReportId=" & ThatsNullNum(genumReport.eDaika2).ToString & " AND LineNo=0 AND UserCode=" + sUserCode1)
                        End If
                        TEMP2 = ""
                        sUserCode1 = strLine(33)
                    End If
                End If

                ' Capture stops at "単位当り積算単価" in column 3 and starts again at the next new-code
                ' header.
                If ThatsNull(.Item(lRowNo, 3).Value).IndexOf("単位当り積算単価") > -1 Then
                    bSyouel = False
                End If

                '// 項目情報をテーブルに書き出す
                '3行目がK=0ならRだろう
                If bSyouel Then '数量を拾い上げるかチェック
                    ' Clearing strLine here means slot 27 stays "0" for a block with column 3
                    ' empty, so the Outline1 update below is skipped for such a block.
                    Array.Clear(strLine, 0, strLine.Length)

                    strLine(18) = "0" '第,号表発行区分
                    strLine(19) = "0" '第３，１２号表発行区分
                    strLine(27) = "0" '数量
                    strLine(28) = "0" ' 第1回内訳書, 第２回内訳書発行区分
                    strLine(29) = "0" '第1回内訳書, 第２回内訳書 数量
                    strLine(30) = "0" '第1回内訳書, 第２回内訳書 数量
                    strLine(31) = "0" '第1回内訳書, 第２回内訳書 数量
                    strLine(32) = "0" '第1回内訳書, 第２回内訳書 数量
                    strLine(33) = "0" '第1回内訳書, 第２回内訳書 数量
                    strLine(34) = "0" '第1回内訳書, 第２回内訳書 数量

                    If ThatsNull(.Item(lRowNo, 3).Text) <> "" Then
                        strLine(24) = ThatsNull(.Item(lRowNo, 3).Text) '工種
                        strLine(25) = (ThatsNull(.Item(lRowNo + 1, 5).Text) + " " + ThatsNull(.Item(lRowNo + 2, 5).Text)).Trim() '項名

                        ' Package quantities are percentages. The cell's "%" is stripped, and the
                        ' value passes through ThatsNullNum and back to text before saving.
                        strLine(26) = "％" '単位
                        strLine(27) = ThatsNull(ThatsNullNum(ThatsNull(.Item(lRowNo + 1, 49).Text).Trim().Replace("%", ""))) '数量

                        strLine(35) = (ThatsNull(.Item(lRowNo + 1, 138).Text) + " " + ThatsNull(.Item(lRowNo + 2, 138).Text)).Trim() '項名
                        SaveDBLineData(genumReport.eDaika2, lReportNo, lLineNo, lPageNo, strLine)
                    End If
                    ' Only the first line of a report can extend the header's Outline1, and only
                    ' with a non-zero quantity. For example, "K:10,R:0,Z:,S:5," with 12.5 becomes
                    ' "K:10,R:0,Z:,S:5,K1:12.5,". sUserCode1 already holds the current code at
                    ' this point, because the header was handled earlier in the same pass.
                    If lLineNo = 1 AndAlso ThatsNullNum(strLine(27)) <> 0 Then
                        If bKFirst Then
                            gclsDbWork.Execute("UPDATE PdfStreamHead SET Outline1='" & Replace(sOutline1 + "K1:" & strLine(27), "'", "''") & ",' WHERE ReportId=" & ThatsNullNum(genumReport.eDaika2).ToString & " AND LineNo=0 AND UserCode=" + sUserCode1)
                        ElseIf bRFirst Then
                            gclsDbWork.Execute("UPDATE PdfStreamHead SET Outline1='" & Replace(sOutline1 + "R1:" & strLine(27), "'", "''") & ",' WHERE ReportId=" & ThatsNullNum(genumReport.eDaika2).ToString & " AND LineNo=0 AND UserCode=" + sUserCode1)

                        End If
                    End If
                ElseIf ThatsNull(.Item(lRowNo, 5).Text) <> "" Then
                    '//全角、""以外は対象
                    If TEMP2 <> "" Then
                        ' Here the note columns are 5 and 79, read over the block's three rows in
                        ' the same order and with the same CRLF joining as the plain breakdown
                        ' reader.
                        TEMP2 = TEMP2 + vbCrLf
                    End If
                    TEMP2 += ThatsNull(.Item(lRowNo, 5).Text)
                    If ThatsNull(.Item(lRowNo, 79).Text) <> "" Then
                        TEMP2 = TEMP2 + vbCrLf + ThatsNull(.Item(lRowNo, 79).Text)
                    End If
                    If ThatsNull(.Item(lRowNo + 1, 5).Text) <> "" Then
                        TEMP2 = TEMP2 + vbCrLf + ThatsNull(.Item(lRowNo + 1, 5).Text)
                    End If
                    If ThatsNull(.Item(lRowNo + 1, 79).Text) <> "" Then
                        TEMP2 = TEMP2 + vbCrLf + ThatsNull(.Item(lRowNo + 1, 79).Text)
                    End If
                    If ThatsNull(.Item(lRowNo + 2, 5).Text) <> "" Then
                        TEMP2 = TEMP2 + vbCrLf + ThatsNull(.Item(lRowNo + 2, 5).Text)
                    End If
                    If ThatsNull(.Item(lRowNo + 2, 79).Text) <> "" Then
                        TEMP2 = TEMP2 + vbCrLf + ThatsNull(.Item(lRowNo + 2, 79).Text)
                    End If
                End If
                '///次のラインへ
                lLineNo = lLineNo + 1
                ''//次の行に対応
                lRowNo = lRowNo + 3
                ''//改ページの判断
                If lRowNo Mod 47 >= 44 Then
                    ' Here the break triggers at offset 44. From 41 + 3 = 44, adding 14 gives 58,
                    ' which is offset 11 on the next page, so a page holds eleven blocks.
                    lPageNo = lPageNo + 1   '//ページ数 + 1
                    lRowNo = lRowNo + 14
                End If
            Loop

            ' Writes the last report's notes to its eDaika2 header, since no later header change
            ' would flush them.
            If TEMP2 <> "" AndAlso sUserCode1 <> "" Then
                gclsDbWork.Execute("UPDATE PdfStreamHead SET TEMP2='" & Replace(DeleteDoubleSpace(TEMP2), "'", "''") & "' WHERE ReportId=" & ThatsNullNum(genumReport.eDaika2).ToString & " AND LineNo=0 AND UserCode=" + sUserCode1)
            End If
        End With
        xlWSheet1 = Nothing

        ' The return value is the pending error number, and the error is then shown and cleared.
        ' XlsToMdb passes this value on as its own result.
        XlsToMdbDaikaPackage = Err.Number
        If Err.Number <> 0 Then
            ShowError() ''//処理中断する？確認
            Err.Clear()
        End If

    End Function

End Class
