''' <summary>
''' Converts the 内訳書 worksheet of a workbook into report line records. The Get procedures fill
''' caller-supplied arrays and strings with the fixed sheet and document names this converter
''' handles. XlsToMdbInitType writes one header record through gclsDbWork. XlsToMdb calls
''' XlsToMdbUtiwake only when the requested sheet name matches, and XlsToMdbUtiwake walks the rows,
''' classifies each by its leading prefix into a hierarchy level and stores it through
''' SaveDBLineData while raising progress events. Every procedure runs under On Error Resume Next
''' and clears the error before returning.
''' </summary>
Public Class BreakdownSheetConverter

    Public Sub GetFileNames(ByRef sFileNames() As String)
        On Error Resume Next

        ' ReDim discards any previous contents, so the caller always gets exactly one element
        ' holding an empty string.
        ReDim sFileNames(0)
        sFileNames(0) = ""


        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    Public Sub GetSheetNames(ByRef sSheetNames() As String)
        On Error Resume Next

        ReDim sSheetNames(0)
        sSheetNames(0) = "内訳書"

        If Err.Number <> 0 Then
            Err.Clear()
        End If

    End Sub

    Public Sub GetDocumentNames(ByRef sDocumentNames(,) As String)
        On Error Resume Next

        ' Only fixed slots are written, so the caller's array must reach index (1, 6); other slots
        ' keep what the caller put there, and an out-of-range write is skipped by On Error Resume
        ' Next.
        sDocumentNames(0, 4) = "内訳表"
        sDocumentNames(0, 6) = "代価表"
        sDocumentNames(1, 6) = "第,号代価表"

        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    Public Sub GetConvertPackageName(ByRef sConvertPackageName As String, ByRef sConvertSpecialName As String)
        On Error Resume Next

        sConvertPackageName = ""
        sConvertSpecialName = ""

        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Writes a single PdfStreamHead record with ReportNo, LineNo and PageNo all -1, and its hName
    ''' repeats the name set at (1, 6) in GetDocumentNames. No return value is assigned, so the
    ''' function returns 0.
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

        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Function

    ''' <summary>
    ''' Returns 0 without reading anything when sSheetName is not 内訳書, because lRet keeps its
    ''' default; otherwise it returns the error number from XlsToMdbUtiwake.
    ''' </summary>
    Public Function XlsToMdb(ByRef xlsBook As C1.C1Excel.C1XLBook, ByRef sSheetName As String) As Integer
        On Error Resume Next
        Dim lRet As Integer


        If sSheetName = "内訳書" Then
            '内訳表読込
            gclsXls.RaiseEventProgress("内訳表を読込中...", "3/4", 10)

            lRet = XlsToMdbUtiwake(xlsBook, "内訳表を読込中...", "3/4", 10, 90)
        End If

        XlsToMdb = lRet

        If Err.Number <> 0 Then
            Call ShowError()
        End If

        If Err.Number <> 0 Then
            Err.Clear()
        End If

    End Function

    ''' <summary>
    ''' Returns Err.Number, so 0 means no error was trapped while reading and storing rows.
    ''' </summary>
    Private Function XlsToMdbUtiwake(ByRef xlsBook As C1.C1Excel.C1XLBook, ByVal sMsg1 As String, ByVal sMsg2 As String, _
                        ByVal lMsgStart As Integer, ByVal lMsgEnd As Integer) As Integer

        On Error Resume Next

        Dim xlsSheet As C1.C1Excel.XLSheet
        Dim i As Integer
        Dim lRowMax As Integer
        Dim sData(41) As String
        Dim lHNo As Integer
        Dim lSNo As Integer
        Dim lDNo As Integer
        Dim sBuf As String
        Dim l As Integer
        Dim lJNameValue As Integer
        Dim bJNameSetting As Boolean

        ' 進捗状況表示
        Call gclsXls.RaiseEventProgress(sMsg1, sMsg2, lMsgStart)

        '-------------------------------------------------
        '   入力エリアを読み込む
        '-------------------------------------------------
        xlsSheet = xlsBook.Sheets("内訳書")

        With xlsSheet
            lRowMax = .Rows.Count

            lHNo = 1
            lSNo = 1
            i = 0
            ' Data starts on the row after the column-1 header cell; if the header is never found,
            ' i ends at lRowMax - 1 and the main loop does not run.
            Do While i < lRowMax - 1
                If .Item(i, 1).Text = "工事区分・工種・種別" Then
                    i = i + 1
                    Exit Do
                End If
                i = i + 1
            Loop
            Do While i < lRowMax - 1
                ' Each row starts from a cleared record whose numeric fields default to "0", so
                ' values from the previous row never carry over.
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

                sBuf = Replace(Replace(ThatsNull(.Item(i, 1).Text), ControlChars.Lf, ""), ControlChars.Cr, "")
                ' An indirect-cost row starts a skip: the scan jumps to the next row beginning
                ' with 【, counts a new section in lHNo and flags it so its first stored row is
                ' marked. If no such row exists, the For loop leaves l at lRowMax and reading
                ' stops.
                If InStr(.Item(i, 1).Text, "・・・間接工事費") > 0 Then
                    For l = i + 1 To lRowMax - 1
                        sBuf = ThatsNull(.Item(l, 1).Text)
                        If sBuf.Length > 0 Then
                            If sBuf.Substring(0, 1) = "【" Then
                                lHNo = lHNo + 1
                                bJNameSetting = True
                                i = l
                                Exit For
                            End If
                        End If
                    Next
                    If l > lRowMax - 1 Then Exit Do
                End If
                ' Prefixes are tested most specific first: eight full-width spaces mark a level-4
                ' detail row, ③, ② and ① after six, five and four full-width spaces mark levels 3
                ' to 1, and ・・・・直接 marks level 0. Each level stores its trimmed text in sData(20 +
                ' level); any other row gets -1 and is not stored.
                If Left(sBuf, Len("　　　　　　　　")) = "　　　　　　　　" Then
                    sData(24) = Trim(sBuf)
                    lJNameValue = 4
                ElseIf Left(sBuf, Len("　　　　　　③")) = "　　　　　　③" Then
                    sData(23) = Trim(sBuf)
                    lJNameValue = 3
                ElseIf Left(sBuf, Len("　　　　　②")) = "　　　　　②" Then
                    sData(22) = Trim(sBuf)
                    lJNameValue = 2
                ElseIf Left(sBuf, Len("　　　　①")) = "　　　　①" Then
                    sData(21) = Trim(sBuf)
                    lJNameValue = 1
                ElseIf Left(sBuf, Len("・・・・直接")) = "・・・・直接" Then
                    sData(20) = Trim(sBuf)
                    lJNameValue = 0
                Else
                    lJNameValue = -1
                End If


                If lJNameValue >= 0 Then
                    ' Levels 0 to 3 are stored with unit 式 and quantity 1. Only level-4 rows read
                    ' name, quantity and unit from columns 2, 3 and 4 and get a running number in
                    ' sData(33), starting at 1 because lDNo starts at 0.
                    If lJNameValue < 4 Then
                        sData(26) = "式"
                        sData(27) = "1"
                    Else
                        sData(25) = Replace(Replace(ThatsNull(.Item(i, 2).Text), ControlChars.Lf, ""), ControlChars.Cr, "")
                        sData(26) = ThatsNull(.Item(i, 4).Text)
                        sData(27) = ThatsNullNum(.Item(i, 3).Text)
                        lDNo = lDNo + 1
                        sData(33) = lDNo
                        sData(34) = 6

                    End If

                    If lJNameValue >= 0 And lJNameValue <= 4 Then
                        ' Only the first stored row after a 【 section change gets sData(19) = "1";
                        ' the flag is then reset so later rows keep "0".
                        If bJNameSetting Then
                            sData(19) = "1"
                            bJNameSetting = False
                        End If
                        Call SaveDBLineData(genumReport.eUtiwake, 1, lSNo, lHNo, sData)

                    End If
                    ' lSNo counts every classified row and is not reset when lHNo advances, so
                    ' line numbers run on across sections.
                    lSNo = lSNo + 1
                End If
                i = i + 1
                ' Progress fires every tenth row, scaled into lMsgStart to lMsgEnd: with lRowMax
                ' 200 and i 99, Int(99 / 200 * 80) + 10 gives 49.
                If (i + 1) Mod 10 = 0 Then
                    Call gclsXls.RaiseEventProgress(sMsg1, sMsg2, Int(i / lRowMax * (lMsgEnd - lMsgStart)) + lMsgStart)
                End If
            Loop
        End With

        xlsSheet = Nothing


        ' The error number is captured before the checks below clear it.
        XlsToMdbUtiwake = Err.Number

        If Err.Number <> 0 Then
            Call ShowError()
        End If

        If Err.Number <> 0 Then
            Err.Clear()
        End If

    End Function
End Class
