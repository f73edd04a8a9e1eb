Imports VB = Microsoft.VisualBasic

Public Class UtiwakeMeisaiXlsConverter

    ' 変換対象ファイル名を取得する。
    Public Sub GetFileNames(ByRef sFileNames() As String)
        On Error Resume Next
        ReDim sFileNames(0)
        sFileNames(0) = ""
        If Err.Number Then Err.Clear()
    End Sub

    ' 変換対象シート名を取得する。
    Public Sub GetSheetNames(ByRef sSheetNames() As String)
        On Error Resume Next
        ' The two names match the two branches in XlsToMdb.
        ReDim sSheetNames(1)
        sSheetNames(0) = "内訳表"
        sSheetNames(1) = "明細書"
        If Err.Number Then Err.Clear()
    End Sub

    ' 印刷対象帳票名を取得する。
    Public Sub GetDocumentNames(ByRef sDocumentNames(,) As String)
        On Error Resume Next
        ' The caller must size the array to at least 2 by 7; out-of-range writes are skipped
        ' silently under On Error Resume Next. The (1,5) and (1,6) strings match the hName values
        ' written by XlsToMdbInitType.
        sDocumentNames(0, 4) = "内訳表"
        sDocumentNames(0, 5) = "明細書"
        sDocumentNames(1, 5) = "明細 第,号表"

        sDocumentNames(0, 6) = "代価表"
        sDocumentNames(1, 6) = "施工 第,号表"

        If Err.Number Then Err.Clear()
    End Sub

    ' 変換プログラム名を取得する。
    Public Sub GetConvertPackageName(ByRef sConvertPackageName As String, _
                                     ByRef sConvertSpecialName As String)
        On Error Resume Next
        sConvertPackageName = ""
        sConvertSpecialName = ""

        If Err.Number Then Err.Clear()
    End Sub

    ' 読み込み終了時の初期処理。
    Public Function XlsToMdbInitType() As Integer
        On Error Resume Next

        ' usercodeformatテーブル作成
        gclsDbWork.AddNew("PdfStreamHead")
        ' Two PdfStreamHead rows are written, one for the detail report and one for the price
        ' table, each with ReportNo, LineNo and PageNo at -1.
        gclsDbWork.AddData("ReportId", genumReport.eMeisai)
        gclsDbWork.AddData("ReportNo", -1)
        gclsDbWork.AddData("LineNo", -1)
        gclsDbWork.AddData("PageNo", -1)
        gclsDbWork.AddData("Level3", "UserCodeFormat")
        gclsDbWork.AddData("hName", "明細 第,号表")
        gclsDbWork.AddUpdate()

        gclsDbWork.AddNew("PdfStreamHead")
        gclsDbWork.AddData("ReportId", genumReport.eDaika1)
        gclsDbWork.AddData("ReportNo", -1)
        gclsDbWork.AddData("LineNo", -1)
        gclsDbWork.AddData("PageNo", -1)
        gclsDbWork.AddData("Level3", "UserCodeFormat")
        gclsDbWork.AddData("hName", "施工 第,号表")
        gclsDbWork.AddUpdate()

        If Err.Number Then Err.Clear()
    End Function

    ' 指定シートをＤＢへ変換する。
    Public Function XlsToMdb(ByRef xlsBook As C1.C1Excel.C1XLBook, _
                             ByRef sSheetName As String) As Integer
        On Error Resume Next

        ' Any other sheet name leaves the result at 0.
        If sSheetName = "内訳表" Then
            gclsXls.RaiseEventProgress("内訳表を読込中...", "3/4", 10)
            XlsToMdb = XlsToMdbUtiwake(xlsBook, "内訳表を読込中...", "3/4", 10, 50)
        ElseIf sSheetName = "明細書" Then
            gclsXls.RaiseEventProgress("明細書を読込中...", "3/4", 50)
            XlsToMdb = XlsToMdbMeisai(xlsBook, "明細書を読込中...", "3/4", 50, 90)
        End If

        If Err.Number Then ShowError()
        If Err.Number Then Err.Clear()
    End Function
    Private Function XlsToMdbUtiwake(ByRef xlsBook As C1.C1Excel.C1XLBook, _
                                     ByVal sMsg1 As String, _
                                     ByVal sMsg2 As String, _
                                     ByVal lMsgStart As Integer, _
                                     ByVal lMsgEnd As Integer) As Integer
        On Error Resume Next
        Dim xlsSheet As C1.C1Excel.XLSheet
        Dim i As Integer, lSeq As Integer
        Dim lMaxRows As Integer ' シート内の最大行数
        Dim sData(41) As String ' データ列
        Dim sCode As String ' 項目コード
        Dim sTemp() As String ' 文字列を分解
        Dim i2 As Integer
        Dim lDispPage As Integer, lDispLine As Integer

        '画面表示
        gclsXls.RaiseEventProgress(sMsg1, sMsg2, lMsgStart)

        xlsSheet = xlsBook.Sheets("内訳表")
        With xlsSheet
            lMaxRows = .Rows.Count

            '--------------------------------------------------------------------------------
            '   データを取得する。
            '--------------------------------------------------------------------------------
            lDispPage = 1
            lDispLine = 1
            ' Rows 0-2 are the first page's header; later page headers are skipped by the jump at
            ' the bottom of the loop.
            i = 3 '開始行位置
            ' Reading stops before the last sheet row or at the first row whose column 0 contains
            ' the direct-cost total.
            Do While i < lMaxRows - 1
                If InStr(.Item(i, 0).Text, "直接工事費計") > 0 Then
                    Exit Do
                End If

                ' 1行(1項目)をデータ列へ変換
                lSeq = -1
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

                ' 細別・規格(2行)を分解
                sTemp = Split(.Item(i, 0).Text, vbLf)
                ReDim Preserve sTemp(2) : sTemp(1) = Trim(sTemp(1)) : sTemp(2) = Trim(sTemp(2))

                ' 工種(1行)を分解
                If Left(sTemp(0), 9) = Space(9) Then
                    sData(24) = Trim(sTemp(0)) : lSeq = 4
                ElseIf Left(sTemp(0), 7) = Space(7) Then
                    sData(23) = Trim(sTemp(0)) : lSeq = 3
                ElseIf Left(sTemp(0), 5) = Space(5) Then
                    sData(22) = Trim(sTemp(0)) : lSeq = 2
                ElseIf Left(sTemp(0), 3) = Space(3) Then
                    sData(21) = Trim(sTemp(0)) : lSeq = 1
                ElseIf Left(sTemp(0), 1) = Space(1) Then
                    sData(20) = Trim(sTemp(0)) : lSeq = 0
                End If

                ' 名称・規格
                If 0 < Len(sTemp(1)) + Len(sTemp(2)) Then
                    sData(25) = sTemp(1) & vbCrLf & sTemp(2)
                Else
                    sData(25) = ""
                End If

                ' 単位
                sData(26) = .Item(i, 2).Text

                ' 数量
                sData(27) = ThatsNullNum(.Item(i, 1).Text)

                ' 明細書欄(1行)を分解
                sTemp = Split(.Item(i, 5).Text, vbLf)
                ReDim Preserve sTemp(2)
                If sTemp(1) Like "明細　第*号表" Then
                    sCode = GetNumInText(sTemp(1))
                    sData(33) = sCode
                    sData(34) = 5
                ElseIf sTemp(1) Like "施工　第*号表" Then
                    sCode = Replace(sTemp(1), "-", "")
                    sCode = GetNumInText(sCode)
                    sData(33) = sCode
                    sData(34) = 6
                End If

                ' 明細書欄・名称・規格
                sData(35) = sTemp(2)

                Select Case sData(34)
                    Case 5, 6   '明細書、代価表
                        ' 工種設定チェック
                        If Len(sData(24)) = 0 Then
                            For i2 = 0 To 3
                                If Len(sData(20 + i2)) > 0 Then
                                    sData(24) = sData(20 + i2)
                                    sData(20 + i2) = ""
                                    Exit For
                                End If
                            Next i2
                        End If
                        lSeq = 4
                    ' Without a reference, a row with a unit becomes a level-4 line. Its name/spec
                    ' is flattened to one line when slot 24 is set, and otherwise the shallowest
                    ' level name moves into slot 24. A row with no unit but with name/spec appends
                    ' that text to the first filled level name and is saved at that level.
                    ' Otherwise the indentation level stands.
                    Case Else
                        If Len(sData(26)) > 0 Then
                            If Len(sData(24)) > 0 Then   '工種項目名有り
                                sData(25) = Replace(sData(25), vbCrLf, " ")
                            Else    '工種設定チェック
                                For i2 = 0 To 3
                                    If Len(sData(20 + i2)) > 0 Then
                                        sData(24) = sData(20 + i2)
                                        sData(20 + i2) = ""
                                        Exit For
                                    End If
                                Next i2
                            End If
                            lSeq = 4
                        ElseIf Len(sData(25)) > 0 Then
                            For i2 = 0 To 3
                                If 0 < Len(sData(20 + i2)) Then
                                    sData(20 + i2) = sData(20 + i2) & " " & sData(25)
                                    sData(25) = ""
                                    lSeq = i2
                                    Exit For
                                End If
                            Next i2
                        End If
                End Select

                If 0 <= lSeq And lSeq <= 4 Then
                    SaveDBLineData(genumReport.eUtiwake, _
                                   1, lDispLine, lDispPage, sData)
                End If

                ' lDispLine runs on across pages and counts unsaved rows too.
                lDispLine = lDispLine + 1
                i = i + 1
                ' At each 13-row boundary the page count advances and the next page's 3 header
                ' rows are skipped; e.g. i=13 becomes 16.
                If i Mod 13 = 0 Then
                    lDispPage = lDispPage + 1
                    i = i + 3
                End If

            Loop

        End With
        xlsSheet = Nothing

        XlsToMdbUtiwake = Err.Number
        If Err.Number Then ShowError()
        If Err.Number Then Err.Clear()
    End Function

    Private Function XlsToMdbMeisai(ByRef xlsBook As C1.C1Excel.C1XLBook, _
                                    ByVal sMsg1 As String, _
                                    ByVal sMsg2 As String, _
                                    ByVal lMsgStart As Integer, _
                                    ByVal lMsgEnd As Integer) As Integer
        On Error Resume Next
        Dim xlsSheet As C1.C1Excel.XLSheet
        Dim i As Integer, lSeq As Integer
        Dim lMaxRows As Integer ' シート内の最大行数
        Dim sData(41) As String ' データ列
        Dim sCode As String ' 項目コード
        Dim sTemp() As String ' 文字列を分解
        Dim sTemp3 As String
        Dim i2 As Integer
        Dim lMeisaiDispPage As Integer
        Dim lDispPage As Integer, lDispLine As Integer

        '画面表示
        gclsXls.RaiseEventProgress(sMsg1, sMsg2, lMsgStart)

        xlsSheet = xlsBook.Sheets("明細書")
        With xlsSheet
            lMaxRows = .Rows.Count

            '--------------------------------------------------------------------------------
            '   データを取得する。
            '--------------------------------------------------------------------------------
            lDispPage = 0
            lDispLine = 1
            i = 0 '開始行位置         '0から繰り上げ
            ' Holds the last detail number seen, so consecutive pages of the same detail sheet
            ' share one header record.
            sCode = ""
            lMeisaiDispPage = 0
            Do While i < lMaxRows - 1
                '小計行は除外
                If InStr(.Item(i, 0).Text, "　　　　　　　　　　　　計") > 0 Then
                    ' A subtotal row jumps to the start of a later 13-row page; e.g. a subtotal at
                    ' i=24 gives Int(25/13)*13+13 = 26. The page-header block below then runs in
                    ' the same pass.
                    i = Int((i + 1) / 13) * 13 + 14 - 1  '小計行の前は必ず１３行単位     '小計行より一つ前まで更新
                    If i >= lMaxRows Then Exit Do
                End If

                ''''処理は１３行単位（項目行より）必ずレコード作成（最終行は小計行なので、除外される（上で))
                If i Mod 13 = 0 Then
                    '画面カウンタ
                    gclsXls.RaiseEventProgress(sMsg1, sMsg2, Int(i / lMaxRows * (lMsgEnd - lMsgStart)) + lMsgStart)

                    '明細番号を取得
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
                    sData(34) = 5
                    ' 明細書欄(1行)を分解
                    sTemp = Split(DeleteDoubleSpace(Trim(.Item(i, 2).Text)), " ")
                    sTemp3 = ""
                    For i2 = 0 To UBound(sTemp) - 2
                        sTemp3 = sTemp3 & " " & sTemp(i2)
                    Next i2
                    sData(24) = Mid(sTemp3, 2)
                    sData(26) = Replace(sTemp(UBound(sTemp)), "当り", "")
                    If UBound(sTemp) >= 1 Then sData(27) = ThatsNullNum(sTemp(UBound(sTemp) - 1))

                    sTemp = Split(Trim(.Item(i, 0).Text), vbLf)
                    sTemp3 = ""
                    If sTemp(0) Like "明細　第*号" Then
                        sTemp3 = GetNumInText(sTemp(0))
                    End If
                    If IsNumeric(sTemp3) Then sData(33) = sTemp3

                    ''''明細番号が上の明細と異なる場合レコード追加
                    If sCode = sData(33) Then '内容が同じならば表示行だけカウントアップ
                        lDispPage = lDispPage + 1
                    Else
                        lDispPage = lDispPage + 1
                        lMeisaiDispPage = lMeisaiDispPage + 1
                        lDispLine = 1
                        Call SaveDBLineData(genumReport.eMeisai, lMeisaiDispPage, 0, lDispPage, sData)
                        sCode = sData(33)
                    End If

                    ' Skips the 3 header rows, so the first data row is read in this same pass.
                    i = i + 3
                End If

                ' 1行(1項目)をデータ列へ変換
                lSeq = -1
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

                ' 細別・規格(2行)を分解
                sTemp = Split(.Item(i, 0).Text, vbLf)
                ReDim Preserve sTemp(2) : sTemp(1) = Trim(sTemp(1)) : sTemp(2) = Trim(sTemp(2))

                ' 工種(1行)を分解
                If Left(sTemp(0), 9) = Space(9) Then
                    sData(24) = Trim(sTemp(0)) : lSeq = 4
                ElseIf Left(sTemp(0), 7) = Space(7) Then
                    sData(23) = Trim(sTemp(0)) : lSeq = 3
                ElseIf Left(sTemp(0), 5) = Space(5) Then
                    sData(22) = Trim(sTemp(0)) : lSeq = 2
                ElseIf Left(sTemp(0), 3) = Space(3) Then
                    sData(21) = Trim(sTemp(0)) : lSeq = 1
                ElseIf Left(sTemp(0), 1) = Space(1) Then
                    sData(20) = Trim(sTemp(0)) : lSeq = 0
                End If

                ' 名称・規格
                If 0 < Len(sTemp(1)) + Len(sTemp(2)) Then
                    sData(25) = sTemp(1) & vbCrLf & sTemp(2)
                Else
                    sData(25) = ""
                End If

                ' 単位
                sData(26) = .Item(i, 2).Text

                ' 数量
                sData(27) = ThatsNullNum(.Item(i, 1).Text)

                ' 明細書欄(1行)を分解
                sTemp = Split(.Item(i, 5).Text, vbLf)
                ReDim Preserve sTemp(2)
                If sTemp(1) Like "明細　第*号表" Then
                    sTemp3 = GetNumInText(sTemp(1))
                    sData(33) = sTemp3
                    sData(34) = 5
                ElseIf sTemp(1) Like "施工　第*号表" Then
                    sTemp3 = Replace(sTemp(1), "-", "")
                    sTemp3 = GetNumInText(sTemp3)
                    sData(33) = sTemp3
                    sData(34) = 6
                End If

                ' 明細書欄・名称・規格
                sData(35) = sTemp(2)

                Select Case sData(34)
                    Case 5, 6   '明細書、代価表
                        ' 工種設定チェック
                        If Len(sData(24)) = 0 Then
                            For i2 = 0 To 3
                                If Len(sData(20 + i2)) > 0 Then
                                    sData(24) = sData(20 + i2)
                                    sData(20 + i2) = ""
                                    Exit For
                                End If
                            Next i2
                        End If
                        lSeq = 4
                    Case Else
                        If Len(sData(26)) > 0 Then
                            If Len(sData(24)) > 0 Then   '工種項目名有り
                                sData(25) = Replace(sData(25), vbCrLf, " ")
                            Else    '工種設定チェック
                                For i2 = 0 To 3
                                    If Len(sData(20 + i2)) > 0 Then
                                        sData(24) = sData(20 + i2)
                                        sData(20 + i2) = ""
                                        Exit For
                                    End If
                                Next i2
                            End If
                            lSeq = 4
                        ElseIf Len(sData(25)) > 0 Then
                            For i2 = 0 To 3
                                If 0 < Len(sData(20 + i2)) Then
                                    sData(20 + i2) = sData(20 + i2) & " " & sData(25)
                                    sData(25) = ""
                                    lSeq = i2
                                    Exit For
                                End If
                            Next i2
                        End If
                End Select

                If 0 <= lSeq And lSeq <= 4 Then
                    SaveDBLineData(genumReport.eMeisai, _
                                   lMeisaiDispPage, lDispLine, lDispPage, sData)
                End If

                lDispLine = lDispLine + 1
                i = i + 1
                ' This rollover advances the page and skips the header rows without reading a new
                ' detail number. Lines therefore continue under the current lMeisaiDispPage. For
                ' example, i=16 with lMaxRows 160 reports progress Int(16/160*40)+50 = 54.
                If i Mod 13 = 0 Then
                    lDispPage = lDispPage + 1
                    i = i + 3
                    '画面カウンタ
                    gclsXls.RaiseEventProgress(sMsg1, sMsg2, Int(i / lMaxRows * (lMsgEnd - lMsgStart)) + lMsgStart)
                End If
            Loop

        End With
        xlsSheet = Nothing

        ' Returns Err.Number before clearing it; 0 means the sheet was read without error.
        XlsToMdbMeisai = Err.Number
        If Err.Number Then ShowError()
        If Err.Number Then Err.Clear()
    End Function

End Class
