Imports System.Net.NetworkInformation
Imports System.Runtime.InteropServices.ComTypes
Imports System.Runtime.CompilerServices
Imports System.Data.SqlClient

Imports System.Runtime.InteropServices
Imports System.Security.Cryptography

Imports C1.Win.C1FlexGrid

Partial Class ClassPdfDef

    ''' <summary>
    ''' 位置での見出し比較
    ''' </summary>
    Private Sub SetMdbStreamTjToMdbStreamHeadDetail(ByRef eReport As EnumReport, ByRef lPageNo As Integer, _
                        ByRef cBaseX() As Decimal, ByRef cBaseY() As Decimal, ByRef bBaseFill() As Boolean, ByRef cPageConDiffH As Decimal, ByRef cPageConDiffB As Decimal, _
                        ByRef cRowHeight As Decimal, ByRef lBasePointCnt As Integer, ByRef lReportNo As Integer, _
                        ByRef vTableValue() As Object, ByRef sTableConText() As String, ByRef cXMin() As Decimal, ByRef cYMin() As Decimal, ByRef bNeedUpdate As Boolean, _
                        ByRef sInArea() As String, ByRef sTableConTextLine() As String, ByRef cTableConTextLineY() As Decimal, ByRef sTableConTextLineWithY() As String _
                        , ByRef targetRow() As DataRow, ByRef targetRowLine() As DataRow)
        Dim sText As String
        Dim cPointX As Decimal, cPointY As Decimal, cTextFontSize As Decimal
        ' eTargetSec(0) holds the head result and eTargetSec(1) the body result for one piece.
        ' lPointX and lPointY hold the piece's position relative to the base of the area it falls
        ' in, and for body pieces lPointY is later reduced to an offset within the piece's row.
        Dim eTargetSec(1) As EnumSection, eSection As EnumSection, lPointX As Decimal
        Dim lPointY As Decimal, lLineNo As Integer
        ' eAreaSection keeps the section of the most recent column that stored a checked area in
        ' sInArea, and staff mode uses it for every column it draws. bHeadSet records that a
        ' head-section piece matched a gdtHead caption.
        Dim eAreaSection As EnumSection, lPrevLineNo As Integer, lPos As Integer, bHeadSet As Boolean
        Dim eCol As EnumCol, bFirstOnPage As Boolean
        ' sWk is reused for several things in turn: the horizontal-line setting, the checked-area
        ' text read after each CalcStack call, the upper-cased column name being matched, and the
        ' formatted cell text.
        Dim sWk As String = "", vVal As Object, lRowIdx As Integer, lColIdx As Integer
        ' sMsg and sCol are only used by the HSTAND handling, for the first 127 bytes and for the
        ' first line of the text.
        Dim cWk As Decimal, bCheck As Boolean, sSplit() As String, sMsg As String
        Dim sCol As String
        ' Any failing statement is skipped and the next one runs, so a bad cell value or a missing
        ' column leaves that field unset instead of stopping the page. The error is cleared at the
        ' end.
        On Error Resume Next
        ' A new instance is created on every call but analyzed only when gbInitValueAnalyzeAsGrid
        ' is set. It is passed to every CalcStack call, and with a row height of -2 it maps a Y
        ' position to a line number.
        Dim iWriteFirstVal As New ClassAnalyzeAsGrid
        Dim dr As DataRow = Nothing
        ' Static, so heading values survive between calls on the same instance. A slot holding
        ' vbNullChar means no value yet. The slots are reset only when cPageConDiffH is 0, so a
        ' call with a nonzero head offset keeps adding to the heading gathered before.
        Static sCols(55) As String

        ' Both start fresh on each call. Body line numbers are at least 1 and head pieces use 0,
        ' so a previous line number of -1 makes the first placed piece always open a new row.
        bFirstOnPage = True
        lPrevLineNo = -1

        ' A zero head offset starts a new heading, so every slot that is read later (ecolMusi to
        ' 53) is set back to the no-value marker.
        If cPageConDiffH = 0 Then
            For eCol = EnumCol.ecolMusi To 53
                sCols(eCol) = vbNullChar
            Next
        End If


        ' Runs before the scan because a row height of -2 takes its line numbers from this
        ' analysis.
        If gbInitValueAnalyzeAsGrid Then
            iWriteFirstVal.PageNo = lPageNo
            iWriteFirstVal.NotTrim = gbInitValueAnalyzeAsGridNotTrim
            iWriteFirstVal.Analyze(targetRow, targetRowLine)
        End If

        ' With no rows, nothing is placed, no heading row is written, and the report number and
        ' base point count stay unchanged. Only the cleanup at the end runs.
        If targetRow IsNot Nothing AndAlso targetRow.Length > 0 Then

            ' Horizontal-line rows are prepared once per call, before placement. The Y correction
            ' and line positions come from the mtJokenValue settings for the body.
            If cRowHeight = -1 Then
                ' The correction is stored in a field of the instance rather than a local, so it
                ' outlives this call. ThatsNullNum turns an empty CalcStack result into a number.
                mcRowAnalyzeHLineHoseiY = ThatsNullNum(CalcStack(mtJokenValue, eReport, EnumSection.esecBodyInfo, EnumCol.ecolRowAnalyzeHLineHoseiY, "", Nothing, 0, 0, 0, 0, "", 0, 0, 0, "", cRowHeight _
                                        , cBaseY(2), "" _
                                        , Nothing, lPageNo, Nothing, ""))

                ' Only the column id, row height, body top (cBaseY(2)) and page number describe
                ' the context here. The remaining arguments are blanks.
                sWk = CalcStack(mtJokenValue, eReport, EnumSection.esecBodyInfo, EnumCol.ecolRowAnalyzeHLineX, "", Nothing, 0, 0, 0, 0, "", 0, 0, 0, "", cRowHeight _
                                        , cBaseY(2), "" _
                                        , Nothing, lPageNo, Nothing, "")
                ' Without a horizontal-line setting the rows are not prepared. The body area's top
                ' cBaseY(2) and bottom cBaseY(3) are passed as the range the lines are read from.
                If ThatsNull(sWk).Length > 0 Then
                    InitRowFromHorizontalLine(sWk, cBaseY(2), cBaseY(3), eReport, lPageNo, targetRowLine)
                End If
            End If


            ' Staff mode records the head and body areas as TEST_BASE rows in gdtTj for checking.
            If gbStaffMode Then
                ' The first TEST_BASE row outlines the head area using corners 0 and 1. It is
                ' added whether or not bBaseFill marks that area as set.
                dr = gdtTj.NewRow
                dr("PageNo") = lPageNo
                dr("ReportId") = eReport
                dr("ObjOrder") = -1
                dr("Operator") = "TEST_BASE"
                dr("Text") = "B"
                dr("X1") = cBaseX(0)
                dr("Y1") = cBaseY(0)
                dr("X2") = cBaseX(1)
                dr("Y2") = cBaseY(1)
                dr("Tfs") = 0

                gdtTj.Rows.Add(dr)

                ' The second TEST_BASE row outlines the body area using corners 2 and 3.
                dr = gdtTj.NewRow
                dr("PageNo") = lPageNo
                dr("ReportId") = eReport
                dr("ObjOrder") = -1
                dr("Operator") = "TEST_BASE"
                dr("Text") = "B"
                dr("X1") = cBaseX(2)
                dr("Y1") = cBaseY(2)
                dr("X2") = cBaseX(3)
                dr("Y2") = cBaseY(3)
                dr("Tfs") = 0

                gdtTj.Rows.Add(dr)
            End If


            ' Each row is one text piece with its page, text, top-left position and font size.
            For lRowIdx = 0 To targetRow.Length - 1
                ' targetRow must be sorted by PageNo ascending, because the scan stops at the
                ' first later page.
                If targetRow(lRowIdx).Item("PageNo") > lPageNo Then Exit For
                ' Rows of earlier pages fall through without being used.
                If targetRow(lRowIdx).Item("PageNo") = lPageNo Then

                    sText = targetRow(lRowIdx).Item("Text")
                    cPointX = targetRow(lRowIdx).Item("X1")
                    cPointY = targetRow(lRowIdx).Item("Y1")
                    cTextFontSize = targetRow(lRowIdx).Item("TFS")

                    ' Empty texts are dropped before any area test, so they never open a line or
                    ' change a column.
                    If Len(sText) > 0 Then
                        eTargetSec(0) = EnumSection.esecNone
                        ' Only bBaseFill(0) and bBaseFill(2) are tested. They gate the head and
                        ' body areas, whose corners are indexes 0–1 and 2–3.
                        If bBaseFill(0) Then
                            If GetInArea(cPointX, cPointY, cBaseX(0), cBaseY(0), cBaseX(1), cBaseY(1)) Then
                                eTargetSec(0) = EnumSection.esecHeadCol
                                ' -999 marks an unset base point, so the raw coordinate is used
                                ' without an offset.
                                If cBaseX(0) = -999 Then
                                    lPointX = cPointX
                                Else
                                    ' Example: a head base X of 100 and a piece at X 130 give
                                    ' lPointX = 30.
                                    lPointX = cPointX - cBaseX(0)
                                End If
                                If cBaseY(0) = -999 Then
                                    lPointY = cPointY
                                Else
                                    lPointY = cPointY - cBaseY(0)
                                End If
                                ' The head offset is added to the relative Y. Staff mode subtracts
                                ' it again before drawing the areas.
                                lPointY = lPointY + cPageConDiffH
                            End If
                        End If
                        eTargetSec(1) = EnumSection.esecNone
                        ' The body test runs even after a head match, so a piece inside both areas
                        ' sets both entries of eTargetSec.
                        If bBaseFill(2) Then
                            If GetInArea(cPointX, cPointY, cBaseX(2), cBaseY(2), cBaseX(3), cBaseY(3)) Then
                                eTargetSec(1) = EnumSection.esecBodyCol
                                If cBaseX(2) = -999 Then
                                    lPointX = cPointX
                                Else
                                    lPointX = cPointX - cBaseX(2)
                                End If
                                If cBaseY(2) = -999 Then
                                    lPointY = cPointY
                                Else
                                    lPointY = cPointY - cBaseY(2)
                                End If
                                lPointY = lPointY + cPageConDiffB
                            End If
                        End If

                        If gbInitValuePreCheckRangeBody = False Then
                            ' When a piece lies in both areas, the heading wins unless
                            ' gbInitValuePreCheckRangeBody is set. The section is then tested as a
                            ' number, so only a nonzero section goes on.
                            eSection = CInt(IIf(eTargetSec(0), eTargetSec(0), eTargetSec(1)))
                        Else
                            eSection = CInt(IIf(eTargetSec(1), eTargetSec(1), eTargetSec(0)))
                        End If

                        If eSection Then
                            Select Case eSection
                                Case EnumSection.esecHeadCol
                                    lLineNo = 0
                                Case EnumSection.esecBodyCol
                                    If cRowHeight > 0 Then
                                        lLineNo = Int(lPointY / cRowHeight)
                                        lPointY = lPointY - (lLineNo * cRowHeight)
                                        lLineNo = lLineNo + 1
                                    ElseIf cRowHeight = -1 Then '水平線
                                        ' lPointY becomes the piece's offset below the top of its
                                        ' horizontal-line row. The line number comes from the
                                        ' absolute page Y.
                                        lPointY = lPointY - GetRowPosYSFromHorizontalLine(cPointY, cBaseY(2), True)
                                        lLineNo = GetRowFromHorizontalLine(cPointY)
                                    ElseIf cRowHeight = -2 Then
                                        ' A result of -1 means the grid analysis found no row for
                                        ' this Y. The jump skips the +1, and the check at the
                                        ' label then drops the piece.
                                        lLineNo = iWriteFirstVal.SetYtoRow(cPointY, True)
                                        If lLineNo = -1 Then
                                            GoTo nx
                                        End If
                                        ' The grid row index is shifted by one so body lines start
                                        ' at 1, matching the fixed-height mode.
                                        lLineNo = lLineNo + 1
                                    End If
                            End Select
nx:
                            ' Only head pieces (0) and body pieces with a found row reach the
                            ' column processing.
                            If lLineNo > -1 Then
                                ' Only the first placed piece of a call starts a new report number
                                ' and base point count, so a page with no placed piece leaves both
                                ' unchanged.
                                If bFirstOnPage = True Then
                                    ' The Nothing passed as the start index converts to 0, so each
                                    ' array is cleared from its first element. The reset loops
                                    ' below reach index 53, so these arrays must have at least
                                    ' that upper bound.
                                    lBasePointCnt = lBasePointCnt + 1 : lReportNo = lReportNo + 1
                                    Array.Clear(vTableValue, Nothing, vTableValue.Length)
                                    Array.Clear(sTableConText, Nothing, sTableConText.Length)
                                    Array.Clear(sTableConTextLine, Nothing, sTableConTextLine.Length)
                                    Array.Clear(sTableConTextLineWithY, Nothing, sTableConTextLineWithY.Length)

                                    ' Array.Clear leaves Nothing. The empty strings are needed
                                    ' because later code concatenates these entries and reads
                                    ' their Length.
                                    For i As Integer = 0 To sTableConText.Length - 1
                                        sTableConText(i) = ""
                                    Next
                                    For i As Integer = 0 To sTableConTextLine.Length - 1
                                        sTableConTextLine(i) = ""
                                        sTableConTextLineWithY(i) = ""
                                    Next
                                    ' -999 is the same unset marker used for base points. For
                                    ' cTableConTextLineY it also means no piece has joined the
                                    ' column's text yet.
                                    For eCol = EnumCol.ecolNone To 53
                                        cXMin(eCol) = -999
                                        cYMin(eCol) = -999
                                        cTableConTextLineY(eCol) = -999
                                    Next
                                    bFirstOnPage = False
                                End If

                                ' On the first placed piece both this block and the first-on-page
                                ' block run. Pieces of one line must therefore come in a row,
                                ' because going back to an earlier line number opens a second row
                                ' for it.
                                If lPrevLineNo <> lLineNo Then

                                    '変わったらHEAD行を書く

                                    Array.Clear(vTableValue, Nothing, vTableValue.Length)
                                    Array.Clear(sTableConText, Nothing, sTableConText.Length)
                                    Array.Clear(sTableConTextLine, Nothing, sTableConTextLine.Length)
                                    Array.Clear(sTableConTextLineWithY, Nothing, sTableConTextLineWithY.Length)

                                    For i As Integer = 0 To sTableConText.Length - 1
                                        sTableConText(i) = ""
                                    Next
                                    For i As Integer = 0 To sTableConTextLine.Length - 1
                                        sTableConTextLine(i) = ""
                                        sTableConTextLineWithY(i) = ""
                                    Next
                                    For eCol = EnumCol.ecolNone To 53
                                        cXMin(eCol) = -999
                                        cYMin(eCol) = -999
                                        cTableConTextLineY(eCol) = -999
                                    Next

                                    ' bNeedUpdate is ByRef and marks a row that was created but
                                    ' not yet added.
                                    If bNeedUpdate Then
                                        If lPrevLineNo > 0 Then
                                            gdtHead.Rows.Add(dr)
                                        End If
                                        bNeedUpdate = False
                                    End If

                                    ' Staff mode draws the areas recorded for the line just closed
                                    ' as TEST_INAREA rows, taking the page offset back out. It
                                    ' then empties sInArea for the next line.
                                    If gbStaffMode Then
                                        ' An area is drawn only if its first corner (X1,Y1), with
                                        ' the offset removed, lies inside the section's base area.
                                        ' sInArea entries are "X1,Y1,X2,Y2" once the prefix is
                                        ' cut.
                                        For eCol = EnumCol.ecolLevel0 To 53
                                            If ThatsNull(sInArea(eCol)).Length > 0 Then

                                                sSplit = Split(sInArea(eCol), ",")

                                                ' cWk stays 0 when eAreaSection is neither head nor
                                                ' body, so no offset is removed.
                                                cWk = 0
                                                If eAreaSection = EnumSection.esecHeadCol Then cWk = cPageConDiffH
                                                If eAreaSection = EnumSection.esecBodyCol Then cWk = cPageConDiffB

                                                bCheck = False
                                                If eAreaSection = EnumSection.esecHeadCol Then
                                                    bCheck = GetInArea(ThatsNullNum(sSplit(0)), ThatsNullNum(sSplit(1)) - cWk, cBaseX(0), cBaseY(0), cBaseX(1), cBaseY(1))
                                                ElseIf eAreaSection = EnumSection.esecBodyCol Then
                                                    bCheck = GetInArea(ThatsNullNum(sSplit(0)), ThatsNullNum(sSplit(1)) - cWk, cBaseX(2), cBaseY(2), cBaseX(3), cBaseY(3))
                                                End If
                                                If bCheck Then
                                                    dr = gdtTj.NewRow
                                                    dr("PageNo") = lPageNo
                                                    dr("ReportId") = eReport
                                                    dr("ObjOrder") = -1
                                                    dr("Operator") = "TEST_INAREA"
                                                    dr("Text") = "B"
                                                    dr("X1") = sSplit(0)
                                                    dr("Y1") = sSplit(1) - cWk
                                                    dr("X2") = sSplit(2)
                                                    dr("Y2") = sSplit(3) - cWk
                                                    dr("Tfs") = 0

                                                    gdtTj.Rows.Add(dr)
                                                End If
                                            End If
                                        Next
                                        ' The Nothing start index converts to 0 here as well. The
                                        ' entries are then set to "" so the Length tests above
                                        ' work on the next line.
                                        Array.Clear(sInArea, Nothing, sInArea.Length)
                                        For i As Integer = 0 To sInArea.Length - 1
                                            sInArea(i) = ""
                                        Next
                                    End If


                                    ' The row is only created here. It is added when the line
                                    ' changes or after the last piece.
                                    dr = gdtHead.NewRow

                                    dr("ReportId") = eReport
                                    ' lReportNo was already raised by the first placed piece of
                                    ' this call, so every row of the page shares that number.
                                    dr("ReportNo") = lReportNo
                                    dr("LineNo") = lLineNo
                                    dr("PageNo") = lPageNo
                                    dr("Musi") = 0
                                    dr("Level3") = ""
                                    dr("hName") = ""
                                    dr("Musi") = 0
                                    dr("BodyDelimiter") = 0
                                    dr("Quantity1") = 0
                                    dr("Quantity2") = 0
                                    dr("Price1") = 0
                                    dr("Price2") = 0
                                    dr("Total1") = 0
                                    dr("Total2") = 0
                                    dr("UserCode") = 0
                                    dr("UserCodeType") = 0
                                    ' Set after the row exists. The add then happens on the next
                                    ' line change or after the scan, and only for line numbers
                                    ' above 0.
                                    bNeedUpdate = True
                                End If

                                ' Every placed piece is offered to each column from ecolMusi to
                                ' 53. CalcStack gets the column's text, value, minimum X/Y and
                                ' line text gathered so far, plus the piece's relative and
                                ' absolute position. A Nothing result leaves that column
                                ' unchanged.
                                For eCol = EnumCol.ecolMusi To 53
                                    vVal = CalcStack(mtJokenValue, eReport, eSection, eCol, sTableConText(eCol), vTableValue(eCol), cXMin(eCol), cYMin(eCol), lPointX, lPointY, sText, cPointX, cPointY, cTextFontSize, sWk _
                                                             , cRowHeight, cBaseY(2), sTableConTextLine(eCol), cTableConTextLineY(eCol), lPageNo, iWriteFirstVal, sTableConTextLineWithY(eCol))

                                    ' A non-empty sWk here is taken as the checked area for this
                                    ' column: X1,Y1,X2,Y2 separated by commas after a
                                    ' two-character prefix. "S," marks coordinates relative to the
                                    ' section base. These are turned into page coordinates, and in
                                    ' body rows the row's top offset is passed along.
                                    If Len(ThatsNull(sWk)) > 0 Then
                                        ' The stored area is overwritten by later pieces, so staff
                                        ' mode draws only the last area of each column per line.
                                        sInArea(eCol) = sWk

                                        ' eAreaSection is shared by all columns, so a later column
                                        ' of the other section changes how every stored area is
                                        ' checked and offset.
                                        eAreaSection = eSection

                                        If Left(ThatsNull(sInArea(eCol)), 2) = "S," Then
                                            sInArea(eCol) = CutLeftStr(sInArea(eCol), 2)

                                            Select Case eSection

                                                Case EnumSection.esecHeadCol
                                                    sInArea(eCol) = GetSoutaiXYToZettaiXY(sInArea(eCol), cBaseX(0), cBaseY(0), 0)
                                                Case EnumSection.esecBodyCol
                                                    If cRowHeight > -1 Then
                                                        sInArea(eCol) = GetSoutaiXYToZettaiXY(sInArea(eCol), cBaseX(2), cBaseY(2), (lLineNo - 1) * cRowHeight)
                                                    Else
                                                        sInArea(eCol) = GetSoutaiXYToZettaiXY(sInArea(eCol), cBaseX(2), cBaseY(2), GetRowPosYSFromHorizontalLine(cPointY, cBaseY(2), True))
                                                    End If
                                            End Select
                                        Else
                                            ' Any other two-character prefix is just cut, and the
                                            ' coordinates are taken as absolute.
                                            sInArea(eCol) = CutLeftStr(sInArea(eCol), 2)
                                        End If
                                    End If

                                    ' Only columns that CalcStack accepted for this piece take its
                                    ' text and write a cell.
                                    If Not IsNothing(vVal) Then
                                        ' Pieces on the same Y as the last one join the same line,
                                        ' while a different Y starts a new line with vbCrLf.
                                        ' sTableConText always joins without a break.
                                        ' sTableConTextLineWithY keeps the "X,Y" of each line's
                                        ' first piece.
                                        If cPointY = cTableConTextLineY(eCol) Or cTableConTextLineY(eCol) = -999 Then
                                            sTableConText(eCol) = sTableConText(eCol) & sText
                                            sTableConTextLine(eCol) = sTableConTextLine(eCol) & sText

                                            If sTableConTextLineWithY(eCol).Length = 0 Then sTableConTextLineWithY(eCol) = ThatsNull(cPointX) & "," & ThatsNull(cPointY)
                                        Else
                                            sTableConText(eCol) = sTableConText(eCol) & sText
                                            sTableConTextLine(eCol) = sTableConTextLine(eCol) & vbCrLf & sText
                                            ' Example: "AB" at Y 100 and then "CD" at Y 112 give
                                            ' sTableConText "AB" & "CD", sTableConTextLine "AB",
                                            ' vbCrLf, "CD", and sTableConTextLineWithY with one
                                            ' "X,Y" entry per line, joined by vbCrLf.
                                            sTableConTextLineWithY(eCol) &= vbCrLf & ThatsNull(cPointX) & "," & ThatsNull(cPointY)
                                        End If
                                        cTableConTextLineY(eCol) = cPointY

                                        ' The latest result is kept and passed back to CalcStack
                                        ' on the column's next piece.
                                        vTableValue(eCol) = vVal

                                        ' The value of sWk written by CalcStack is used up by now,
                                        ' so it is reused for the column's name.
                                        sWk = ColIdToColName(eCol).ToUpperInvariant
                                        ' Columns are matched by caption, ignoring case. Exit For
                                        ' stops at the first match.
                                        For lColIdx = 0 To gdtHead.Columns.Count - 1
                                            ' sWk is overwritten inside the loop. This holds only
                                            ' because Exit For follows every match, so no later
                                            ' caption is compared with the value text.
                                            If gdtHead.Columns(lColIdx).Caption.ToUpperInvariant = sWk Then
                                                ' Double spaces are collapsed and outer spaces
                                                ' trimmed before any line handling.
                                                sWk = DeleteDoubleSpace(ThatsNull(vVal))
                                                sWk = Trim(sWk)

                                                ' Each line is trimmed, and the leading vbCrLf the
                                                ' loop leaves is cut by Mid(sWk, 3).
                                                If gbInitValueNotDeleteCrAfterSpace = False Then
                                                    If InStr(sWk, vbCrLf) > 0 Then
                                                        sSplit = Split(sWk, vbCrLf)

                                                        sWk = ""
                                                        For i As Integer = 0 To UBound(sSplit)
                                                            sWk = sWk & vbCrLf & Trim(sSplit(i))
                                                        Next
                                                        ' Example: "a", vbCrLf, " b" is rebuilt as vbCrLf,
                                                        ' "a", vbCrLf, "b", and Mid from 3 gives "a",
                                                        ' vbCrLf, "b".
                                                        sWk = Mid(sWk, 3)
                                                    End If
                                                End If

                                                ' Only HSTAND gets line and length handling beyond
                                                ' the general byte limit below.
                                                Select Case gdtHead.Columns(lColIdx).Caption.ToUpperInvariant
                                                    ' HSTAND keeps at most one line break. Two or more
                                                    ' breaks, or a first line over 127 bytes, are joined
                                                    ' into one line. A text still over 127 bytes is then
                                                    ' split after byte 127. Example: 150 bytes gives 127
                                                    ' bytes, vbCrLf, then the other 23.
                                                    Case "HSTAND"

                                                        ' Outer spaces and line breaks are removed first, so
                                                        ' a trailing break does not count as a line break.
                                                        sWk = TrimSpCrLf(sWk)
                                                        lPos = InStr(sWk, vbCrLf)

                                                        If lPos > 0 Then
                                                            ' With exactly one break the two lines are kept
                                                            ' unless the first one is over 127 bytes. Any other
                                                            ' count joins them.
                                                            If GetLineCnt(sWk) = 1 Then
                                                                sCol = Left(sWk, lPos - 1)
                                                                If GetLenB(sCol) > 127 Then
                                                                    sWk = DeleteCrLf(sWk)
                                                                End If
                                                            Else
                                                                sWk = DeleteCrLf(sWk)
                                                            End If
                                                        End If
                                                        ' The total is tested again after the line handling,
                                                        ' because a text kept on two lines or joined into
                                                        ' one can still be over 127 bytes.
                                                        If GetLenB(sWk) > 127 Then
                                                            sWk = DeleteCrLf(sWk)

                                                            sMsg = CarefulLeftB(sWk, 127)

                                                            ' Mid counts characters, so the character Len of the
                                                            ' cut part is used to find where the rest starts.
                                                            sWk = sMsg & vbCrLf & Mid(sWk, Len(sMsg) + 1)


                                                        End If
                                                End Select
                                                ' Length limits are checked in bytes with GetLenB,
                                                ' not in characters.
                                                If gdtHead.Columns(lColIdx).DataType Is Type.GetType("System.String") Then
                                                    ' DataColumn.MaxLength is -1 when no limit is set,
                                                    ' so only a positive limit truncates. The limit is
                                                    ' counted in bytes.
                                                    If ThatsNullNum(gdtHead.Columns(lColIdx).MaxLength) > 0 Then
                                                        If GetLenB(sWk) > gdtHead.Columns(lColIdx).MaxLength Then sWk = CarefulLeftB(sWk, gdtHead.Columns(lColIdx).MaxLength)
                                                    End If
                                                    ' A nullable string column takes the text even when
                                                    ' it is empty. A non-nullable one takes it only when
                                                    ' it is non-empty.
                                                    If gdtHead.Columns(lColIdx).AllowDBNull = True Then
                                                        ' Head values go to the static sCols instead of the
                                                        ' row, because the heading row is built after the
                                                        ' scan from sCols.
                                                        If eSection = EnumSection.esecHeadCol Then
                                                            sCols(eCol) = sWk
                                                        Else
                                                            dr(lColIdx) = sWk
                                                        End If
                                                    Else
                                                        If Len(sWk) > 0 Then
                                                            If eSection = EnumSection.esecHeadCol Then
                                                                sCols(eCol) = sWk
                                                            Else
                                                                dr(lColIdx) = sWk
                                                            End If
                                                        Else
                                                            ' Empty Name and Unit values in non-nullable columns
                                                            ' become a full-width space. Other non-nullable
                                                            ' string columns keep the row's default.
                                                            Select Case eCol
                                                                Case EnumCol.ecolName, EnumCol.ecolUnit
                                                                    If eSection = EnumSection.esecHeadCol Then
                                                                        sCols(eCol) = "　"
                                                                    Else
                                                                        dr(lColIdx) = "　"
                                                                    End If
                                                            End Select
                                                        End If
                                                    End If
                                                ElseIf IsNumeric(sWk) Then
                                                    ' Reached only for non-string columns whose text is
                                                    ' numeric. Any other text leaves the default value.
                                                    If eSection = EnumSection.esecHeadCol Then
                                                        ' The numeric text is stored as a string, and
                                                        ' DataRow converts it to the column's type on
                                                        ' assignment.
                                                        sCols(eCol) = sWk
                                                    Else
                                                        dr(lColIdx) = sWk
                                                    End If
                                                End If
                                                ' This is set for any head piece whose column
                                                ' matched a caption, even when its value was dropped
                                                ' as empty or non-numeric, so the heading row is
                                                ' still written.
                                                If eSection = EnumSection.esecHeadCol Then bHeadSet = True
                                                Exit For
                                            End If
                                        Next
                                    End If
                                Next

                                ' Only pieces that got a line number update it, so dropped pieces
                                ' never close a line.
                                lPrevLineNo = lLineNo
                            End If
                        End If

                    End If
                End If
            Next
            ' Adds the row of the last line on the page, which no line change closed.
            If bNeedUpdate Then
                If lPrevLineNo > 0 Then
                    gdtHead.Rows.Add(dr)
                End If
                bNeedUpdate = False
            End If

            ' A nonzero head offset writes the heading even when this call found no head piece,
            ' using the values kept in sCols from earlier calls.
            If (bHeadSet) Or (cPageConDiffH <> 0) Then
                If cPageConDiffH = 0 Then
                    ' lColIdx now counts the heading rows still to write: 0 writes one row for
                    ' lReportNo.
                    lColIdx = 0
                Else
                    ' 1 writes two rows, for lReportNo - 1 and lReportNo. The heading row already
                    ' written for lReportNo - 1 is deleted first and replaced with the merged
                    ' values. Example: with lReportNo 5, the LineNo 0 row of report 4 is deleted,
                    ' then rows for 4 and 5 are added.
                    lColIdx = 1
                    ' Walks backward because Delete on a row that was added and not yet accepted
                    ' takes it out of the collection, which would shift later indexes in a forward
                    ' walk.
                    For lRowIdx = gdtHead.Rows.Count - 1 To 0 Step -1
                        If gdtHead.Rows(lRowIdx).Item("ReportId") = eReport Then
                            If gdtHead.Rows(lRowIdx).Item("LineNo") = 0 Then
                                If gdtHead.Rows(lRowIdx).Item("ReportNo") = lReportNo - 1 Then
                                    gdtHead.Rows(lRowIdx).Delete()
                                End If
                            End If
                        End If
                    Next
                End If
                ' Each pass builds one heading row, and both rows get the same sCols values.
                Do While (lColIdx >= 0)

                    dr = gdtHead.NewRow

                    dr("ReportId") = eReport
                    ' With lColIdx counting down, the earlier report number is written first.
                    dr("ReportNo") = lReportNo - lColIdx
                    dr("LineNo") = 0
                    dr("PageNo") = lPageNo
                    dr("Musi") = 0
                    dr("hName") = ""
                    dr("BodyDelimiter") = 0
                    dr("Quantity1") = 0
                    dr("Quantity2") = 0
                    dr("Price1") = 0
                    dr("Price2") = 0
                    dr("Total1") = 0
                    dr("Total2") = 0
                    dr("UserCode") = 0
                    dr("UserCodeType") = 0

                    ' Slots still holding vbNullChar had no value, so their columns keep the
                    ' defaults above.
                    For eCol = EnumCol.ecolMusi To 53
                        If sCols(eCol) <> vbNullChar Then
                            sWk = ColIdToColName(eCol).ToUpperInvariant
                            ' lRowIdx is reused here as a column index, since the row scan is
                            ' finished.
                            For lRowIdx = 0 To gdtHead.Columns.Count - 1
                                If gdtHead.Columns(lRowIdx).Caption.ToUpperInvariant = sWk Then

                                    Select Case gdtHead.Columns(lRowIdx).Caption.ToUpperInvariant
                                        Case "HSTAND"
                                            ' The HSTAND rules are applied again to the stored
                                            ' value, because head values were saved to sCols
                                            ' before the row existed.
                                            sWk = TrimSpCrLf(sCols(eCol))

                                            If InStr(sWk, vbCrLf) > 0 Then
                                                If GetLineCnt(sWk) = 1 Then
                                                    sCol = Left(sWk, InStr(sWk, vbCrLf) - 1)
                                                    If GetLenB(sCol) > 127 Then
                                                        sWk = DeleteCrLf(sWk)
                                                    End If
                                                Else
                                                    sWk = DeleteCrLf(sWk)
                                                End If
                                            End If
                                            If GetLenB(sWk) > 127 Then
                                                sWk = DeleteCrLf(sWk)

                                                sMsg = CarefulLeftB(sWk, 127)
                                                sWk = sMsg & vbCrLf & Mid(sWk, Len(sMsg) + 1)

                                            End If

                                            If gdtHead.Columns(lRowIdx).MaxLength > 0 Then
                                                If GetLenB(sWk) > gdtHead.Columns(lRowIdx).MaxLength Then sWk = CarefulLeftB(sWk, gdtHead.Columns(lRowIdx).MaxLength)

                                            End If
                                            dr(lRowIdx) = sWk
                                        ' Other columns take the stored text cut to the byte
                                        ' limit. Non-string columns rely on DataRow converting the
                                        ' text on assignment.
                                        Case Else
                                            If gdtHead.Columns(lRowIdx).MaxLength > 0 Then
                                                If GetLenB(sCols(eCol)) > gdtHead.Columns(lRowIdx).MaxLength Then
                                                    dr(lRowIdx) = CarefulLeftB(sCols(eCol), gdtHead.Columns(lRowIdx).MaxLength)
                                                Else
                                                    dr(lRowIdx) = sCols(eCol)
                                                End If
                                            Else
                                                dr(lRowIdx) = sCols(eCol)
                                            End If
                                    End Select

                                    Exit For
                                End If

                            Next
                        End If
                    Next

                    ' Each heading row is added at once, unlike body rows, which wait for a line
                    ' change.
                    gdtHead.Rows.Add(dr)
                    lColIdx = lColIdx - 1
                Loop
            End If

            ' This draws the areas stored for the last line on the page, which no line change
            ' drew.
            If gbStaffMode Then
                For eCol = EnumCol.ecolLevel0 To 53
                    If ThatsNull(sInArea(eCol)).Length > 0 Then

                        sSplit = Split(sInArea(eCol), ",")

                        ' The offset follows the section of the last stored area, as in the
                        ' per-line drawing.
                        cWk = 0
                        If eAreaSection = EnumSection.esecHeadCol Then cWk = cPageConDiffH
                        If eAreaSection = EnumSection.esecBodyCol Then cWk = cPageConDiffB

                        bCheck = False
                        If eAreaSection = EnumSection.esecHeadCol Then
                            bCheck = GetInArea(ThatsNullNum(sSplit(0)), ThatsNullNum(sSplit(1)) - cWk, cBaseX(0), cBaseY(0), cBaseX(1), cBaseY(1))
                        ElseIf eAreaSection = EnumSection.esecBodyCol Then
                            bCheck = GetInArea(ThatsNullNum(sSplit(0)), ThatsNullNum(sSplit(1)) - cWk, cBaseX(2), cBaseY(2), cBaseX(3), cBaseY(3))
                        End If
                        If bCheck Then
                            dr = gdtTj.NewRow
                            dr("PageNo") = lPageNo
                            dr("ReportId") = eReport
                            dr("ObjOrder") = -1
                            dr("Operator") = "TEST_INAREA"
                            dr("Text") = "B"
                            dr("X1") = sSplit(0)
                            dr("Y1") = sSplit(1) - cWk
                            dr("X2") = sSplit(2)
                            dr("Y2") = sSplit(3) - cWk
                            ' Unlike the per-line drawing, Tfs here holds the section of the
                            ' areas.
                            dr("Tfs") = eAreaSection

                            gdtTj.Rows.Add(dr)
                        End If
                    End If
                Next
                ' The areas are emptied so the next call does not draw them again.
                Array.Clear(sInArea, Nothing, sInArea.Length)
                For i As Integer = 0 To sInArea.Length - 1
                    sInArea(i) = ""
                Next
            End If

        End If

        If gbInitValueAnalyzeAsGrid Then
            ' Releasing the analysis object only drops the reference.
            iWriteFirstVal = Nothing
        End If

        ' The last error skipped under Resume Next is cleared so it is not left in Err for the
        ' caller.
        If Err.Number Then Err.Clear()

    End Sub

End Class
