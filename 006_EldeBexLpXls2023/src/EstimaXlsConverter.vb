' Reads the "ESTIMA" sheet of an Excel workbook into line records for the cost breakdown report.
' The Get* methods report fixed file, sheet and document names. XlsToMdbInitType writes one
' numbering-format header row for the price table. XlsToMdb only handles the sheet name "ESTIMA"
' and hands it to XlsToMdbUtiwake. That method scans the rows between the column-0 header cell and
' the "直接工事費" row, builds a 42-slot string array per row and passes it to SaveDBLineData. Runtime
' errors are suppressed with On Error Resume Next, and XlsToMdb and XlsToMdbUtiwake show any
' pending one through ShowError.
Imports VB = Microsoft.VisualBasic

Public Class EstimaXlsConverter

    ' 変換対象ファイル名を取得する。
    Public Sub GetFileNames(ByRef sFileNames() As String)
        On Error Resume Next
        ' Returns a single empty entry, so no particular file name is required.
        ReDim sFileNames(0)
        sFileNames(0) = ""
        If Err.Number Then Err.Clear()
    End Sub

    ' 変換対象シート名を取得する。
    Public Sub GetSheetNames(ByRef sSheetNames() As String)
        On Error Resume Next
        ReDim sSheetNames(0)
        ' The one name returned is the only name XlsToMdb acts on.
        sSheetNames(0) = "ESTIMA"
        If Err.Number Then Err.Clear()
    End Sub

    ' 印刷対象帳票名を取得する。
    Public Sub GetDocumentNames(ByRef sDocumentNames(,) As String)
        On Error Resume Next
        ' The array is filled in place, so the caller must size it to at least 2 by 7; under On
        ' Error Resume Next an out-of-range write is skipped silently.
        sDocumentNames(0, 4) = "工事費内訳表"

        sDocumentNames(0, 6) = "代価表"
        ' Same string as the hName written by XlsToMdbInitType.
        sDocumentNames(1, 6) = "第,号代価表"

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

        ' Adds one PdfStreamHead row for the price-table report, with ReportNo, LineNo and PageNo
        ' all -1 and Level3 set to "UserCodeFormat".
        gclsDbWork.AddNew("PdfStreamHead")
        gclsDbWork.AddData("ReportId", genumReport.eDaika1)
        gclsDbWork.AddData("ReportNo", -1)
        gclsDbWork.AddData("LineNo", -1)
        gclsDbWork.AddData("PageNo", -1)
        gclsDbWork.AddData("Level3", "UserCodeFormat")
        gclsDbWork.AddData("hName", "第,号代価表")
        gclsDbWork.AddUpdate()

        If Err.Number Then Err.Clear()
    End Function

    ' 指定シートをＤＢへ変換する。
    Public Function XlsToMdb(ByRef xlsBook As C1.C1Excel.C1XLBook, _
                             ByRef sSheetName As String) As Integer
        On Error Resume Next

        ' Any other sheet name leaves the return value at its default of 0.
        If sSheetName = "ESTIMA" Then
            gclsXls.RaiseEventProgress("工事費内訳表を読込中...", "3/4", 10)
            XlsToMdb = XlsToMdbUtiwake(xlsBook, "工事費内訳表を読込中...", "3/4", 10, 90)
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
        Dim i2 As Integer
        Dim lDaikaMeisaiNo As Integer '代価表明細番号
        Dim lDispPage As Integer, lDispLine As Integer

        '画面表示
        gclsXls.RaiseEventProgress(sMsg1, sMsg2, lMsgStart)

        xlsSheet = xlsBook.Sheets("ESTIMA")
        With xlsSheet
            lMaxRows = .Rows.Count

            '--------------------------------------------------------------------------------
            '   データを取得する。
            '--------------------------------------------------------------------------------
            lDispPage = 1
            lDispLine = 1
            i = 0 '開始行位置

            '---デフェクト ▼ -----------------------------------------------------------
            '_x000D_が日付データに取り込まれてしまう為、置換する
            For iRow As Integer = 0 To .Rows.Count - 1
                For iCol As Integer = 0 To .Columns.Count - 1
                    Dim s As String = ThatsNull(.Item(iRow, iCol).Text)
                    If s.IndexOf("_x000D_") >= 0 Then
                        .Item(iRow, iCol).Value = Replace(s, "_x000D_", " ")
                    End If
                Next
            Next
            '---デフェクト ▲ -----------------------------------------------------------

            '---デフェクト ▼ -----------------------------------------------------------
            '--工事比で"費目・工種・施工名称など"より前に"直接工事費"が出てくる為、
            '明細取得のタイミングが不正になりエラーが発生する
            Do While i < lMaxRows - 1
                If .Item(i, 0).Text = "費目・工種・施工名称など" Then
                    i = i + 1
                    Exit Do
                End If
                i = i + 1
            Loop
            '---デフェクト ▲ -----------------------------------------------------------

            Do While i < lMaxRows
                If .Item(i, 0).Text = "直接工事費" Then
                    Exit Do
                End If

                ' 1行(1項目)をデータ列へ変換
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

                ' lSeq becomes the level (0-3) of the last non-empty cell in columns 1-4, each
                ' copied to slots 20-23; e.g. columns 1 and 3 filled gives lSeq 2.
                lSeq = -1
                For i2 = 0 To 3
                    sData(20 + i2) = ThatsNull(.Item(i, 1 + i2).Text)
                    If sData(20 + i2).Length > 0 Then
                        lSeq = i2
                    End If
                Next i2

                ' Text in column 5 drops the row (lSeq -1) unless column 6 below makes it a detail
                ' line.
                If 0 < ThatsNull(.Item(i, 5).Text).Length Then
                    lSeq = -1
                End If

                Dim s As String = ThatsNull(.Item(i, 6).Text)
                Dim s1 As String = "", s2 As String = ""
                ' Column 6 text makes a level-4 detail line: its first line goes to slot 24 and
                ' the rest, newlines turned to spaces, to slot 25; e.g. "A\r\nB\nC" gives "A" and
                ' "B C". A newline at position 0 fails pos > 0, so the whole text stays in s1.
                If s.Length > 0 Then
                    lSeq = 4
                    s = Replace(Replace(s, Chr(13) & Chr(10), Chr(10)), Chr(13), Chr(10))
                    Dim pos As Integer = s.IndexOf(vbLf)
                    If pos > 0 Then
                        s1 = s.Substring(0, pos)
                        s2 = s.Substring(pos + 1, s.Length - (pos + 1))
                        s2 = Replace(s2, Chr(10), " ")
                    Else
                        s1 = s : s2 = ""
                    End If

                    sData(24) = s1
                    sData(25) = s2
                End If

                If lSeq < 4 AndAlso 0 < Len(sData(25)) Then
                    sData(20 + lSeq) = sData(20 + lSeq) & " " & Replace(sData(25), vbCrLf, " ")
                    sData(25) = ""
                End If

                ' 単位

                ' 数量
                If lSeq < 4 Then
                    sData(26) = "式"
                    sData(27) = "1"
                Else
                    sData(26) = DeleteDoubleSpace(.Item(i, 8).Text)
                    If Len(sData(26)) = 0 Then sData(26) = "　"
                    sData(27) = GetNumericString(.Item(i, 7).Text)
                    If Not IsNumeric(sData(27)) Then sData(27) = "0"
                    ' The counter starts at 0, so the first detail line is numbered 1; slot 34 is
                    ' set to 6, the code used for price-table references.
                    lDaikaMeisaiNo = lDaikaMeisaiNo + 1
                    sData(33) = lDaikaMeisaiNo
                    sData(34) = 6
                End If

                ' Rows with lSeq -1 are not saved, but lDispLine still advances below, so saved
                ' line numbers can have gaps.
                If 0 <= lSeq AndAlso lSeq <= 4 Then
                    SaveDBLineData(genumReport.eUtiwake, 1, _
                                   lDispLine, lDispPage, sData)
                End If

                lDispLine = lDispLine + 1
                i = i + 1
                ' Progress is reported every 40 rows; e.g. i=39 with lMaxRows 200 gives
                ' Int(39/200*80)+10 = 25.
                If (i + 1) Mod 40 = 0 Then
                    '画面カウンタ
                    gclsXls.RaiseEventProgress(sMsg1, sMsg2, Int(i / lMaxRows * (lMsgEnd - lMsgStart)) + lMsgStart)
                End If
            Loop

        End With
        xlsSheet = Nothing

        ' Err.Number is captured before it is cleared, so 0 means the sheet was read without
        ' error.
        XlsToMdbUtiwake = Err.Number
        If Err.Number Then ShowError()
        If Err.Number Then Err.Clear()
    End Function

End Class
