' Loads a Shift_JIS CSV export of the quantity summary (工事数量総括表) into the work database as 内訳
' report lines, and supplies the fixed document and package names that go with it.
' CsvToMdbInitType writes one PdfStreamHead caption record. CsvToMdb then hands the file to
' CsvToMdbUtiwake, which walks the rows and stores each heading or detail through SaveDBLineData.
' Every routine runs under On Error Resume Next and clears Err before leaving, so failures never
' propagate. The CSV path reports them only as its returned Err.Number. Database writes go through
' the shared gclsDbWork object, and progress goes through gclsXls.
Imports System.Text
Imports C1.C1Excel

Public Class Class1010013Csv

    ''' <summary>
    ''' Fills only cell (0, 4) of the caller's two-dimensional array. If the array is too small, the
    ''' assignment error is swallowed and cleared, and the array is left untouched.
    ''' </summary>
    Public Sub GetDocumentNames(ByRef sDocumentNames(,) As String)

        On Error Resume Next

        '帳票の数分ハードコーディング

        '工事数量総括表　帳票
        sDocumentNames(0, 4) = "工事数量総括表"

        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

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
    ''' Writes a single PdfStreamHead record tagged with report id eDaika1, with -1 in ReportNo,
    ''' LineNo and PageNo, and the comma-separated caption pieces in hName.
    ''' </summary>
    Public Function CsvToMdbInitType() As Integer

        On Error Resume Next

        ' ページ種類番号 DB格納
        gclsDbWork.AddNew("PdfStreamHead")
        gclsDbWork.AddData("ReportId", genumReport.eDaika1)
        gclsDbWork.AddData("ReportNo", -1)
        gclsDbWork.AddData("LineNo", -1)
        gclsDbWork.AddData("PageNo", -1)
        gclsDbWork.AddData("Level3", "UserCodeFormat")
        gclsDbWork.AddData("hName", "第,号代価表")
        gclsDbWork.AddUpdate()        ' DBアクセス

        If Err.Number <> 0 Then
            Err.Clear()
        End If

    End Function

    ''' <summary>
    ''' Returns the Err.Number left by CsvToMdbUtiwake, so 0 means the whole file was read without a
    ''' raised error.
    ''' </summary>
    Public Function CsvToMdb(ByVal sFileName As String) As Integer

        On Error Resume Next

        '内訳表
        CsvToMdb = CsvToMdbUtiwake(sFileName, "内訳表を読込中...", "3/4", 10, 90)

        If Err.Number <> 0 Then
            Err.Clear()
        End If

    End Function

    Private Function CsvToMdbUtiwake(ByVal sFileName As String _
                                         , ByVal sMsg1 As String _
                                         , ByVal sMsg2 As String _
                                         , ByVal lMsgStart As Integer _
                                         , ByVal lMsgEnd As Integer) As Integer

        On Error Resume Next

        Dim sPrintData(41) As String

        Dim lLevel As Integer    'レベル

        Dim lineCount As Integer = 1

        gclsXls.RaiseEventProgress(sMsg1, sMsg2, lMsgStart)



        ' Fields are split on commas with Shift_JIS decoding. TextFieldParser honours quoted
        ' fields by default, so a comma inside quotes stays within its field.
        Using Csv As New Microsoft.VisualBasic.FileIO.TextFieldParser(sFileName, System.Text.Encoding.GetEncoding("Shift_JIS"))

            Csv.TextFieldType = Microsoft.VisualBasic.FileIO.FieldType.Delimited

            Csv.SetDelimiters(",")

            'レベル判定のため半角スペースはトリムしない
            Csv.TrimWhiteSpace = False

            ' rowNo advances once per loop pass, not once per physical line. A heading or detail
            ' consumes its follow-up lines inside the same pass, so rowNo numbers records rather
            ' than CSV lines.
            Dim rowNo As Integer = 1    'CSVの行数

            ' Rows are converted only between the column header line (工事区分・工種・種別・細別) and the next
            ' 直接工事費 row or end-of-output marker. Every other row is ignored.
            Dim isReadStart = False     'データ読込開始

            Do Until Csv.EndOfData
                Dim readData = Csv.ReadFields

                ' Pads or cuts the field array to seven entries (indexes 0 to 6), so the fixed
                ' indexes below, especially readData(6), stay in range on short rows. Padded
                ' entries are Nothing, and Trim turns them into empty strings.
                ReDim Preserve readData(6)

                Select Case readData(0)
                    Case "*******************************ＣＳＶ出力正常終了*******************************"
                        isReadStart = False
                    Case "直接工事費"
                        isReadStart = False
                    Case "工事区分・工種・種別・細別"
                        'ヘッダの場合はスキップ
                        '現場説明書インポートした時に使われる文字
                        '        固定文字 "工事区分・工種・"種別・細別",""," ","数量","","","単位"のように取得する
                        isReadStart = True
                    Case Else
                        If isReadStart = True AndAlso readData(0).Length > 0 Then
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
                            ' The level is the number of leading whitespace characters plus one.
                            ' "工事区分" gives 1, a name with two leading spaces gives 3, and three
                            ' leading spaces give 4, a detail row. Four or more give 5 and above,
                            ' which match no case below and are not saved.
                            lLevel = readData(0).Length - readData(0).TrimStart().Length + 1

                            Select Case True
                                Case 1 <= lLevel And lLevel <= 3
                                    ' 1  工事区分  第1階層     CSVの場合は半角スペース１つ相当になる
                                    ' 2   工　種    第2階層     CSVの場合は半角スペース2つ相当になる
                                    ' 3    種　別    第3階層     CSVの場合は半角スペース3つ相当になる
                                    ' 4     細　別    第4階層     CSVの場合は半角スペース4つ相当になる

                                    sPrintData(20 + lLevel) = Trim(readData(0))

                                    ' A heading spans three CSV lines. The next two lines are
                                    ' consumed here only for their seventh field, which is
                                    ' appended to sPrintData(35). If the file ends early, the
                                    ' missing lines are simply skipped.
                                    If Not Csv.EndOfData Then
                                        readData = Csv.ReadFields

                                        ReDim Preserve readData(6)

                                        ' 金    額　単価表　　（半角"/"単価表 連結）
                                        sPrintData(35) &= Trim(readData(6))
                                    End If

                                    If Not Csv.EndOfData Then
                                        readData = Csv.ReadFields

                                        ReDim Preserve readData(6)

                                        ' 金    額　単価表　　（半角"/"単価表 連結）
                                        sPrintData(35) &= Trim(readData(6))
                                    End If
                                ' A detail also spans three CSV lines. The first gives the name
                                ' and field 1, and the second extends the name after a space. The
                                ' third supplies contract unit, quantity and unit, replacing the
                                ' "0" defaults in slots 27 and 28. Each line's seventh field is
                                ' appended to sPrintData(35).
                                Case lLevel = 4
                                    sPrintData(24) = Trim(readData(0))  ' 工事区分 - 細別名称（態様又は規格 単位 施工規模）
                                    sPrintData(25) = Trim(readData(1))  ' 工事区分 - 細別（納期）

                                    ' 金    額　単価表　　（半角"/"単価表 連結）
                                    sPrintData(35) &= Trim(readData(6))

                                    If Not Csv.EndOfData Then
                                        readData = Csv.ReadFields

                                        ReDim Preserve readData(6)

                                        sPrintData(24) = Trim(sPrintData(24) & " " & readData(0))  ' 工事区分 - 細別名称（態様又は規格 単位 施工規模）

                                        ' 金    額　単価表　　（半角"/"単価表 連結）
                                        sPrintData(35) &= Trim(readData(6))
                                    End If

                                    If Not Csv.EndOfData Then
                                        readData = Csv.ReadFields

                                        ReDim Preserve readData(6)

                                        sPrintData(26) = Trim(readData(2))  '契約単位
                                        sPrintData(27) = Trim(readData(4))  '数　量
                                        sPrintData(28) = Trim(readData(3))  '単　位

                                        ' 金    額　単価表　　（半角"/"単価表 連結）
                                        sPrintData(35) &= Trim(readData(6))
                                    End If

                                    ' Only details get a running number, starting at 1, in
                                    ' sPrintData(33), with "6" in slot 34. Headings keep the "0"
                                    ' defaults there.
                                    sPrintData(33) = lineCount
                                    sPrintData(34) = "6"

                                    lineCount = lineCount + 1
                            End Select

                            ' レベルが0と5以上以外なら
                            If lLevel >= 1 And lLevel <= 4 Then
                                ' Every record goes to report eUtiwake on page 1, with rowNo as
                                ' its sequence.
                                SaveDBLineData(genumReport.eUtiwake, 1, rowNo, 1, sPrintData)
                            End If
                        End If
                End Select

                rowNo += 1
            Loop
        End Using

        ' Under On Error Resume Next a failing step is skipped and the loop carries on. The caller
        ' learns of a failure only through this nonzero Err.Number, which is returned before Err
        ' is cleared.
        CsvToMdbUtiwake = Err.Number

        If Err.Number <> 0 Then
            Err.Clear()
        End If

    End Function
End Class
