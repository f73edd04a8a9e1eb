' Reads the 工事数量総括表 sheet of an Excel workbook through C1Excel and stores its headings and detail
' rows in the work database as 内訳 report lines, alongside fixed file, sheet and document names for
' that conversion. XlsToMdbInitType writes the PdfStreamHead caption record, and XlsToMdb
' dispatches on the sheet name. XlsToMdbUtiwake then walks the sheet page by page, decodes each
' row's level from its first cell and saves through SaveDBLineData. Errors are swallowed by On
' Error Resume Next; the two conversion functions report them through ShowError and return
' Err.Number. Database writes go through the shared gclsDbWork object, and progress events go
' through gclsXls.
Imports C1.C1Excel

Public Class XlsReportConverter
    ''' <summary>
    ''' Replaces whatever array the caller passed with a one-element array holding an empty string.
    ''' </summary>
    Public Sub GetFileNames(ByRef sFileNames() As String)

        On Error Resume Next

        ReDim sFileNames(0)
        sFileNames(0) = ""

        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Names the single sheet this converter accepts. XlsToMdb converts nothing for any other name.
    ''' </summary>
    Public Sub GetSheetNames(ByRef sSheetNames() As String)

        On Error Resume Next

        ReDim sSheetNames(0)   '内訳表に変換された場合を考慮し、内訳機能に含める
        sSheetNames(0) = "工事数量総括表"

        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub


    ''' <summary>
    ''' Fills cell (0, 4) and cells (0, 6) and (1, 6) of the caller's array. Any assignment outside
    ''' the array fails silently, and the others still run.
    ''' </summary>
    Public Sub GetDocumentNames(ByRef sDocumentNames(,) As String)

        On Error Resume Next

        '帳票の数分ハードコーディング

        '工事数量総括表　帳票
        sDocumentNames(0, 4) = "工事数量総括表"


        '単価表
        sDocumentNames(0, 6) = "単価表"
        sDocumentNames(1, 6) = "施工第,号表"
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Writes the same PdfStreamHead record as CsvToMdbInitType, differing only in the caption
    ''' pieces in hName.
    ''' </summary>
    Public Function XlsToMdbInitType() As Integer

        On Error Resume Next

        ' ページ種類番号 DB格納
        gclsDbWork.AddNew("PdfStreamHead")
        gclsDbWork.AddData("ReportId", genumReport.eDaika1)
        gclsDbWork.AddData("ReportNo", -1)
        gclsDbWork.AddData("LineNo", -1)
        gclsDbWork.AddData("PageNo", -1)
        gclsDbWork.AddData("Level3", "UserCodeFormat")
        gclsDbWork.AddData("hName", "施工 第,号表")
        gclsDbWork.AddUpdate()        ' DBアクセス

        If Err.Number <> 0 Then
            Err.Clear()
        End If

    End Function

    '--------------------------------------------------------------------------------
    '機能：ＣＳＶ変換時の出力帳票名称を取得する
    '
    '返り：
    '
    '機能詳細：「実行履歴ファイルへの出力時、変換パッケージ名を指定してください」と
    '　　　　　いうメッセージが表示されたときの変換パッケージ名入力ダイアログに表示
    '　　　　　する変換パッケージ名をセットする。
    '　　　　　設定されていない場合はメッセージが表示されない。
    '--------------------------------------------------------------------------------
    Public Sub GetConvertPackageName(ByRef sConvertPackageName As String, ByRef sConvertSpecialName As String)

        On Error Resume Next

        sConvertPackageName = ""
        sConvertSpecialName = ""

        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Any sheet name other than 工事数量総括表 leaves the result at its default 0 without reading the
    ''' book.
    ''' </summary>
    Public Function XlsToMdb(ByRef xlsBook As C1.C1Excel.C1XLBook, ByRef sSheetName As String) As Integer

        On Error Resume Next

        If sSheetName = "工事数量総括表" Then
            XlsToMdb = XlsToMdbUtiwake(xlsBook, "内訳表を読込中...", "3/4", 10, 90)  '工事数量総括表
        End If

        If Err.Number <> 0 Then
            Call ShowError()
            Err.Clear()
        End If

    End Function

    Private Function XlsToMdbUtiwake(ByRef xlsBook As C1XLBook _
                                         , ByVal sMsg1 As String _
                                         , ByVal sMsg2 As String _
                                         , ByVal lMsgStart As Integer _
                                         , ByVal lMsgEnd As Integer) As Integer

        On Error Resume Next

        Dim xlsSheet As XLSheet
        Dim sPrintData(41) As String

        Dim lRowMax As Integer   '最大行数
        Dim lNowRow As Integer   '現在の行
        Dim lLevel As Integer    'レベル
        Dim lCount As Integer    'ループカウント用
        Dim lTmpNum As Integer
        Dim sTmp As String

        gclsXls.RaiseEventProgress(sMsg1, sMsg2, lMsgStart)

        ' The sheet is looked up by its fixed name, not by the name the caller passed.
        xlsSheet = xlsBook.Sheets("工事数量総括表")

        With xlsSheet

            lRowMax = .Rows.Count

            'レベル桁数カウント
            lTmpNum = 0

            For lNowRow = 1 To lRowMax - 1
                If Len(Trim(ThatsNull(.Item(lNowRow, 2).Value))) = 0 Then
                    sTmp = ThatsNull(.Item(lNowRow, 0).Value)
                    For lCount = 11 To 1 Step -1
                        If Left(sTmp, lCount) = Space(lCount) Then
                            If lTmpNum < lCount Then
                                lTmpNum = lCount
                            End If
                        End If
                    Next
                End If
            Next

            If lTmpNum < 7 Then
                lTmpNum = 7
            End If

            Dim lCurrentPage As Integer = 1
            Dim lPrintSeq As Integer = 1

            '項目
            '------------------------------------------------------------------
            lNowRow = 3

            ' escapeFlg gates conversion. A row containing " 直接工事費計" stops it. A later row
            ' containing "≪本工事費≫" is itself skipped, but through Honkouji at the bottom of the
            ' loop it turns conversion back on from the next row.
            Dim escapeFlg As Boolean = True
            Dim Honkouji As Boolean
            Dim ChokeikehiFirst As Boolean = True
            Dim lastLevel As Integer
            Dim pageCount As Integer = 1
            Do While lNowRow < lRowMax


                If InStr(ThatsNull(.Item(lNowRow, 0).Value), " 直接工事費計") > 0 Then
                    escapeFlg = False
                ElseIf InStr(ThatsNull(.Item(lNowRow, 0).Value), "≪本工事費≫") > 0 Then
                    Honkouji = True
                    escapeFlg = False
                End If

                If escapeFlg = True Then
                    Call System.Array.Clear(sPrintData, 0, sPrintData.Length)

                    '0初期設定
                    sPrintData(18) = "0"    '数量の整数部
                    sPrintData(19) = "0"    '数量の小数部
                    sPrintData(27) = "0"    '見出区分
                    sPrintData(28) = "0"    '下線なし
                    sPrintData(29) = "0"    '外線なし
                    sPrintData(30) = "0"    '対角線なし
                    sPrintData(31) = "0"    '無枠なし
                    sPrintData(32) = "0"    '数値規制なし
                    sPrintData(33) = "0"    '改頁区分なし
                    sPrintData(34) = "0"    '固定値

                    lLevel = 0
                    Dim arr() As String = Nothing
                    ' The first cell holds up to four line-feed-separated parts: name lines in
                    ' parts 0 to 2 and a ﾚﾍﾞﾙ marker in part 3. Padding to four parts keeps arr(3)
                    ' readable when the cell has fewer lines, and any extra lines are dropped.
                    arr = Split(ThatsNull(.Item(lNowRow, 0).Value), vbLf)
                    ReDim Preserve arr(3)

                    If InStr(arr(3), "ﾚﾍﾞﾙ") > 0 Then
                        ' The level digit sits one character past the end of the four-character
                        ' marker. For "ﾚﾍﾞﾙ:3" the marker starts at position 1, so Mid reads
                        ' position 6 and yields 3. Cells without the marker stay at level 0 and
                        ' are never saved.
                        lLevel = ThatsNullInt(Mid(arr(3), InStr(arr(3), "ﾚﾍﾞﾙ") + Len("ﾚﾍﾞﾙ") + 1, 1))
                    End If

                    Select Case lLevel
                        Case 1
                            sPrintData(21) = Trim(arr(0) & arr(1))
                        Case 2
                            sPrintData(22) = Trim(arr(0) & arr(1))
                        Case 3
                            sPrintData(23) = Trim(arr(0) & arr(1))
                        Case 4
                            sPrintData(24) = Trim(arr(0))

                            arr(1) = Trim(arr(1))
                            arr(2) = Trim(arr(2))

                            If Len(arr(1)) + Len(arr(2)) > 0 Then
                                sPrintData(25) = arr(1) & vbCrLf & arr(2)
                            Else
                                sPrintData(25) = ""
                            End If

                            ' Each detail takes the next value of pageCount. The counter also
                            ' advances at a page break that follows a detail, so the numbering
                            ' skips one value there.
                            sPrintData(33) = pageCount
                            sPrintData(34) = "6"

                            pageCount += 1
                    End Select

                    ' These three columns are copied for every converted row, headings included.
                    ' The quantity overwrites the "0" default in slot 27.
                    sPrintData(26) = Trim(.Item(lNowRow, 2).Text)
                    sPrintData(27) = ThatsNullNum(.Item(lNowRow, 1).Text)
                    sPrintData(35) = Trim(.Item(lNowRow, 3).Text)

                    If lLevel > 0 AndAlso lLevel <= 4 Then
                        lastLevel = lLevel

                        ' Looks for a filled name slot among 20 to 24. If none is found, lCount
                        ' ends at 5 and the row is not saved, so a marked row with empty name text
                        ' is dropped.
                        For lCount = 0 To 4
                            If Len(sPrintData(20 + lCount)) > 0 Then
                                Exit For
                            End If
                        Next

                        If lCount <= 4 Then
                            ' Only the first saved row gets "1" in slot 19 in place of the "0"
                            ' default.
                            If ChokeikehiFirst = True Then
                                sPrintData(19) = "1"
                                ChokeikehiFirst = False
                            End If

                            SaveDBLineData(genumReport.eUtiwake, 1, lPrintSeq, lCurrentPage, sPrintData)
                        End If
                    End If
                End If

                ' lPrintSeq counts every visited row, whether saved or not, but not the three rows
                ' jumped at a page break.
                lPrintSeq = lPrintSeq + 1

                lNowRow = lNowRow + 1

                ' Each page holds ten data rows. Rows 3 to 12 form page 1. After row 12 the index
                ' reaches 13, so the page becomes 2 and reading resumes at 16. Rows 16 to 25
                ' follow, and row 26 jumps to 29.
                If lNowRow Mod 13 = 0 Then
                    lCurrentPage = lCurrentPage + 1

                    ' Progress then maps the row position onto lMsgStart to lMsgEnd. At row 16 of
                    ' 100 with 10 and 90, it reports CInt(12.8) + 10 = 23.
                    lNowRow = lNowRow + 3

                    If lastLevel = 4 Then
                        pageCount = pageCount + 1
                    End If

                    '-----------------------------------------
                    ' * プログレス表示
                    '-----------------------------------------
                    gclsXls.RaiseEventProgress(sMsg1, sMsg2, CInt(lNowRow / lRowMax * (lMsgEnd - lMsgStart)) + lMsgStart)
                End If

                If Honkouji Then
                    escapeFlg = True
                    Honkouji = False
                End If
            Loop

            'ｵﾌﾞｼﾞｪｸﾄ解放
            '-----------------------------------

        End With

        xlsSheet = Nothing

        ' Returns the number of any error swallowed during the walk. ShowError is called for it
        ' before Err is cleared.
        XlsToMdbUtiwake = Err.Number

        If Err.Number <> 0 Then
            Call ShowError()
            Err.Clear()
        End If

    End Function

End Class
