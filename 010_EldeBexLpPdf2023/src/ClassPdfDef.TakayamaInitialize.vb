' Holds setup, teardown and row-rewriting helpers for ClassPdfDef. The constructor fills
' name-to-enum collections and an enum-to-name array for reports, sections and columns, and
' FinalizeClass empties them and clears the condition array. Each SetMdbStreamHeadSpecial routine
' selects one report's rows from gdtHead, ordered by ReportNo then LineNo, and rewrites or deletes
' them in place by moving text between the Level, Temp, hName, hStand and Outline1 columns.
' GetAreaText, GetInArea, GetMinNum and GetMdbPdfStreamTjToPageNoMax read the text rows in gdtTj
' by page number and coordinates, and GetInArea and GetMinNum treat -999 as an unset bound or
' minimum.
Option Strict Off
Option Explicit On

Partial Friend Class ClassPdfDef

    ''' <summary>
    ''' Indexed by EnumIndex. Each collection maps an upper-case name key to its enum value, is
    ''' filled in InitializeClass and is emptied in FinalizeClass.
    ''' </summary>
    Private mcoToId(5) As Collection
    ''' <summary>
    ''' Runs in the opposite direction to the column collection: indexed by EnumCol value, it gives
    ''' the column name.
    ''' </summary>
    Private msColName(55) As String
    ''' <summary>
    ''' The dimensions run report, section, column and stack type, in the order EraseJokenValue
    ''' walks them, giving 17 by 7 by 56 by 8 slots.
    ''' </summary>
    Private mtJokenValue(16, 6, 55, 7) As Object
    Private mnValNumberTemp As Integer = 1

    ''' <summary>
    ''' Folds each 単価表 block of one report into a package. The block's first row becomes a package
    ''' header and the rows that follow are renumbered under a new ReportNo. Every row outside a
    ''' block is deleted, after any TEMP3 memo that starts with a letter A–Z is appended, with a
    ''' line break, to TEMP2 of the row where the latest block began (row 0 of the selection before
    ''' any block). On Error Resume Next skips a failing step instead of stopping the pass, and Err
    ''' is cleared at the end.
    ''' </summary>
    Private Sub SetMdbStreamHeadSpecialYamagataValPackage(ByVal eTargetReport As EnumReport)
        On Error Resume Next
        ' lReportNo counts blocks from 1 and becomes the new ReportNo of every row in the block.
        ' lLineNoStack numbers the rows inside the current block from 0.
        Dim lReportNo As Integer = 0
        Dim lLineNoStack As Integer
        Dim lUserCodeType As Integer

        Dim bTankaHyo As Boolean
        Dim lBodyTankaHyoPageStartRow As Integer
        ' ReportNo > 0 leaves out report-level rows. Ordering by ReportNo then LineNo keeps each
        ' block contiguous, so the block flag can carry from one row to the next.
        Dim drs As DataRow() = gdtHead.Select("ReportId=" & eTargetReport & " AND ReportNo > 0", "ReportNo,LineNo")

        If Not drs Is Nothing AndAlso drs.Length > 0 Then
            '単価表セット
            For lCt As Integer = 0 To drs.Length - 1
                ' A LineNo 0 row only carries data: its UserCodeType is kept for the next package
                ' header, and the row itself is removed.
                If ThatsNullNum(drs(lCt).Item("LineNo")) = 0 Then
                    lUserCodeType = ThatsNullNum(drs(lCt)("UserCodeType"))
                    drs(lCt).Delete()
                Else
                    If ThatsNull(drs(lCt)("Level0")).Trim = "単価表" Then
                        lReportNo += 1
                        lLineNoStack = 0
                        bTankaHyo = True
                        lBodyTankaHyoPageStartRow = lCt
                        Dim sOutline As String = ThatsNull(drs(lCt)("Outline1"))
                        sOutline = sOutline.Replace("　", "").Replace(" ", "")
                        ' Example: "機械構成比：10% 労務構成比：20% 標準単価…" loses its spaces, gets shortened
                        ' labels and has each % turned into a comma, giving "K:10,R:20,標準単価…". The
                        ' cut below then leaves "K:10,R:20".
                        sOutline = sOutline.Replace("機械構成比：", "K:").Replace("労務構成比：", "R:").Replace("材料構成比：", "Z:").Replace("市場単価構成比：", "S:").Replace("%", ",")
                        If sOutline.IndexOf(",標準単価") > -1 Then
                            sOutline = sOutline.Substring(0, sOutline.IndexOf(",標準単価"))
                        End If
                        drs(lCt).Item("Outline1") = sOutline


                    ElseIf ThatsNull(drs(lCt)("hName")).Trim = "積算単価" Then
                        ' An hName of 積算単価 or an hStand of ＊単位当り＊ closes the block. That row, and
                        ' every row after it up to the next 単価表 row, goes to the deletion branch.
                        bTankaHyo = False
                    ElseIf ThatsNull(drs(lCt)("hStand")).Trim = "＊単位当り＊" Then
                        bTankaHyo = False
                    End If

                    If bTankaHyo Then
                        If lLineNoStack = 0 Then
                            drs(lCt)("hName") = ThatsNull(drs(lCt)("Level1"))
                            drs(lCt)("hStand") = ThatsNull(drs(lCt)("Level2"))
                            drs(lCt)("hUnit") = ThatsNull(drs(lCt)("Temp2"))
                            drs(lCt)("Quantity1") = ThatsNullNum(drs(lCt)("Temp1"))
                            drs(lCt)("UserCode") = ThatsNullNum(drs(lCt)("Level3"))
                            drs(lCt)("UserCodeType") = lUserCodeType
                            drs(lCt)("IsPackage") = 1
                        End If

                        ' Every block row gets the block's ReportNo and its position in the block.
                        ' The staging columns are then blanked, so the moved values are not left
                        ' behind in their source columns.
                        drs(lCt)("ReportNo") = lReportNo
                        drs(lCt)("LineNo") = lLineNoStack
                        drs(lCt)("Level0") = ""
                        drs(lCt)("Level1") = ""
                        drs(lCt)("Level2") = ""
                        drs(lCt)("Level3") = ""
                        drs(lCt)("Temp1") = ""
                        drs(lCt)("Temp2") = ""
                        drs(lCt)("Temp3") = ""

                        lLineNoStack = lLineNoStack + 1
                    Else

                        If lBodyTankaHyoPageStartRow > -1 Then
                            '備考文字列をまとめる

                            Dim sBikou As String = ThatsNull(drs(lCt)("TEMP3"))

                            ' Only the first character can match, so a memo is appended at most
                            ' once. For example, TEMP3 "A 備考" adds "A 備考" plus CRLF to TEMP2 of
                            ' the block start row.
                            For lCt_bikou As Integer = Asc("A") To Asc("Z")
                                If sBikou.StartsWith(Chr(lCt_bikou)) Then
                                    With drs(lBodyTankaHyoPageStartRow)
                                        .Item("TEMP2") &= sBikou & vbCrLf
                                    End With
                                End If
                            Next
                        End If

                        ' Delete only changes the row's state. drs still holds the row, and the
                        ' index loop keeps running over the array, not the table.
                        drs(lCt).Delete()
                    End If

                End If

            Next
        End If

        If Err.Number <> 0 Then Err.Clear()

    End Sub


    ''' <summary>
    ''' Handles rows with ReportNo above 0 whose Temp1 holds a value and whose hName is empty. For
    ''' these it moves the Level3 text into hName and blanks Level1 to Level3. Rows with an empty
    ''' Level3 are left as they are. The select takes ReportNo&gt;-1, but the loop skips ReportNo 0
    ''' rows.
    ''' </summary>
    Private Sub SetMdbStreamHeadSpecialTakayamaUtiwake(ByVal eTargetReport As EnumReport)
        On Error Resume Next

        '当ロジックは、単価表などの参照内容となる場合
        'レベル3欄に保存された明細名を欄１に集約

        Dim drs As DataRow()
        drs = gdtHead.Select("ReportId=" & eTargetReport & " AND ReportNo>-1", "ReportNo,LineNo")

        If Not drs Is Nothing AndAlso drs.Length > 0 Then

            For lCtGyo As Integer = 0 To drs.Length - 1
                If drs(lCtGyo)("ReportNo") > 0 Then
                    '期待したシート設定内容のとき

                    If ThatsNull(drs(lCtGyo)("Temp1")) <> "" Then
                        '日付行
                        If ThatsNull(drs(lCtGyo)("hName")) = "" Then
                            If ThatsNull(drs(lCtGyo)("Level3")) <> "" Then
                                drs(lCtGyo)("hName") = ThatsNull(drs(lCtGyo)("Level3"))
                                drs(lCtGyo)("Level1") = ""
                                drs(lCtGyo)("Level2") = ""
                                drs(lCtGyo)("Level3") = ""

                            End If

                        End If

                    End If
                End If

            Next
        End If

        If Err.Number <> 0 Then Err.Clear()

    End Sub

    ''' <summary>
    ''' Handles rows with ReportNo above 0 and a non-empty Temp1 by appending a unit text to
    ''' Outline1: Temp1 when UserCodeType is 0, otherwise Temp2 if it is present. Example: Outline1
    ''' "3" with Temp1 "ヶ月" gives "3 ヶ月".
    ''' </summary>
    Private Sub SetMdbStreamHeadSpecialTakayamaUtiwake2(ByVal eTargetReport As EnumReport)
        On Error Resume Next

        '当ロジックは、単価表などの参照内容となる場合
        '入力書類に内訳の場合、且つ、計上月行となるとき、数量に単位を付加表示

        Dim drs As DataRow()

        drs = gdtHead.Select("ReportId=" & eTargetReport & " AND ReportNo>-1", "ReportNo,LineNo")

        If Not drs Is Nothing AndAlso drs.Length > 0 Then

            For lCtGyo As Integer = 0 To drs.Length - 1
                If drs(lCtGyo)("ReportNo") > 0 Then
                    '期待したシート設定内容のとき

                    If ThatsNull(drs(lCtGyo)("Temp1")) <> "" Then
                        '日付行

                        If ThatsNullNum(drs(lCtGyo)("UserCodeType")) = 0 Then
                            '内訳
                            drs(lCtGyo)("Outline1") = drs(lCtGyo)("Outline1") & " " & ThatsNull(drs(lCtGyo)("Temp1"))
                        Else
                            '単価表（シート枚数行）
                            If ThatsNull(drs(lCtGyo)("Temp2")) <> "" Then
                                '年月の単位行
                                drs(lCtGyo)("Outline1") = drs(lCtGyo)("Outline1") & " " & ThatsNull(drs(lCtGyo)("Temp2"))
                            End If
                        End If
                        ' The trim removes the leading space that the append adds when Outline1
                        ' was empty, so "" plus " ヶ月" ends as "ヶ月".
                        drs(lCtGyo)("Outline1") = ThatsNull(drs(lCtGyo)("Outline1")).Trim

                        ' Temp1 and Temp2 are blanked afterwards. A second call therefore finds no
                        ' Temp1 and changes nothing, and any later pass keyed on Temp1 no longer
                        ' sees these rows.
                        drs(lCtGyo)("Temp1") = ""
                        drs(lCtGyo)("Temp2") = ""
                    End If
                End If

            Next

        End If

        If Err.Number <> 0 Then Err.Clear()

    End Sub

    Private Sub SetMdbStreamHeadSpecialTakayamaHolidayText(ByVal eTargetReport As EnumReport)
        On Error Resume Next

        '当ロジックは、休日対象行の特殊セットです

        Dim drs As DataRow()

        drs = gdtHead.Select("ReportId=" & eTargetReport & " AND ReportNo>-1", "ReportNo,LineNo")

        If Not drs Is Nothing AndAlso drs.Length > 0 Then

            For lCtGyo As Integer = 0 To drs.Length - 1
                If drs(lCtGyo)("ReportNo") > 0 Then
                    '期待したシート設定内容のとき
                    If drs(lCtGyo)("LineNo") = 0 Then
                        '行指定
                        If ThatsNull(drs(lCtGyo)("Temp2")) <> "" Then
                            '休日名称でのセット
                            drs(lCtGyo)("hStand") = (ThatsNull(drs(lCtGyo)("hStand")) & " " & ThatsNull(drs(lCtGyo)("Temp2"))).Trim
                            ' Blanking Temp2 keeps a repeated call from appending the same text
                            ' twice.
                            drs(lCtGyo)("Temp2") = ""
                        End If
                    End If
                End If

            Next
        End If

        If Err.Number <> 0 Then Err.Clear()

    End Sub

    ''' <summary>
    ''' Cache for GetAreaText that maps a hashed page-and-area key to the joined text found there.
    ''' </summary>
    Private areaTexts As New System.Collections.Hashtable()
    ''' <summary>
    ''' Returns the text of every Tj row on the page whose start point X1,Y1 lies inside the area,
    ''' bounds included. The pieces are joined in ascending Y1 order, then X1. Example: page 2 with
    ''' area (100,50)-(300,60) and rows "工事" at (120,55) and "名" at (150,55) gives "工事名". A repeated
    ''' call with the same arguments returns the cached string.
    ''' </summary>
    Private Function GetAreaText(ByVal lCurrentPage As Integer, ByVal cAreaX1 As Decimal, ByVal cAreaY1 As Decimal, ByVal cAreaX2 As Decimal, ByVal cAreaY2 As Decimal) As String

        On Error Resume Next

        Dim sReturn As String = ""

        ' The key is the hash code of the page and the four bounds joined by tabs, not the string
        ' itself.
        Dim nKey As Integer = String.Concat(lCurrentPage.ToString, vbTab,
                          cAreaX1.ToString, vbTab,
                          cAreaY1.ToString, vbTab,
                          cAreaX2.ToString, vbTab,
                          cAreaY2.ToString).GetHashCode
        If areaTexts.ContainsKey(nKey) Then
            sReturn = CStr(areaTexts(nKey))
        Else

            Dim drsTj As DataRow()
            drsTj = gdtTj.Select("PageNo=" & lCurrentPage.ToString & " AND Operator='Tj' AND X1>=" _
                                & cAreaX1.ToString & " AND Y1>=" & cAreaY1.ToString _
                                & " AND X1<=" & cAreaX2.ToString _
                                & " AND Y1<=" & cAreaY2.ToString _
                                , "Y1,X1")
            If Not drsTj Is Nothing AndAlso drsTj.Length > 0 Then
                For lCtGyo As Integer = 0 To drsTj.Length - 1
                    sReturn = sReturn & ThatsNull(drsTj(lCtGyo)("text"))

                Next
            End If

            ' An area with no text is cached as well, so the table query runs only once for each
            ' distinct key.
            areaTexts.Add(nKey, sReturn)
        End If

        If Err.Number <> 0 Then Err.Clear()

        GetAreaText = sReturn

    End Function

    ''' <summary>
    ''' Tests a point against an area with inclusive bounds. Any bound equal to -999 is ignored,
    ''' which leaves that side open. Example: point (10, 40) fails with X2 at 5, whatever X1 is.
    ''' With X1 and X2 both at -999, only the Y bounds decide.
    ''' </summary>
    Private Function GetInArea(ByVal cX1 As Decimal, ByVal cY1 As Decimal,
                               ByVal cAreaX1 As Decimal, ByVal cAreaY1 As Decimal,
                               ByVal cAreaX2 As Decimal, ByVal cAreaY2 As Decimal) As Boolean
        Dim bReturn As Boolean

        bReturn = True

        If cAreaX1 <> -999 Then
            If cX1 < cAreaX1 Then
                bReturn = False
            End If
        End If

        If cAreaX2 <> -999 Then
            If cX1 > cAreaX2 Then
                bReturn = False
            End If
        End If

        If cAreaY1 <> -999 Then
            If cY1 < cAreaY1 Then
                bReturn = False
            End If
        End If

        If cAreaY2 <> -999 Then
            If cY1 > cAreaY2 Then
                bReturn = False
            End If
        End If

        GetInArea = bReturn

    End Function

    ''' <summary>
    ''' An old value of -999 means there is no minimum yet, so the new value is taken. After that
    ''' the smaller of the two wins: (-999, 12) gives 12, then (12, 8) gives 8.
    ''' </summary>
    Private Function GetMinNum(ByVal cOldMin As Decimal, ByVal cNew As Decimal) As Decimal

        On Error Resume Next

        Dim cReturn As Decimal

        If cOldMin = -999 Then
            cReturn = cNew
        ElseIf cOldMin < cNew Then
            cReturn = cOldMin
        Else
            cReturn = cNew
        End If
        GetMinNum = cReturn
        If Err.Number <> 0 Then Err.Clear()

    End Function

    ''' <summary>
    ''' Scans every gdtTj row for its PageNo. Both results start at 1, so the minimum only drops
    ''' below 1, and the maximum only rises above 1, when such page numbers exist. Pages 3 to 7 give
    ''' min 1 and max 7, and an empty table gives 1 and 1.
    ''' </summary>
    Private Sub GetMdbPdfStreamTjToPageNoMax(ByRef lPageNoMin As Integer, ByRef lPageNoMax As Integer)
        lPageNoMin = 1
        lPageNoMax = 1

        For lCt_G As Integer = 0 To gdtTj.Rows.Count - 1
            If lPageNoMin > gdtTj.Rows(lCt_G)("PageNo") Then
                lPageNoMin = gdtTj.Rows(lCt_G)("PageNo")
            End If
            If lPageNoMax < gdtTj.Rows(lCt_G)("PageNo") Then
                lPageNoMax = gdtTj.Rows(lCt_G)("PageNo")
            End If
        Next

    End Sub

    '-------------------------------------------------------------------------------
    '  Constructor/Destructor
    '-------------------------------------------------------------------------------

    Private Sub InitializeClass()
        ' Each Collection key must be unique (keys compare without case), and the constructor has
        ' no error handler. Adding the same name twice would therefore raise an error out of New.
        mcoToId(EnumIndex.eiReport) = New Collection
        With mcoToId(EnumIndex.eiReport)
            .Add(EnumCol.ecolNone, "")
            .Add(EnumReport.erepCover, "HYOUSI")
            .Add(EnumReport.erepKutiwake, "KUTIWAKE")
            .Add(EnumReport.erepUtiwake, "UTIWAKE")
            .Add(EnumReport.erepMeisai, "MEISAI")
            .Add(EnumReport.erepDaika1, "DAIKA1")
            .Add(EnumReport.erepDaika2, "DAIKA2")
            .Add(EnumReport.erepDaika3, "DAIKA3")
            .Add(EnumReport.erepDaika4, "DAIKA4")
            .Add(EnumReport.erepDaika5, "DAIKA5")
            .Add(EnumReport.erepDaika6, "DAIKA6")
            .Add(EnumReport.erepDaika7, "DAIKA7")
            .Add(EnumReport.erepDaika8, "DAIKA8")
            .Add(EnumReport.erepDaika9, "DAIKA9")
            .Add(EnumReport.erepOther, "OTHER")
        End With
        mcoToId(EnumIndex.eiSection) = New Collection
        With mcoToId(EnumIndex.eiSection)
            .Add(EnumCol.ecolNone, "")
            .Add(EnumSection.esecReport, "REPORT")
            .Add(EnumSection.esecHeadInfo, "HEADINFO")
            .Add(EnumSection.esecHeadCol, "HEADCOL")
            .Add(EnumSection.esecBodyInfo, "BODYINFO")
            .Add(EnumSection.esecBodyCol, "BODYCOL")
        End With
        mcoToId(EnumIndex.eiCol) = New Collection
        With mcoToId(EnumIndex.eiCol)
            .Add(EnumCol.ecolNone, "")
            .Add(EnumCol.ecolDocumentName, "DOCUMENTNAME")
            .Add(EnumCol.ecolIsReport, "ISREPORT")
            .Add(EnumCol.ecolIsReportNext, "ISREPORTNEXT")
            .Add(EnumCol.ecolBasePointCntMax, "BASEPOINTCNTMAX")
            .Add(EnumCol.ecolBasePointStart, "BASEPOINTSTART")
            .Add(EnumCol.ecolBasePointEnd, "BASEPOINTEND")
            .Add(EnumCol.ecolBasePageCon, "BASEPAGECON")
            .Add(EnumCol.ecolRowHeight, "ROWHEIGHT")
            .Add(EnumCol.ecolRowAnalyzeHLineX, "ROWANALYZEHLINEX")
            .Add(EnumCol.ecolRowAnalyzeHLineHoseiY, "ROWANALYZEHLINEHOSEIY")
            .Add(EnumCol.ecolUserCodeFormat, "USERCODEFORMAT")
            .Add(EnumCol.ecolUpperStand, "UPPERSTAND")
            .Add(EnumCol.ecolSpecial, "SPECIAL")
            .Add(EnumCol.ecolBodyDelimiter, "BODYDELIMITER")
            .Add(EnumCol.ecolMusi, "MUSI")
            .Add(EnumCol.ecolLevel0, "LEVEL0")
            .Add(EnumCol.ecolLevel1, "LEVEL1")
            .Add(EnumCol.ecolLevel2, "LEVEL2")
            .Add(EnumCol.ecolLevel3, "LEVEL3")
            .Add(EnumCol.ecolName, "HNAME")
            .Add(EnumCol.ecolStand, "HSTAND")
            .Add(EnumCol.ecolUnit, "HUNIT")
            .Add(EnumCol.ecolQuant1, "QUANTITY1")
            .Add(EnumCol.ecolQuant2, "QUANTITY2")
            .Add(EnumCol.ecolPrice1, "PRICE1")
            .Add(EnumCol.ecolPrice2, "PRICE2")
            .Add(EnumCol.ecolTotal1, "TOTAL1")
            .Add(EnumCol.ecolTotal2, "TOTAL2")
            .Add(EnumCol.ecolUserCode, "USERCODE")
            .Add(EnumCol.ecolUserCodeType, "USERCODETYPE")
            .Add(EnumCol.ecolOutline1, "OUTLINE1")
            .Add(EnumCol.ecolKanriCode, "KANRICODE")
            .Add(EnumCol.ecolTemp1, "TEMP1")
            .Add(EnumCol.ecolTemp2, "TEMP2")
            .Add(EnumCol.ecolTemp3, "TEMP3")
            .Add(EnumCol.ecolTemp4, "TEMP4")
            .Add(EnumCol.ecolTemp5, "TEMP5")
            .Add(EnumCol.ecolTemp6, "TEMP6")
            .Add(EnumCol.ecolTemp7, "TEMP7")
            .Add(EnumCol.ecolTemp8, "TEMP8")
            .Add(EnumCol.ecolTemp9, "TEMP9")
            .Add(EnumCol.ecolTemp10, "TEMP10")
            .Add(EnumCol.ecolTemp11, "TEMP11")
            .Add(EnumCol.ecolTemp12, "TEMP12")
            .Add(EnumCol.ecolTemp13, "TEMP13")
            .Add(EnumCol.ecolTemp14, "TEMP14")
            .Add(EnumCol.ecolTemp15, "TEMP15")
            .Add(EnumCol.ecolTemp16, "TEMP16")
            .Add(EnumCol.ecolIsPackage, "ISPACKAGE")
        End With

        msColName(EnumCol.ecolNone) = ""
        msColName(EnumCol.ecolDocumentName) = "DOCUMENTNAME"
        msColName(EnumCol.ecolIsReport) = "ISREPORT"
        msColName(EnumCol.ecolIsReportNext) = "ISREPORTNEXT"
        msColName(EnumCol.ecolAreas) = "AREAS"
        msColName(EnumCol.ecolBasePointCntMax) = "BASEPOINTCNTMAX"
        msColName(EnumCol.ecolBasePointStart) = "BASEPOINTSTART"
        msColName(EnumCol.ecolBasePointEnd) = "BASEPOINTEND"
        msColName(EnumCol.ecolBasePageCon) = "BASEPAGECON"
        msColName(EnumCol.ecolRowHeight) = "ROWHEIGHT"

        msColName(EnumCol.ecolRowAnalyzeHLineX) = "ROWANALYZEHLINEX"
        msColName(EnumCol.ecolRowAnalyzeHLineHoseiY) = "ROWANALYZEHLINEHOSEIY"

        msColName(EnumCol.ecolUserCodeFormat) = "USERCODEFORMAT"

        msColName(EnumCol.ecolUpperStand) = "UPPERSTAND"
        msColName(EnumCol.ecolSpecial) = "SPECIAL"
        msColName(EnumCol.ecolBodyDelimiter) = "BODYDELIMITER"

        msColName(EnumCol.ecolMusi) = "MUSI"
        msColName(EnumCol.ecolLevel0) = "LEVEL0"
        msColName(EnumCol.ecolLevel1) = "LEVEL1"
        msColName(EnumCol.ecolLevel2) = "LEVEL2"
        msColName(EnumCol.ecolLevel3) = "LEVEL3"
        msColName(EnumCol.ecolName) = "HNAME"
        msColName(EnumCol.ecolStand) = "HSTAND"
        msColName(EnumCol.ecolUnit) = "HUNIT"
        msColName(EnumCol.ecolQuant1) = "QUANTITY1"
        msColName(EnumCol.ecolQuant2) = "QUANTITY2"
        msColName(EnumCol.ecolPrice1) = "PRICE1"
        msColName(EnumCol.ecolPrice2) = "PRICE2"
        msColName(EnumCol.ecolTotal1) = "TOTAL1"
        msColName(EnumCol.ecolTotal2) = "TOTAL2"
        msColName(EnumCol.ecolUserCode) = "USERCODE"
        msColName(EnumCol.ecolUserCodeType) = "USERCODETYPE"
        msColName(EnumCol.ecolOutline1) = "OUTLINE1"
        msColName(EnumCol.ecolKanriCode) = "KANRICODE"

        msColName(EnumCol.ecolTemp1) = "TEMP1"
        msColName(EnumCol.ecolTemp2) = "TEMP2"
        msColName(EnumCol.ecolTemp3) = "TEMP3"
        msColName(EnumCol.ecolTemp4) = "TEMP4"
        msColName(EnumCol.ecolTemp5) = "TEMP5"
        msColName(EnumCol.ecolTemp6) = "TEMP6"
        msColName(EnumCol.ecolTemp7) = "TEMP7"
        msColName(EnumCol.ecolTemp8) = "TEMP8"
        msColName(EnumCol.ecolTemp9) = "TEMP9"
        msColName(EnumCol.ecolTemp10) = "TEMP10"
        msColName(EnumCol.ecolTemp11) = "TEMP11"
        msColName(EnumCol.ecolTemp12) = "TEMP12"
        msColName(EnumCol.ecolTemp13) = "TEMP13"
        msColName(EnumCol.ecolTemp14) = "TEMP14"
        msColName(EnumCol.ecolTemp15) = "TEMP15"
        msColName(EnumCol.ecolTemp16) = "TEMP16"

        msColName(EnumCol.ecolIsPackage) = "ISPACKAGE"

    End Sub

    ''' <summary>
    ''' The constructor builds the lookup tables at once, so the collections and msColName are
    ''' filled before any other member of the instance runs.
    ''' </summary>
    Friend Sub New()

        InitializeClass()

    End Sub

    ''' <summary>
    ''' Resets the row-analysis values and clears the condition array. It then empties each lookup
    ''' collection from index 0 to EnumIndex.eiStacks and drops it.
    ''' </summary>
    Private Sub FinalizeClass()

        mcRowFromHorizontalLineX = 0
        mcRowFromHorizontalLineY = Nothing

        EraseJokenValue(mtJokenValue)

        Dim lCt As Integer
        For lCt = 0 To EnumIndex.eiStacks
            ' Slots that hold no collection are skipped.
            If mcoToId(lCt) IsNot Nothing Then
                Do While mcoToId(lCt).Count > 0
                    ' Collection indexes are 1-based, and removing an item shifts those after it.
                    ' Removing by Count takes the last item each time, so no index moves under the
                    ' loop.
                    mcoToId(lCt).Remove(mcoToId(lCt).Count)
                Loop
                mcoToId(lCt) = Nothing
            End If
        Next lCt

    End Sub

    ''' <summary>
    ''' Sets each element inside the enum ranges to Nothing, then Array.Clear resets the whole
    ''' mtJokenValue field across all four dimensions. When the argument is mtJokenValue, as it is
    ''' from FinalizeClass, both steps clear the same array.
    ''' </summary>
    Private Sub EraseJokenValue(ByRef tJokenValue(,,,) As Object)
        Dim eReport As EnumReport
        Dim eSection As EnumSection
        Dim eCol As EnumCol
        Dim nJokenIndex As EnumStackType

        For eReport = EnumReport.erepInfo To EnumReport.erepIsReportIndexMax
            For eSection = EnumSection.esecReport To EnumSection.esecBodyCol
                For eCol = EnumCol.ecolReportColNone To EnumCol.ecolReportColIsPackage
                    For nJokenIndex = EnumStackType.esttJoken To EnumStackType.esttEraseStack
                        tJokenValue(eReport, eSection, eCol, nJokenIndex) = Nothing
                    Next nJokenIndex
                Next eCol
            Next eSection
        Next eReport

        System.Array.Clear(mtJokenValue, 0, mtJokenValue.Length)

    End Sub

End Class
