' Imports estimate workbooks read through C1Excel into the PdfStreamHead work tables, through
' gclsDbWork and SaveDBLineData. A caller passes one sheet at a time to ImportWorkbook or
' XlsToMdb. The sheet kind comes from the sheet name "費目" or from the title in column 9 of row 1
' or 2, and the sheet goes to the expense, breakdown (内訳書) or analysis (代価表) reader. Each reader
' walks its sheet in two-row item pairs, fills a 42-slot string array indexed by Detail, and saves
' one head record per new numbered title plus one line record per item. mlCalcSheetCount carries
' progress from call to call and only the constructor resets it, so progress is right when
' ImportWorkbook runs once per sheet on a fresh instance.
Option Strict Off
Option Explicit On
Imports C1.C1Excel
Public Class EstimateSheetImporter
	
	''' <summary>
	''' Number of sheets ImportWorkbook has already handled; it picks this call's share of the 0–100
	''' progress range and is set to zero only by the constructor.
	''' </summary>
	Private mlCalcSheetCount As Integer

    ''' <summary>
    ''' Gives the caller a single empty file name; any error raised while filling it is cleared
    ''' rather than passed back.
    ''' </summary>
    Public Sub GetFileNames(ByRef sFileNames() As String)
        On Error Resume Next
        ReDim sFileNames(0)
        sFileNames(0) = ""

        If Err.Number Then
            Err.Clear()
        End If
    End Sub


    ''' <summary>
    ''' Gives back one sheet name, "*", in place of a list of specific sheets.
    ''' </summary>
    Public Sub GetSheetNames(ByRef sSheetNames() As String)
        On Error Resume Next
        ReDim sSheetNames(0)
        sSheetNames(0) = "*"

        If Err.Number Then
            Err.Clear()
        End If
    End Sub


    ''' <summary>
    ''' Fills fixed slots of the caller's array: row 0 holds a title and row 1 a "第,号…" pattern, and
    ''' column 4 gets only a title. The caller must size the array to at least (1, 7); an
    ''' out-of-range write is skipped under On Error Resume Next and the error cleared at the end.
    ''' </summary>
    Public Sub GetDocumentNames(ByRef sDocumentNames(,) As String)
        On Error Resume Next

        sDocumentNames(0, 4) = "経費計算書"

        ' 内訳書
        sDocumentNames(0, 6) = "内訳書"
        sDocumentNames(1, 6) = "第,号内訳書"

        ' 代価表
        sDocumentNames(0, 7) = "代価表"
        sDocumentNames(1, 7) = "第,号代価表"

        If Err.Number Then
            Err.Clear()
        End If
    End Sub


    ''' <summary>
    ''' Both names come back empty.
    ''' </summary>
    Public Sub GetConvertPackageName(ByRef sConvertPackageName As String, ByRef sConvertSpecialName As String)
        On Error Resume Next

        sConvertPackageName = ""
        sConvertSpecialName = ""

        If Err.Number Then
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Seeds PdfStreamHead with one row per head kind, eDaika1 for breakdowns and eDaika2 for
    ''' analyses, whose ReportNo, LineNo and PageNo are -1. The readers number new heads from
    ''' MAX(ReportNo); with only these seed rows present that is -1, which they map to 0, so the
    ''' first real head gets 1. The function result is never assigned, so it returns 0.
    ''' </summary>
    Public Function XlsToMdbInitType() As Integer
        '========================================================================================
        '
        '   機能：  エラー
        ' 　返送： (I)   0: 処理を継続する。
        '               以外:処理を中止する。
        '   備考：
        '========================================================================================

        gclsDbWork.AddNew("PdfStreamHead")
        gclsDbWork.AddData("ReportId", genumReport.eDaika1)
        gclsDbWork.AddData("ReportNo", -1)
        gclsDbWork.AddData("LineNo", -1)
        gclsDbWork.AddData("PageNo", -1)
        gclsDbWork.AddData("Level3", "UserCodeFormat")
        ' hName holds the same pattern text that GetDocumentNames puts in row 1 for this kind.
        gclsDbWork.AddData("hName", "第,号内訳書")
        gclsDbWork.AddUpdate()

        gclsDbWork.AddNew("PdfStreamHead")
        gclsDbWork.AddData("ReportId", genumReport.eDaika2)
        gclsDbWork.AddData("ReportNo", -1)
        gclsDbWork.AddData("LineNo", -1)
        gclsDbWork.AddData("PageNo", -1)
        gclsDbWork.AddData("Level3", "UserCodeFormat")
        gclsDbWork.AddData("hName", "第,号代価表")
        gclsDbWork.AddUpdate()

        If Err.Number Then
            Err.Clear()
        End If

    End Function

    ''' <summary>
    ''' Forwards both arguments unchanged to ImportWorkbook and returns its result.
    ''' </summary>
    Public Function XlsToMdb(ByRef xlsBook As C1XLBook, ByRef sSheetName As String) As Integer
        XlsToMdb = ImportWorkbook(xlsBook, sSheetName)
    End Function

    Public Function ImportWorkbook(ByRef xlsBook As C1XLBook, ByRef sSheetName As String) As Integer
        '========================================================================================
        '
        '   機能：Excelファイルを読み込み, MDBファイルへ出力する.
        ' 　返送： (I)   0: 処理を継続する。
        '               以外:処理を中止する。
        '   備考：
        '========================================================================================

        On Error Resume Next


        '----- 特殊文字制御対応(㎡):Start -----
        ReplaceNotReadUnicode(xlsBook.Sheets(sSheetName), 13221, "m3")
        ' ReplaceNotReadUnicode gets code 13221 with "m3" and code 8467 with "L". Both calls come
        ' before any cell text is read, so the readers below work on whatever the sheet holds
        ' afterwards.
        ReplaceNotReadUnicode(xlsBook.Sheets(sSheetName), 8467, "L")
        '----- 特殊文字制御対応(㎡):  End  -----


        Dim Num As Integer = Int(100 / xlsBook.Sheets.Count) * mlCalcSheetCount

        ' Num is this sheet's progress start and NumEnd its end, each step being Int(100 / sheet
        ' count). With 3 sheets the step is 33, so the calls get 0–33, 33–66 and, for the last
        ' sheet, 66–100; the last end is forced to 100 so the rounding loss is not left over.
        Dim NumEnd As Integer = 0
        'NOTE:最大の時は計算中止(変動してないから)
        If mlCalcSheetCount + 1 = xlsBook.Sheets.Count Then
            NumEnd = 100
        Else
            '----- 途中 -----
            NumEnd = Int(100 / xlsBook.Sheets.Count) * (mlCalcSheetCount + 1)
        End If

        'NOTE:シートカウントアップ
        mlCalcSheetCount = mlCalcSheetCount + 1


        'シート名で判断
        If sSheetName = "費目" Then
            ' The expense reader always opens the sheet named "費目", so sSheetName only serves to
            ' choose it.
            ImportWorkbook = XlsToMdbKeihi(xlsBook, "経費計算書を読込中...", "3/4", Num, NumEnd)
        ElseIf Replace(xlsBook.Sheets(sSheetName).Item(1, 9).Text, " ", "") = "内訳書" OrElse Replace(xlsBook.Sheets(sSheetName).Item(2, 9).Text, " ", "") = "内訳書" Then
            ' Titles are looked for in column 9 of row 1 and row 2 with spaces removed, since they
            ' may sit on either row. A sheet matching no title leaves the result at 0 and adds no
            ' line records.
            ImportWorkbook = XlsToMdbUtiwake(xlsBook, sSheetName, "内訳書を読込中...", "3/4", Num, NumEnd)
        ElseIf Replace(xlsBook.Sheets(sSheetName).Item(1, 9).Text, " ", "") = "代価表" Then
            ImportWorkbook = XlsToMdbDaika(xlsBook, sSheetName, "代価表を読込中...", "3/4", Num, NumEnd)
        ElseIf Replace(xlsBook.Sheets(sSheetName).Item(2, 9).Text, " ", "") = "代価表" Then
            ImportWorkbook = XlsToMdbDaika(xlsBook, sSheetName, "代価表を読込中...", "3/4", Num, NumEnd)
        End If


        ' Called after every sheet, whichever reader ran or none, once for each head kind.
        Call SetMdbStreamHeadUpperStand(genumReport.eDaika1)
        Call SetMdbStreamHeadUpperStand(genumReport.eDaika2)

        ' The readers clear their own errors before returning, so this check only sees errors from
        ' this method's own steps; a reader failure comes back through the return value instead.
        If Err.Number Then ShowError()
        If Err.Number Then Err.Clear()
    End Function

    ''' <summary>
    ''' Reads the expense sheet "費目" in two-row pairs from row 2, saving each item as an eUtiwake
    ''' line under head 1. Column 0 gives the work type, column 1 the item name and column 2 the
    ''' spec. The second row gives the unit in column 3, the quantity in column 5 and an optional
    ''' breakdown or analysis reference in column 12. Reading stops at the first pair whose column 1
    ''' contains "共通仮設費", or at the end of the sheet.
    ''' </summary>
    Private Function XlsToMdbKeihi(ByRef xlsBook As C1XLBook, ByVal sMsg1 As String, ByVal sMsg2 As String, ByVal lMsgStart As Integer, ByVal lMsgEnd As Integer) As Integer
        '========================================================================================
        '
        '   機能：Excelファイルを読み込み, MDBファイルへ出力する.
        ' 　返送： (I)   0: 処理を継続する。
        '               以外:処理を中止する。
        '   備考：
        '========================================================================================

        On Error Resume Next

        gclsXls.RaiseEventProgress((sMsg1), (sMsg2), (lMsgStart))

        'NOTE: 費目、対象、摘要欄、拾い数量、丸、数量、単価、金額、単位、工種、種別、細別、金額、予備、予備

        Dim xlsSheet As XLSheet
        Dim lMaxRow As Integer
        Dim lRow As Integer
        Dim lLine As Integer
        Dim lPage As Integer
        ' One slot per Detail field, indexes 0 to 41, passed whole to SaveDBLineData.
        Dim alValues(41) As String


        xlsSheet = xlsBook.Sheets("費目")

        With xlsSheet
            lMaxRow = .Rows.Count
            lPage = 1
            lLine = 1

            ' Rows 0 and 1 are skipped; the first item pair is rows 2 and 3.
            lRow = 2
            ' Stops one row short because each item reads lRow and lRow+1.
            While lRow < (lMaxRow - 1)
                'NOTE:対象業種があれば終了
                If InStr(Replace(.Item(lRow, 1).Text & .Item(lRow + 1, 1).Text, " ", ""), "共通仮設費") > 0 Then Exit While

                ' Clearing leaves Nothing in every slot. The lines after it put "0" into the
                ' count, number and type fields, so those reach SaveDBLineData as zero rather than
                ' empty and nothing carries over from the previous pair.
                Array.Clear(alValues, 0, alValues.Length) 'NOTE: 初期化

                alValues(Detail.DCount) = "0"
                alValues(Detail.DCount2) = "0"
                alValues(Detail.DNumValue) = "0"
                alValues(Detail.DCount3) = "0"
                alValues(Detail.DCount4) = "0"
                alValues(Detail.DCount5) = "0"
                alValues(Detail.DCount6) = "0"
                alValues(Detail.DCount7) = "0"
                alValues(Detail.DNum) = "0"
                alValues(Detail.DType) = "0"


                '工種・種別・細別の統合
                '工種を抽出
                If (.Item(lRow, 0).Text & .Item(lRow + 1, 0).Text <> "") Then
                    ' Column 0 wins over column 1. A pair with text in both fills only DClass1,
                    ' leaves DName empty and so is not saved below.
                    alValues(Detail.DClass1) = Trim(.Item(lRow, 0).Text & " " & .Item(lRow + 1, 0).Text)
                    '種別を抽出
                ElseIf (.Item(lRow, 1).Text & .Item(lRow + 1, 1).Text <> "") Then
                    alValues(Detail.DName) = Trim(.Item(lRow, 1).Text & " " & .Item(lRow + 1, 1).Text)
                End If
                ' "本工事費" as a work type is dropped, and a "直接工事費" name is stored without its inner
                ' spaces, so "直接 工事費" becomes "直接工事費".
                If Replace(alValues(Detail.DClass1), " ", "") = "本工事費" Then
                    alValues(Detail.DClass1) = ""

                End If
                If Replace(alValues(Detail.DName), " ", "") = "直接工事費" Then
                    alValues(Detail.DName) = "直接工事費"

                End If

                alValues(Detail.DClass4) = Trim(.Item(lRow, 2).Text & " " & .Item(lRow + 1, 2).Text)
                alValues(Detail.DUnit) = Trim(.Item(lRow + 1, 3).Text)
                alValues(Detail.DNumValue) = ThatsNullNum(.Item(lRow + 1, 5).Text)

                'NOTE: 根拠番号変換
                '最寄りの内訳書が入る
                Dim strTmp As String
                strTmp = Replace(Trim(.Item(lRow + 1, 12).Text), " ", "")
                ' The reference has all spaces removed, so "第 3 号 内訳書参照" matches the pattern and
                ' goes to GetNumInText; the type field then marks the link as pointing to a
                ' breakdown.
                If strTmp Like "第*号内訳書参照" Then
                    strTmp = GetNumInText(strTmp)
                    alValues(Detail.DNum) = strTmp
                    alValues(Detail.DType) = genumReport.eDaika1
                ElseIf strTmp Like "第*号代価表参照" Then
                    ' Same 1000-per-segment encoding as the breakdown and analysis sheets, so the
                    ' reference matches the key of the analysis head record.
                    strTmp = Mid(strTmp, 2, InStr(strTmp, "号") - 2)
                    ' Mid keeps the text between the leading "第" and the first "号". In
                    ' "第1-00-UOP-001号代価表参照", "号" is at position 14, so Mid(s, 2, 12) yields
                    ' "1-00-UOP-001".
                    alValues(Detail.DNum) = GetDaikaNo(strTmp)
                    alValues(Detail.DType) = genumReport.eDaika2
                End If

                '最後に内訳書番号を含む
                '内訳書番号があるかどうかで内訳書リンクを判断します
                alValues(Detail.DBikou) = ""

                '項目名または内訳書があればデータレコードとする。
                If alValues(Detail.DName) <> "" Then
                    ' Only pairs with an item name are saved. lLine still advances for a skipped
                    ' pair, so saved line numbers can have gaps.
                    Call SaveDBLineData(genumReport.eUtiwake, 1, lLine, lPage, alValues)
                Else
                    'NOTE: 明細がない場合、工種があるのに空白の場合がある
                End If

                lLine = lLine + 1

                '１項目毎に2レコード使用
                lRow = lRow + 2

                ' After the pair at rows 30 and 31, lRow reaches 32 and jumps to 36 with the page
                ' count raised; the next jump is from 64 to 68. Since lRow stays even, every
                ' multiple of 32 is hit.
                If (lRow Mod 32 = 0) Then
                    'NOTE: 1ページにつき2ページ分なので
                    lPage = lPage + 1
                    lRow = lRow + 4

                End If
            End While
        End With

        xlsSheet = Nothing

        ' The result is the error number still pending here, 0 when nothing failed, and
        ' ImportWorkbook passes it back to its caller.
        XlsToMdbKeihi = Err.Number

        If Err.Number Then ShowError()
        If Err.Number Then Err.Clear()
    End Function

    ''' <summary>
    ''' Reads a breakdown (内訳書) sheet. Each title with a new number in column 2 becomes an eDaika1
    ''' head record, numbered after the highest ReportNo already stored, and the item pairs under it
    ''' become line records of that head. A title repeating the previous number is treated as the
    ''' same breakdown continuing, so its items join the current head.
    ''' </summary>
    Private Function XlsToMdbUtiwake(ByRef xlsBook As C1XLBook, ByRef sSheetName As String, ByVal sMsg1 As String, ByVal sMsg2 As String, ByVal lMsgStart As Integer, ByVal lMsgEnd As Integer) As Integer
        '========================================================================================
        '
        '   機能：Excelファイルを読み込み, MDBファイルへ出力する.
        ' 　返送： (I)   0: 処理を継続する。
        '               以外:処理を中止する。
        '   備考：
        '========================================================================================

        On Error Resume Next

        gclsXls.RaiseEventProgress((sMsg1), (sMsg2), (lMsgStart))

        Dim xlsSheet As XLSheet
        Dim lMaxRow As Integer
        Dim lRow As Integer
        Dim lLine As Integer
        Dim lPage As Integer
        Dim alValues(41) As String
        Dim lHead As Integer
        ' Number of the previous title, held as text from the DNum slot; comparing it with the
        ' current one tells a new breakdown from a continuation page.
        Dim lGantoushoNo_Old As String
        Dim strTmp As String
        ' Last non-empty item name, reused for a following pair that has a spec but no name.
        Dim str As String = ""

        xlsSheet = xlsBook.Sheets(sSheetName)

        With xlsSheet
            lMaxRow = .Rows.Count
            lPage = 1
            lLine = 1

            lRow = 0
            '2014/02/27 追加
            lGantoushoNo_Old = ""

            ' New heads continue after the highest ReportNo already stored for breakdowns, so
            ' several breakdown sheets in one run get distinct head numbers. The -1 given when
            ' only the XlsToMdbInitType seed row exists is mapped to 0.
            lHead = gclsDbWork.ExecuteScalarInteger("SELECT MAX(ReportNo) FROM PdfStreamHead WHERE ReportId=" & genumReport.eDaika1)
            If lHead = -1 Then
                lHead = 0
            End If

            'NOTE: 1行ずつ検索し, 内訳書の場合を見つけたら, データを更新する.
            While lRow < (lMaxRow - 1)

                'NOTE: 内訳書の場合.
                If Replace(.Item(lRow, 9).Text, " ", "") = "内訳書" Or Replace(.Item(lRow + 1, 9).Text, " ", "") = "内訳書" Then
                    ' When the title sits on the second row, lRow moves onto it so the fixed
                    ' offsets below (+2 for the name, +3 for unit and quantity) stay right.
                    If Replace(.Item(lRow + 1, 9).Text, " ", "") = "内訳書" Then
                        lRow = lRow + 1
                    End If
                    ' NOTE:[%]10%刻みで進捗率を出す（算出するごとに10%UP[最大:89%]）
                    gclsXls.RaiseEventProgress((sMsg1), (sMsg2), (Int(lRow / lMaxRow * (lMsgEnd - lMsgStart)) + lMsgStart))

                    Array.Clear(alValues, 0, alValues.Length) 'NOTE: 初期化

                    alValues(Detail.DCount) = "0"
                    alValues(Detail.DCount2) = "0"
                    alValues(Detail.DNumValue) = "0"
                    alValues(Detail.DCount3) = "0"
                    alValues(Detail.DCount4) = "0"
                    alValues(Detail.DCount5) = "0"
                    alValues(Detail.DCount6) = "0"
                    alValues(Detail.DCount7) = "0"
                    alValues(Detail.DNum) = "0"
                    alValues(Detail.DType) = genumReport.eDaika1

                    alValues(Detail.DName) = .Item(lRow + 2, 4).Text
                    alValues(Detail.DUnit) = .Item(lRow + 3, 22).Text
                    alValues(Detail.DNumValue) = ThatsNullNum(.Item(lRow + 3, 21).Text)


                    alValues(Detail.DNum) = ThatsNullNum(.Item(lRow, 2).Text)
                    ' A number equal to the previous title's marks a continuation page: only the
                    ' line counter advances, and items keep going to the current head. A new
                    ' number opens the next head, resets lPage to 1 and saves the head record with
                    ' 0 in the place where item rows pass lPage.
                    If lGantoushoNo_Old = alValues(Detail.DNum) Then
                        lLine = lLine + 1
                    Else
                        lLine = lLine + 1
                        lHead = lHead + 1
                        lPage = 1
                        'NOTE:代価表には内訳書番号が入る
                        Call SaveDBLineData(genumReport.eDaika1, lHead, 0, lLine, alValues)
                        lGantoushoNo_Old = alValues(Detail.DNum)
                    End If
                    ' Six rows separate the title row from the first item pair. Processing then
                    ' falls through to that pair in the same pass, and the header check below may
                    ' skip two more rows.
                    lRow = lRow + 6

                End If

                'NOTE:　工種行がある場合は飛ばす
                If .Item(lRow + 1, 4).Text = "種     別  ･  細     別" Then
                    lRow = lRow + 2
                End If

                Array.Clear(alValues, 0, alValues.Length) 'NOTE: 初期化

                alValues(Detail.DCount) = "0"
                alValues(Detail.DCount2) = "0"
                alValues(Detail.DNumValue) = "0"
                alValues(Detail.DCount3) = "0"
                alValues(Detail.DCount4) = "0"
                alValues(Detail.DCount5) = "0"
                alValues(Detail.DCount6) = "0"
                alValues(Detail.DCount7) = "0"
                alValues(Detail.DNum) = "0"
                alValues(Detail.DType) = "0"


                ' The name is column 4 of both rows joined; a non-empty one is remembered in str.
                alValues(Detail.DName) = Trim(.Item(lRow, 4).Text & " " & .Item(lRow + 1, 4).Text)
                If (alValues(Detail.DName) <> "") Then
                    str = alValues(Detail.DName)
                End If

                'NOTE: 規格には,4行幅が必要

                If Replace(StrConv(.Item(lRow, 8).Text & .Item(lRow, 9).Text & .Item(lRow, 10).Text, VbStrConv.Narrow), " ", "") = "HCW" Then
                    alValues(Detail.DClass4) = "H" & Trim(.Item(lRow + 1, 8).Text & " C" & .Item(lRow + 1, 9).Text & " W" & .Item(lRow + 1, 10).Text)
                Else
                    alValues(Detail.DClass4) = Trim(.Item(lRow, 8).Text & " " & .Item(lRow + 1, 8).Text & " " & .Item(lRow + 1, 9).Text & " " & .Item(lRow + 1, 10).Text)
                End If

                alValues(Detail.DUnit) = Trim(.Item(lRow + 1, 11).Text)
                alValues(Detail.DNumValue) = ThatsNullNum(.Item(lRow, 13).Text)

                'NOTE: 根拠番号変換
                strTmp = ThatsNull(.Item(lRow + 1, 20).Text).Replace(" ", "")
                ' Any reference containing "内訳書" counts as a breakdown link. It is checked before
                ' "代価表", so text naming both is taken as a breakdown.
                If (strTmp.IndexOf("内訳書") > -1) Then
                    strTmp = GetNumInText(strTmp)
                    alValues(Detail.DNum) = strTmp
                    alValues(Detail.DType) = genumReport.eDaika1

                ElseIf ThatsNull(.Item(lRow + 1, 20).Text).Replace(" ", "").IndexOf("代価表") > -1 Then '代価表だったときの処理
                    ' strTmp already has its spaces removed, so Mid takes everything between the
                    ' first character and the first "号", and GetDaikaNo encodes it the same way as
                    ' analysis head numbers.
                    strTmp = Mid(strTmp, 2, InStr(strTmp, "号") - 2)
                    alValues(Detail.DNum) = GetDaikaNo(strTmp)
                    alValues(Detail.DType) = genumReport.eDaika2
                End If
                ' The remark is column 20 of the first row; the reference above came from column
                ' 20 of the second.
                alValues(Detail.DBikou) = .Item(lRow, 20).Text

                ' A pair is saved when it has a name or a spec. A spec-only pair takes the last
                ' remembered name, so its stored name repeats the item above.
                If (alValues(Detail.DName) & alValues(Detail.DClass4)) <> "" Then
                    If alValues(Detail.DName) = "" Then
                        alValues(Detail.DName) = str
                    End If

                    Call SaveDBLineData(genumReport.eDaika1, lHead, lPage, lLine, alValues)
                End If

                ' lPage advances for every pair, saved or not, and restarts at 1 only when a new
                ' head opens. Within a head it therefore counts pairs, continuation pages
                ' included.
                lPage = lPage + 1
                lRow = lRow + 2

            End While

        End With

        xlsSheet = Nothing

        ' As in the expense reader, the pending error number is the result.
        XlsToMdbUtiwake = Err.Number

        If Err.Number Then ShowError()
        If Err.Number Then Err.Clear()
    End Function

    ''' <summary>
    ''' Reads an analysis (代価表) sheet much like a breakdown, but as eDaika2 heads keyed by
    ''' GetDaikaNo of the number in column 2. A "諸雑費" item ends an analysis, after which rows are
    ''' skipped until the next title in column 9.
    ''' </summary>
    Private Function XlsToMdbDaika(ByRef xlsBook As C1XLBook, ByRef sSheetName As String, ByVal sMsg1 As String, ByVal sMsg2 As String, ByVal lMsgStart As Integer, ByVal lMsgEnd As Integer) As Integer
        '========================================================================================
        '
        '   機能：Excelファイルを読み込み, MDBファイルへ出力する.
        ' 　返送： (I)   0: 処理を継続する。
        '               以外:処理を中止する。
        '   備考：
        '========================================================================================

        On Error Resume Next

        gclsXls.RaiseEventProgress((sMsg1), (sMsg2), (lMsgStart))

        Dim xlsSheet As XLSheet
        Dim lMaxRow As Integer
        Dim lRow As Integer
        Dim lLine As Integer
        Dim lPage As Integer
        Dim alValues(41) As String
        Dim lHead As Integer
        Dim lGantoushoNo_Old As String
        Dim strTmp As String
        Dim str As String = ""
        ' True while the reader must scan forward for a title row. It starts True, so the first
        ' title is found before any item is read.
        Dim blnNextPageInit As Boolean


        xlsSheet = xlsBook.Sheets(sSheetName)


        With xlsSheet
            lMaxRow = .Rows.Count
            lPage = 1
            lLine = 1

            lRow = 0
            '2014/02/27 追加
            lGantoushoNo_Old = ""

            ' Head numbers continue after the highest ReportNo stored for analyses, counted apart
            ' from breakdown heads; -1 maps to 0 as in the breakdown reader.
            lHead = gclsDbWork.ExecuteScalarInteger("SELECT MAX(ReportNo) FROM PdfStreamHead WHERE ReportId=" & genumReport.eDaika2)
            If lHead = -1 Then
                lHead = 0
            End If


            blnNextPageInit = True
            While lRow < (lMaxRow - 1)

                If blnNextPageInit Then
                    ' The For loop reuses lRow as its counter, so on exit lRow is the title row.
                    ' When no title is left it ends at lMaxRow and the reader stops.
                    For lRow = lRow To lMaxRow - 1
                        If Replace(.Item(lRow, 9).Text, " ", "") = "代価表" Then
                            Exit For
                        End If
                    Next
                    If lRow >= lMaxRow Then Exit While
                    blnNextPageInit = False
                End If
                '代価表番号を見つける
                '第番号代価表は常に最初の1行目に現れる．
                '第番号代価表を見つけることによって、新しい代価表を追加するときのための初期化を行う
                '代価表題名を見つける
                '一行の資料に一件取り込む

                If Replace(.Item(lRow, 9).Text, " ", "") = "代価表" Then
                    ' NOTE:[%]10%刻みで進捗率を出す（算出するごとに10%UP[最大:89%]）
                    gclsXls.RaiseEventProgress((sMsg1), (sMsg2), (Int(lRow / lMaxRow * (lMsgEnd - lMsgStart)) + lMsgStart))

                    Array.Clear(alValues, 0, alValues.Length) 'NOTE: 初期化

                    alValues(Detail.DCount) = "0"
                    alValues(Detail.DCount2) = "0"
                    alValues(Detail.DNumValue) = "0"
                    alValues(Detail.DCount3) = "0"
                    alValues(Detail.DCount4) = "0"
                    alValues(Detail.DCount5) = "0"
                    alValues(Detail.DCount6) = "0"
                    alValues(Detail.DCount7) = "0"
                    alValues(Detail.DNum) = "0"
                    alValues(Detail.DType) = genumReport.eDaika2

                    ' The analysis name spans column 4 of the two rows after the title; unit and
                    ' quantity are on the third row after, in columns 22 and 21.
                    alValues(Detail.DName) = Trim(.Item(lRow + 1, 4).Text & " " & .Item(lRow + 2, 4).Text)

                    alValues(Detail.DClass4) = ""
                    alValues(Detail.DUnit) = .Item(lRow + 3, 22).Text
                    alValues(Detail.DNumValue) = ThatsNullNum(.Item(lRow + 3, 21).Text)

                    'NOTE: 根拠番号変換

                    strTmp = Trim(.Item(lRow, 2).Text)

                    '第番号代価表は常に最初の1行目に現れる．
                    '−を消すために、
                    '分割配列：英⇒数、 1-00-UOP-001
                    '                → 1　- 00 - UOP　- 001

                    ' Same encoding as the breakdown sheet, so a key written here matches a
                    ' reference read there.
                    alValues(Detail.DNum) = GetDaikaNo(strTmp)
                    ' A repeated number means the analysis continues from the previous page, while
                    ' a new one opens the next head with lPage reset to 1.
                    If lGantoushoNo_Old = alValues(Detail.DNum) Then
                        lLine = lLine + 1
                    Else
                        lLine = lLine + 1
                        lHead = lHead + 1
                        lPage = 1
                        Call SaveDBLineData(genumReport.eDaika2, lHead, 0, lLine, alValues)
                        lGantoushoNo_Old = alValues(Detail.DNum)
                    End If

                    lRow = lRow + 6
                End If

                Array.Clear(alValues, 0, alValues.Length) 'NOTE: 初期化

                alValues(Detail.DCount) = "0"
                alValues(Detail.DCount2) = "0"
                alValues(Detail.DNumValue) = "0"
                alValues(Detail.DCount3) = "0"
                alValues(Detail.DCount4) = "0"
                alValues(Detail.DCount5) = "0"
                alValues(Detail.DCount6) = "0"
                alValues(Detail.DCount7) = "0"
                alValues(Detail.DNum) = "0"
                alValues(Detail.DType) = "0"

                '次項目有りの場合
                If .Item(lRow + 1, 4).Text <> "" Then
                    ' Column 4 holds the item name and column 6 an addition to it. A pair with
                    ' only column 6 filled is named from the last column-4 text, so a last name
                    ' "コンクリート" plus "打設" gives "コンクリート 打設".
                    str = .Item(lRow + 1, 4).Text
                End If
                ' When both cells are empty the name stays empty, and the pair is saved only if it
                ' has a spec.
                If (.Item(lRow + 1, 4).Text <> "") Or (.Item(lRow + 1, 6).Text <> "") Then
                    alValues(Detail.DName) = Trim(str & " " & .Item(lRow + 1, 6).Text)
                End If

                'NOTE: 規格には,4行幅が必要

                If Replace(StrConv(.Item(lRow, 8).Text & .Item(lRow, 9).Text & .Item(lRow, 10).Text, VbStrConv.Narrow), " ", "") = "HCW" Then
                    alValues(Detail.DClass4) = "H" & Trim(ThatsNull(.Item(lRow + 1, 8).Text) & " C" & .Item(lRow + 1, 9).Text & " W" & .Item(lRow + 1, 10).Text)
                Else
                    alValues(Detail.DClass4) = Trim(.Item(lRow, 8).Text & " " & .Item(lRow + 1, 8).Text & " " & .Item(lRow + 1, 9).Text & " " & .Item(lRow + 1, 10).Text)
                End If

                alValues(Detail.DUnit) = Trim(.Item(lRow + 1, 11).Text)
                alValues(Detail.DNumValue) = ThatsNullNum(.Item(lRow, 13).Text)

                'NOTE: 根拠番号変換
                strTmp = ThatsNull(.Item(lRow + 1, 20).Text).Replace(" ", "")
                If (strTmp.IndexOf("内訳書") > -1) Then
                    strTmp = GetNumInText(strTmp)
                    alValues(Detail.DNum) = strTmp
                    alValues(Detail.DType) = genumReport.eDaika1

                ElseIf ThatsNull(.Item(lRow + 1, 20).Text).Replace(" ", "").IndexOf("代価表") > -1 Then '代価表だったときの処理
                    strTmp = Mid(strTmp, 2, InStr(strTmp, "号") - 2)
                    alValues(Detail.DNum) = GetDaikaNo(strTmp)
                    alValues(Detail.DType) = genumReport.eDaika2
                End If

                alValues(Detail.DBikou) = .Item(lRow, 20).Text

                ' Saved under the current analysis head. Pairs with neither name nor spec are
                ' skipped but still advance lPage.
                If (alValues(Detail.DName) & alValues(Detail.DClass4)) <> "" Then
                    Call SaveDBLineData(genumReport.eDaika2, lHead, lPage, lLine, alValues)
                End If

                ' "諸雑費" closes an analysis. Once it is saved, the next item is found by scanning
                ' forward to the next title row, which skips the page footer and any blank rows.
                If Replace(.Item(lRow + 1, 4).Text, " ", "") = "諸雑費" Then
                    blnNextPageInit = True
                End If

                lPage = lPage + 1
                lRow = lRow + 2

            End While
        End With

        xlsSheet = Nothing


        XlsToMdbDaika = Err.Number


        If Err.Number Then ShowError()
        If Err.Number Then Err.Clear()
    End Function


    ''' <summary>
    ''' Encodes a 代価表 number such as "1-00-UOP-001". Each hyphen-separated segment gets the
    ''' weight 1000^(distance from the last segment). A numeric segment adds its value. Any other
    ''' segment adds the code of its first character, upper-cased, minus Asc("A") plus 100, so "A"
    ''' adds 100 and "U…" adds 120: "1-00-UOP-001" gives 1*1000^3 + 0 + 120*1000 + 1 =
    ''' 1,000,120,001. Four segments already use most of the Integer range.
    ''' </summary>
    Private Function GetDaikaNo(ByVal sNo As String) As Integer
        ' A number with no hyphen is a single segment with weight 1, so "12" gives 12.
        Dim strArray() As String = Split(sNo, "-")
        Dim lDaitankaNo10 As Integer = 0
        For lIdx As Integer = UBound(strArray) To 0 Step -1
            If IsNumeric(strArray(lIdx)) Then
                ' The weight is 1000 raised to UBound minus lIdx, so the last segment counts once
                ' and each one before it a thousand times more.
                lDaitankaNo10 = lDaitankaNo10 + ThatsNullInt(strArray(lIdx)) * CInt(1000 ^ (Math.Abs(lIdx - UBound(strArray))))
            Else
                ' Only the first character of a non-numeric segment counts, so "UOP" and "UAB"
                ' both add 120 at that place.
                lDaitankaNo10 = lDaitankaNo10 + (Asc(UCase(strArray(lIdx))) - Asc("A") + 100) * CInt(1000 ^ (Math.Abs(lIdx - UBound(strArray))))
            End If
        Next
        Return lDaitankaNo10
    End Function

    ''' <summary>
    ''' Sets the sheet counter to zero. This is its only reset, and it is reached only from New.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()


        mlCalcSheetCount = 0

    End Sub
    Public Sub New()
        Class_Initialize_Renamed()
    End Sub
End Class
