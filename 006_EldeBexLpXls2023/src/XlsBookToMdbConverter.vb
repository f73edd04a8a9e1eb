' Converts the worksheets "工事内訳表" and "施工代価表" of a C1Excel workbook into line records passed to
' SaveDBLineData, and also supplies fixed file, sheet and document name lists and writes one
' header record through gclsDbWork. XlsToMdb chooses a reader by sheet name. Each reader walks its
' sheet in 40-row pages, fills the 42-slot string array sLine for each item and hands it on with
' report, page and numbering values. Progress is raised through gclsXls between the given start
' and end percentages. Every routine runs under On Error Resume Next, so a failing statement is
' skipped and execution carries on.
Option Strict Off
Option Explicit On
Imports C1.C1Excel

Public Class XlsBookToMdbConverter
    '============================================================================================================
    '＊汎用処理

    '/*****************************************
    '*<機能>    開いたレポートに対するファイル
    '*          名を返す関数
    '*          この関数は、コンボボックスに表示する
    '*          ファイル名を返します
    '*<コメント>
    ' *****************************************/
    Public Sub GetFileNames(ByRef sFileNames() As String)
        On Error Resume Next
        ' ReDim discards whatever array the caller passed and leaves three entries, the first of
        ' them empty.
        ReDim sFileNames(2)
        sFileNames(0) = ""
        sFileNames(1) = "(設計図書)"
        sFileNames(2) = "(見積参考資料)"
        If Err.Number Then Err.Clear()
    End Sub

    '/*****************************************
    '*<機能>    Xlsで変換しようとしているシート中のシート名を返す関数
    '*          この関数を複数ファイル対応(SheetIdから
    '*          自動的にレポートIDを逆算)の場合には
    '*          実装してください。<br>
    '*          引数には、
    '*          ファイル中のシート名配列の参照を渡してください
    '*          Exsheets("表紙").in
    '*<コメント>
    '*****************************************/
    Public Sub GetSheetNames(ByRef sSheetNames() As String)
        On Error Resume Next
        ReDim sSheetNames(1)
        ' These two names are the ones XlsToMdb dispatches on and the readers open by name, so a
        ' change here needs matching changes in those places.
        sSheetNames(0) = "工事内訳表"
        sSheetNames(1) = "施工代価表"
        If Err.Number Then Err.Clear()
    End Sub

    '/*****************************************
    '*<機能>   Xlsシートとレポート№の前方一致による
    '*<コメント>
    'Expanded To Sheets.
    'e.g.
    'Exsheets("A").in=eA1 And Exsheets("A").ins<=eA3
    '     => eA1-eA3
    'Exsheets("A").in=eA2 And Exsheets("A").ins<=eA4
    '     => eA2-eA4
    '=>when select Equip-A, make selection from eA1 to eA4.
    'But if made like a following, it makes selection from eA1 to eB2.
    'Exsheets("A").in=eA1 And Exsheets("A").ins<=eA3
    '     => eA1-eA3
    'Exsheets("B").in=eA4 And Exsheets("B").ins<=eB2
    '     => eA4-eB2
    '=>when select Equip-B, make selection from eA1 to eB2.
    '*****************************************/
    Public Sub GetDocumentNames(ByRef sDocumentNames(,) As String)
        On Error Resume Next
        ' The caller must already have dimensioned the array to at least (1, 6); an out-of-range
        ' write is skipped under On Error Resume Next and the error is cleared at the end.
        sDocumentNames(0, 4) = "工事内訳表"
        sDocumentNames(0, 6) = "施工代価表"
        ' This text is the same one written as hName by XlsToMdbInitType.
        sDocumentNames(1, 6) = "施工 第,号表"

        If Err.Number Then Err.Clear()
    End Sub

    '/*****************************************
    '*<機能>   Xlsワークブックより新LP/Xlsへのパッケージ
    '*          変換を行うための関数
    '*<コメント>
    '*****************************************/
    Public Sub GetConvertPackageName(ByRef sConvertPackageName As String, ByRef sConvertSpecialName As String)
        On Error Resume Next
        ' Both outputs are always set to empty strings, whatever the caller passed in.
        sConvertPackageName = ""
        sConvertSpecialName = ""
        If Err.Number Then Err.Clear()
    End Sub

    '------------------------------------------------------------------------------------------
    '表紙１、２  サブルーチン名    ：XlsToMdbInitType    XlsLpC.bas
    'Parameters : None
    '机種別に初期処理をする場合はここに記述する
    '注意:当関数はgclsDb.BeginTransを実行した後に実行される
    '検索キーはRECEIPT_HEADにセーブしているパラメータを検索・使用する
    '
    '------------------------------------------------------------------------------------------
    Public Function XlsToMdbInitType() As Integer

        On Error Resume Next
        '処理状況データにセーブを行う
        gclsDbWork.AddNew("PdfStreamHead")
        ' This writes one header row to "PdfStreamHead" for report eDaika1; ReportNo, LineNo and
        ' PageNo all hold -1, and the row is committed by AddUpdate.
        gclsDbWork.AddData("ReportId", genumReport.eDaika1)
        gclsDbWork.AddData("ReportNo", -1) 'ヘッダーは、-1固定
        gclsDbWork.AddData("LineNo", -1) 'ヘッダーは、-1固定
        gclsDbWork.AddData("PageNo", -1) 'ヘッダーは、-1固定

        gclsDbWork.AddData("Level3", "UserCodeFormat")
        gclsDbWork.AddData("hName", "施工 第,号表")

        gclsDbWork.AddUpdate()
        If Err.Number Then Err.Clear()

    End Function

    '***********************************************************************************
    'パッケージ名    ：表紙1  サブルーチン名  XlsToMdb
    '機能            ：Xlsファイルを読込み、データベースへ書込む処理
    '  引数:rXlsBook.As C1XLBook ---- 変換を行うC1のワークブック
    '   　 sShtList As String   変換処理を行いたいシート出力名の配列('一覧'など)
    '           eExcel.Sheerts("一覧").in-1を行う
    '注意:当関数はgclsDb.BeginTransを実行した後に実行される
    '***********************************************************************************
    Public Function XlsToMdb(ByRef xlsBook As C1XLBook, ByRef sSheetName As String) As Integer
        Dim lErrLine As Integer
        On Error Resume Next

        'データ読込&書込処理
        Select Case sSheetName
            ' The two readers get the progress ranges 10–50 and 50–90 so the sheets share one bar;
            ' any other sheet name matches no case, lErrLine stays 0 and nothing is read.
            Case "工事内訳表"
                lErrLine = XlsToMdbUtiwake(xlsBook, "工事内訳表を読込中...", "3/4", 10, 50)
            Case "施工代価表"
                lErrLine = XlsToMdbDaika(xlsBook, "施工代価表を読込中...", "3/4", 50, 90)
        End Select

        ' The reader's returned error number becomes the result; an error raised in this function
        ' itself is shown and then cleared.
        XlsToMdb = lErrLine
        If Err.Number Then ShowError()
        If Err.Number Then Err.Clear()

    End Function

    ''' <summary>
    ''' Reads "工事内訳表" as 4-row item blocks. Each 40-row page holds 9 blocks, and the loop stops at
    ''' the row whose first column reads "直接工事費".
    ''' </summary>
    Private Function XlsToMdbUtiwake(ByRef xlsBook As C1XLBook, ByVal sMsg1 As String,
                                     ByVal sMsg2 As String, ByVal lMsgStart As Integer, ByVal lMsgEnd As Integer) As Integer
        Dim xlsSheet As XLSheet
        Dim lRow As Integer, lRowCount As Integer
        ' sLine has 42 slots (0 to 41); the readers write only slots 18 to 35.
        Dim sLine(41) As String
        Dim i As Integer, j As Integer, k As Integer
        Dim lConCode As Integer

        On Error Resume Next
        gclsXls.RaiseEventProgress(sMsg1, sMsg2, lMsgStart)

        xlsSheet = xlsBook.Sheets("工事内訳表")

        With xlsSheet

            lRowCount = .Rows.Count
            k = 1
            j = 1

            ' The first block starts at row 3 (0-based); rows 0–2 are passed over.
            lRow = 3
            Do While lRow < lRowCount - 1
                ' Expressions such as lRow + n - 1 and c - 1 turn 1-based offsets into 0-based C1
                ' cell indexes, so lRow + 1 - 1 is lRow itself.
                If .Item(lRow + 1 - 1, 0).Text = "直接工事費" Then Exit Do

                '工事内訳表入力初期化
                Array.Clear(sLine, 0, sLine.Length)
                ' Numeric slots default to "0" so that cells left unread still hold a numeric
                ' string.
                sLine(18) = "0"
                sLine(19) = "0"
                sLine(27) = "0"
                sLine(28) = "0"
                sLine(29) = "0"
                sLine(30) = "0"
                sLine(31) = "0"
                sLine(32) = "0" '点数
                sLine(33) = "0" ''工番号
                sLine(34) = "0" ''工事内訳書データIDのクリア

                'コンテンツコード
                lConCode = -1
                ' Columns 1–4 of the block's first row are copied to slots 20–23, and lConCode
                ' ends as the index of the last non-empty one, or -1 if all are empty.
                For i = 0 To 4 - 1
                    sLine(20 + i) = .Item(lRow + 1 - 1, i + 1).Text
                    If Len(sLine(20 + i)) > 0 Then lConCode = i
                Next

                ' Text in column 7 cancels the level found above, so the block is not saved unless
                ' column 8 also holds a code.
                If Len(.Item(lRow + 1 - 1, 8 - 1).Text) <> 0 Then
                    lConCode = -1
                End If

                sLine(24) = (.Item(lRow + 1 - 1, 9 - 1).Text)
                'コンテンツコードがない場合
                If Len(sLine(24)) > 0 Then
                    ' A code in column 8 marks an item line (lConCode 4) and overrides any level
                    ' from columns 1–4.
                    lConCode = 5 - 1
                End If

                '見出し
                sLine(25) = DeleteDoubleSpace(.Item(lRow + 2 - 1, 9 - 1).Text)
                If Len(.Item(lRow + 3 - 1, 9 - 1).Text) > 0 Then
                    If Len(sLine(25)) = 0 Then
                        sLine(25) = .Item(lRow + 3 - 1, 9 - 1).Text
                    Else
                        sLine(25) = sLine(25) & vbCrLf & .Item(lRow + 3 - 1, 9 - 1).Text
                    End If
                End If
                If Len(.Item(lRow + 4 - 1, 9 - 1).Text) > 0 Then
                    If Len(sLine(25)) = 0 Then
                        sLine(25) = .Item(lRow + 4 - 1, 9 - 1).Text
                    Else
                        If InStr(sLine(25), vbCrLf) = 0 Then
                            sLine(25) = sLine(25) & vbCrLf & .Item(lRow + 4 - 1, 9 - 1).Text
                        Else
                            sLine(25) = sLine(25) & " " & .Item(lRow + 4 - 1, 9 - 1).Text
                        End If
                    End If
                End If

                '見出しをコードのないところへ
                If lConCode < 5 - 1 And Len(sLine(25)) > 0 Then
                    ' On a level line (lConCode 0–3) the heading is moved into that level's slot
                    ' with its line breaks turned into spaces; for example level 1 "2" with
                    ' heading "外壁" gives slot 21 "2 外壁".
                    sLine(20 + lConCode) = sLine(20 + lConCode) & " " & Replace(sLine(25), vbCrLf, " ")
                    sLine(25) = ""
                End If

                '工事区分
                If lConCode < 5 - 1 Then
                    '内訳見出し
                    sLine(26) = "式"
                    ' Level lines always get unit "式" and quantity "1". Item lines read the unit
                    ' from column 19 and the quantity from column 18 of the third row instead.
                    sLine(27) = "1"
                Else
                    '単位
                    sLine(26) = DeleteDoubleSpace(.Item(lRow + 3 - 1, 20 - 1).Text)
                    ' An empty unit is stored as a full-width space, not as an empty string.
                    If Len(sLine(26)) = 0 Then sLine(26) = "　"

                    '数量
                    sLine(27) = GetNumericString(.Item(lRow + 3 - 1, 19 - 1).Text)
                    If Not IsNumeric(sLine(27)) Then
                        sLine(27) = "0"
                    End If
                End If

                '工番号
                Dim sWork As String
                sWork = .Item(lRow + 3 - 1, 24 - 1).Text
                ' The pattern matches text that starts with "施工", has any text, then a digit, and
                ' ends with "号表". Hyphens are removed before GetNumInText extracts the number;
                ' text that does not match becomes "" and so is not numeric.
                If sWork Like "施工*#号表" Then
                    sWork = Replace(sWork, "-", "")
                    sWork = CStr(GetNumInText(sWork))
                Else
                    sWork = ""
                End If
                If IsNumeric(sWork) Then
                    sLine(33) = sWork
                    ' Slot 34 is set to 6 only when a work number was found; otherwise it keeps
                    ' the "0" default.
                    sLine(34) = 6

                Else
                    '工番が記載されていない場合は工事内訳に表示する
                    sLine(25) = Replace(sLine(25), vbCrLf, "　")
                End If

                ' Only lConCode 0–4 is saved, so a block with no code (-1) is dropped. The page
                ' argument is always 1, k counts blocks and j counts pages.
                If (lConCode >= 0) And (lConCode <= 5 - 1) Then
                    Dim enumReportW As genumReport = genumReport.eUtiwake
                    Dim sPageNo As Integer = 1
                    SaveDBLineData(enumReportW, sPageNo, k, j, sLine)
                End If

                ' k advances for every block, saved or not, so skipped blocks leave gaps in the
                ' numbering.
                k = k + 1
                lRow = lRow + 4

                'デバッグの為追加 1行目を補正
                If (lRow + 1) Mod 40 = 0 Then
                    j = j + 1

                    lRow = lRow + 4
                    'プログレスコントロールの設定
                    gclsXls.RaiseEventProgress(sMsg1, sMsg2, Int(lRow / lRowCount * (lMsgEnd - lMsgStart)) + lMsgStart)
                End If
            Loop
        End With
        xlsSheet = Nothing
        ' The result is the error number still set after the loop; it is 0 when nothing failed.
        XlsToMdbUtiwake = Err.Number
        If Err.Number Then ShowError()
        If Err.Number Then Err.Clear()

    End Function

    ''' <summary>
    ''' Reads "施工代価表" in 40-row pages. Each page has a 3-row header and then up to twelve 3-row
    ''' items, and row 39 of the page is skipped.
    ''' </summary>
    Private Function XlsToMdbDaika(ByRef xlsBook As C1XLBook, ByVal sMsg1 As String,
                                   ByVal sMsg2 As String, ByVal lMsgStart As Integer, ByVal lMsgEnd As Integer) As Integer
        Dim xlsSheet As XLSheet
        Dim lRow As Integer, lRowCount As Integer
        Dim sLine(41) As String
        Dim sWkWorkId As String
        Dim sWork As String
        Dim lPageNo As Integer, lNumber As Integer, lLineNo As Integer
        On Error Resume Next
        gclsXls.RaiseEventProgress(sMsg1, sMsg2, lMsgStart)

        xlsSheet = xlsBook.Sheets("施工代価表")

        With xlsSheet

            lRowCount = .Rows.Count
            lLineNo = 0
            lNumber = 1
            lRow = 0
            sWork = ""
            lPageNo = 0
            Do While lRow < lRowCount - 1
                '次のページの開始行検索
                sWkWorkId = .Item(lRow + 1, 0).Text
                ' A "＊＊" marker in the next row's first column jumps to the next page start. From
                ' lRow 12, Int(13/40)*40 + 40 = 40; from lRow 39 the result is 80.
                If Left(sWkWorkId, 2) = "＊＊" Then
                    lRow = Int((lRow + 1) / 40) * 40 + 41 - 1
                    If lRow >= lRowCount Then Exit Do
                End If
                ' A row whose index is a multiple of 40 begins a page, so its header is read
                ' before the item at that page's row 3.
                If lRow Mod 40 = 0 Then
                    'プログレスコントロールの設定
                    gclsXls.RaiseEventProgress(sMsg1, sMsg2, Int(lRow / lRowCount * (lMsgEnd - lMsgStart)) + lMsgStart)

                    '施工代価表入力初期化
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
                    sLine(34) = 6


                    '一行目項目取得
                    'コンテンツコード
                    sLine(24) = .Item(lRow + 1 - 1, 1 - 1).Text

                    '適用
                    sLine(25) = DeleteDoubleSpace(.Item(lRow + 1 + 1 - 1, 1 - 1).Text)
                    If Len(.Item(lRow + 1 + 1 - 1, 19 - 1).Text) > 0 Then
                        If Len(sLine(25)) = 0 Then
                            sLine(25) = .Item(lRow + 1 + 1 - 1, 19 - 1).Text
                        Else
                            sLine(25) = sLine(25) & vbCrLf & .Item(lRow + 1 + 1 - 1, 19 - 1).Text
                        End If
                    End If
                    ' The description joins columns 0, 18 and 25 of the header's second row, using
                    ' the same CrLf-then-space rule as the breakdown reader.
                    If Len(.Item(lRow + 1 + 1 - 1, 26 - 1).Text) > 0 Then
                        If Len(sLine(25)) = 0 Then
                            sLine(25) = .Item(lRow + 1 + 1 - 1, 26 - 1).Text
                        Else
                            If InStr(sLine(25), vbCrLf) = 0 Then
                                sLine(25) = sLine(25) & vbCrLf & .Item(lRow + 1 + 1 - 1, 26 - 1).Text
                            Else
                                sLine(25) = sLine(25) & " " & .Item(lRow + 1 + 1 - 1, 26 - 1).Text
                            End If
                        End If
                    End If

                    'sワークID '工事を意味する工番号
                    sWkWorkId = ""
                    sWkWorkId = .Item(lRow + 0 + 1 - 1, 23 - 1).Text
                    ' Unlike the item rows, non-matching text is kept here and still used as the
                    ' work number if it happens to be numeric.
                    If sWkWorkId Like "施工*#号表" Then
                        sWkWorkId = Replace(sWkWorkId, "-", "")
                        sWkWorkId = CStr(GetNumInText(sWkWorkId))
                    End If
                    If IsNumeric(sWkWorkId) Then
                        sLine(33) = sWkWorkId
                    End If

                    '数量
                    sLine(27) = .Item(lRow + 1 + 1 - 1, 31 - 1).Text
                    If Not IsNumeric(sLine(27)) Then
                        sLine(27) = "0"
                    End If

                    '単位
                    sLine(26) = .Item(lRow + 1 + 1 - 1, 36 - 1).Text
                    If Len(sLine(26)) = 0 Then sLine(26) = "　"

                    ' A page with the same work number as the previous saved header only advances
                    ' lLineNo. No header is saved and lNumber keeps counting, so its items
                    ' continue the earlier numbering.
                    If sWork = sLine(33) Then
                        lLineNo += 1
                    Else
                        lLineNo += 1
                        lPageNo += 1
                        lNumber = 1
                        Dim enumReport1 As genumReport = genumReport.eDaika1
                        ' A new work number saves the header with number 0 and resets lNumber, so
                        ' that page's items are numbered from 1.
                        SaveDBLineData(enumReport1, lPageNo, 0, lLineNo, sLine)
                        sWork = sLine(33)
                    End If
                    ' This steps past the 3 header rows; the item read below then uses the page's
                    ' row 3.
                    lRow = lRow + 3
                End If

                ' Every pass reads one 3-row item, including the pass that has just read a header.
                Array.Clear(sLine, 0, sLine.Length)

                '一行目項目取得
                '金額数量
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

                'コンテンツコード
                sLine(24) = .Item(lRow + 1 - 1, 1 - 1).Text

                '適用
                sLine(25) = DeleteDoubleSpace(.Item(lRow + 1 + 1 - 1, 2 - 1).Text)
                If Len(.Item(lRow + 2 + 1 - 1, 2 - 1).Text) > 0 Then
                    If Len(sLine(25)) = 0 Then
                        sLine(25) = .Item(lRow + 2 + 1 - 1, 2 - 1).Text
                    Else
                        sLine(25) = sLine(25) & vbCrLf & .Item(lRow + 2 + 1 - 1, 2 - 1).Text
                    End If
                End If

                '単位
                sLine(26) = DeleteDoubleSpace(.Item(lRow + 1 + 1 - 1, 20 - 1).Text)
                If Len(sLine(26)) = 0 Then sLine(26) = "　"

                '数量
                sLine(27) = GetNumericString(.Item(lRow + 1 + 1 - 1, 19 - 1).Text)
                If Not IsNumeric(sLine(27)) Then
                    sLine(27) = "0"
                End If
                ' The item's work number comes from column 29 of its first row, using the same
                ' pattern and extraction as the breakdown sheet.
                sWkWorkId = .Item(lRow + 0 + 1 - 1, 30 - 1).Text
                If sWkWorkId Like "施工*#号表" Then
                    sWkWorkId = Replace(sWkWorkId, "-", "")
                    sWkWorkId = CStr(GetNumInText(sWkWorkId))
                Else
                    sWkWorkId = ""
                End If
                If IsNumeric(sWkWorkId) Then
                    sLine(33) = sWkWorkId
                    sLine(34) = 6
                Else
                    sLine(25) = Replace(sLine(25), vbCrLf, " ")
                End If
                ' Slot 35 is filled only for items, from column 23 of the third row.
                sLine(35) = .Item(lRow + 2 + 1 - 1, 24 - 1).Text

                'データベースへ出力する
                If Len(sLine(24)) > 0 Then
                    Dim enumReport1 As genumReport = genumReport.eDaika1
                    SaveDBLineData(enumReport1, lPageNo, lNumber, lLineNo, sLine)
                End If

                lNumber += 1
                lRow = lRow + 3
                ' Items start at 3, 6, …, 36. After 36, lRow is 39 and (39+1) Mod 40 = 0, so it
                ' moves to 40, the next page header.
                If (lRow + 1) Mod 40 = 0 Then
                    lRow += 1
                End If
            Loop
        End With
        xlsSheet = Nothing
        ' As in the breakdown reader, the result is the error number remaining at the end, then it
        ' is shown and cleared.
        XlsToMdbDaika = Err.Number
        If Err.Number Then ShowError()
        If Err.Number Then Err.Clear()

    End Function


End Class
