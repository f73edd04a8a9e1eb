''' <summary>
''' Converts the 本工事費表 worksheet into report line records in the same way as
''' BreakdownSheetConverter, but reads indentation made of half-width spaces. The Get procedures
''' report the fixed sheet and document names, XlsToMdbInitType only clears errors, and XlsToMdb
''' calls XlsToMdbUtiwake only for the matching sheet name. XlsToMdbUtiwake reads rows from index 2
''' up to the direct-cost total row, classifies each by indentation depth and stores each non-blank
''' row through SaveDBLineData, raising progress events as it goes.
''' </summary>
Public Class MainCostSheetConverter

    Public Sub GetFileNames(ByRef sFileNames() As String)
        On Error Resume Next

        ReDim sFileNames(0)
        sFileNames(0) = ""


        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    Public Sub GetSheetNames(ByRef sSheetNames() As String)
        On Error Resume Next

        ReDim sSheetNames(0)
        sSheetNames(0) = "本工事費表"
        If Err.Number <> 0 Then
            Err.Clear()
        End If

    End Sub

    Public Sub GetDocumentNames(ByRef sDocumentNames(,) As String)
        On Error Resume Next

        ' Only slot (0, 4) is written, so the array must reach that index; other slots are left as
        ' the caller set them.
        sDocumentNames(0, 4) = "本工事費表"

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
    ''' Writes no header record and returns 0.
    ''' </summary>
    Public Function XlsToMdbInitType() As Integer
        On Error Resume Next

        If Err.Number <> 0 Then
            Err.Clear()
        End If

    End Function

    Public Function XlsToMdb(ByRef xlsBook As C1.C1Excel.C1XLBook, ByRef sSheetName As String) As Integer
        On Error Resume Next
        Dim lRet As Integer


        ' Any other sheet name leaves lRet at 0, so nothing is read and 0 is returned.
        If sSheetName = "本工事費表" Then
            lRet = XlsToMdbUtiwake(xlsBook, "内訳表を読込中...", "3/4", 10, 90)
        End If

        XlsToMdb = lRet

        If Err.Number <> 0 Then
            Call ShowError()
            Err.Clear()
        End If

    End Function

    Private Function XlsToMdbUtiwake(ByRef xlsBook As C1.C1Excel.C1XLBook, ByVal sMsg1 As String, ByVal sMsg2 As String, _
                        ByVal lMsgStart As Integer, ByVal lMsgEnd As Integer) As Integer

        On Error Resume Next

        Dim xlsSheet As C1.C1Excel.XLSheet
        Dim i As Integer
        Dim lRowMax As Integer
        Dim sData(41) As String
        Dim lHNo As Integer
        Dim lDNo As Integer
        Dim sBuf As String
        Dim lJNameValue As Integer

        Dim j As Integer
        Dim bJStart As Boolean
        Dim bFirstD As Boolean

        ' 進捗状況表示
        Call gclsXls.RaiseEventProgress(sMsg1, sMsg2, lMsgStart)

        '-------------------------------------------------
        '   入力エリアを読み込む
        '-------------------------------------------------
        xlsSheet = xlsBook.Sheets("本工事費表")

        Dim bJStart2 As Boolean

        With xlsSheet
            lRowMax = .Rows.Count

            lHNo = 1
            lDNo = 1
            ' All rows share section number 1, and lDNo starts at 1 so that it always equals i -
            ' 1.
            i = 2
            bJStart2 = True
            bFirstD = True
            Do While i < lRowMax
                ' Once column 2 contains 直接工事費計, bJStart2 stays False, so that row and every later
                ' row are not stored, while the loop still runs to the last row for progress.
                If InStr(ThatsNull(.Item(i, 2).Value), "直接工事費計") > 0 Then
                    bJStart2 = False
                End If
                If bJStart2 Then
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

                    lJNameValue = -1
                    sBuf = ThatsNull(.Item(i, 2).Value)

                    ' Indentation is tested deepest first because eight spaces also start with
                    ' six, four and two: 8 gives level 4, 6 gives 3, 4 gives 2, 2 gives 1, fewer
                    ' gives 0. For example "    X" with four spaces is level 2, and its trimmed
                    ' text goes to sData(22).
                    If sBuf.StartsWith("        ") Then
                        lJNameValue = 4
                    ElseIf sBuf.StartsWith("      ") Then
                        lJNameValue = 3
                    ElseIf sBuf.StartsWith("    ") Then
                        lJNameValue = 2
                    ElseIf sBuf.StartsWith("  ") Then
                        lJNameValue = 1
                    Else
                        lJNameValue = 0
                    End If

                    Select Case lJNameValue
                        Case 0
                            sData(20) = Trim(sBuf)
                        Case 1
                            sData(21) = Trim(sBuf)
                        Case 2
                            sData(22) = Trim(sBuf)
                        Case 3
                            sData(23) = Trim(sBuf)
                        Case 4
                            sData(24) = Trim(sBuf)
                        Case Else
                            sData(24) = ""
                    End Select

                    ' Every level reads its own name, unit and quantity from columns 3, 5 and 4,
                    ' plus columns 6 and 8 into sData(29) and sData(35).
                    sData(25) = Trim(.Item(i, 3).Text)
                    sData(26) = Trim(.Item(i, 5).Text)
                    sData(27) = ThatsNull(.Item(i, 4).Value).ToString
                    sData(29) = ThatsNull(.Item(i, 6).Value).ToString
                    sData(35) = Trim(ThatsNull(.Item(i, 8).Value))

                    If lJNameValue >= 0 AndAlso lJNameValue <= 4 Then
                        ' j stops at the first non-empty level text; j reaching 5 means column 2
                        ' was blank after trimming, and such rows are not stored.
                        For j = 0 To 4
                            If Len(sData(20 + j)) > 0 Then Exit For
                        Next
                        If j <= 4 Then
                            ' Only the first stored row on the sheet gets sData(19) = "1".
                            If bFirstD Then
                                sData(19) = "1"
                                bFirstD = False
                            End If
                            Call SaveDBLineData(genumReport.eUtiwake, 1, lDNo, lHNo, sData)
                        End If
                    End If
                End If
                ' lDNo advances for skipped rows too, so a row stored from index 5 carries line
                ' number 4 and blank rows leave gaps.
                lDNo = lDNo + 1
                i = i + 1
                ' Progress fires when the advanced i is a multiple of 10: with lRowMax 200 and i
                ' 100, Int(100 / 200 * 80) + 10 gives 50.
                If (i) Mod 10 = 0 Then
                    Call gclsXls.RaiseEventProgress(sMsg1, sMsg2, Int(i / lRowMax * (lMsgEnd - lMsgStart)) + lMsgStart)
                End If

                If bJStart Then
                    bJStart2 = True
                    bJStart = False
                End If
            Loop
        End With

        xlsSheet = Nothing


        ' The error number is captured before the check below clears it.
        XlsToMdbUtiwake = Err.Number

        If Err.Number <> 0 Then
            Call ShowError()
            Err.Clear()
        End If

    End Function

End Class
