' Prepares report header rows in the shared gdtHead table for package-style output, and supplies
' helpers used while building the document. GetDocumentName fills a two-row table of report names
' and number formats, then lets settings from mtJokenValue override the built-in defaults. The two
' SetMdbStreamHeadSpecialPackageIbaraki routines rewrite each 施工P header's Outline1 into a
' K:/R:/Z:/S: key:value list and fold the K1–S4 detail quantities into it. They also move flagged
' detail text into the header's TEMP2 and number detail rows of other reports whose UserCode is
' still 0. GetPackageOutlineR1Per reads a list in that same key:value form and may append an R1
' entry taken from the following row. Every routine runs under On Error Resume Next, so a failing
' statement is skipped rather than raised, and the error is cleared before returning.
Option Strict Off
Option Explicit On


Partial Friend Class ClassPdfDef

    '---------------------------------------------------------------------------
    ' 	機能 : ドキュメント名配列を取得する
    '	引数 :  sDocumentName			 ドキュメント名(OutPut)
    '		   
    '	戻値 : 
    '---------------------------------------------------------------------------
    Private Sub GetDocumentName(ByRef sDocumentName(,) As String)

        On Error Resume Next

        Dim erepReport As EnumReport
        Dim sDocName As Object
        Dim sOutpuName As String = ""
        Dim sFormat As String = ""

        ' The array is sized 2 by 16 and indexed by the EnumReport value itself: row 0 holds the
        ' display name and row 1 the format for that report.
        ReDim sDocumentName(1, 15)

        '表紙,表紙以外Ｐｇ表示用
        For erepReport = EnumReport.erepInfo To EnumReport.erepOther
            Select Case erepReport
                Case EnumReport.erepInfo
                    sOutpuName = "情報"
                    ' Each format is a comma-separated pair: a lone comma has two empty parts,
                    ' while the numbered reports below carry a prefix and a suffix, such as 第 and
                    ' 号明細書.
                    sFormat = ","
                Case EnumReport.erepCover
                    sOutpuName = "表紙"
                    sFormat = ","

                Case EnumReport.erepKutiwake
                    sOutpuName = "工種内訳書"
                    sFormat = ","

                Case EnumReport.erepUtiwake
                    sOutpuName = "内訳書"
                    sFormat = ","

                Case EnumReport.erepMeisai
                    sOutpuName = "明細書"
                    sFormat = "第,号明細書"

                Case EnumReport.erepDaika1
                    sOutpuName = "代価表A"
                    sFormat = "第,号代価表"
                Case EnumReport.erepDaika2
                    sOutpuName = "代価表B"
                    sFormat = "第,号代価表"
                Case EnumReport.erepDaika3
                    sOutpuName = "代価表C"
                    sFormat = "第,号代価表"

                Case EnumReport.erepDaika4
                    sOutpuName = "代価表D"
                    sFormat = "第,号代価表"

                Case EnumReport.erepDaika5
                    sOutpuName = "代価表E"
                    sFormat = "第,号代価表"
                Case EnumReport.erepDaika6
                    sOutpuName = "代価表F"
                    sFormat = "第,号代価表"
                Case EnumReport.erepDaika7
                    sOutpuName = "代価表G"
                    sFormat = "第,号代価表"
                Case EnumReport.erepDaika8
                    sOutpuName = "代価表H"
                    sFormat = "第,号代価表"
                Case EnumReport.erepDaika9
                    sOutpuName = "代価表I"
                    sFormat = "第,号代価表"
                Case EnumReport.erepOther
                    sOutpuName = "他書類"
                    sFormat = ","

            End Select
            sDocumentName(0, erepReport) = sOutpuName
            sDocumentName(1, erepReport) = sFormat

        Next

        ' This second pass must follow the defaults loop, because a setting that is Nothing or
        ' empty leaves the built-in entry in place and only a non-empty value replaces it.
        For erepReport = EnumReport.erepInfo To EnumReport.erepOther
            sDocName = CalcStack(mtJokenValue, erepReport, EnumSection.esecReport, EnumCol.ecolDocumentName)
            If Not IsNothing(sDocName) Then
                If Len(ThatsNull(sDocName)) > 0 Then
                    sDocumentName(0, erepReport) = sDocName
                End If
            End If

            sDocName = CalcStack(mtJokenValue, erepReport, EnumSection.esecReport, EnumCol.ecolUserCodeFormat)
            If Not IsNothing(sDocName) Then
                If Len(ThatsNull(sDocName)) > 0 Then
                    sDocumentName(1, erepReport) = sDocName
                End If
            End If
        Next

        ' Any failing statement, such as a CalcStack call, was skipped by On Error Resume Next.
        ' The error is cleared here so it does not reach the caller.
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    '---------------------------------------------------------------------------
    ' 	機能 : アウトラインのR1100%以内なら00を追加()
    '	引数 : sOutline			 アウトライン
    '		   targetRow		 現在処理中のデータテーブル配列
    '		   nCurrentRow		 現在行インデックス
    '	戻値 : アウトライン
    '---------------------------------------------------------------------------
    Private Function GetPackageOutlineR1Per(ByVal sOutline As String, ByVal targetRow() As DataRow, ByVal nCurrentRow As Integer) As String
        On Error Resume Next
        Dim sResult As String = ""

        Dim lK As Decimal
        Dim lR As Decimal
        Dim lR1 As Decimal
        Dim vR As Object
        Dim sR As String

        Dim asTemp() As String
        Dim asItem() As String

        ' A trailing comma yields an empty item that matches no case. An item without a colon
        ' makes asTemp(1) fail, and On Error Resume Next skips that assignment.
        asItem = sOutline.Split(",")
        If asItem.Length > 0 Then

            For ii As Integer = 0 To asItem.Length - 1

                asTemp = Split(asItem(ii), ":")
                Select Case asTemp(0)
                    Case "K"
                        lK = ThatsNullNum(asTemp(1))
                    Case "R"
                        lR = ThatsNullNum(asTemp(1))
                    Case "R1"
                        lR1 = ThatsNullNum(asTemp(1))
                End Select
            Next

            ' Keys absent from the list stay 0. The R1 entry is therefore added only when K is 0
            ' or missing, R is positive and R1 is 0 or missing.
            If lK = 0 AndAlso lR > 0 AndAlso lR1 = 0 Then

                ' The following row is read only when one exists, so on the last row the outline
                ' is returned unchanged.
                If targetRow.Length - 1 >= nCurrentRow + 1 Then
                    With targetRow(nCurrentRow + 1)
                        vR = .Item("Quantity1")
                        sR = ThatsNull(vR)
                        .Item("Quantity1") = vR

                        ' For example, "K:0,R:15,Z:80,S:5," with a next-row Quantity1 of 12
                        ' returns "K:0,R:15,Z:80,S:5,R1:12,". A leading comma is added first only
                        ' if the outline lacked a trailing one.
                        If ThatsNullNum(sR) <> 0 Then
                            If sOutline.EndsWith(",") = False Then
                                sResult = ","
                            End If
                            sResult = sResult & "R1:" & sR & ","
                        End If
                    End With
                End If
            End If

        End If

        If Err.Number <> 0 Then
            Err.Clear()
        End If
        Return sOutline & sResult
    End Function
    '---------------------------------------------------------------------------
    ' 	機能 : 特殊出力（茨城県Ｈ28）選択用の明細書を変換
    '	引数 : eTargetReport	 対象帳票ID（表紙,内訳,明細,代価表）
    '	戻値 : 有
    '---------------------------------------------------------------------------
    Private Sub SetMdbStreamHeadSpecialPackageIbarakiH28(ByVal eTargetReport As EnumReport)
        On Error Resume Next

        Dim lParentLineCount As Integer

        Dim sParentHead As String
        Dim drPakageOutline() As DataRow                          '出力タイトル

        Dim drNewHead() As DataRow

        Dim lSerial As Integer

        ' Sorting by ReportNo and then LineNo puts each LineNo 0 header before its detail lines.
        ' lParentLineCount holds the array index of the current header, or -1 when there is none.
        drNewHead = gdtHead.Select("ReportId=" & eTargetReport, "ReportNo,LineNo")
        If Not drNewHead Is Nothing AndAlso drNewHead.Length > 0 Then
            lParentLineCount = -1
            sParentHead = ""
            For ii As Integer = 0 To drNewHead.Length - 1
                ' Rows with ReportNo 0 or less are skipped entirely and do not reset the current
                ' header.
                If drNewHead(ii)("ReportNo") > 0 Then
                    If drNewHead(ii)("LineNo") = 0 Then
                        lParentLineCount = ii

                        sParentHead = ThatsNull(drNewHead(ii)("Outline1"))
                        If sParentHead.StartsWith("施工P") Then
                            ' For example, "施工P(機10%,労20%,材60%,市10%)" becomes
                            ' "K:10,R:20,Z:60,S:10,", with each replacement consuming one percent
                            ' sign and label.
                            sParentHead = sParentHead.Replace("施工P(機", "K:").Replace("%,労", ",R:").Replace("%,材", ",Z:").Replace("%,市", ",S:").Replace("%)", ",")
                        Else
                            ' A header that does not start with 施工P gets its Outline1 blanked. Its
                            ' detail lines are then ignored until the next header.
                            lParentLineCount = -1
                            sParentHead = ""
                        End If

                        drNewHead(ii)("Outline1") = sParentHead
                    ElseIf lParentLineCount >= 0 Then
                        Select Case ThatsNull(drNewHead(ii)("Outline1"))
                            ' Each K1–S4 detail line appends code:Quantity1 to the header. For
                            ' example, an R1 line with quantity 12 adds "R1:12,".
                            Case "K1", "K2", "K3", "K4", "R1", "R2", "R3", "R4", "Z1", "Z2", "Z3", "Z4", "S1", "S2", "S3", "S4"
                                drNewHead(lParentLineCount)("Outline1") &= ThatsNull(drNewHead(ii)("Outline1")) & ":" & ThatsNull(drNewHead(ii)("Quantity1")) & ","
                        End Select

                        If ThatsNullInt(drNewHead(ii)("Musi"), 0) = mlMUSI_ON_THIS_JYOKEN AndAlso lParentLineCount >= 0 Then
                            Dim sTemp As String
                            sTemp = ThatsNull(drNewHead(ii)("TEMP2"))
                            If sTemp.Length > 0 Then
                                If sTemp.StartsWith("入力名称") Then
                                    sTemp = sTemp.Replace(vbCrLf, ",")
                                    If sTemp.Length > 5 Then
                                        ' "入力名称" is four characters long, so Substring(5) also
                                        ' drops the comma that replaced the first line break. For
                                        ' example, 入力名称, CRLF, A, CRLF, B becomes "A,B". When
                                        ' several flagged lines sit under one header, the last one
                                        ' overwrites TEMP2.
                                        sTemp = sTemp.Substring(5)
                                        drNewHead(lParentLineCount)("TEMP2") = sTemp
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            Next
        End If

        ' In this second step, detail rows of other reports that point at this report through
        ' UserCodeType, and still have UserCode 0, receive consecutive numbers in ReportId,
        ' ReportNo, LineNo order.
        drNewHead = gdtHead.Select("ReportId<>" & eTargetReport & " AND UserCodeType=" & eTargetReport & " AND UserCode=0 AND LineNo>0", "ReportId,ReportNo,LineNo")
        If Not drNewHead Is Nothing AndAlso drNewHead.Length > 0 Then
            ' Numbering continues after the highest UserCode found on header rows with ReportId 6
            ' or 7. For example, a maximum of 12 gives 13, 14 and so on; with no such rows,
            ' numbering starts at 1.
            drPakageOutline = gdtHead.Select("(ReportId=" & 6 & " OR ReportId=" & 7 & ") AND LineNo=0", "ReportNo")
            If Not drPakageOutline Is Nothing AndAlso drPakageOutline.Length > 0 Then
                For ii As Integer = 0 To drPakageOutline.Length - 1
                    If lSerial < ThatsNullInt(drPakageOutline(ii)("UserCode"), 0) Then
                        lSerial = ThatsNullInt(drPakageOutline(ii)("UserCode"), 0)
                    End If
                Next
            End If
            For ii As Integer = 0 To drNewHead.Length - 1
                lSerial += 1
                drNewHead(ii)("UserCode") = lSerial
            Next
        End If

        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub
    '---------------------------------------------------------------------------
    ' 	機能 : 特殊出力（茨城県2021）選択用の明細書を変換
    '	引数 : eTargetReport	 対象帳票ID（表紙,内訳,明細,代価表）
    '	戻値 : 有
    '---------------------------------------------------------------------------
    Private Sub SetMdbStreamHeadSpecialPackageIbaraki2021(ByVal eTargetReport As EnumReport)
        On Error Resume Next

        Dim lParentLineCount As Integer

        Dim sParentHead As String
        Dim drPakageOutline() As DataRow                          '出力タイトル

        Dim drNewHead() As DataRow

        Dim lSerial As Integer

        ' The header pass matches the H28 routine, except for how flagged detail text is folded
        ' into the header's TEMP2.
        drNewHead = gdtHead.Select("ReportId=" & eTargetReport, "ReportNo,LineNo")
        If Not drNewHead Is Nothing AndAlso drNewHead.Length > 0 Then
            lParentLineCount = -1
            sParentHead = ""
            For ii As Integer = 0 To drNewHead.Length - 1
                If drNewHead(ii)("ReportNo") > 0 Then
                    If drNewHead(ii)("LineNo") = 0 Then
                        lParentLineCount = ii

                        sParentHead = ThatsNull(drNewHead(ii)("Outline1"))
                        If sParentHead.StartsWith("施工P") Then
                            sParentHead = sParentHead.Replace("施工P(機", "K:").Replace("%,労", ",R:").Replace("%,材", ",Z:").Replace("%,市", ",S:").Replace("%)", ",")
                        Else
                            lParentLineCount = -1
                            sParentHead = ""
                        End If

                        drNewHead(ii)("Outline1") = sParentHead
                    ElseIf lParentLineCount >= 0 Then
                        Select Case ThatsNull(drNewHead(ii)("Outline1"))
                            Case "K1", "K2", "K3", "K4", "R1", "R2", "R3", "R4", "Z1", "Z2", "Z3", "Z4", "S1", "S2", "S3", "S4"
                                drNewHead(lParentLineCount)("Outline1") &= ThatsNull(drNewHead(ii)("Outline1")) & ":" & ThatsNull(drNewHead(ii)("Quantity1")) & ","
                        End Select

                        If ThatsNullInt(drNewHead(ii)("Musi"), 0) = mlMUSI_ON_THIS_JYOKEN AndAlso lParentLineCount >= 0 Then
                            Dim sTemp As String()
                            Dim sDisplay As String()
                            Dim sTemp2 As String()
                            Dim sTemp3 As String()
                            Dim sTemp4 As String()

                            ' Removing LF and then splitting on CR handles both CRLF and bare CR
                            ' line breaks. Each field becomes an array of lines.
                            sTemp = ThatsNull(drNewHead(ii)("Level0")).Replace(vbLf, "").Split(vbCr)
                            sDisplay = ThatsNull(drNewHead(ii)("Level1")).Replace(vbLf, "").Split(vbCr)
                            sTemp2 = ThatsNull(drNewHead(ii)("Level2")).Replace(vbLf, "").Split(vbCr)
                            sTemp3 = ThatsNull(drNewHead(ii)("Level3")).Replace(vbLf, "").Split(vbCr)
                            sTemp4 = ThatsNull(drNewHead(ii)("TEMP2")).Replace(vbLf, "").Split(vbCr)

                            Dim sResult As String = ""
                            If sTemp.Length > 0 Then
                                Dim nKugiriCounter As Integer = 0
                                Dim nDisplayCounter As Integer = 0
                                Dim nClassCounter As Integer = 0

                                ' Each TEMP2 line is scanned in turn. The three counters consume
                                ' Level0 section keywords, Level1 display texts and Level3 class
                                ' texts strictly in order, and each advances only when its next
                                ' entry occurs as a substring of the line.
                                For jj As Integer = 0 To sTemp4.Length - 1

                                    Dim bKugiriKeyword As Boolean = False
                                    If nKugiriCounter < sTemp.Length AndAlso sTemp4(jj).IndexOf(sTemp(nKugiriCounter)) > -1 Then
                                        sResult &= vbCrLf & sTemp(nKugiriCounter)
                                        nKugiriCounter += 1
                                        bKugiriKeyword = True
                                    End If

                                    If nDisplayCounter < sDisplay.Length AndAlso sTemp4(jj).IndexOf(sDisplay(nDisplayCounter)) > -1 Then
                                        ' The ":" and " " separators are added only when a section
                                        ' keyword matched on the same line; otherwise the text is
                                        ' appended directly. For example, Level0 "A", Level1 "B"
                                        ' and "D", Level3 "C", and TEMP2 lines "A B C" and "D"
                                        ' give "A:B CD".
                                        If bKugiriKeyword Then sResult &= ":"
                                        sResult &= sDisplay(nDisplayCounter)
                                        nDisplayCounter += 1
                                    End If

                                    If nClassCounter < sTemp3.Length AndAlso sTemp4(jj).IndexOf(sTemp3(nClassCounter)) > -1 Then
                                        If bKugiriKeyword Then sResult &= " "
                                        sResult &= sTemp3(nClassCounter)
                                        nClassCounter += 1
                                    End If

                                Next

                                If sResult.Length > 0 Then
                                    ' Substring(2) removes the leading vbCrLf when the result
                                    ' begins with a section keyword.
                                    drNewHead(lParentLineCount)("TEMP2") = If(sResult.StartsWith(vbCrLf), sResult.Substring(2), sResult)
                                Else
                                    drNewHead(lParentLineCount)("TEMP2") = ""
                                End If
                            End If

                        End If

                        ' Every detail line under a 施工P header has its Level fields and Temp2
                        ' cleared once processed, whether flagged or not. The folded text survives
                        ' only on the header row.
                        drNewHead(ii)("Level0") = ""
                        drNewHead(ii)("Level1") = ""
                        drNewHead(ii)("Level2") = ""
                        drNewHead(ii)("Level3") = ""
                        drNewHead(ii)("Temp2") = ""


                    End If
                End If
            Next
        End If

        ' UserCode numbering uses the same rule as the H28 routine, continuing after the highest
        ' code on ReportId 6 or 7 headers.
        drNewHead = gdtHead.Select("ReportId<>" & eTargetReport & " AND UserCodeType=" & eTargetReport & " AND UserCode=0 AND LineNo>0", "ReportId,ReportNo,LineNo")
        If Not drNewHead Is Nothing AndAlso drNewHead.Length > 0 Then
            drPakageOutline = gdtHead.Select("(ReportId=" & 6 & " OR ReportId=" & 7 & ") AND LineNo=0", "ReportNo")
            If Not drPakageOutline Is Nothing AndAlso drPakageOutline.Length > 0 Then
                For ii As Integer = 0 To drPakageOutline.Length - 1
                    If lSerial < ThatsNullInt(drPakageOutline(ii)("UserCode"), 0) Then
                        lSerial = ThatsNullInt(drPakageOutline(ii)("UserCode"), 0)
                    End If
                Next
            End If
            For ii As Integer = 0 To drNewHead.Length - 1
                lSerial += 1
                drNewHead(ii)("UserCode") = lSerial
            Next
        End If

        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub
End Class
