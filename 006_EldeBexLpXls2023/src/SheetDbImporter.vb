' Reads two kinds of pages from a spreadsheet workbook and writes their rows to the database
' through SaveDBLineData: first the itemised breakdown pages, then the price table pages of the
' same sheet. XlsToMdb is the entry point and runs both passes in that order. Each pass walks the
' sheet in fixed 43-row pages split into fixed-height row blocks, and fills a 42-slot string array
' for each record it saves. The Get* methods give the caller fixed names, and XlsToMdbInitType
' adds a PdfStreamHead row for the price table report. Every method runs under On Error Resume
' Next and checks Err only at its end, not at the failing line.
Option Strict Off
Option Explicit On

Imports C1.C1Excel

Public Class SheetDbImporter
    ''' <summary>
    ''' Incremented once per XlsToMdb call and kept for the life of the instance, so it counts every
    ''' sheet imported by this object.
    ''' </summary>
    Dim mlCalcSheetCount As Integer = 0


    ''' <summary>
    ''' Returns a one-element array holding an empty string, not a list of file names.
    ''' </summary>
    Public Sub GetFileNames(ByRef sFileNames() As String)
        On Error Resume Next

        ReDim sFileNames(0)
        sFileNames(0) = ""

        If Err.Number <> 0 Then Err.Clear()
    End Sub

    ''' <summary>
    ''' Returns the single sheet name that XlsToMdb is expected to be called with.
    ''' </summary>
    Public Sub GetSheetNames(ByRef sSheetNames() As String)
        On Error Resume Next

        ReDim sSheetNames(0)
        sSheetNames(0) = "金抜設計書"

        If Err.Number <> 0 Then Err.Clear()
    End Sub

    ''' <summary>
    ''' Writes into cells of an array the caller has already sized; it is not ReDim'd here. If the
    ''' array is smaller than 2 by 7, the failing assignments are skipped under On Error Resume
    ''' Next, and Err is cleared.
    ''' </summary>
    Public Sub GetDocumentNames( _
            ByRef sDocumentNames(,) As String)
        On Error Resume Next

        sDocumentNames(0, 4) = "内訳書"
        sDocumentNames(0, 6) = "代価表"

        ' Same string as the hName that XlsToMdbInitType stores for the price table report.
        sDocumentNames(1, 6) = "第,号代価表"

        If Err.Number <> 0 Then Err.Clear()
    End Sub

    ''' <summary>
    ''' Both outputs are always set to empty strings.
    ''' </summary>
    Public Sub GetConvertPackageName( _
            ByRef sConvertPackageName As String, _
            ByRef sConvertSpecialName As String)
        On Error Resume Next

        sConvertPackageName = ""
        sConvertSpecialName = ""

        If Err.Number <> 0 Then Err.Clear()
    End Sub

    ''' <summary>
    ''' Adds one PdfStreamHead row for the price table report, with report, line and page numbers of
    ''' -1. XlsToMdbDaika treats a maximum ReportNo of -1 as 0, so with only this row its numbering
    ''' starts at 1.
    ''' </summary>
    Public Function XlsToMdbInitType() As Integer
        On Error Resume Next

        gclsDbWork.AddNew("PdfStreamHead")
        gclsDbWork.AddData("ReportId", genumReport.eDaika1)
        gclsDbWork.AddData("ReportNo", -1)
        gclsDbWork.AddData("LineNo", -1)
        gclsDbWork.AddData("PageNo", -1)
        gclsDbWork.AddData("Level3", "UserCodeFormat")
        gclsDbWork.AddData("hName", "第,号代価表")
        gclsDbWork.AddUpdate()

        If Err.Number <> 0 Then Err.Clear()
    End Function

    Public Function XlsToMdb( _
            ByRef xlsBook As C1XLBook, _
            ByVal sSheetName As String) As Integer
        On Error Resume Next

        Dim lMsgStart As Integer, lMsgEnd As Integer

        lMsgStart = 0
        lMsgEnd = 100

        mlCalcSheetCount = mlCalcSheetCount + 1

        ' Both passes get the same 0 to 100 progress range and step label, so the progress bar
        ' fills once for the breakdown pass and again for the price table pass.
        XlsToMdb = XlsToMdbUtiwake(xlsBook, sSheetName, "内訳書を読込中...", "3/4", lMsgStart, lMsgEnd)

        Dim lRetDaika As Integer
        lRetDaika = XlsToMdbDaika(xlsBook, sSheetName, "代価表を読込中...", "3/4", lMsgStart, lMsgEnd)
        ' The result is the breakdown pass's error number if it is nonzero, otherwise the price
        ' table pass's error number.
        If XlsToMdb = 0 Then XlsToMdb = lRetDaika

        If Err.Number <> 0 Then
            ShowError()
            Err.Clear()
        End If
    End Function

    Private Function XlsToMdbUtiwake( _
            ByRef xlsBook As C1XLBook, _
            ByVal sSheetName As String, _
            ByVal sMsg1 As String, _
            ByVal sMsg2 As String, _
            ByVal lMsgStart As Integer, _
            ByVal lMsgEnd As Integer) As Integer
        On Error Resume Next

        Dim xlsSheet As XLSheet
        Dim lRowMax As Integer
        Dim s(41) As String
        Dim lRow As Integer
        Dim No As Integer, Row As Integer

        gclsXls.RaiseEventProgress(sMsg1, sMsg2, lMsgStart)

        xlsSheet = xlsBook.Sheets(sSheetName)

        With xlsSheet
            lRowMax = .Rows.Count

            ' No is the item slot within a page; Row is the page counter passed to SaveDBLineData
            ' and starts at 1 for the first page.
            No = 1 '枝番
            Row = 1

            Dim bEndLoop As Boolean
            Dim i As Integer
            ' Holds the quantity scale from the most recent level-4 row. It is declared outside
            ' the page loop, so it carries over onto later pages until the next level-4 row
            ' replaces it.
            Dim dQtyRate As Decimal = 1
            bEndLoop = False
            Dim dValue As Decimal
            Dim sLevel As String

            ' A page is 43 rows. Only pages whose row 2, column 1 holds one of the two cost
            ' headings are read; other pages just advance Row and progress.
            For lRow = 0 To lRowMax Step 43
                '頁の設計書と委託の設計書があるための文字列
                If .Item(lRow + 2, 1).Text = "＊＊本工事費＊＊" Or .Item(lRow + 2, 1).Text = "＊＊委託費＊＊" Then
                    ' Item blocks are 4 rows high at page offsets 6, 10, ... 38, which gives nine
                    ' blocks per page.
                    For i = lRow + 6 To lRow + 38 Step 4
                        ' Clears every slot before each block so that no value from the previous
                        ' item leaks into this record.
                        Array.Clear(s, 0, s.Length)
                        s(18) = "0"
                        s(19) = "0"
                        s(26) = ""
                        s(27) = "0"
                        s(28) = "0"
                        s(29) = "0"
                        s(30) = "0"
                        s(31) = "0"
                        s(32) = "0"
                        s(33) = "0"
                        s(34) = "0"

                        sLevel = .Item(i, 0).Text
                        ' On the direct-cost total row the scan stops for the whole sheet, and any
                        ' pages after it are not read.
                        If sLevel = "＊直接工事費＊" Or sLevel = "＊直接委託費＊" Then '大項目合計の時
                            bEndLoop = True
                            Exit For
                        End If

                        If IsNumeric(sLevel) Then
                            ' The number in column 0 gives the item level. Levels 1 to 4 take
                            ' their name from the column that matches the level, joined with two
                            ' note lines from column 6, and get unit "式" with quantity 1. Level 0
                            ' and any value not listed here leave the unit empty, so no record is
                            ' saved.
                            Select Case ThatsNullNum(sLevel)
                                Case 0    '大項目：中項目の時
                                    'None
                                Case 1    '中項目：小項目の時
                                    s(20) = Trim(Trim(.Item(i, 1).Text & " " & .Item(i + 1, 6).Text) & " " & .Item(i + 2, 6).Text)
                                    s(26) = "式"
                                    s(27) = "1"
                                Case 2    '小項目：細目の時
                                    s(21) = Trim(Trim(.Item(i, 2).Text & " " & .Item(i + 1, 6).Text) & " " & .Item(i + 2, 6).Text)
                                    s(26) = "式"
                                    s(27) = "1"
                                Case 3    '細目：工種の時
                                    s(22) = Trim(Trim(.Item(i, 3).Text & " " & .Item(i + 1, 6).Text) & " " & .Item(i + 2, 6).Text)
                                    s(26) = "式"
                                    s(27) = "1"
                                Case 4    '工種：業務（種別）の時
                                    s(23) = Trim(Trim(.Item(i, 4).Text & " " & .Item(i + 1, 6).Text) & " " & .Item(i + 2, 6).Text)
                                    s(26) = "式"
                                    s(27) = "1"
                                    ' Quantity scale = this row's quantity divided by the
                                    ' bracketed number in column 56, unless that number is 0 or 1.
                                    ' For example, a quantity of 50 with "(10)" gives 5.
                                    dQtyRate = ThatsNullNum(Trim(.Item(i + 3, 22).Text))
                                    dValue = ThatsNullNum(Replace(Replace(Trim(.Item(i + 2, 56).Text), "(", ""), ")", ""))
                                    If dValue <> 0 And dValue <> 1 Then
                                        dQtyRate = dQtyRate / dValue
                                    End If
                                Case 6    '業務（種別）：細別の時
                                    s(24) = .Item(i, 6).Text
                                    s(25) = .Item(i + 1, 6).Text & vbNewLine & .Item(i + 2, 6).Text
                                    s(26) = .Item(i + 3, 28).Text
                                    dValue = ThatsNullNum(Trim(.Item(i + 3, 22).Text))
                                    ' When the scale is not exactly 1, detail quantities are
                                    ' multiplied by it and rounded to 4 places. For example, 12
                                    ' with a scale of 5 becomes 60.
                                    If dQtyRate = 1 Then
                                        s(27) = ThatsNull(dValue)
                                    Else
                                        s(27) = ThatsNull(Round(CDbl(dValue * dQtyRate), 4))
                                    End If

                                    Dim sKink As String
                                    sKink = ThatsNull(.Item(i + 3, 51).Text)

                                    ' A reference to a price table is turned into a numeric code
                                    ' in slot 33, and slot 34 is set to 6.
                                    If sKink.IndexOf("代価表") > -1 Then
                                        ' Takes the text between the first character and "号". For
                                        ' example, "第3-A号代価表" yields "3-A".
                                        sKink = Mid(sKink, 2, InStr(sKink, "号") - 2)
                                        Dim sParse() As String = Split(sKink, "-")
                                        Dim idxParse As Integer, idxKink As Integer
                                        idxKink = 0
                                        ' Each "-" part is worth 1000 to the power of its distance
                                        ' from the last part. A numeric part counts as its value;
                                        ' a letter counts as its letter code minus 65 plus 100, so
                                        ' "A" is 100. "3-A" becomes 3*1000 + 100 = 3100.
                                        For idxParse = UBound(sParse) To 0 Step -1
                                            If IsNumeric(sParse(idxParse)) Then
                                                idxKink = idxKink + ThatsNullInt(sParse(idxParse)) * CInt(1000 ^ Math.Abs(idxParse - UBound(sParse)))
                                            Else
                                                idxKink = idxKink + (Microsoft.VisualBasic.Asc(UCase(sParse(idxParse))) - 65 + 100) * CInt(1000 ^ Math.Abs(idxParse - UBound(sParse)))
                                            End If
                                        Next idxParse

                                        s(33) = ThatsNull(idxKink)
                                        s(34) = ThatsNull(6)
                                    End If
                            End Select

                            ' Only rows given a unit are saved. That includes level-6 rows, but
                            ' those are skipped when their unit cell is empty.
                            If Len(s(26)) > 0 Then
                                SaveDBLineData(genumReport.eUtiwake, 0, No, Row, s)
                            End If
                        End If

                        ' No advances for every block, saved or not, so each saved item keeps the
                        ' number of its position on the page.
                        No = No + 1
                    Next i
                End If

                If bEndLoop = True Then Exit For

                ' Row is not advanced for the page where the total was found, because the loop
                ' exits above this line.
                Row = Row + 1

                ' Progress = page start row / row count * range + start. For example, row 215 of
                ' 430 with a range of 0 to 100 gives 50.
                gclsXls.RaiseEventProgress(sMsg1, sMsg2, Int(lRow / lRowMax * (lMsgEnd - lMsgStart)) + lMsgStart)
            Next lRow
        End With

        xlsSheet = Nothing

        ' Returns the last error still held in Err, or 0 if there was none.
        XlsToMdbUtiwake = Err.Number
        If Err.Number <> 0 Then
            ShowError()
            Err.Clear()
        End If
    End Function

    ''' <summary>
    ''' Reads price table pages. Each table gets a header record with No 0 and a new ReportNo,
    ''' followed by one record per line item. A table that continues on following pages keeps the
    ''' same ReportNo and keeps counting its line numbers.
    ''' </summary>
    Private Function XlsToMdbDaika(ByRef xlsBook As C1XLBook, ByVal sSheetName As String, ByVal sMsg1 As String, ByVal sMsg2 As String, ByVal lMsgStart As Integer, ByVal lMsgEnd As Integer) As Integer
        On Error Resume Next

        Dim xlsSheet As XLSheet
        Dim lRowMax As Integer
        Dim s(41) As String
        Dim lRow As Integer
        Dim No As Integer, Row As Integer

        gclsXls.RaiseEventProgress(sMsg1, sMsg2, lMsgStart)

        xlsSheet = xlsBook.Sheets(sSheetName)

        Dim i As Integer, StrBuf As String
        Dim sBCode As String
        Dim sBCodeParse() As String, Bcode As Integer
        Dim idxParse As Integer

        With xlsSheet
            lRowMax = .Rows.Count

            No = 1 '枝番
            Row = 1

            lRow = 0
            sBCode = ""

            ' New tables are numbered after the highest ReportNo already stored for this report,
            ' so repeated imports append rather than reuse numbers.
            Dim setNo As Integer = gclsDbWork.ExecuteScalarInteger("SELECT MAX(ReportNo) FROM PdfStreamHead WHERE ReportId=" & genumReport.eDaika1)
            If setNo = -1 Then
                setNo = 0
            End If

            For lRow = 0 To lRowMax Step 43
                ' A page is treated as a price table only when its header cell at row 2, column 2
                ' contains "代価表".
                If ThatsNull(.Item(lRow + 2, 2).Text).IndexOf("代価表") > -1 Then

                    Array.Clear(s, 0, s.Length)
                    s(18) = "0"
                    s(19) = "0"
                    s(27) = "0"
                    s(28) = "0"
                    s(29) = "0"
                    s(30) = "0"
                    s(31) = "0"
                    s(32) = "0"
                    s(33) = "0"
                    s(34) = ThatsNull(6)
                    s(24) = .Item(lRow + 1, 15).Text
                    s(25) = .Item(lRow + 1, 33).Text & vbNewLine & .Item(lRow + 2, 33).Text

                    Dim decValue As Decimal = 0
                    Dim decValueTani As Decimal = 0
                    Dim sTani As String = ""
                    Dim sTaniTani As String = ""

                    ' Looks ahead through 3-row blocks for the total row and the per-unit row, and
                    ' stops at the per-unit row. The header's quantity prefers a nonzero total,
                    ' then a nonzero per-unit value, and otherwise uses "式" with 1.
                    For i = lRow + 6 To lRow + 39 Step 3
                        If .Item(i + 1, 1).Text = "＊＊＊合計＊＊＊" Then
                            decValue = ThatsNullNum(.Item(i + 1, 19).Text)
                            sTani = .Item(i + 1, 25).Text
                        ElseIf .Item(i + 1, 1).Text = "＊＊単位当り＊＊" Then
                            decValueTani = ThatsNullNum(.Item(i + 1, 19).Text)
                            sTaniTani = .Item(i + 1, 25).Text
                            Exit For
                        End If
                    Next i

                    If decValue <> 0 Then
                        s(26) = sTani
                        s(27) = ThatsNull(decValue)
                    ElseIf decValueTani <> 0 Then
                        s(26) = sTaniTani
                        s(27) = ThatsNull(decValueTani)
                    Else
                        s(26) = "式"
                        s(27) = "1"
                    End If

                    ' The table code is derived from the header text the same way as in the
                    ' breakdown pass. For example, "第3-A号代価表" gives 3100.
                    StrBuf = Trim(.Item(lRow + 2, 2).Text)
                    StrBuf = Mid(StrBuf, 2, InStr(StrBuf, "号") - 2)
                    sBCodeParse = Split(StrBuf, "-")
                    Bcode = 0
                    For idxParse = UBound(sBCodeParse) To 0 Step -1
                        If IsNumeric(sBCodeParse(idxParse)) Then
                            Bcode = Bcode + ThatsNullInt(sBCodeParse(idxParse)) * CInt(1000 ^ Math.Abs(idxParse - UBound(sBCodeParse)))
                        Else
                            Bcode = Bcode + (Microsoft.VisualBasic.Asc(UCase(sBCodeParse(idxParse))) - 65 + 100) * CInt(1000 ^ Math.Abs(idxParse - UBound(sBCodeParse)))
                        End If
                    Next idxParse

                    s(33) = ThatsNull(Bcode)

                    ' A page with the same code as the previous price table page continues that
                    ' table. Only Row advances, so no second header is written and No keeps
                    ' counting from the earlier page.
                    If sBCode = s(33) Then
                        Row = Row + 1
                    Else
                        Row = Row + 1

                        ' A new code starts a new table: ReportNo advances, line numbering
                        ' restarts at 1, and the header is saved with No 0.
                        setNo = setNo + 1
                        No = 1

                        SaveDBLineData(genumReport.eDaika1, setNo, 0, Row, s)

                        sBCode = s(33)
                    End If

                    ' Line items are 3-row blocks that end at the first total or per-unit row. On
                    ' a page without either marker, all twelve blocks are read.
                    For i = lRow + 6 To lRow + 39 Step 3
                        If .Item(i + 1, 1).Text = "＊＊＊合計＊＊＊" OrElse .Item(i + 1, 1).Text = "＊＊単位当り＊＊" Then
                            Exit For
                        End If

                        Array.Clear(s, 0, s.Length)
                        s(18) = "0" '0=標準　1=1行計上
                        s(19) = "0" '0=0ails　1=1増
                        s(27) = "0" 'Zeroなし
                        s(28) = "0" '0=標準　1=0税
                        s(29) = "0" '0=設計　1=規制　2=発注　3=着工前　4=相手　5=事前　6=積確　7=他1　8=他2
                        s(30) = "0" '0=数量(buzai=0)　1=任意(buzai=2)　2=設計(buzai=4)  3=世話(buzai=21)  4=道実(既設残=0) 5=道肌(既設残=6) 6=相手(強制単1=5) 7=相手(強制単2=6) 8=支(buzai=9)
                        s(31) = "0" '0=表示する　1=表示しない(5行目の見積ランクの枝番を表示)
                        s(32) = "0"
                        s(33) = "0" '変更された数量のコード
                        s(34) = "0" '0=標準　1=見積内訳書　2=単価内訳書　3=数量内訳書　4=代価内訳書　5=代価内訳書　6=代価表

                        s(24) = .Item(i, 1).Text '名称
                        s(25) = .Item(i + 1, 2).Text & vbNewLine & .Item(i + 2, 2).Text '摘要
                        s(26) = Trim(.Item(i + 1, 25).Text) '単位
                        s(27) = ThatsNull(ThatsNullNum(.Item(i + 1, 19).Text)) '数量

                        ' A line item that refers to another price table gets that table's code in
                        ' slot 33 and 6 in slot 34, which links it to the header of the referenced
                        ' table.
                        StrBuf = ThatsNull(.Item(i, 50).Text)
                        If StrBuf.IndexOf("代価表") > -1 Then
                            StrBuf = Mid(StrBuf, 2, InStr(StrBuf, "号") - 2)
                            sBCodeParse = Split(StrBuf, "-")
                            Bcode = 0
                            For idxParse = UBound(sBCodeParse) To 0 Step -1
                                If IsNumeric(sBCodeParse(idxParse)) Then
                                    Bcode = Bcode + ThatsNullInt(sBCodeParse(idxParse)) * CInt(1000 ^ Math.Abs(idxParse - UBound(sBCodeParse)))
                                Else
                                    Bcode = Bcode + (Microsoft.VisualBasic.Asc(UCase(sBCodeParse(idxParse))) - 65 + 100) * CInt(1000 ^ Math.Abs(idxParse - UBound(sBCodeParse)))
                                End If
                            Next idxParse

                            s(33) = ThatsNull(Bcode)
                            s(34) = ThatsNull(6)
                        End If

                        s(35) = .Item(i + 2, 44).Text '単価

                        ' Blocks with an empty name are not saved, but No still advances, so line
                        ' numbers follow block positions.
                        If s(24) <> "" Then
                            SaveDBLineData(genumReport.eDaika1, setNo, No, Row, s)
                        End If
                        No = No + 1
                    Next i
                End If
                gclsXls.RaiseEventProgress(sMsg1, sMsg2, Int(lRow / lRowMax * (lMsgEnd - lMsgStart)) + lMsgStart)
            Next lRow
        End With

        xlsSheet = Nothing

        ' Returns the last error still held in Err, or 0 if there was none. XlsToMdb uses this
        ' value only when the breakdown pass returned 0.
        XlsToMdbDaika = Err.Number
        If Err.Number <> 0 Then
            ShowError()
            Err.Clear()
        End If

    End Function

End Class
