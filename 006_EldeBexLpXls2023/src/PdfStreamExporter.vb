''' <summary>
''' Reads one worksheet of a C1Excel workbook, laid out as fixed 43-row pages, and writes cover,
''' work-type, breakdown (内訳書) and price-table (代価表) lines into PdfStreamHead through
''' ModuleXls.gclsDbWork and ModuleProc.SaveDBLineData, each line as a 42-slot string array.
''' XlsToMdb is the entry point: for the sheet 積算書（金抜） it writes the cover once, then XlsToMdb2
''' walks the pages from row 86. XlsToMdb2 picks a parser for each page from the heading at row+2,
''' column 2, and treats a blank heading as a continuation of the previous page. It does this
''' through a code string that the breakdown and price-table parsers update by reference, either to
''' the last heading or to "END". Report counters, the line number and the price-table state are
''' shared by reference across page calls in the same way, and the work-type quantity multiplier is
''' kept in a field between rows and pages.
''' </summary>
Public Class PdfStreamExporter
    'フォーマットに関する情報
    'xlsファイルは１つ
    '１つのワークシートに全てが記入されている
    Dim mcKousyuUpperQuant As Decimal

    ''' <summary>
    ''' Set before the cover is written, so later XlsToMdb calls on the same instance skip the
    ''' cover; nothing in this class resets it.
    ''' </summary>
    Private mbMakedCover As Boolean

    ''' <summary>
    ''' Returns a one-element array holding an empty name; ReDim discards whatever array the caller
    ''' passed in.
    ''' </summary>
    Public Sub GetFileNames(ByRef sFileNames() As String)
        On Error Resume Next

        ReDim sFileNames(0)

        sFileNames(0) = ""

        If Err.Number <> 0 Then
            Call Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Returns the single sheet name that XlsToMdb checks for, so it is the only sheet that gets
    ''' parsed.
    ''' </summary>
    Public Sub GetSheetNames(ByRef sSheetNames() As String)
        On Error Resume Next

        ReDim sSheetNames(0)

        sSheetNames(0) = "積算書（金抜）"
        If Err.Number <> 0 Then
            Call Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Fills fixed slots of an array the caller has already sized: column 4 gets a name only, and
    ''' columns 5 to 7 get a name plus a numbered pattern with a comma between 第 and 号, the same
    ''' patterns that XlsToMdbInitType stores. The array must reach at least (1, 7); an assignment
    ''' outside that range raises an error, On Error Resume Next skips only that statement, and the
    ''' routine clears the error at the end.
    ''' </summary>
    Public Sub GetDocumentNames(ByRef sDocumentNames(,) As String)
        On Error Resume Next

        'シート名
        sDocumentNames(0, 4) = "本工事費内訳書"

        sDocumentNames(0, 5) = "内訳書"
        sDocumentNames(1, 5) = "第,号内訳書"
        sDocumentNames(0, 6) = "代価表"
        sDocumentNames(1, 6) = "第,号代価表"
        sDocumentNames(0, 7) = "代価表"
        sDocumentNames(1, 7) = "第,号代価表"

        If Err.Number <> 0 Then
            Call Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Both output names receive the same fixed value.
    ''' </summary>
    Public Sub GetConvertPackageName(ByRef sConvertPackageName As String, ByRef sConvertSpecialName As String)
        On Error Resume Next

        sConvertPackageName = "osaka2022"
        sConvertSpecialName = "osaka2022"

        If Err.Number <> 0 Then
            Call Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Inserts three format rows into PdfStreamHead, one each for eMeisai, eDaika1 and eDaika2,
    ''' with ReportNo, LineNo and PageNo all -1 and Level3 "UserCodeFormat". Each row holds the
    ''' numbered code pattern for that report type. These -1 rows differ from parsed lines, which
    ''' use report numbers from 1 and line numbers from 0.
    ''' </summary>
    Public Function XlsToMdbInitType() As Integer
        On Error Resume Next

        ' Each record is built between AddNew and AddUpdate; the three With blocks differ only in
        ' ReportId and hName.
        With ModuleXls.gclsDbWork
            Call .AddNew("PdfStreamHead")
            Call .AddData("ReportId", ModuleXls.genumReport.eMeisai)
            Call .AddData("ReportNo", -1)
            Call .AddData("LineNo", -1)
            Call .AddData("PageNo", -1)
            Call .AddData("Level3", "UserCodeFormat")
            Call .AddData("hName", "第,号内訳書")
            Call .AddUpdate()
        End With
        With ModuleXls.gclsDbWork
            Call .AddNew("PdfStreamHead")
            Call .AddData("ReportId", ModuleXls.genumReport.eDaika1)
            Call .AddData("ReportNo", -1)
            Call .AddData("LineNo", -1)
            Call .AddData("PageNo", -1)
            Call .AddData("Level3", "UserCodeFormat")
            Call .AddData("hName", "第,号代価表")
            Call .AddUpdate()
        End With
        With ModuleXls.gclsDbWork
            Call .AddNew("PdfStreamHead")
            Call .AddData("ReportId", ModuleXls.genumReport.eDaika2)
            Call .AddData("ReportNo", -1)
            Call .AddData("LineNo", -1)
            Call .AddData("PageNo", -1)
            Call .AddData("Level3", "UserCodeFormat")
            Call .AddData("hName", "第,号代価表")
            Call .AddUpdate()
        End With

        If Err.Number <> 0 Then
            Call Err.Clear()
        End If
    End Function

    ''' <summary>
    ''' Parses only the sheet named 積算書（金抜）; for any other name nothing is written and 0 is
    ''' returned.
    ''' </summary>
    Public Function XlsToMdb(ByRef xlsBook As C1.C1Excel.C1XLBook, ByRef sSheetName As String) As Integer
        On Error Resume Next

        Dim lRet As Integer

        '表紙
        If sSheetName = "積算書（金抜）" Then
            ' The cover result is overwritten on the next line, so the value returned comes from
            ' the page walk.
            lRet = XlsToMdbHyousi(xlsBook, sSheetName)
            ' The page walk reports progress from 10 to 90 under the step label "3/4".
            lRet = XlsToMdb2(xlsBook, sSheetName, "金抜設計書を読込中...", "3/4", 10, 90)
        End If

        XlsToMdb = lRet
        If Err.Number <> 0 Then
            ' ShowError runs while Err still holds the error; the second check then clears it.
            Call ModuleProc.ShowError()
        End If

        If Err.Number <> 0 Then
            Call Err.Clear()
        End If
    End Function

    ''' <summary>
    ''' Steps through the sheet one 43-row page at a time and hands each page to one parser.
    ''' lNeedUpdate is the breakdown report counter, and lNeedUpdateReport is the counter shared by
    ''' ordinary and package price tables. sPreUserCode, bValUnitIsNull, sStatus, bGetLine and
    ''' nValUserCode keep a price table's state across its continuation pages. The sMsg1, sMsg2,
    ''' lMsgStart and lMsgEnd arguments only shape the progress events.
    ''' </summary>
    Private Function XlsToMdb2(ByRef xlsBook As C1.C1Excel.C1XLBook, ByVal sSheetName As String, ByVal sMsg1 As String, ByVal sMsg2 As String, ByVal lMsgStart As Integer, ByVal lMsgEnd As Integer) As Integer
        On Error Resume Next

        Dim xlsSheet As C1.C1Excel.XLSheet

        Dim lSheetRows As Integer
        Dim lSheetRow As Integer
        Dim lLineNo As Integer
        Dim lPageNo As Integer

        Dim sPreUserCode As String = ""
        Dim bEndKousyu, bValUnitIsNull As Boolean
        Dim sStatus As String = ""
        Dim bGetLine As Boolean
        Dim nValUserCode As Integer
        Dim lNeedUpdate As Integer
        Dim lNeedUpdateReport As Integer

        Call ModuleXls.gclsXls.RaiseEventProgress(sMsg1, sMsg2, lMsgStart)

        xlsSheet = xlsBook.Sheets(sSheetName)

        With xlsSheet
            lSheetRows = .Rows.Count
            lPageNo = 1
            lLineNo = 1

            lSheetRow = 86
            bEndKousyu = False
            bValUnitIsNull = False
            lNeedUpdate = 0
            lNeedUpdateReport = 0

            ' Page 1 starts at row 86, and each step moves one 43-row page down; rows above 86 are
            ' not read by the page parsers.
            For lSheetRow = 86 To lSheetRows Step 43

                ' A page goes to the breakdown parser if its heading matches 第*号内訳書, or if the
                ' heading is blank and the previous heading matched that pattern. For example, a
                ' heading of 第3号内訳書 followed by a blank-headed page keeps both pages on report 3.
                ' Once a parser has set sPreUserCode to "END", a blank-headed page matches neither
                ' pattern and falls through to the work-type branch.
                If ModuleProc.ThatsNull(.Item(lSheetRow + 2, 2).Text) Like "第*号内訳書" Or (.Item(lSheetRow + 2, 2).Text = "" And sPreUserCode Like "第*号内訳書") Then
                    Call XlsToMdbUtiwake(xlsSheet, lSheetRow, lPageNo, lLineNo, lNeedUpdate, sPreUserCode)
                ElseIf .Item(lSheetRow + 2, 2).Text Like "第*号代価表" Or (.Item(lSheetRow + 2, 2).Text = "" And sPreUserCode Like "第*号代価表") Then
                    ' A price-table page carrying 施工ﾊﾟｯｹｰｼﾞ at row+1, column 58 uses the package
                    ' layout; continuation pages carry the same marker, so they are routed the
                    ' same way.
                    If .Item(lSheetRow + 1, 58).Text = "施工ﾊﾟｯｹｰｼﾞ" Then
                        Call XlsToMdbDaikaPackage(xlsSheet, lSheetRow, lPageNo, lLineNo, lNeedUpdateReport, sPreUserCode, bValUnitIsNull)
                    Else
                        Call XlsToMdbDaika(xlsSheet, lSheetRow, lPageNo, lLineNo, lNeedUpdateReport, sPreUserCode, bValUnitIsNull, sStatus, bGetLine, nValUserCode)
                    End If
                Else
                    ' After a work-type page reaches a direct-cost marker, every later
                    ' unclassified page is ignored.
                    If Not bEndKousyu Then
                        Call XlsToMdbKousyu(xlsSheet, lSheetRow, lPageNo, lLineNo, bEndKousyu)
                    End If
                End If

                ' The page number advances for every 43-row block, including skipped ones, so
                ' stored page numbers follow sheet position.
                lPageNo = lPageNo + 1
                ' Progress is Int(row / total rows * (end - start)) + start; with 1000 rows, row
                ' 516 gives Int(41.28) + 10 = 51.
                Call ModuleXls.gclsXls.RaiseEventProgress(sMsg1, sMsg2, CInt(Int(lSheetRow / lSheetRows * (lMsgEnd - lMsgStart)) + lMsgStart))
            Next
        End With

    End Function

    Private Function XlsToMdbHyousi(ByRef xlsBook As C1.C1Excel.C1XLBook, ByVal sSheetName As String) As Integer
        On Error Resume Next

        Dim xlsSheet As C1.C1Excel.XLSheet

        If mbMakedCover Then Exit Function
        mbMakedCover = True

        ' Declared with upper bound 41, so the array has 42 slots, 0 to 41; every parser passes
        ' this same layout to SaveDBLineData.
        Dim sCover(41) As String

        xlsSheet = xlsBook.Sheets(sSheetName)

        With xlsSheet

            If ModuleProc.ThatsNull(.Item(5, 1).Text) <> "事務所コード" Then
                ' Array.Clear sets every slot to Nothing, and the numeric slots are then set to
                ' "0" so they are never empty.
                Array.Clear(sCover, 0, sCover.Length)
                sCover(18) = "0"
                sCover(19) = "0"
                sCover(27) = "0"
                sCover(28) = "0"
                sCover(29) = "0"
                sCover(30) = "0"
                sCover(31) = "0"
                sCover(32) = "0"
                sCover(33) = "0"
                sCover(34) = "0"
                sCover(24) = ModuleProc.ThatsNull(.Item(5, 1).Text)
                sCover(27) = "1"
                sCover(35) = "式"
                Call ModuleProc.SaveDBLineData(ModuleXls.genumReport.eCover, 1, 0, 0, sCover)

            End If
        End With
        xlsSheet = Nothing

        XlsToMdbHyousi = Err.Number
        If Err.Number <> 0 Then
            Call ModuleProc.ShowError()
            Call Err.Clear()
        End If

    End Function

    ''' <summary>
    ''' Parses a work-type page: a level number in column 0 picks where the name goes, levels 1 to 4
    ''' become lump-sum lines, and level 6 becomes a quantity line scaled by mcKousyuUpperQuant.
    ''' Rows are saved under eUtiwake, report 1, with a running line number. The first direct-cost
    ''' marker sets bEndKousyu, which stops all later work-type pages.
    ''' </summary>
    Private Function XlsToMdbKousyu(ByRef xlsSheet As C1.C1Excel.XLSheet, ByVal lSheetRow As Integer, ByVal lPageNo As Integer, ByRef lLineNo As Integer, ByRef bEndKousyu As Boolean) As Integer
        Dim sCols(41) As String

        With xlsSheet
            ' The page's first six rows are header rows; entries start at offset 6.
            lSheetRow = lSheetRow + 6

            Dim lSet1 As Integer
            ' The page holds nine entries of four rows each; offsets 6 to 41 stay within the
            ' 43-row page.
            For lSet1 = 0 To 8
                ' On a direct-cost marker the loop exits before the line number advances.
                Select Case ModuleProc.ThatsNull(.Item(lSheetRow, 0).Text)
                    Case "＊直接工事費＊", "＊直接委託費＊", "＊＊直接工事費＊＊"
                        bEndKousyu = True
                        Exit For
                End Select

                Array.Clear(sCols, 0, sCols.Length)
                sCols(18) = "0"
                sCols(19) = "0"
                sCols(27) = "0"
                sCols(28) = "0"
                sCols(29) = "0"
                sCols(30) = "0"
                sCols(31) = "0"
                sCols(32) = "0"
                sCols(33) = "0"
                sCols(34) = "0"

                Dim sKousyu As String = ModuleProc.ThatsNull(.Item(lSheetRow, 0).Text)
                Dim nIndex As Integer
                ' Rows starting with ＊ are not numbered entries and are skipped.
                If sKousyu.StartsWith("＊") = True Then
                    nIndex = -1
                Else
                    ' Only levels 1 to 4 and 6 are stored; any other value, 5 included, leaves
                    ' nIndex at -1. For example, a cell reading 3 gives nIndex 2, and slot 22
                    ' takes the name from column 3.
                    Dim nNo As Decimal = ModuleProc.ThatsNullNum(sKousyu)
                    If nNo = 1 OrElse nNo = 2 OrElse nNo = 3 OrElse nNo = 4 Then
                        nIndex = ModuleProc.ThatsNullInt(sKousyu) - 1
                        sCols(20 + nIndex) = ModuleProc.ThatsNull(.Item(lSheetRow, 1 + nIndex).Text)
                    ElseIf nNo = 6 Then
                        nIndex = 4
                        sCols(24) = ModuleProc.ThatsNull(.Item(lSheetRow, 6).Text)
                    Else
                        nIndex = -1
                    End If
                End If

                If nIndex > -1 Then

                    ' The description is built from column 6 on rows +1 to +3. Rows +1 and +2 are
                    ' joined with a line break, and row +3 is added with a line break if none
                    ' exists yet, otherwise with a space. For example, "A", "B", "C" gives "A"
                    ' CrLf "B C", while "A", "", "C" gives "A" CrLf "C".
                    sCols(25) = ModuleProc.DeleteDoubleSpace(.Item(lSheetRow + 1, 6).Text)
                    If Len(.Item(lSheetRow + 2, 6).Text) > 0 Then
                        If Len(sCols(25)) = 0 Then
                            sCols(25) = .Item(lSheetRow + 2, 6).Text
                        Else
                            sCols(25) = sCols(25) & vbCrLf & .Item(lSheetRow + 2, 6).Text
                        End If
                    End If
                    If Len(.Item(lSheetRow + 3, 6).Text) > 0 Then
                        If Len(sCols(25)) = 0 Then
                            sCols(25) = .Item(lSheetRow + 3, 6).Text
                        ElseIf InStr(sCols(25), vbCrLf) = 0 Then
                            sCols(25) = sCols(25) & vbCrLf & .Item(lSheetRow + 3, 6).Text
                        Else
                            sCols(25) = sCols(25) & " " & .Item(lSheetRow + 3, 6).Text
                        End If
                    End If

                    ' For levels 1 to 4, the description is folded into the level's name slot with
                    ' line breaks turned into spaces, and slot 25 is emptied; "土工" plus "A" CrLf
                    ' "B" becomes "土工 A B".
                    If nIndex < 4 And Len(sCols(25)) > 0 Then
                        sCols(20 + nIndex) = sCols(20 + nIndex) & " " & Replace(sCols(25), vbCrLf, " ")
                        sCols(25) = ""
                    End If

                    Dim sUserCode As String
                    If nIndex < 4 Then
                        sCols(26) = "式"
                        sCols(27) = "1"
                        ' Every level 1 to 4 row resets the multiplier from column 22, so it
                        ' applies to the level 6 rows below it.
                        mcKousyuUpperQuant = ModuleProc.ThatsNullNum(.Item(lSheetRow + 3, 22).Text)

                        ' If row+2, column 52 contains 単位数量, the multiplier is divided by the
                        ' number read from column 56. For example, 10 divided by 2 gives 5. A zero
                        ' divisor leaves the multiplier unchanged, which keeps a Decimal division
                        ' by zero from occurring.
                        If ModuleProc.ThatsNull(.Item(lSheetRow + 2, 52).Text).IndexOf("単位数量") > -1 Then
                            Dim tani As Decimal
                            tani = ModuleProc.GetNumInText(ModuleProc.ThatsNull(.Item(lSheetRow + 2, 56).Text))
                            If tani <> 0 Then
                                mcKousyuUpperQuant = mcKousyuUpperQuant / tani
                            End If
                        End If
                    Else
                        ' A blank unit becomes a full-width space so the slot is never empty.
                        sCols(26) = ModuleProc.DeleteDoubleSpace(.Item(lSheetRow + 3, 28).Text)
                        If Len(sCols(26)) = 0 Then
                            sCols(26) = "　"
                        End If
                        ' A non-numeric quantity becomes "0"; otherwise it is scaled while the
                        ' multiplier is nonzero. With a multiplier of 5, a quantity of 3 is stored
                        ' as "15".
                        sCols(27) = Format(.Item(lSheetRow + 3, 22).Text, "")
                        If IsNumeric(sCols(27)) = True Then
                            If mcKousyuUpperQuant <> 0 Then
                                sCols(27) = Format(ModuleProc.ThatsNullNum(sCols(27)) * mcKousyuUpperQuant, "")
                            End If
                        Else
                            sCols(27) = "0"
                        End If
                    End If

                    ' A reference in column 51 links the line to a breakdown (slot 34 set to 5) or
                    ' a price table (slot 34 set to 6), with the number in slot 33. Hyphens are
                    ' removed before the price-table number is read.
                    sUserCode = .Item(lSheetRow + 3, 51).Text
                    If sUserCode Like "第*号内訳書" Then
                        sUserCode = ModuleProc.ThatsNull(ModuleProc.GetNumInText(sUserCode))
                        If IsNumeric(sUserCode) Then
                            sCols(33) = sUserCode
                            sCols(34) = ModuleProc.ThatsNull(5)
                        End If
                    ElseIf sUserCode Like "第*号代価表" Then
                        sUserCode = Replace(sUserCode, "-", "")
                        sUserCode = ModuleProc.ThatsNull(ModuleProc.GetNumInText(sUserCode))
                        If IsNumeric(sUserCode) Then
                            sCols(33) = sUserCode
                            sCols(34) = ModuleProc.ThatsNull(6)
                        End If
                    Else
                        sUserCode = ""
                    End If
                    sCols(35) = .Item(lSheetRow + 3, 44).Text

                    If nIndex >= 0 And nIndex <= 4 Then
                        Call ModuleProc.SaveDBLineData(ModuleXls.genumReport.eUtiwake, 1, lLineNo, lPageNo, sCols)
                    End If

                End If

                ' The line number and row advance even for skipped entries, so line numbers follow
                ' sheet position.
                lLineNo = lLineNo + 1
                lSheetRow = lSheetRow + 4
            Next

        End With

        XlsToMdbKousyu = Err.Number
        If Err.Number <> 0 Then
            Call ModuleProc.ShowError()
        End If

        If Err.Number <> 0 Then
            Call Err.Clear()
        End If

    End Function

    Private Function XlsToMdbUtiwake(ByRef xlsSheet As C1.C1Excel.XLSheet, ByVal lSheetRow As Integer, ByVal lPageNo As Integer, ByRef lLineNo As Integer, ByRef lReportNo As Integer, ByRef sUserCode As String) As Integer
        On Error Resume Next

        Dim sCols(41) As String
        Dim nVal As String = ""
        Dim lSet As Integer

        With xlsSheet

            ' A blank-headed page after the end marker belongs to no breakdown, so nothing is
            ' written.
            If sUserCode = "END" And xlsSheet(lSheetRow + 2, 2).Text = "" Then
                Exit Function
            End If

            If Len(.Item(lSheetRow + 2, 2).Text) > 0 Then

                Array.Clear(sCols, 0, sCols.Length)
                sCols(18) = "0"
                sCols(19) = "0"
                sCols(27) = "0"
                sCols(28) = "0"
                sCols(29) = "0"
                sCols(30) = "0"
                sCols(31) = "0"
                sCols(32) = "0"
                sCols(33) = "0"
                sCols(34) = ModuleProc.ThatsNull(5)

                ' A blank name becomes a full-width space, so the head line always has a name.
                sCols(24) = .Item(lSheetRow + 1, 16).Text

                If sCols(24) = "" Then
                    sCols(24) = "　"
                End If

                ' Same three-row description join as on work-type pages, but read from column 33.
                sCols(25) = ModuleProc.DeleteDoubleSpace(.Item(lSheetRow + 1, 33).Text)
                If Len(.Item(lSheetRow + 2, 33).Text) > 0 Then
                    If Len(sCols(25)) = 0 Then
                        sCols(25) = .Item(lSheetRow + 2, 33).Text
                    Else
                        sCols(25) = sCols(25) & vbCrLf & .Item(lSheetRow + 2, 33).Text
                    End If
                End If
                If Len(.Item(lSheetRow + 3, 33).Text) > 0 Then
                    If Len(sCols(25)) = 0 Then
                        sCols(25) = .Item(lSheetRow + 3, 33).Text
                    ElseIf InStr(sCols(25), vbCrLf) = 0 Then
                        sCols(25) = sCols(25) & vbCrLf & .Item(lSheetRow + 3, 33).Text
                    Else
                        sCols(25) = sCols(25) & " " & .Item(lSheetRow + 3, 33).Text
                    End If
                End If

                ' This writes the caller's sPreUserCode, which decides how the next blank-headed
                ' page is routed.
                sUserCode = .Item(lSheetRow + 2, 2).Text

                If sUserCode Like "第*号内訳書" Then
                    nVal = ModuleProc.ThatsNull(ModuleProc.GetNumInText(sUserCode))
                End If
                If IsNumeric(nVal) Then
                    sCols(33) = nVal
                End If

                sCols(27) = "1"
                sCols(26) = "式"

                ' Report numbers count breakdown headings in sheet order; the third 第*号内訳書 heading
                ' is saved as report 3.
                lReportNo = lReportNo + 1
                lLineNo = 1
                Call ModuleProc.SaveDBLineData(ModuleXls.genumReport.eMeisai, lReportNo, 0, lPageNo, sCols)

            End If

            lSheetRow = lSheetRow + 6

            For lSet = 0 To 8

                ' A column 6 cell starting with ＊＊ ends the breakdown; "END" then stops later
                ' blank-headed pages from being read as continuations.
                If Left(.Item(lSheetRow + 2, 6).Text, 2) = "＊＊" Then    '終了
                    sUserCode = "END"
                    Exit For
                End If

                Array.Clear(sCols, 0, sCols.Length)
                sCols(18) = "0"
                sCols(19) = "0"
                sCols(27) = "0"
                sCols(28) = "0"
                sCols(29) = "0"
                sCols(30) = "0"
                sCols(31) = "0"
                sCols(32) = "0"
                sCols(33) = "0"
                sCols(34) = "0"

                ' In the detail layout the name is in column 1, the description in column 2 on
                ' rows +1 and +2, and the unit and quantity on row +3 in columns 28 and 22.
                sCols(24) = .Item(lSheetRow, 1).Text
                sCols(25) = ModuleProc.DeleteDoubleSpace(.Item(lSheetRow + 1, 2).Text)
                If Len(.Item(lSheetRow + 2, 2).Text) > 0 Then
                    If Len(sCols(25)) = 0 Then
                        sCols(25) = .Item(lSheetRow + 2, 2).Text
                    Else
                        sCols(25) = sCols(25) & vbCrLf & .Item(lSheetRow + 2, 2).Text
                    End If
                End If
                '全桁入力に対応
                sCols(26) = ModuleProc.DeleteDoubleSpace(.Item(lSheetRow + 3, 28).Text)
                If Len(sCols(26)) = 0 Then
                    sCols(26) = "　"
                End If

                sCols(27) = Format(.Item(lSheetRow + 3, 22).Text, "")
                If IsNumeric(sCols(27)) = False Then
                    sCols(27) = "0"
                End If


                ' A reference in column 51 sets the linked number and type, as on work-type pages.
                ' A row without a reference has its line breaks flattened to spaces, so only rows
                ' with a reference keep a two-line description.
                nVal = .Item(lSheetRow + 3, 51).Text

                If nVal Like "第*号内訳書" Then

                    nVal = ModuleProc.ThatsNull(ModuleProc.GetNumInText(nVal))
                    If IsNumeric(nVal) Then
                        sCols(33) = nVal
                        sCols(34) = ModuleProc.ThatsNull(5)
                    End If
                ElseIf nVal Like "第*号代価表" Then
                    nVal = Replace(nVal, "-", "")
                    nVal = ModuleProc.ThatsNull(ModuleProc.GetNumInText(nVal))
                    If IsNumeric(nVal) Then
                        sCols(33) = nVal
                        sCols(34) = ModuleProc.ThatsNull(6)
                    End If
                Else
                    sCols(25) = Replace(sCols(25), vbCrLf, " ")
                End If
                sCols(35) = .Item(lSheetRow + 3, 46).Text

                ' Entries with an empty name are not saved, but the line number still advances.
                If Len(sCols(24)) > 0 Then
                    Call ModuleProc.SaveDBLineData(ModuleXls.genumReport.eMeisai, lReportNo, lLineNo, lPageNo, sCols)
                End If

                lLineNo = lLineNo + 1
                lSheetRow = lSheetRow + 4
            Next
        End With

        XlsToMdbUtiwake = Err.Number
        If Err.Number <> 0 Then
            Call ModuleProc.ShowError()
        End If

        If Err.Number <> 0 Then
            Call Err.Clear()
        End If

    End Function

    ''' <summary>
    ''' Parses an ordinary price-table page. A heading starts a head line (slot 34 set to 6) whose
    ''' quantity and unit come from a 合計 or 単位当り row found on this page or one of the next five.
    ''' Detail lines are read until such a row appears. Text below that row is collected into
    ''' sStatus and stored in TEMP2 of the head row. bValUnitIsNull, sStatus, bGetLine and
    ''' nValUserCode persist through the caller, so continuation pages carry on the same table.
    ''' </summary>
    Private Function XlsToMdbDaika(ByRef xlsSheet As C1.C1Excel.XLSheet, ByVal lSheetRow As Integer, ByVal lPageNo As Integer, ByRef lLineNo As Integer, ByRef lReportNo As Integer, ByRef sUserCode As String, ByRef bValUnitIsNull As Boolean, ByRef sStatus As String, ByRef bGetLine As Boolean, ByRef nValUserCode As Integer) As Integer
        On Error Resume Next

        Dim sCols(41) As String
        Dim nVal As String = ""
        Dim lSet As Integer

        With xlsSheet

            If sUserCode = "END" And .Item(lSheetRow + 2, 2).Text = "" Then
                Exit Function
            End If

            If Len(.Item(lSheetRow + 2, 2).Text) > 0 Then

                ' A new table clears the empty-quantity flag left by the previous one.
                bValUnitIsNull = False

                Array.Clear(sCols, 0, sCols.Length)
                sCols(18) = "0"
                sCols(19) = "0"
                sCols(27) = "0"
                sCols(28) = "0"
                sCols(29) = "0"
                sCols(30) = "0"
                sCols(31) = "0"
                sCols(32) = "0"
                sCols(33) = "0"
                sCols(34) = ModuleProc.ThatsNull(6)

                sCols(24) = .Item(lSheetRow + 1, 15).Text
                sCols(25) = ModuleProc.DeleteDoubleSpace(.Item(lSheetRow + 1, 33).Text)
                If Len(.Item(lSheetRow + 2, 33).Text) > 0 Then
                    If Len(sCols(25)) = 0 Then
                        sCols(25) = .Item(lSheetRow + 2, 33).Text
                    Else
                        sCols(25) = sCols(25) & vbCrLf & .Item(lSheetRow + 2, 33).Text
                    End If
                End If
                ' The third description part comes from row +3, column 52, not from column 33.
                If Len(.Item(lSheetRow + 3, 52).Text) > 0 Then
                    If Len(sCols(25)) = 0 Then
                        sCols(25) = .Item(lSheetRow + 3, 52).Text
                    ElseIf InStr(sCols(25), vbCrLf) = 0 Then
                        sCols(25) = sCols(25) & vbCrLf & .Item(lSheetRow + 3, 52).Text
                    Else
                        sCols(25) = sCols(25) & " " & .Item(lSheetRow + 3, 52).Text
                    End If
                End If

                sUserCode = .Item(lSheetRow + 2, 2).Text

                If sUserCode Like "第*号代価表" Then
                    nVal = Replace(sUserCode, "-", "")
                    nVal = ModuleProc.ThatsNull(ModuleProc.GetNumInText(nVal))
                End If
                If IsNumeric(nVal) Then
                    sCols(33) = nVal
                End If

                sCols(27) = "1"
                ' The defaults are quantity 1 and a full-width-space unit; they stay unless a
                ' total row is found.
                sCols(26) = "　"

                ' Offsets 7, 10, ..., 40 cover the page's twelve 3-row entries. A 合計 row supplies
                ' the quantity from column 19 and the unit from column 25; a 単位当り row supplies
                ' only the unit. If the loop finishes without a match, lSet ends at 43, which is
                ' what the next test detects.
                For lSet = 7 To 41 Step 3
                    If .Item(lSheetRow + lSet, 1).Text = "＊＊＊合計＊＊＊" Then
                        If .Item(lSheetRow + lSet, 19).Text <> "" Then
                            sCols(27) = .Item(lSheetRow + lSet, 19).Text
                        Else
                            ' An empty total quantity here zeroes every detail quantity of this
                            ' table.
                            bValUnitIsNull = True
                        End If
                        sCols(26) = Trim(.Item(lSheetRow + lSet, 25).Text)
                        Exit For

                    ElseIf .Item(lSheetRow + lSet, 1).Text = "＊＊単位当り＊＊" Then
                        sCols(26) = Trim(.Item(lSheetRow + lSet, 25).Text)
                        Exit For
                    End If
                Next

                If lSet > 41 Then
                    Dim lSet2 As Integer

                    ' Searches up to five following pages (offsets 43, 86, 129, 172 and 215). An
                    ' inner match leaves lSet at 41 or below, which ends the outer loop. On these
                    ' pages an empty total does not set bValUnitIsNull.
                    For lSet2 = 43 To 215 Step 43
                        For lSet = 7 To 41 Step 3
                            If .Item(lSheetRow + lSet2 + lSet, 1).Text = "＊＊＊合計＊＊＊" Then
                                sCols(27) = ModuleProc.FormatToString(.Item(lSheetRow + lSet2 + lSet, 19).Text)
                                sCols(26) = Trim(.Item(lSheetRow + lSet2 + lSet, 25).Text)
                                Exit For

                            ElseIf .Item(lSheetRow + lSet2 + lSet, 1).Text = "＊＊単位当り＊＊" Then
                                sCols(26) = Trim(.Item(lSheetRow + lSet2 + lSet, 25).Text)
                                Exit For
                            End If
                        Next

                        If lSet <= 41 Then
                            Exit For
                        End If
                    Next
                End If

                ' This counter is shared with XlsToMdbDaikaPackage, so ordinary and package tables
                ' are numbered in one sequence.
                lReportNo = lReportNo + 1
                lLineNo = 1
                ' Resetting the status, the line flag and the head number here starts a new
                ' table's state, which continuation pages then keep.
                sStatus = ""
                bGetLine = True
                ' nValUserCode is 0 when the heading yields no number, and the TEMP2 update later
                ' requires a nonzero value.
                nValUserCode = ModuleProc.ThatsNullInt(sCols(33))

                Call ModuleProc.SaveDBLineData(ModuleXls.genumReport.eDaika1, lReportNo, 0, lPageNo, sCols)

            End If

            lSheetRow = lSheetRow + 6


            ' Twelve three-row entries, starting six rows below the page top.
            For lSet = 0 To 11
                ' Once a 単位当り or 合計 row appears, bGetLine stays False for the rest of this table,
                ' including its continuation pages.
                If ModuleProc.ThatsNull(.Item(lSheetRow + 1, 1).Value).IndexOf("＊単位当り＊") > -1 OrElse ModuleProc.ThatsNull(.Item(lSheetRow + 1, 1).Value).IndexOf("＊合計＊") > -1 Then
                    bGetLine = False
                End If

                If bGetLine Then

                    Array.Clear(sCols, 0, sCols.Length)
                    sCols(18) = "0"
                    sCols(19) = "0"
                    sCols(27) = "0"
                    sCols(28) = "0"
                    sCols(29) = "0"
                    sCols(30) = "0"
                    sCols(31) = "0"
                    sCols(32) = "0"
                    sCols(33) = "0"
                    sCols(34) = "0"

                    sCols(24) = .Item(lSheetRow, 1).Text
                    sCols(25) = ModuleProc.DeleteDoubleSpace(.Item(lSheetRow + 1, 2).Text)
                    If Len(.Item(lSheetRow + 2, 2).Text) > 0 Then
                        If Len(sCols(25)) = 0 Then
                            sCols(25) = .Item(lSheetRow + 2, 2).Text
                        Else
                            sCols(25) = sCols(25) & vbCrLf & .Item(lSheetRow + 2, 2).Text
                        End If
                    End If

                    '全桁入力に対応
                    sCols(26) = ModuleProc.DeleteDoubleSpace(.Item(lSheetRow + 1, 25).Text)
                    If Len(sCols(26)) = 0 Then
                        sCols(26) = "　"
                    End If

                    ' Detail quantity comes from row +1, column 19; an empty head total forces it
                    ' to 0.
                    sCols(27) = Format(.Item(lSheetRow + 1, 19).Text, "")
                    If IsNumeric(sCols(27)) = False Then
                        sCols(27) = "0"
                    End If
                    If bValUnitIsNull Then
                        sCols(27) = "0"
                    End If

                    ' The reference is in column 53 on the entry's first row.
                    nVal = .Item(lSheetRow, 53).Text

                    If nVal Like "第*号内訳書" Then

                        nVal = ModuleProc.ThatsNull(ModuleProc.GetNumInText(nVal))
                        If IsNumeric(nVal) Then
                            sCols(33) = nVal
                            sCols(34) = ModuleProc.ThatsNull(5)
                        End If
                    ElseIf nVal Like "第*号代価表" Then
                        nVal = Replace(nVal, "-", "")
                        nVal = ModuleProc.ThatsNull(ModuleProc.GetNumInText(nVal))
                        If IsNumeric(nVal) Then
                            Dim lIsHojyo As String = ModuleProc.ThatsNull(6)
                            ' A referenced table number below the current table's number is looked
                            ' up among head rows of PdfStreamHead with UserCodeType 7. If a match
                            ' is found, slot 34 is set to 7 instead of 6.
                            If ModuleProc.ThatsNullInt(nVal) < ModuleProc.ThatsNullInt(nValUserCode) Then
                                If ModuleXls.gclsDbWork.ExecuteScalarInteger("SELECT UserCodeType FROM PdfStreamHead WHERE LineNo=0 AND UserCodeType=" & ModuleProc.ThatsNull(7) & " AND UserCode=" & nVal) > 0 Then
                                    lIsHojyo = ModuleProc.ThatsNull(7)
                                End If
                            End If
                            sCols(33) = nVal
                            sCols(34) = lIsHojyo
                        End If
                    Else
                        sCols(25) = Replace(sCols(25), vbCrLf, " ")
                    End If
                    sCols(35) = .Item(lSheetRow + 2, 44).Text

                    If Len(sCols(24)) > 0 Then
                        Call ModuleProc.SaveDBLineData(ModuleXls.genumReport.eDaika1, lReportNo, lLineNo, lPageNo, sCols)
                    End If

                Else

                    ' After the stop row, any non-empty column 2 text from the entry's three rows
                    ' is added to sStatus, each piece preceded by a line break.
                    If ModuleProc.ThatsNull(.Item(lSheetRow, 2).Text) <> "" Then
                        sStatus = sStatus & ControlChars.CrLf & ModuleProc.ThatsNull(.Item(lSheetRow, 2).Text)
                        If ModuleProc.ThatsNull(.Item(lSheetRow + 1, 2).Text) <> "" Then
                            sStatus = sStatus & ControlChars.CrLf & ModuleProc.ThatsNull(.Item(lSheetRow + 1, 2).Text)
                        End If
                        If ModuleProc.ThatsNull(.Item(lSheetRow + 2, 2).Text) <> "" Then
                            sStatus = sStatus & ControlChars.CrLf & ModuleProc.ThatsNull(.Item(lSheetRow + 2, 2).Text)
                        End If
                    End If
                End If

                lLineNo = lLineNo + 1
                lSheetRow = lSheetRow + 3
            Next

            ' The leading line break is removed, and single quotes are doubled so the text stays
            ' inside the SQL string literal. For example, CrLf "A" CrLf "B" becomes "A" CrLf "B".
            ' Each page call rewrites TEMP2 with everything collected since the head.
            If sStatus <> "" AndAlso nValUserCode <> 0 Then
                If sStatus.StartsWith(ControlChars.CrLf) Then
                    sStatus = sStatus.Substring(ControlChars.CrLf.Length)
                End If
                ModuleXls.gclsDbWork.Execute("UPDATE PdfStreamHead SET TEMP2='" & Replace(ModuleProc.DeleteDoubleSpace(sStatus), "'", "''") & "' WHERE ReportId=" & ModuleProc.ThatsNullNum(ModuleXls.genumReport.eDaika1).ToString & " AND LineNo=0 AND UserCode=" & nValUserCode.ToString)
            End If

        End With

        XlsToMdbDaika = Err.Number
        If Err.Number <> 0 Then
            Call ModuleProc.ShowError()
        End If

        If Err.Number <> 0 Then
            Call Err.Clear()
        End If
    End Function

    ''' <summary>
    ''' Parses a package price table. The head line (slot 34 set to 7, slot 40 set to "1") holds a
    ''' K/R/Z/S outline in slot 35 and input conditions in slot 38, and is saved under eDaika2.
    ''' Detail lines on the following package-marked pages are read inside this call and saved with
    ''' the head page's number. XlsToMdb2 later visits those pages too, but they write nothing
    ''' because their heading is blank.
    ''' </summary>
    Private Function XlsToMdbDaikaPackage(ByRef xlsSheet As C1.C1Excel.XLSheet, ByVal lSheetRow As Integer, ByVal lPageNo As Integer,
                                                  ByRef lLineNo As Integer, ByRef lReportNo As Integer, ByRef sUserCode As String, ByRef bValUnitIsNull As Boolean) As Integer
        On Error Resume Next

        Dim sCols(41) As String
        Dim nVal As String = ""
        Dim lSet As Integer
        Dim sUserCodeNumber As String = ""

        With xlsSheet

            If sUserCode = "END" And .Item(lSheetRow + 2, 2).Text = "" Then
                Exit Function
            End If

            If Len(.Item(lSheetRow + 2, 2).Text) > 0 Then

                bValUnitIsNull = False

                Array.Clear(sCols, 0, sCols.Length)
                sCols(18) = "0"
                sCols(19) = "0"
                sCols(27) = "0"
                sCols(28) = "0"
                sCols(29) = "0"
                sCols(30) = "0"
                sCols(31) = "0"
                sCols(32) = "0"
                sCols(33) = "0"
                sCols(34) = ModuleProc.ThatsNull(7)
                sCols(40) = "1"

                sCols(24) = .Item(lSheetRow + 1, 15).Text
                sCols(25) = ModuleProc.DeleteDoubleSpace(.Item(lSheetRow + 1, 33).Text)
                If Len(.Item(lSheetRow + 2, 33).Text) > 0 Then
                    If Len(sCols(25)) = 0 Then
                        sCols(25) = .Item(lSheetRow + 2, 33).Text
                    Else
                        sCols(25) = sCols(25) & vbCrLf & .Item(lSheetRow + 2, 33).Text
                    End If
                End If
                If Len(.Item(lSheetRow + 3, 52).Text) > 0 Then
                    If Len(sCols(25)) = 0 Then
                        sCols(25) = .Item(lSheetRow + 3, 52).Text
                    ElseIf InStr(sCols(25), vbCrLf) = 0 Then
                        sCols(25) = sCols(25) & vbCrLf & .Item(lSheetRow + 3, 52).Text
                    Else
                        sCols(25) = sCols(25) & " " & .Item(lSheetRow + 3, 52).Text
                    End If
                End If

                sCols(27) = "1"
                sCols(26) = .Item(lSheetRow + 3, 16).Text

                sUserCode = .Item(lSheetRow + 2, 2).Text

                If sUserCode Like "第*号代価表" Then
                    nVal = Replace(sUserCode, "-", "")
                    nVal = ModuleProc.ThatsNull(ModuleProc.GetNumInText(nVal))
                End If
                If IsNumeric(nVal) Then
                    sCols(33) = nVal
                End If

                sUserCodeNumber = sCols(33)

                ' Percent signs are removed, so values of 10%, 5%, 0% and 3% give an outline of
                ' "K:10,R:5,Z:0,S:3,".
                Dim k As String = ModuleProc.ThatsNull(.Item(lSheetRow + 5, 7).Text).Trim.Replace("%", "")
                Dim r As String = ModuleProc.ThatsNull(.Item(lSheetRow + 5, 18).Text).Trim.Replace("%", "")
                Dim outline1 As String = "K:" & k & ","
                outline1 = outline1 & "R:" & r & ","
                outline1 = outline1 & "Z:" & ModuleProc.ThatsNull(.Item(lSheetRow + 5, 28).Text).Trim.Replace("%", "") & ","
                outline1 = outline1 & "S:" & ModuleProc.ThatsNull(.Item(lSheetRow + 5, 41).Text).Trim.Replace("%", "") & ","
                sCols(35) = outline1

                lSheetRow = lSheetRow + 7

                '入力条件
                Dim tenkai As String = ""

                Dim lSet2 As Integer
                ' Scans the twelve three-row entries for 【入力条件】 in column 2. After it, every
                ' non-empty column 2 row up to offset 33 from the start is collected, with line
                ' breaks between entries. The leading break is removed afterwards.
                For lSet = 0 To 11
                    If ModuleProc.ThatsNull(.Item(lSheetRow + lSet * 3, 2).Text) = "【入力条件】" Then
                        For lSet2 = lSheetRow + lSet * 3 + 1 To lSheetRow + 11 * 3
                            If ModuleProc.ThatsNull(.Item(lSet2, 2).Text) <> "" Then
                                tenkai = tenkai & vbCrLf & ModuleProc.DeleteDoubleSpace(ModuleProc.ThatsNull(.Item(lSet2, 2).Text))
                            End If
                        Next
                    End If
                Next
                If tenkai <> "" Then
                    tenkai = tenkai.Substring(vbCrLf.Length)
                End If
                sCols(38) = tenkai

                lReportNo = lReportNo + 1
                lLineNo = 1

                Call ModuleProc.SaveDBLineData(ModuleXls.genumReport.eDaika2, lReportNo, 0, lPageNo, sCols)
                ' Lines already stored with UserCodeType eDaika1 and this table's number are moved
                ' to eDaika2. Head rows (LineNo 0) keep their type.
                Call ModuleXls.gclsDbWork.Execute("UPDATE PdfStreamHead SET UserCodeType=" & ModuleProc.ThatsNullNum(ModuleXls.genumReport.eDaika2).ToString & " WHERE LineNo>0 AND UserCodeType=" & ModuleProc.ThatsNullNum(ModuleXls.genumReport.eDaika1).ToString & " AND UserCode=" & sCols(33))

                ' Skipping 36 rows, after the 7 already skipped, lands on the top of the next page
                ' (43 rows after the head).
                lSheetRow = lSheetRow + ((11 + 1) * 3)

                ' A following page belongs to this package only if its name cell at row+1, column
                ' 15 is blank and it carries the package marker. The first page that fails this
                ' test ends the loop.
                While (.Item(lSheetRow + 1, 15).Text = "" AndAlso .Item(lSheetRow + 1, 58).Text = "施工ﾊﾟｯｹｰｼﾞ")

                    lSheetRow = lSheetRow + 7

                    For lSet = 0 To 11

                        Array.Clear(sCols, 0, sCols.Length)
                        sCols(18) = "0"
                        sCols(19) = "0"
                        sCols(27) = "0"
                        sCols(28) = "0"
                        sCols(29) = "0"
                        sCols(30) = "0"
                        sCols(31) = "0"
                        sCols(32) = "0"
                        sCols(33) = "0"
                        sCols(34) = "0"

                        sCols(24) = .Item(lSheetRow, 0).Text
                        sCols(25) = ModuleProc.DeleteDoubleSpace(.Item(lSheetRow + 1, 1).Text)
                        If Len(.Item(lSheetRow + 2, 1).Text) > 0 Then
                            If Len(sCols(25)) = 0 Then
                                sCols(25) = .Item(lSheetRow + 2, 1).Text
                            Else
                                sCols(25) = sCols(25) & vbCrLf & .Item(lSheetRow + 2, 1).Text
                            End If
                        End If

                        ' Detail lines are percentages, taken from column 18 with the % removed;
                        ' an empty head total elsewhere would force them to 0.
                        sCols(26) = "％"

                        sCols(27) = ModuleProc.ThatsNull(ModuleProc.ThatsNullNum(ModuleProc.ThatsNull(.Item(lSheetRow + 1, 18).Text).Trim.Replace("%", "")))
                        If IsNumeric(sCols(27)) = False Then
                            sCols(27) = "0"
                        End If
                        If bValUnitIsNull Then
                            sCols(27) = "0"
                        End If

                        '関連パック
                        If ModuleProc.ThatsNullNum(sCols(27)) <> 0 Then
                            Select Case ModuleProc.ThatsNull(.Item(lSheetRow, 57).Text)
                                Case "K1", "K2", "K3", "R1", "R2", "R3", "R4", "Z1", "Z2", "Z3", "Z4"
                                    outline1 = outline1 & "," & ModuleProc.ThatsNull(.Item(lSheetRow, 57).Text) & ":" & sCols(27)
                                    Call ModuleXls.gclsDbWork.Execute("UPDATE PdfStreamHead SET Outline1='" & Replace(outline1, "'", "''") & "' WHERE ReportId=" & ModuleProc.ThatsNullNum(ModuleXls.genumReport.eDaika2).ToString & " AND LineNo=0 AND UserCode=" & sUserCodeNumber)
                            End Select
                        End If

                        ' Entries with an empty name in column 0 are skipped, but the line number
                        ' and row still advance.
                        If Len(sCols(24)) > 0 Then
                            Call ModuleProc.SaveDBLineData(ModuleXls.genumReport.eDaika2, lReportNo, lLineNo, lPageNo, sCols)
                        End If

                        lLineNo = lLineNo + 1
                        lSheetRow = lSheetRow + 3

                    Next

                End While

            End If

        End With

        XlsToMdbDaikaPackage = Err.Number
        If Err.Number <> 0 Then
            Call ModuleProc.ShowError()
        End If

        If Err.Number <> 0 Then
            Call Err.Clear()
        End If

    End Function

End Class
