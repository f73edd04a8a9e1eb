' Reads a railway-design cost workbook through C1Excel and writes its rows into the work database
' through gclsDbWork. A caller runs XlsToMdbInitType first to seed numbering-template records in
' PdfStreamHead, then calls XlsToMdb once for each sheet. XlsToMdb works out that call's share of
' the progress bar from mlCalcSheetCount and hands the sheet to one of three readers, chosen by
' sheet name or by a label cell. Each reader walks its sheet in four-row blocks, fills a 42-slot
' string array and passes it to SaveDBLineData.
Option Strict Off
Option Explicit On

Public Class XlsToMdbConverter3
    '    鉄道設計 経費計算内訳及び単価表作成用ＥＸＣＥＬシート
    '
    '
    '**********************************************************************************
    '**********************************************************************************

    Private mlCalcSheetCount As Integer


    '----------------------------------------------------------------------------------
    '    機能      :   Form_Initialize 処理
    '
    '    Return    :   なし
    '
    '    備考      :   
    '     
    '----------------------------------------------------------------------------------
    Private Sub Class_Initialize_Renamed()

        ' Counts XlsToMdb calls made on this instance and is reset only here, at construction.
        ' Reusing an instance for a second workbook carries on counting from the first.
        mlCalcSheetCount = 0

    End Sub

    '----------------------------------------------------------------------------------
    '    機能      :   ファイル名を配列で返す
    '
    '      Ins     :   なし
    '      Outs    :   sFileNames()    出力するデータ一覧
    '      Return  :   なし
    '
    '    備考      :   該当なしの場合、変数をクリアする
    '----------------------------------------------------------------------------------
    Public Sub GetFileNames(ByRef sFileNames() As String)

        ' Any error in the body is swallowed and cleared, so the caller always gets back a
        ' one-element array.
        On Error Resume Next

        'ブック名
        ReDim sFileNames(0)
        ' The result is always exactly one empty string, never an empty array.
        sFileNames(0) = ""

        If Err.Number <> 0 Then Call Err.Clear()
    End Sub

    '----------------------------------------------------------------------------------
    '    機能      :   シート名を配列で返す
    '
    '      Ins     :   なし
    '      Outs    :   sSheetNames()    出力するシート一覧
    '      Return  :   なし
    '
    '    備考      :   該当なしの場合、変数をクリアする
    '----------------------------------------------------------------------------------
    Public Sub GetSheetNames(ByRef sSheetNames() As String)

        On Error Resume Next

        'シート名
        ReDim sSheetNames(0)
        ' The result is always a single entry holding "*".
        sSheetNames(0) = "*"

        If Err.Number <> 0 Then Call Err.Clear()
    End Sub


    '----------------------------------------------------------------------------------
    '    機能      :   文書名を配列で返す
    '
    '      Ins     :   なし
    '      Outs    :   sDocumentNames()    文書名
    '      Return  :   なし
    '
    '    備考      :   該当なしの場合、変数をクリアする
    '----------------------------------------------------------------------------------
    Public Sub GetDocumentNames(ByRef sDocumentNames(,) As String)

        ' The array is allocated by the caller and only filled in here. If it is too small for
        ' these indexes, Resume Next skips the failing writes and the rest still run.
        On Error Resume Next

        'セルの値
        sDocumentNames(0, 4) = "経費計算書"
        ' Row 0 holds the plain title and row 1 the numbered "第,号" template. Columns 5 and 6 match
        ' the values 5 and 6 that the readers store in slot 34 for 内訳書 and 単価表 references.
        sDocumentNames(0, 5) = "内訳書"
        sDocumentNames(1, 5) = "第,号内訳書"
        sDocumentNames(0, 6) = "単価表"
        sDocumentNames(1, 6) = "第,号単価表"

        If Err.Number <> 0 Then Call Err.Clear()
    End Sub

    '----------------------------------------------------------------------------------
    '    機能      :   コンバートパッケージ名を返す
    '
    '      Ins     :   なし
    '      Outs    :   sConvertPackageName コンバートパッケージ名
    '      Outs    :   sConvertSpecialName 特殊帳票名称 "ＮＥＴ" 等 (標準設計の場合)
    '      Return  :   なし
    '
    '    備考      :   
    '----------------------------------------------------------------------------------
    Public Sub GetConvertPackageName(ByRef sConvertPackageName As String, ByRef sConvertSpecialName As String)
        ' Both outputs are always set to empty strings.
        On Error Resume Next

        'コンバートパッケージ名／特殊帳票名称
        sConvertPackageName = ""
        sConvertSpecialName = ""

        If Err.Number <> 0 Then Call Err.Clear()
    End Sub


    '----------------------------------------------------------------------------------
    '    機能      :   エクセルデータの内容読み込み準備を行う
    '
    '      Ins     :   なし
    '      Return  :   なし
    '
    '    備考      :   
    '----------------------------------------------------------------------------------
    Public Function XlsToMdbInitType() As Integer
        ' Adds three PdfStreamHead rows, one for each of eMeisai, eDaika1 and eDaika2, each
        ' pairing a report id with its number template. ReportNo, LineNo and PageNo are all -1 in
        ' these rows. That -1 is the value the readers' MAX(ReportNo) lookups turn into 0 when no
        ' real rows exist yet.
        On Error Resume Next

        '各種見出し
        Dim vVal As Object

        '計算式名称
        gclsDbWork.AddNew("PdfStreamHead")
        gclsDbWork.AddData("ReportId", genumReport.eMeisai)
        gclsDbWork.AddData("ReportNo", -1)
        gclsDbWork.AddData("LineNo", -1)
        gclsDbWork.AddData("PageNo", -1)
        gclsDbWork.AddData("Level3", "UserCodeFormat")
        gclsDbWork.AddData("hName", "第,号内訳書")
        gclsDbWork.AddUpdate()

        gclsDbWork.AddNew("PdfStreamHead")
        gclsDbWork.AddData("ReportId", genumReport.eDaika1)
        gclsDbWork.AddData("ReportNo", -1)
        gclsDbWork.AddData("LineNo", -1)
        gclsDbWork.AddData("PageNo", -1)
        gclsDbWork.AddData("Level3", "UserCodeFormat")
        gclsDbWork.AddData("hName", "第,号単価表")
        gclsDbWork.AddUpdate()

        ' eDaika2 gets the "共通第,号" template, the same prefix that the readers recognise as a
        ' common reference and tag with 7 in slot 34.
        gclsDbWork.AddNew("PdfStreamHead")
        gclsDbWork.AddData("ReportId", genumReport.eDaika2)
        gclsDbWork.AddData("ReportNo", -1)
        gclsDbWork.AddData("LineNo", -1)
        gclsDbWork.AddData("PageNo", -1)
        gclsDbWork.AddData("Level3", "UserCodeFormat")
        gclsDbWork.AddData("hName", "共通第,号")
        gclsDbWork.AddUpdate()

        If Err.Number <> 0 Then Call Err.Clear()
    End Function

    '----------------------------------------------------------------------------------
    '    機能      :   エクセルデータの内容を読み込む
    '
    '      Ins     :   なし
    '      Return  :   なし
    '
    '    備考      :   
    '----------------------------------------------------------------------------------
    Public Function XlsToMdb(ByRef xlsBook As C1.C1Excel.C1XLBook, ByRef sSheetName As String) As Integer
        ' Errors raised in this routine are shown and cleared before it returns. A reader's own
        ' failure comes back through lRetc instead.
        On Error Resume Next

        ' Stays 0 when the sheet matches none of the three readers.
        Dim lRetc As Integer
        Dim lMsgStart As Integer
        Dim lMsgEnd As Integer

        ' The progress range is one equal slice per call, taken in call order. With 3 sheets the
        ' slice is Int(100 / 3) = 33, so the calls cover 0-33, 33-66 and 66-100.
        lMsgStart = Int(100 / xlsBook.Sheets.Count) * mlCalcSheetCount
        ' This test compares the number of calls made, not the sheet's position. It reaches 100
        ' only if the caller makes exactly one call per sheet in the book.
        If mlCalcSheetCount + 1 = xlsBook.Sheets.Count Then
            lMsgEnd = 100
        Else
            lMsgEnd = Int(100 / xlsBook.Sheets.Count) * (mlCalcSheetCount + 1)
        End If
        ' The counter is advanced before dispatch, so a sheet that matches no reader still uses up
        ' its progress slice.
        mlCalcSheetCount = mlCalcSheetCount + 1

        ' A sheet named "本工事" always goes to the expense-statement reader. Any other sheet is
        ' classified by cell (3, 6) with half-width spaces removed, so a label such as "内 訳 書"
        ' still matches.
        If sSheetName = "本工事" Then
            lRetc = XlsToMdbKeihi(xlsBook, "経費計算書を読込中...", "3/4", lMsgStart, lMsgEnd)

        ElseIf Replace(xlsBook.Sheets(sSheetName).Item(3, 6).Text, " ", "") = "内訳書" Then
            lRetc = XlsToMdbUtiwake(xlsBook, sSheetName, "内訳書を読込中...", "3/4", lMsgStart, lMsgEnd)

        ElseIf Replace(xlsBook.Sheets(sSheetName).Item(3, 6).Text, " ", "") = "単価表" Then
            lRetc = XlsToMdbDaika(xlsBook, sSheetName, "単価表を読込中...", "3/4", lMsgStart, lMsgEnd)

        End If
        ' Runs after every call, even when the sheet matched no reader, so both report kinds are
        ' processed once per sheet.
        Call SetMdbStreamHeadUpperStand(genumReport.eMeisai)
        Call SetMdbStreamHeadUpperStand(genumReport.eDaika1)

        ' Carries the reader's returned error number back to the caller.
        XlsToMdb = lRetc

        If Err.Number <> 0 Then Call ShowError()
        If Err.Number <> 0 Then Call Err.Clear()
    End Function

    '----------------------------------------------------------------------------------
    '    機能      :   エクセルデータの内容を読み込む
    '
    '      Ins     :   なし
    '      Return  :   なし
    '
    '    備考      :   
    '----------------------------------------------------------------------------------
    Private Function XlsToMdbKeihi(ByRef xlsBook As C1.C1Excel.C1XLBook, ByVal sMsg1 As String, ByVal sMsg2 As String, ByVal lMsgStart As Integer, _
                            ByVal lMsgEnd As Integer) As Integer
        ' Reads the fixed sheet "本工事" in blocks of four rows starting at row 2. Each block's data
        ' sits on row lRowPos+3, and the row above it holds the night marker and the common
        ' heading. Headings in columns 0, 1 and 2 form three levels. A column-0 heading fills
        ' slots 22–24, a column-1 heading fills 23–24 and a column-2 heading fills 24 only, so
        ' slot 24 always holds the deepest heading.
        On Error Resume Next

        Dim xlSheet As C1.C1Excel.XLSheet
        Dim rowWork As C1.C1Excel.XLRow

        '取得行
        Dim lRowCount As Integer
        Dim lRowPos As Integer

        '見出し
        Dim lBitCnt As Integer

        'マルチデータ
        Dim vData(41) As String

        Dim lPageNo As Integer
        Dim lLineNo As Integer

        Dim sYakou As String

        ' Progress is reported only once, at the start of the slice, and this reader does not
        ' update it per row.
        gclsXls.RaiseEventProgress(sMsg1, sMsg2, lMsgStart)

        xlSheet = xlsBook.Sheets("本工事")

        With xlSheet
            '行数取得
            lRowCount = .Rows.Count

            'ページ番号
            lPageNo = 1
            '行番号初期化
            lLineNo = 1
            '行開始位置初期化
            lRowPos = 2

            ' The early exit needs the exact unspaced text in column 1. A spaced form, or one in
            ' column 0, passes through and is normalised a few steps below.
            Do While lRowPos < lRowCount - 3  '末尾３行は工事集計なので無視
                '工事集計開始行判定
                If InStr(.Item(lRowPos + 3, 1).Text, "直接工事費計") > 0 Then Exit Do

                'マルチデータ初期化
                Call Array.Clear(vData, 0, vData.Length)

                ' Array.Clear leaves every slot as Nothing. The numeric slots 18, 19 and 27–34 are
                ' reset to "0" so that unused amounts are stored as zero.
                vData(18) = "0"
                vData(19) = "0"
                vData(27) = "0"
                vData(28) = "0"
                vData(29) = "0"
                vData(30) = "0"
                vData(31) = "0"
                vData(32) = "0"
                vData(33) = "0"  '2005.01.15 ADD
                vData(34) = "0"

                '見出し名称セット
                If .Item(lRowPos + 3, 0).Text <> "" Then
                    ' A column-0 heading of "本工事費" (spaces ignored) leaves slot 24 empty, so the
                    ' block is counted but not saved.
                    If Replace(.Item(lRowPos + 3, 0).Text, " ", "") <> "本工事費" Then
                        vData(22) = .Item(lRowPos + 3, 0).Text
                        vData(23) = .Item(lRowPos + 3, 0).Text
                        vData(24) = .Item(lRowPos + 3, 0).Text
                    End If
                ElseIf .Item(lRowPos + 3, 1).Text <> "" Then
                    vData(23) = .Item(lRowPos + 3, 1).Text
                    vData(24) = .Item(lRowPos + 3, 1).Text
                ElseIf .Item(lRowPos + 3, 2).Text <> "" Then
                    vData(24) = .Item(lRowPos + 3, 2).Text
                End If

                ' Slots 23 and 24 are rewritten without spaces so that later comparisons against
                ' the exact text match.
                If Replace(vData(23), " ", "") = "直接工事費計" Then  '1997.02.18 値チェック の関係で!!
                    vData(23) = "直接工事費計"
                    vData(24) = "直接工事費計"
                End If
                '計算式名称セット

                '2017.11.07 ADD 前後スペースの削除
                vData(25) = Trim(.Item(lRowPos + 3, 3).Text)

                '単位セット
                '2017.11.07 ADD 前後スペースの削除
                vData(26) = Trim(.Item(lRowPos + 3, 5).Text)

                '数量セット
                vData(27) = ThatsNullNum(.Item(lRowPos + 3, 4).Text)

                '1997.06.05 共通第，号追加

                '屋号セット 1997.09.29
                sYakou = Replace(Trim(.Item(lRowPos + 3, 8).Text), " ", "")
                ' Column 8 is read with all spaces removed and sorted into three reference kinds.
                ' Slot 33 gets the number from GetNumInText, and slot 34 gets 5 for 内訳書, 6 for 単価表
                ' or 7 for common.
                If sYakou Like "第*号内訳書" Then
                    sYakou = GetNumInText(sYakou)
                    vData(33) = sYakou
                    vData(34) = 5
                ElseIf sYakou Like "第*号単価表" Then
                    ' Hyphens are removed before the number is extracted, so a reference like
                    ' "第1-2号単価表" is read as "第12号単価表".
                    sYakou = Replace(sYakou, "-", "")
                    sYakou = GetNumInText(sYakou)
                    vData(33) = sYakou
                    vData(34) = 6
                    ' A "(夜間)" marker in column 4 of the row above adds a night suffix to the
                    ' name. The suffix is skipped if "夜間" is already in the name.
                    If Trim(.Item(lRowPos + 2, 4).Text) = "(夜間)" Then
                        If InStr(vData(25), "夜間") = 0 Then
                            vData(25) = vData(25) & " (夜間)"
                        End If
                    End If
                ElseIf sYakou Like "共通第*号" Then
                    sYakou = Replace(sYakou, "-", "")
                    ' The "共通第" prefix is replaced by "1" before extraction, so "共通第3号" becomes
                    ' "13号".
                    sYakou = Replace(sYakou, "共通第", "1") '1997.08.12
                    sYakou = GetNumInText(sYakou)
                    ' For common references the night marker adds the name suffix without checking
                    ' for one already present. It also appends "1" to the number, so a night
                    ' reference is stored as a different number from the day one.
                    If Trim(.Item(lRowPos + 2, 4).Text) = "(夜間)" Then    ' 1997.09.19
                        vData(25) = vData(25) & " (夜間)"
                        sYakou = sYakou & "1"
                    End If
                    vData(33) = sYakou
                    vData(34) = 7
                    vData(35) = Trim(.Item(lRowPos + 3, 8).Text)
                End If

                '1997.09.17 共通見出しの場合の対応
                '2017.11.07 ADD 前後スペースの削除
                If vData(35) = "" Then
                    ' Without a common reference, slot 35 falls back to column 8 of the row above
                    ' the data row.
                    vData(35) = Trim(.Item(lRowPos + 2, 8).Text)
                End If

                'Case DB: レコードの追加
                If vData(24) <> "" Then
                    ' Every saved expense line uses report number 1. lLineNo advances for skipped
                    ' blocks too, so the stored line numbers can have gaps.
                    Call SaveDBLineData(genumReport.eUtiwake, 1, lLineNo, lPageNo, vData)
                End If

                lLineNo = lLineNo + 1
                lRowPos = lRowPos + 4

                ' The sheet pages every 42 rows. Blocks start at 2, 6, …, 38 on page 1. The step
                ' to 42 triggers a new page and a two-row skip to 44, and page 2 runs 44…80 before
                ' the step to 84 jumps to 86. Each page therefore holds ten blocks.
                If lRowPos Mod 42 = 0 Then
                    lPageNo = lPageNo + 1
                    lRowPos = lRowPos + 2
                End If

            Loop
        End With

        '終了処理
        xlSheet = Nothing

        ' Returns the number of the last error that Resume Next passed over, or 0 if none
        ' occurred.
        XlsToMdbKeihi = Err.Number

        If Err.Number <> 0 Then Call ShowError()
        If Err.Number <> 0 Then Call Err.Clear()
    End Function

    '----------------------------------------------------------------------------------
    '    機能      :   エクセルデータの内容を読み込む
    '
    '      Ins     :   なし
    '      Return  :   なし
    '
    '    備考      :   
    '----------------------------------------------------------------------------------
    Private Function XlsToMdbUtiwake(ByRef xlsBook As C1.C1Excel.C1XLBook, ByRef sSheetName As String, ByVal sMsg1 As String, ByVal sMsg2 As String, _
                            ByVal lMsgStart As Integer, ByVal lMsgEnd As Integer) As Integer

        ' Reads a 内訳書 sheet made of sections. Each section starts with a title block whose column
        ' 6 reads 内訳書. A title with a new number starts a new report number and saves a line-0
        ' header record, and the four-row detail blocks that follow are saved under that number.
        ' One loop pass can consume a title block and then a detail block.
        On Error Resume Next

        Dim xlSheet As C1.C1Excel.XLSheet
        Dim rowWork As C1.C1Excel.XLRow

        '取得行
        Dim lRowCount As Integer
        Dim lRowPos As Integer

        '見出し
        Dim lBitCnt As Integer

        'マルチデータ
        Dim vData(41) As String

        Dim sYakou As String

        Dim sYakouOld As String
        Dim lPageNo As Integer
        Dim lLineNo As Integer

        Dim sYakouC As String
        Dim lSameYakouCount As Integer

        ' Marks the start of this sheet's slice. Finer updates are sent at each section title.
        gclsXls.RaiseEventProgress(sMsg1, sMsg2, lMsgStart)

        xlSheet = xlsBook.Sheets(sSheetName)

        With xlSheet
            '行数取得
            lRowCount = .Rows.Count
            'ページ番号
            lPageNo = 1
            '行番号初期化
            lLineNo = 1
            '行開始位置初期化
            lRowPos = 3
            '共通屋号行数
            sYakouC = ""

            ' Report numbers continue from the largest ReportNo already stored for ReportId 5, so
            ' sections on later sheets carry on the sequence.
            lSameYakouCount = gclsDbWork.ExecuteScalarInteger("SELECT MAX(ReportNo) FROM PdfStreamHead " & _
                                                                "WHERE ReportId=" & 5)
            If lSameYakouCount = -1 Then lSameYakouCount = 0

            '2010.09.17 該当シートにおいて内訳書出力がない 場合
            Do While lRowPos < lRowCount - 1
                '計行判定
                If Replace(.Item(lRowPos + 3, 0).Text, " ", "") = "計" Then

                    '内訳書判定
                    For lRowPos = lRowPos + 4 To lRowCount - 1
                        ' After a block whose data row reads 計, rows are scanned one at a time
                        ' from four rows further on, looking for the next 内訳書 title in column 6.
                        If Replace(.Item(lRowPos, 6).Text, " ", "") = "内訳書" Then
                            Exit For
                        End If
                    Next lRowPos
                    ' When no title is found, the For loop leaves lRowPos equal to lRowCount,
                    ' which ends the whole sheet.
                    If lRowPos >= lRowCount Then
                        Exit Do
                    End If
                End If

                ' A title may sit on lRowPos or three rows lower. In the second case lRowPos is
                ' moved so that it points at the title row.
                If Replace(.Item(lRowPos, 6).Text, " ", "") = "内訳書" Or Replace(.Item(lRowPos + 3, 6).Text, " ", "") = "内訳書" Then
                    '見出し行まで

                    If Replace(.Item(lRowPos + 3, 6).Text, " ", "") = "内訳書" Then
                        lRowPos = lRowPos + 3
                    End If

                    ' Scales the row position into this sheet's slice. For a slice of 33–66 at row
                    ' 150 of 300, the value is Int(0.5 × 33) + 33 = 49.
                    Call gclsXls.RaiseEventProgress(sMsg1, sMsg2, Int(lRowPos / lRowCount * (lMsgEnd - lMsgStart)) + lMsgStart)

                    'マルチデータ初期化
                    Call Array.Clear(vData, 0, vData.Length)

                    vData(18) = "0"
                    vData(19) = "0"
                    vData(27) = "0"
                    vData(28) = "0"
                    vData(29) = "0"
                    vData(30) = "0"
                    vData(31) = "0"
                    vData(32) = "0"
                    vData(33) = "0"
                    ' Title records default to kind 5, the 内訳書 value.
                    vData(34) = 5

                    '見出し名称セット
                    If InStr(.Item(lRowPos, 0).Text, "号") > 0 Then
                        ' The heading is the column-0 text starting two characters past "号". For
                        ' example, "第3号 土工" has "号" at position 3, so Mid starts at 5 and the
                        ' result is "土工".
                        vData(24) = Trim(Mid(.Item(lRowPos, 0).Text, InStr(.Item(lRowPos, 0).Text, "号") + 2))
                    End If
                    ' The title's name is taken from column 1 two rows below the title row.
                    vData(25) = Trim(.Item(lRowPos + 2, 1).Text)  'Case DB: メモリ位置１

                    '単位・手間数量
                    vData(26) = "式"
                    ' Title records always carry the unit 式 and a quantity of 1.
                    vData(27) = "1"

                    '屋号セット
                    If InStr(.Item(lRowPos, 0).Text, "号") > 0 Then
                        ' The section number comes from the text before "号", which is "第3" in the
                        ' example above. If there is no "号", slot 33 stays "0".
                        vData(33) = GetNumInText(Left(.Item(lRowPos, 0).Text, InStr(.Item(lRowPos, 0).Text, "号") - 1))
                    End If

                    ' Both branches advance the page. Only a change of section number raises the
                    ' report number, restarts lLineNo at 1 and saves a line-0 header. A repeated
                    ' number is treated as a continuation page of the same section.
                    If sYakouC = vData(33) Then
                        lPageNo = lPageNo + 1
                    Else
                        lPageNo = lPageNo + 1

                        lSameYakouCount = lSameYakouCount + 1 'データページ番号 1997.08.12
                        lLineNo = 1

                        '計算式詳細ファイルデータ
                        Call SaveDBLineData(genumReport.eMeisai, lSameYakouCount, 0, lPageNo, vData)
                        sYakouC = vData(33)
                    End If

                    ' Steps past the title block, so the detail block is read at the new
                    ' lRowPos+3.
                    lRowPos = lRowPos + 4
                End If

                'マルチデータ初期化
                Call Array.Clear(vData, 0, vData.Length)

                ' Detail lines are rebuilt from a cleared array, so no values from the title
                ' record carry over.
                vData(18) = "0"
                vData(19) = "0"
                vData(27) = "0"
                vData(28) = "0"
                vData(29) = "0"
                vData(30) = "0"
                vData(31) = "0"
                vData(32) = "0"
                vData(33) = "0"
                vData(34) = "0"

                '見出し名称セット
                vData(24) = Trim(.Item(lRowPos + 3, 0).Text)
                ' Detail columns are 0 for name, 1 and 3 for the next two text slots, and 2 for
                ' quantity, with 6 holding the reference.
                vData(25) = Trim(.Item(lRowPos + 3, 1).Text)
                vData(26) = Trim(.Item(lRowPos + 3, 3).Text)

                '数量セット
                vData(27) = ThatsNullNum(.Item(lRowPos + 3, 2).Text)

                '1997.06.05 共通第，号追加
                '屋号セット 1997.09.29
                sYakou = Replace(.Item(lRowPos + 3, 6).Text, " ", "")
                ' Same reference rules as the expense reader, but the reference is in column 6 and
                ' the night marker in column 2 of the row above.
                If sYakou Like "第*号内訳書" Then
                    sYakou = GetNumInText(sYakou)
                    vData(33) = sYakou
                    vData(34) = 5
                ElseIf sYakou Like "第*号単価表" Then
                    sYakou = Replace(sYakou, "-", "")
                    sYakou = GetNumInText(sYakou)
                    vData(33) = sYakou
                    vData(34) = 6
                    If Trim(.Item(lRowPos + 2, 2).Text) = "(夜間)" Then
                        If InStr(vData(25), "夜間") = 0 Then
                            vData(25) = vData(25) & " (夜間)"
                        End If
                    End If
                ElseIf sYakou Like "共通第*号" Then
                    sYakou = Replace(sYakou, "-", "")
                    sYakou = Replace(sYakou, "共通第", "1") '1997.08.12
                    sYakou = GetNumInText(sYakou)
                    If Trim(.Item(lRowPos + 2, 2).Text) = "(夜間)" Then    ' 1997.09.19
                        vData(25) = vData(25) & " (夜間)"
                        sYakou = sYakou & "1"
                    End If
                    vData(33) = sYakou
                    vData(34) = 7
                    vData(35) = Trim(.Item(lRowPos + 3, 6).Text)
                End If

                '1997.09.17 共通見出しの場合の対応
                '2017.11.07 ADD 前後スペースの削除
                If vData(35) = "" Then
                    vData(35) = Trim(.Item(lRowPos + 2, 6).Text)
                End If

                'Case DB: レコードの追加
                Select Case vData(24)
                    ' Blank lines and 計 lines are not saved, but they still use up a line number.
                    Case "", "計"
                    Case Else
                        Call SaveDBLineData(genumReport.eMeisai, lSameYakouCount, lLineNo, lPageNo, vData)
                End Select

                lLineNo = lLineNo + 1
                ' This reader has no fixed page pitch. Pages advance only at section titles.
                lRowPos = lRowPos + 4
            Loop
        End With

        '終了処理
        xlSheet = Nothing

        XlsToMdbUtiwake = Err.Number

        If Err.Number <> 0 Then Call ShowError()
        If Err.Number <> 0 Then Call Err.Clear()
    End Function

    '----------------------------------------------------------------------------------
    '    機能      :   エクセルデータの内容を読み込む
    '
    '      Ins     :   なし
    '      Return  :   なし
    '
    '    備考      :   
    '----------------------------------------------------------------------------------
    Private Function XlsToMdbDaika(ByRef xlsBook As C1.C1Excel.C1XLBook, ByRef sSheetName As String, ByVal sMsg1 As String, ByVal sMsg2 As String, _
                            ByVal lMsgStart As Integer, ByVal lMsgEnd As Integer) As Integer

        ' Reads a 単価表 sheet with the same section scheme as the 内訳書 reader and saves under
        ' eDaika1. The differences are these: a 計 or 諸雑費 row starts the search for the next title.
        ' Numbering continues from ReportId 6. The title's unit and quantity are read from the
        ' sheet, and any detail line with a non-empty name is saved.
        On Error Resume Next

        Dim xlSheet As C1.C1Excel.XLSheet
        Dim rowWork As C1.C1Excel.XLRow

        '取得行
        Dim lRowCount As Integer
        Dim lRowPos As Integer

        '見出し
        Dim lBitCnt As Integer

        'マルチデータ
        Dim vData(41) As String

        Dim sYakou As String

        Dim sYakouOld As String
        Dim lPageNo As Integer
        Dim lLineNo As Integer

        Dim sYakouC As String
        Dim lSameYakouCount As Integer

        gclsXls.RaiseEventProgress(sMsg1, sMsg2, lMsgStart)
        xlSheet = xlsBook.Sheets(sSheetName)

        With xlSheet
            '行数取得
            lRowCount = .Rows.Count
            'ページ番号
            lPageNo = 1
            '行番号初期化
            lLineNo = 1
            '行開始位置初期化
            lRowPos = 3
            '共通屋号行数
            sYakouC = ""

            ' Continues from the largest ReportNo stored for ReportId 6. A result of -1 becomes 0,
            ' so the first section gets 1.
            lSameYakouCount = gclsDbWork.ExecuteScalarInteger("SELECT MAX(ReportNo) FROM PdfStreamHead " & _
                                                                "WHERE ReportId=" & 6)
            If lSameYakouCount = -1 Then lSameYakouCount = 0

            Do While lRowPos < lRowCount - 1
                '計行判定
                '2010.09.17 該当シートにおいて単価表出力がない 場合
                If Replace(.Item(lRowPos + 3, 0).Text, " ", "") = "計" Or Replace(.Item(lRowPos + 3, 0).Text, " ", "") = "諸雑費" Then

                    '単価表判定
                    For lRowPos = lRowPos + 4 To lRowCount - 1
                        ' Searches for the next 単価表 title in column 6, starting four rows past the
                        ' 計 or 諸雑費 data row.
                        If Replace(.Item(lRowPos, 6).Text, " ", "") = "単価表" Then
                            Exit For
                        End If
                    Next lRowPos
                    ' A scan with no match leaves lRowPos at lRowCount and ends the sheet.
                    If lRowPos >= lRowCount Then
                        Exit Do
                    End If

                End If

                ' A title on lRowPos or three rows lower is accepted. lRowPos is moved onto the
                ' title row before it is read.
                If Replace(.Item(lRowPos, 6).Text, " ", "") = "単価表" Or Replace(.Item(lRowPos + 3, 6).Text, " ", "") = "単価表" Then
                    '見出し行まで

                    If Replace(.Item(lRowPos + 3, 6).Text, " ", "") = "単価表" Then
                        lRowPos = lRowPos + 3
                    End If

                    ' Same scaling into the slice as in the 内訳書 reader.
                    Call gclsXls.RaiseEventProgress(sMsg1, sMsg2, Int(lRowPos / lRowCount * (lMsgEnd - lMsgStart)) + lMsgStart)

                    'マルチデータ初期化
                    Call Array.Clear(vData, 0, vData.Length)

                    vData(18) = "0"
                    vData(19) = "0"
                    vData(27) = "0"
                    vData(28) = "0"
                    vData(29) = "0"
                    vData(30) = "0"
                    vData(31) = "0"
                    vData(32) = "0"
                    vData(33) = "0"
                    ' Title records default to kind 6, the 単価表 value.
                    vData(34) = 6

                    '見出し名称セット
                    If InStr(.Item(lRowPos, 0).Text, "号") > 0 Then
                        ' The heading follows "号" with one character skipped, the same rule as for
                        ' 内訳書 titles.
                        vData(24) = Trim(Mid(.Item(lRowPos, 0).Text, InStr(.Item(lRowPos, 0).Text, "号") + 2))
                    End If
                    vData(25) = Trim(.Item(lRowPos + 2, 1).Text)  'Case DB: メモリ位置１

                    '単位・手間数量
                    vData(26) = Trim(Replace(.Item(lRowPos + 1, 6).Text, "当り", ""))
                    ' The unit is column 6 of the next row with "当り" removed, so "10m当り" becomes
                    ' "10m". The quantity comes from column 5 of the same row.
                    vData(27) = ThatsNullNum(.Item(lRowPos + 1, 5).Text)

                    '屋号セット
                    If InStr(.Item(lRowPos, 0).Text, "号") > 0 Then
                        ' The number is taken from the text before "号". Slot 33 stays "0" if there
                        ' is no "号".
                        vData(33) = GetNumInText(Left(.Item(lRowPos, 0).Text, InStr(.Item(lRowPos, 0).Text, "号") - 1))
                    End If

                    ' A new section number raises the report number, restarts lines at 1 and saves
                    ' a line-0 header. A repeated number only advances the page.
                    If sYakouC = vData(33) Then
                        lPageNo = lPageNo + 1
                    Else
                        lPageNo = lPageNo + 1

                        lSameYakouCount = lSameYakouCount + 1 'データページ番号 1997.08.12
                        lLineNo = 1

                        '計算式詳細ファイルデータ
                        Call SaveDBLineData(genumReport.eDaika1, lSameYakouCount, 0, lPageNo, vData)
                        sYakouC = vData(33)
                    End If

                    ' Moves to the first detail block under the title.
                    lRowPos = lRowPos + 4
                End If

                'マルチデータ初期化
                Call Array.Clear(vData, 0, vData.Length)

                ' Detail records start again from a cleared array with zeroed numeric slots.
                vData(18) = "0"
                vData(19) = "0"
                vData(27) = "0"
                vData(28) = "0"
                vData(29) = "0"
                vData(30) = "0"
                vData(31) = "0"
                vData(32) = "0"
                vData(33) = "0"
                vData(34) = "0"

                '見出し名称セット
                vData(24) = Trim(.Item(lRowPos + 3, 0).Text)
                vData(25) = Trim(.Item(lRowPos + 3, 1).Text)
                vData(26) = Trim(.Item(lRowPos + 3, 3).Text)
                ' Quantity is taken from column 2 of the data row, the same layout as the 内訳書
                ' detail lines.
                vData(27) = ThatsNullNum(.Item(lRowPos + 3, 2).Text)

                '1997.06.05 共通第，号追加
                '屋号セット 1997.09.29
                sYakou = Trim(Replace(.Item(lRowPos + 3, 6).Text, " ", ""))
                ' Trim after removing half-width spaces also strips other leading or trailing
                ' characters that Trim removes. The reference is then sorted into kinds 5, 6 or 7.
                If sYakou Like "第*号内訳書" Then
                    sYakou = GetNumInText(sYakou)
                    vData(33) = sYakou
                    vData(34) = 5
                ElseIf sYakou Like "第*号単価表" Then
                    sYakou = Replace(sYakou, "-", "")
                    sYakou = GetNumInText(sYakou)
                    vData(33) = sYakou
                    vData(34) = 6
                    If Trim(.Item(lRowPos + 2, 2).Text) = "(夜間)" Then
                        If InStr(vData(25), "夜間") = 0 Then
                            vData(25) = vData(25) & " (夜間)"
                        End If
                    End If
                ElseIf sYakou Like "共通第*号" Then
                    sYakou = Replace(sYakou, "-", "")
                    ' "共通第" becomes "1" before extraction, and a night marker appends "1" to the
                    ' number.
                    sYakou = Replace(sYakou, "共通第", "1") '1997.08.12
                    sYakou = GetNumInText(sYakou)
                    If Trim(.Item(lRowPos + 2, 2).Text) = "(夜間)" Then    ' 1997.09.19
                        vData(25) = vData(25) & " (夜間)"
                        sYakou = sYakou & "1"
                    End If
                    vData(33) = sYakou
                    vData(34) = 7
                    vData(35) = Trim(.Item(lRowPos + 3, 6).Text)
                End If

                '1997.09.17 共通見出しの場合の対応
                '2017.11.07 ADD 前後スペースの削除
                If vData(35) = "" Then
                    ' Without a common reference, slot 35 takes column 6 of the row above.
                    vData(35) = Trim(.Item(lRowPos + 2, 6).Text)
                End If

                'Case DB: レコードの追加
                If vData(24) <> "" Then
                    ' Any line with a non-empty name is saved, including one whose name is 計.
                    Call SaveDBLineData(genumReport.eDaika1, lSameYakouCount, lLineNo, lPageNo, vData)
                End If

                lLineNo = lLineNo + 1
                ' Pages here also advance only at section titles.
                lRowPos = lRowPos + 4
            Loop
        End With

        '終了処理
        xlSheet = Nothing

        ' Returns the number of the last error passed over, or 0 if none occurred.
        XlsToMdbDaika = Err.Number

        If Err.Number <> 0 Then Call ShowError()
        If Err.Number <> 0 Then Call Err.Clear()
    End Function

    Public Sub New()
        MyBase.New()
        ' Starts the sheet counter at zero, so the first XlsToMdb call takes the slice that begins
        ' at 0.
        Class_Initialize_Renamed()
    End Sub

End Class
