''' <summary>
''' Converts a C1Excel workbook into database records, one sheet per call, writing through the
''' global gclsDbWork and SaveDBLineData. The Get methods return fixed sheet and document names.
''' XlsToMdb takes one of the four names from GetSheetNames and routes it to a private reader,
''' giving each reader its own slice of the progress range. The three table readers walk their sheet
''' in 13-row pages. For each row they fill a 42-slot string buffer and hand it on with a report ID,
''' a second numeric argument and running row and page counters. XlsToMdbCover writes a single
''' record, and every method runs under On Error Resume Next, so a failing statement is skipped
''' rather than stopping the read.
''' </summary>
Public Class XlsToMdbConverter

    ''' <summary>
    ''' Resets the caller's array to a single empty entry, so the caller gets an array of length one
    ''' rather than Nothing.
    ''' </summary>
    Public Sub GetFileNames(ByRef sFileNames() As String)
        On Error Resume Next

        ReDim sFileNames(0)
        sFileNames(0) = ""

        If Err.Number <> 0 Then Err.Clear()
    End Sub

    ''' <summary>
    ''' Returns the four sheet names in a fixed order. These are exactly the names XlsToMdb branches
    ''' on, so a name added here also needs a branch there.
    ''' </summary>
    Public Sub GetSheetNames(ByRef sSheetNames() As String)
        On Error Resume Next

        ReDim sSheetNames(3)
        sSheetNames(0) = "内訳表"
        sSheetNames(1) = "明細書"
        sSheetNames(2) = "単価表"
        sSheetNames(3) = "鏡"

        If Err.Number <> 0 Then Err.Clear()
    End Sub

    ''' <summary>
    ''' Writes fixed cells without resizing, so the caller must pass an array with at least two rows
    ''' and seven columns; any out-of-range write is skipped by On Error Resume Next. Row 0 holds
    ''' sheet names in columns 4 to 6, and row 1 holds the hName patterns that XlsToMdbInitType also
    ''' writes.
    ''' </summary>
    Public Sub GetDocumentNames(ByRef sDocumentNames(,) As String)
        On Error Resume Next

        sDocumentNames(0, 4) = "内訳表"
        sDocumentNames(0, 5) = "明細書"
        sDocumentNames(1, 5) = "明細 第,号表"
        sDocumentNames(0, 6) = "単価表"
        sDocumentNames(1, 6) = "施工 第,号表"

        If Err.Number <> 0 Then Err.Clear()
    End Sub

    ''' <summary>
    ''' Blanks both outputs, so callers always receive empty strings from this converter.
    ''' </summary>
    Public Sub GetConvertPackageName(ByRef sConvertPackageName As String, ByRef sConvertSpecialName As String)
        On Error Resume Next

        sConvertPackageName = ""
        sConvertSpecialName = ""

        If Err.Number <> 0 Then Err.Clear()
    End Sub

    ''' <summary>
    ''' Writes two PdfStreamHead records, one for eMeisai and one for eDaika1. Each has Level3
    ''' "UserCodeFormat", ReportNo, LineNo and PageNo all set to -1, and the same hName pattern as
    ''' row 1 of GetDocumentNames.
    ''' </summary>
    Public Function XlsToMdbInitType() As Integer
        On Error Resume Next

        ' Each record is opened with AddNew, filled with AddData and finished with AddUpdate, and
        ' that order must hold per record.
        gclsDbWork.AddNew("PdfStreamHead")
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

        If Err.Number <> 0 Then Err.Clear()
    End Function

    ''' <summary>
    ''' Routes by exact sheet name and gives each reader a progress slice: 10-30, 30-60, 60-90 and a
    ''' fixed 90 for 鏡. A name matching none of the four runs nothing and leaves the default result
    ''' 0; otherwise the result is the reader's Err.Number.
    ''' </summary>
    Public Function XlsToMdb(ByRef xlsBook As C1.C1Excel.C1XLBook, ByRef sSheetName As String) As Integer
        On Error Resume Next

        If sSheetName = "内訳表" Then
            XlsToMdb = XlsToMdbUtiwake(xlsBook, "内訳表を読込中...", "3/4", 10, 30)
        ElseIf sSheetName = "明細書" Then
            XlsToMdb = XlsToMdbMeisai(xlsBook, "明細書を読込中...", "3/4", 30, 60)
        ElseIf sSheetName = "単価表" Then
            XlsToMdb = XlsToMdbTanka(xlsBook, "単価表を読込中...", "3/4", 60, 90)
        ElseIf sSheetName = "鏡" Then
            XlsToMdb = XlsToMdbCover(xlsBook, "鏡を読込中...", "3/4", 90, 90)
        End If

        If Err.Number <> 0 Then ShowError()
        If Err.Number <> 0 Then Err.Clear()
    End Function

    ''' <summary>
    ''' Reads the 内訳表 sheet into eUtiwake records. It first sizes the indent levels from the sheet
    ''' itself, then walks data rows page by page. Reading stops at a 直接工事費計 line and resumes after
    ''' a 工事費計 line, and a row is saved only if at least one name level (slots 20 to 24) is filled.
    ''' </summary>
    Private Function XlsToMdbUtiwake(ByRef xlsBook As C1.C1Excel.C1XLBook, ByVal sMsg1 As String, ByVal sMsg2 As String, ByVal lMsgStart As Integer, ByVal lMsgEnd As Integer) As Integer
        On Error Resume Next
        Dim lTitleRows As Integer
        Dim xlsSheet As C1.C1Excel.XLSheet
        ' Record buffer passed to SaveDBLineData. Slots 20-24 hold the name by indent level, 25 a
        ' two-line note, 26 column 2 and 27 column 1. Slots 33 and 34 hold the referenced table
        ' number and kind, and 35 holds the third line of column 5.
        Dim alngPrevLineNo(41) As String
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim m As Integer
        Dim asSplit() As String
        Dim bReadFlag As Boolean
        Dim bResumeFlag As Boolean
        Dim bFirstFlag As Boolean
        Dim lHojyoNum As Integer
        gclsXls.RaiseEventProgress(sMsg1, sMsg2, lMsgStart)

        xlsSheet = xlsBook.Sheets("内訳表")

        With xlsSheet
            lTitleRows = .Rows.Count

            Dim lCodeLen As Integer
            Dim lCalcMin As Integer
            Dim sCode As String

            ' コード桁数の最大を計算
            lCalcMin = 0
            ' Finds the widest run of leading spaces, up to 11, in column 0 among rows whose
            ' column 2 is blank. Left returns the whole string when it is shorter than lCodeLen,
            ' so short cells never match Space(lCodeLen). Example: if the deepest indent is 9
            ' spaces, lCalcMin becomes 9.
            For j = 0 To lTitleRows - 1
                If Len(Trim(.Item(j, 2).Text)) = 0 Then
                    sCode = .Item(j, 0).Text
                    lCodeLen = 11
                    Do
                        If Left(sCode, lCodeLen) = Space(lCodeLen) Then
                            If lCalcMin < lCodeLen Then
                                lCalcMin = lCodeLen
                            End If
                        End If
                        lCodeLen -= 1
                    Loop Until lCodeLen < 1
                End If
            Next

            ' A floor of 7 keeps lCalcMin - 6 at 1 or more, so all five indent tests below stay
            ' meaningful. With 7 the thresholds are 9, 7, 5, 3 and 1 spaces, the same fixed widths
            ' XlsToMdbMeisai uses.
            If lCalcMin < 7 Then
                lCalcMin = 7
            End If

            ' i counts pages and m counts every visited data row across the whole sheet, saved or
            ' not; neither is reset in this reader.
            i = 1
            m = 1

            ' Data starts at row 3, so rows 0-2 of the first page are never read.
            j = 3
            bReadFlag = True
            bFirstFlag = True
            Do While j < lTitleRows

                ' 単価追加
                If 0 < InStr(.Item(j, 0).Text, "   直接工事費計") Then
                    bReadFlag = False
                ElseIf 0 < InStr(.Item(j, 0).Text, "   工事費計") Then
                    bResumeFlag = True
                    bFirstFlag = True
                End If

                If bReadFlag Then
                    ' 目次データのクリア
                    Array.Clear(alngPrevLineNo, 0, alngPrevLineNo.Length)

                    ' Each row starts from a blank buffer, with the numeric slots 18, 19 and 27-34
                    ' set to "0", so nothing carries over from the previous row.
                    alngPrevLineNo(18) = "0"
                    alngPrevLineNo(19) = "0"
                    alngPrevLineNo(27) = "0"
                    alngPrevLineNo(28) = "0"
                    alngPrevLineNo(29) = "0"
                    alngPrevLineNo(30) = "0"
                    alngPrevLineNo(31) = "0"
                    alngPrevLineNo(32) = "0"
                    alngPrevLineNo(33) = "0"
                    alngPrevLineNo(34) = "0"

                    asSplit = Split(.Item(j, 0).Text, vbLf)
                    ' Padding to three lines gives a one-line cell slots 1 and 2 as Nothing, which
                    ' Trim and Len treat as empty; any lines past the third are dropped.
                    ReDim Preserve asSplit(2)

                    ' The deepest indent wins. With lCalcMin = 7, 9 or more leading spaces go to
                    ' slot 24, 7-8 to 23, 5-6 to 22, 3-4 to 21 and 1-2 to 20, while no leading
                    ' space sets no level.
                    If Left(asSplit(0), lCalcMin + 2) = Space(lCalcMin + 2) Then
                        alngPrevLineNo(24) = Trim(asSplit(0))

                    ElseIf Left(asSplit(0), lCalcMin) = Space(lCalcMin) Then
                        alngPrevLineNo(23) = Trim(asSplit(0))

                    ElseIf Left(asSplit(0), lCalcMin - 2) = Space(lCalcMin - 2) Then
                        alngPrevLineNo(22) = Trim(asSplit(0))

                    ElseIf Left(asSplit(0), lCalcMin - 4) = Space(lCalcMin - 4) Then
                        alngPrevLineNo(21) = Trim(asSplit(0))

                    ElseIf Left(asSplit(0), lCalcMin - 6) = Space(lCalcMin - 6) Then
                        alngPrevLineNo(20) = Trim(asSplit(0))

                    End If

                    asSplit(1) = Trim(asSplit(1))
                    asSplit(2) = Trim(asSplit(2))
                    ' Lines two and three are joined with CRLF only when at least one is
                    ' non-empty, so slot 25 is either "" or a two-part note.
                    If (Len(asSplit(1)) + Len(asSplit(2))) > 0 Then
                        alngPrevLineNo(25) = asSplit(1) & vbCrLf & asSplit(2)
                    Else
                        alngPrevLineNo(25) = ""
                    End If

                    alngPrevLineNo(26) = .Item(j, 2).Text
                    alngPrevLineNo(27) = ThatsNullNum(.Item(j, 1).Text)

                    asSplit = Split(.Item(j, 5).Text, vbLf)
                    ReDim Preserve asSplit(2)

                    ' The second line of column 5 names a referenced table. The number is pulled
                    ' out with GetNumInText, after removing hyphens for the 施工 form, and slot 34
                    ' records which kind it is. Without a match, slots 33 and 34 stay "0".
                    If asSplit(1) Like "明細　第*号表" Then
                        sCode = GetNumInText(asSplit(1))
                        alngPrevLineNo(33) = sCode
                        alngPrevLineNo(34) = eKosyuType.Meisai
                    ElseIf asSplit(1) Like "施工　第*号表" Then
                        sCode = Replace(asSplit(1), "-", "")
                        sCode = GetNumInText(sCode)
                        alngPrevLineNo(33) = sCode
                        alngPrevLineNo(34) = eKosyuType.DaikaTanka
                    End If
                    alngPrevLineNo(35) = asSplit(2)

                    ' Slot 34 is a string compared against the enum members. A row that references
                    ' a table always ends up with its name in slot 24, promoted from the
                    ' shallowest filled level if needed.
                    Select Case alngPrevLineNo(34)
                        Case eKosyuType.Meisai, eKosyuType.DaikaTanka
                            If Len(alngPrevLineNo(24)) = 0 Then
                                For k = 0 To 3
                                    If Len(alngPrevLineNo(20 + k)) > 0 Then
                                        alngPrevLineNo(24) = alngPrevLineNo(20 + k)
                                        alngPrevLineNo(20 + k) = ""
                                        Exit For
                                    End If
                                Next
                            End If
                            lHojyoNum = 4
                        ' With a column 2 value, the row is kept as a full line. Its note is
                        ' flattened to one line when a slot-24 name exists; otherwise its name is
                        ' promoted to 24. With only a note, the note is appended to the shallowest
                        ' filled level and lHojyoNum becomes that level's index, 0-3.
                        Case Else
                            If Len(alngPrevLineNo(26)) > 0 Then
                                If Len(alngPrevLineNo(24)) > 0 Then
                                    alngPrevLineNo(25) = Replace(alngPrevLineNo(25), vbCrLf, " ")
                                Else
                                    For k = 0 To 3
                                        If Len(alngPrevLineNo(20 + k)) > 0 Then
                                            alngPrevLineNo(24) = alngPrevLineNo(20 + k)
                                            alngPrevLineNo(20 + k) = ""
                                            Exit For
                                        End If
                                    Next
                                End If
                                lHojyoNum = 4
                            ElseIf Len(alngPrevLineNo(25)) > 0 Then ' 補助仮設
                                For k = 0 To 3
                                    If Len(alngPrevLineNo(20 + k)) > 0 Then
                                        alngPrevLineNo(20 + k) = alngPrevLineNo(20 + k) & " " & Replace(alngPrevLineNo(25), vbCrLf, " ")
                                        alngPrevLineNo(25) = ""
                                        lHojyoNum = k
                                        Exit For
                                    End If
                                Next
                            End If

                    End Select
                    If 0 <= lHojyoNum And lHojyoNum <= 4 Then

                        ' Looks for the first filled level among 20-24. k ends at 5 when all are
                        ' empty, and such rows are not saved.
                        For k = 0 To 4
                            If Len(alngPrevLineNo(20 + k)) > 0 Then
                                Exit For
                            End If
                        Next

                        If k <= 4 Then
                            ' 単価挿入
                            If bFirstFlag = True Then
                                alngPrevLineNo(19) = "1"
                                bFirstFlag = False
                            End If

                            ' The second argument is fixed at 1 here, where the 明細書 and 単価表
                            ' readers pass their table index.
                            SaveDBLineData(genumReport.eUtiwake, 1, m, i, alngPrevLineNo)
                        End If
                    End If


                End If

                m += 1
                j += 1

                ' Page step: when j reaches a page's 13th row, it jumps three rows and the page
                ' counter grows. Example: j = 12 gives (12 + 1) Mod 13 = 0, so i becomes 2 and
                ' reading resumes at j = 15, skipping rows 12-14.
                If ((j + 1) Mod 13) = 0 Then
                    i += 1
                    j += 3

                    ' Scales the row position into this sheet's progress slice. Example: j = 15 of
                    ' 130 rows in the 10-30 slice gives Int(15 / 130 * 20) + 10 = 12.
                    gclsXls.RaiseEventProgress(sMsg1, sMsg2, Int(j / lTitleRows * (lMsgEnd - lMsgStart)) + lMsgStart)
                End If

                ' The resume is applied at the end of the iteration, so the 工事費計 row itself is
                ' never read.
                If bResumeFlag Then
                    bReadFlag = True
                    bResumeFlag = False
                End If
            Loop

        End With
        xlsSheet = Nothing
        ' Returns the last error number raised during the read, or 0 if none; ShowError runs
        ' before the error is cleared.
        XlsToMdbUtiwake = Err.Number

        If Err.Number <> 0 Then ShowError()
        If Err.Number <> 0 Then Err.Clear()
    End Function



    Private Function XlsToMdbMeisai(ByRef xlsBook As C1.C1Excel.C1XLBook, ByVal sMsg1 As String, ByVal sMsg2 As String, ByVal lMsgStart As Integer, ByVal lMsgEnd As Integer) As Integer
        On Error Resume Next
        Dim lTitleRows As Integer
        Dim xlsSheet As C1.C1Excel.XLSheet
        Dim alngPrevLineNo(41) As String
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim m As Integer
        Dim sNum As String
        Dim asSplit() As String
        Dim sCode As String
        Dim lHojyoNum As Integer
        gclsXls.RaiseEventProgress(sMsg1, sMsg2, lMsgStart)

        xlsSheet = xlsBook.Sheets("明細書")

        With xlsSheet
            lTitleRows = .Rows.Count

            i = 1
            m = 1

            ' sPrevNum is the table number from the last header and tells a continuation page from
            ' a new table. iPrevHyojiNo counts distinct tables and is passed as the second
            ' argument of each SaveDBLineData call.
            Dim sPrevNum As String
            Dim iPrevHyojiNo As Integer

            j = 0
            sPrevNum = ""
            iPrevHyojiNo = 0

            Do While j < lTitleRows

                ' A 計 total line ends the table's rows on this page, and j moves to the first row
                ' of the next page. Example: j = 20 gives Int(21 / 13) * 13 + 13 = 26, the first
                ' row of the page spanning rows 26-38.
                If InStr(.Item(j, 0).Text, "　　　　　　　　　　　　計") > 0 Then
                    j = Int((j + 1) / 13) * 13 + 14 - 1
                    If j >= lTitleRows Then
                        Exit Do
                    End If
                End If


                ' 単価追加
                If ((j + 1) Mod 13) = 1 Then

                    gclsXls.RaiseEventProgress(sMsg1, sMsg2, Int(j / lTitleRows * (lMsgEnd - lMsgStart)) + lMsgStart)

                    ' 目次データのクリア
                    Array.Clear(alngPrevLineNo, 0, alngPrevLineNo.Length)
                    alngPrevLineNo(18) = "0"
                    alngPrevLineNo(19) = "0"
                    alngPrevLineNo(27) = "0"
                    alngPrevLineNo(28) = "0"
                    alngPrevLineNo(29) = "0"
                    alngPrevLineNo(30) = "0"
                    alngPrevLineNo(31) = "0"
                    alngPrevLineNo(32) = "0"
                    alngPrevLineNo(33) = "0"
                    alngPrevLineNo(34) = eKosyuType.Meisai

                    ' 補助材名称
                    If Len(Trim(.Item(j, 2).Text)) = 0 Then
                        ' 明細開始
                        Exit Do
                    End If

                    ' After collapsing repeated spaces, column 2 is split on spaces. Every token
                    ' but the last two forms the name; the last loses 当り and goes to slot 26, and
                    ' the one before it goes through ThatsNullNum into 27. Example: "A B 10 m当り"
                    ' gives name "A B", 27 from "10" and 26 "m".
                    asSplit = Split(DeleteDoubleSpace(Trim(.Item(j, 2).Text)), " ")

                    sCode = ""
                    For k = 0 To UBound(asSplit) - 2
                        sCode = sCode & " " & asSplit(k)
                    Next
                    ' 先頭の " "を除く
                    alngPrevLineNo(24) = Mid(sCode, 2)

                    alngPrevLineNo(26) = Replace(asSplit(UBound(asSplit)), "当り", "")

                    ' With a single token the index here is -1. On Error Resume Next skips the
                    ' statement, slot 27 stays "0", and the raised error shows in Err.Number at
                    ' the end.
                    alngPrevLineNo(27) = ThatsNullNum(asSplit(UBound(asSplit) - 1))

                    asSplit = Split(Trim(.Item(j, 0).Text), vbLf)
                    sNum = ""
                    If asSplit(0) Like "明細　第*号" Then
                        sNum = GetNumInText(asSplit(0))
                    End If
                    ' Only a numeric result replaces the default "0" in slot 33.
                    If IsNumeric(sNum) Then
                        alngPrevLineNo(33) = sNum
                    End If


                    ' 施工番号取得
                    If sPrevNum = alngPrevLineNo(33) Then
                        i += 1
                    Else
                        ' ページ
                        i += 1
                        iPrevHyojiNo += 1
                        m = 1
                        SaveDBLineData(genumReport.eMeisai, iPrevHyojiNo, 0, i, alngPrevLineNo)
                        sPrevNum = alngPrevLineNo(33)
                    End If


                    ' 単価項目分飛ば記録
                    j += 3
                End If

                ' 目次データのクリア
                Array.Clear(alngPrevLineNo, 0, alngPrevLineNo.Length)
                ' The buffer is blanked again for the item row, so header fields written above do
                ' not leak into the first item.
                alngPrevLineNo(18) = "0"
                alngPrevLineNo(19) = "0"
                alngPrevLineNo(27) = "0"
                alngPrevLineNo(28) = "0"
                alngPrevLineNo(29) = "0"
                alngPrevLineNo(30) = "0"
                alngPrevLineNo(31) = "0"
                alngPrevLineNo(32) = "0"
                alngPrevLineNo(33) = "0"
                alngPrevLineNo(34) = "0"

                asSplit = Split(.Item(j, 0).Text, vbLf)
                ReDim Preserve asSplit(2)

                ' Fixed indent tests: 9 or more leading spaces go to slot 24, 7-8 to 23, 5-6 to
                ' 22, 3-4 to 21 and 1-2 to 20.
                If Left(asSplit(0), 9) = Space(9) Then
                    alngPrevLineNo(24) = Trim(asSplit(0))

                ElseIf Left(asSplit(0), 7) = Space(7) Then
                    alngPrevLineNo(23) = Trim(asSplit(0))

                ElseIf Left(asSplit(0), 5) = Space(5) Then
                    alngPrevLineNo(22) = Trim(asSplit(0))

                ElseIf Left(asSplit(0), 3) = Space(3) Then
                    alngPrevLineNo(21) = Trim(asSplit(0))

                ElseIf Left(asSplit(0), 1) = Space(1) Then
                    alngPrevLineNo(20) = Trim(asSplit(0))

                End If

                asSplit(1) = Trim(asSplit(1))
                asSplit(2) = Trim(asSplit(2))
                If (Len(asSplit(1)) + Len(asSplit(2))) > 0 Then
                    alngPrevLineNo(25) = asSplit(1) & vbCrLf & asSplit(2)
                Else
                    alngPrevLineNo(25) = ""
                End If
                ' Provisional keep flag: 4 when any name or note text exists, else -1. A row with
                ' no column 0 text, no column 2 value and no table reference keeps -1 and is not
                ' saved.
                lHojyoNum = If(Len(alngPrevLineNo(20) & alngPrevLineNo(21) & alngPrevLineNo(22) & alngPrevLineNo(23) & alngPrevLineNo(24) & alngPrevLineNo(25)) > 0, 4, -1)

                alngPrevLineNo(26) = .Item(j, 2).Text
                alngPrevLineNo(27) = ThatsNullNum(.Item(j, 1).Text)

                asSplit = Split(.Item(j, 5).Text, vbLf)
                ReDim Preserve asSplit(2)

                If asSplit(1) Like "明細　第*号表" Then
                    sNum = GetNumInText(asSplit(1))
                    alngPrevLineNo(33) = sNum
                    alngPrevLineNo(34) = eKosyuType.Meisai
                ElseIf asSplit(1) Like "施工　第*号表" Then
                    sNum = Replace(asSplit(1), "-", "")
                    sNum = GetNumInText(sNum)
                    alngPrevLineNo(33) = sNum
                    alngPrevLineNo(34) = eKosyuType.DaikaTanka
                End If
                alngPrevLineNo(35) = asSplit(2)

                ' Same placement rules as the 内訳表 reader: referenced rows and rows with a column 2
                ' value keep a name in slot 24, and note-only rows fold the note into their
                ' shallowest level.
                Select Case alngPrevLineNo(34)
                    Case eKosyuType.Meisai, eKosyuType.DaikaTanka
                        If Len(alngPrevLineNo(24)) = 0 Then
                            For k = 0 To 3
                                If Len(alngPrevLineNo(20 + k)) > 0 Then
                                    alngPrevLineNo(24) = alngPrevLineNo(20 + k)
                                    alngPrevLineNo(20 + k) = ""
                                    Exit For
                                End If
                            Next
                        End If
                        lHojyoNum = 4
                    Case Else
                        If Len(alngPrevLineNo(26)) > 0 Then
                            If Len(alngPrevLineNo(24)) > 0 Then
                                alngPrevLineNo(25) = Replace(alngPrevLineNo(25), vbCrLf, " ")
                            Else
                                For k = 0 To 3
                                    If Len(alngPrevLineNo(20 + k)) > 0 Then
                                        alngPrevLineNo(24) = alngPrevLineNo(20 + k)
                                        alngPrevLineNo(20 + k) = ""
                                        Exit For
                                    End If
                                Next
                            End If
                            lHojyoNum = 4
                        ElseIf Len(alngPrevLineNo(25)) > 0 Then ' 補助仮設
                            For k = 0 To 3
                                If Len(alngPrevLineNo(20 + k)) > 0 Then
                                    alngPrevLineNo(20 + k) = alngPrevLineNo(20 + k) & " " & Replace(alngPrevLineNo(25), vbCrLf, " ")
                                    alngPrevLineNo(25) = ""
                                    lHojyoNum = k
                                    Exit For
                                End If
                            Next
                        End If

                End Select
                If 0 <= lHojyoNum And lHojyoNum <= 4 Then

                    ' Each kept item is stored under the current table index, with its line number
                    ' m and page i.
                    SaveDBLineData(genumReport.eMeisai, iPrevHyojiNo, m, i, alngPrevLineNo)

                End If

                m += 1
                j += 1

                ' Unlike the 内訳表 reader, the test is j Mod 13, so reaching a page's offset 0
                ' triggers it. Example: j = 13 becomes 16 with i raised, skipping rows 13-15 and
                ' landing on offset 3, where a header would also hand over.
                If (j Mod 13) = 0 Then
                    i += 1
                    j += 3

                    gclsXls.RaiseEventProgress(sMsg1, sMsg2, Int(j / lTitleRows * (lMsgEnd - lMsgStart)) + lMsgStart)
                End If

            Loop

        End With
        xlsSheet = Nothing
        XlsToMdbMeisai = Err.Number

        If Err.Number <> 0 Then ShowError()
        If Err.Number <> 0 Then Err.Clear()
    End Function

    ''' <summary>
    ''' Reads the 単価表 sheet into eDaika1 records, using the same page, header and table-number logic
    ''' as XlsToMdbMeisai. Here the header takes its name, note and quantity from separate columns.
    ''' Item names come from the second line of column 0 instead of indentation, and a total line
    ''' may skip several pages.
    ''' </summary>
    Private Function XlsToMdbTanka(ByRef xlsBook As C1.C1Excel.C1XLBook, ByVal sMsg1 As String, ByVal sMsg2 As String, ByVal lMsgStart As Integer, ByVal lMsgEnd As Integer) As Integer
        On Error Resume Next
        Dim lTitleRows As Integer
        Dim xlsSheet As C1.C1Excel.XLSheet
        Dim alngPrevLineNo(41) As String
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim m As Integer
        Dim sNum As String
        Dim asSplit() As String
        Dim lHojyoNum As Integer
        gclsXls.RaiseEventProgress(sMsg1, sMsg2, lMsgStart)

        xlsSheet = xlsBook.Sheets("単価表")

        With xlsSheet
            lTitleRows = .Rows.Count

            i = 1
            m = 1

            Dim sPrevNum As String
            Dim iPrevHyojiNo As Integer

            j = 0
            sPrevNum = ""
            iPrevHyojiNo = 0

            Do While j < lTitleRows

                ' 単価追加
                If InStr(.Item(j, 0).Text, "  　　　　　　　　　　　合計") > 0 Or InStr(.Item(j, 0).Text, "  　　　　　　　　　　　単位当り") > 0 Then
                    j = Int((j + 1) / 13) * 13 + 14 - 1
                    ' Keeps jumping a page while the row three below the new j lies inside a
                    ' merged range at column 0 or is itself a total line. That row is where the
                    ' first item would be, and the loop stops at the first page where it is
                    ' neither.
                    Do
                        For k = 0 To .MergedCells.Count - 1
                            If .MergedCells.Item(k).Contains(New C1.C1Excel.XLCellRange(j + 3, j + 3, 0, 0)) Then
                                j = Int((j + 1) / 13) * 13 + 14 - 1
                            End If
                        Next

                        If InStr(.Item(j + 3, 0).Text, "  　　　　　　　　　　　合計") > 0 Or InStr(.Item(j + 3, 0).Text, "  　　　　　　　　　　　単位当り") > 0 Then
                            j = Int((j + 1) / 13) * 13 + 14 - 1
                        Else
                            Exit Do
                        End If
                    Loop
                    If j >= lTitleRows Then
                        Exit Do
                    End If
                End If


                ' 単価追加
                If ((j + 1) Mod 13) = 1 Then

                    gclsXls.RaiseEventProgress(sMsg1, sMsg2, Int(j / lTitleRows * (lMsgEnd - lMsgStart)) + lMsgStart)

                    ' 目次データのクリア
                    Array.Clear(alngPrevLineNo, 0, alngPrevLineNo.Length)
                    alngPrevLineNo(18) = "0"
                    alngPrevLineNo(19) = "0"
                    alngPrevLineNo(27) = "0"
                    alngPrevLineNo(28) = "0"
                    alngPrevLineNo(29) = "0"
                    alngPrevLineNo(30) = "0"
                    alngPrevLineNo(31) = "0"
                    alngPrevLineNo(32) = "0"
                    alngPrevLineNo(33) = "0"
                    alngPrevLineNo(34) = eKosyuType.DaikaTanka

                    ' 補助材名称
                    alngPrevLineNo(24) = Trim(.Item(j, 2).Text)
                    alngPrevLineNo(25) = Replace(TrimMultiline(.Item(j, 4).Text), vbLf, vbCrLf)

                    asSplit = Split(DeleteDoubleSpace(Trim(.Item(j, 6).Text)), " ")

                    ' Padding to three tokens keeps indices 0 and 1 valid for a cell with one
                    ' token or none. Example: "10 m当り" gives 27 from "10" and 26 "m".
                    ReDim Preserve asSplit(2)

                    alngPrevLineNo(26) = Replace(asSplit(1), "当り", "")
                    alngPrevLineNo(27) = ThatsNullNum(asSplit(0))

                    asSplit = Split(Trim(.Item(j, 0).Text), vbLf)

                    sNum = ""
                    ' Hyphens are removed before GetNumInText, and a non-numeric result leaves
                    ' slot 33 at "0".
                    If asSplit(0) Like "施工　第*号" Then
                        sNum = GetNumInText(Replace(asSplit(0), "-", ""))
                    End If
                    If IsNumeric(sNum) Then
                        alngPrevLineNo(33) = sNum
                    End If

                    ' 施工番号取得
                    If sPrevNum = alngPrevLineNo(33) Then
                        i += 1
                    Else
                        ' ページ
                        i += 1
                        iPrevHyojiNo += 1
                        m = 1
                        SaveDBLineData(genumReport.eDaika1, iPrevHyojiNo, 0, i, alngPrevLineNo)
                        sPrevNum = alngPrevLineNo(33)
                    End If

                    ' 単価項目分飛ば記録
                    j += 3

                End If

                ' 目次データのクリア
                Array.Clear(alngPrevLineNo, 0, alngPrevLineNo.Length)
                alngPrevLineNo(18) = "0"
                alngPrevLineNo(19) = "0"
                alngPrevLineNo(27) = "0"
                alngPrevLineNo(28) = "0"
                alngPrevLineNo(29) = "0"
                alngPrevLineNo(30) = "0"
                alngPrevLineNo(31) = "0"
                alngPrevLineNo(32) = "0"
                alngPrevLineNo(33) = "0"
                alngPrevLineNo(34) = "0"

                asSplit = Split(.Item(j, 0).Text, vbLf)
                ' Four lines are kept: the second is the item name in slot 24, and the third and
                ' fourth form the note. The first line is not stored.
                ReDim Preserve asSplit(3)

                alngPrevLineNo(24) = Trim(asSplit(1))

                asSplit(2) = Trim(asSplit(2))
                asSplit(3) = Trim(asSplit(3))
                If (Len(asSplit(2)) + Len(asSplit(3))) > 0 Then
                    alngPrevLineNo(25) = asSplit(2) & vbCrLf & asSplit(3)
                Else
                    alngPrevLineNo(25) = ""
                End If
                ' Slots 20-23 are never filled in this reader, so the promotion loops below find
                ' nothing. A note-only row therefore keeps the provisional 4 and is still saved.
                lHojyoNum = If(Len(alngPrevLineNo(20) & alngPrevLineNo(21) & alngPrevLineNo(22) & alngPrevLineNo(23) & alngPrevLineNo(24) & alngPrevLineNo(25)) > 0, 4, -1)

                alngPrevLineNo(26) = .Item(j, 2).Text
                alngPrevLineNo(27) = ThatsNullNum(.Item(j, 1).Text)

                asSplit = Split(.Item(j, 5).Text, vbLf)
                ReDim Preserve asSplit(2)

                If asSplit(1) Like "明細　第*号表" Then
                    sNum = GetNumInText(asSplit(1))
                    alngPrevLineNo(33) = sNum
                    alngPrevLineNo(34) = eKosyuType.Meisai
                ElseIf asSplit(1) Like "施工　第*号表" Then
                    sNum = Replace(asSplit(1), "-", "")
                    sNum = GetNumInText(sNum)
                    alngPrevLineNo(33) = sNum
                    alngPrevLineNo(34) = eKosyuType.DaikaTanka
                End If
                alngPrevLineNo(35) = asSplit(2)

                Select Case alngPrevLineNo(34)
                    Case eKosyuType.Meisai, eKosyuType.DaikaTanka
                        If Len(alngPrevLineNo(24)) = 0 Then
                            For k = 0 To 3
                                If Len(alngPrevLineNo(20 + k)) > 0 Then
                                    alngPrevLineNo(24) = alngPrevLineNo(20 + k)
                                    alngPrevLineNo(20 + k) = ""
                                    Exit For
                                End If
                            Next
                        End If
                        lHojyoNum = 4
                    Case Else
                        If Len(alngPrevLineNo(26)) > 0 Then
                            If Len(alngPrevLineNo(24)) > 0 Then
                                alngPrevLineNo(25) = Replace(alngPrevLineNo(25), vbCrLf, " ")
                            Else
                                For k = 0 To 3
                                    If Len(alngPrevLineNo(20 + k)) > 0 Then
                                        alngPrevLineNo(24) = alngPrevLineNo(20 + k)
                                        alngPrevLineNo(20 + k) = ""
                                        Exit For
                                    End If
                                Next
                            End If
                            lHojyoNum = 4
                        ElseIf Len(alngPrevLineNo(25)) > 0 Then ' 補助仮設
                            For k = 0 To 3
                                If Len(alngPrevLineNo(20 + k)) > 0 Then
                                    alngPrevLineNo(20 + k) = alngPrevLineNo(20 + k) & " " & Replace(alngPrevLineNo(25), vbCrLf, " ")
                                    alngPrevLineNo(25) = ""
                                    lHojyoNum = k
                                    Exit For
                                End If
                            Next
                        End If

                End Select
                If 0 <= lHojyoNum And lHojyoNum <= 4 Then

                    SaveDBLineData(genumReport.eDaika1, iPrevHyojiNo, m, i, alngPrevLineNo)

                End If

                m += 1
                j += 1

                ' Same page step as the 明細書 reader, but without a progress update; progress here
                ' is reported only at header rows.
                If (j Mod 13) = 0 Then
                    i += 1
                    j += 3
                End If

            Loop

        End With
        xlsSheet = Nothing
        XlsToMdbTanka = Err.Number

        If Err.Number <> 0 Then ShowError()
        If Err.Number <> 0 Then Err.Clear()
    End Function

    ''' <summary>
    ''' Writes one eCover PdfStreamHead record from the 鏡 sheet: report, line and page numbers are
    ''' 1, hName and hStand come from cells (5, 3) and (6, 3), the unit is 式 and the quantity is 1.
    ''' No progress event is raised.
    ''' </summary>
    Private Function XlsToMdbCover(ByRef xlsBook As C1.C1Excel.C1XLBook, ByVal sMsg1 As String, ByVal sMsg2 As String, ByVal lMsgStart As Integer, ByVal lMsgEnd As Integer) As Integer
        On Error Resume Next
        Dim xlsSheet As C1.C1Excel.XLSheet

        xlsSheet = xlsBook.Sheets("鏡")

        With xlsSheet

            gclsDbWork.AddNew("PdfStreamHead")
            gclsDbWork.AddData("ReportId", genumReport.eCover)
            gclsDbWork.AddData("ReportNo", 1)
            gclsDbWork.AddData("LineNo", 1)
            gclsDbWork.AddData("PageNo", 1)
            gclsDbWork.AddData("hName", ThatsNull(.Item(5, 3).Text))
            gclsDbWork.AddData("hStand", ThatsNull(.Item(6, 3).Text))
            gclsDbWork.AddData("hUnit", "式")
            gclsDbWork.AddData("Quantity1", 1)
            gclsDbWork.AddUpdate()

        End With
        xlsSheet = Nothing

        XlsToMdbCover = Err.Number

        If Err.Number <> 0 Then ShowError()
        If Err.Number <> 0 Then Err.Clear()
    End Function

End Class
