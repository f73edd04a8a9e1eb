' Evaluates one expression given as a 2-D token array in postfix order and returns the single
' value it produces. Row 0 of each column names the token kind and row 1 holds its text. Operand
' tokens push a value onto the local stack vStack, taken from literals, named constants or the
' current text item's position and text. PROC tokens replace the top values with their result.
' INAREA also writes back through the ByRef cXMin, cYMin and sInArea, and comma-separated NUM
' lists are evaluated through a recursive call.
Option Strict Off
Option Explicit On

Partial Friend Class ClassPdfDef

    ''' <summary>
    ''' Column j of vStackValue is one token: vStackValue(0, j) is its kind and vStackValue(1, j)
    ''' its text. Columns 0 through UBound(vStackValue, 2) - 1 are read in order. After the last
    ''' one, exactly one value should remain on the stack, and that value is returned. The inner
    ''' recursive call passes a literal "" for sInArea, so it cannot overwrite the caller's area
    ''' record.
    ''' </summary>
    Private Function CalcStackSub(ByRef vStackValue As Object, ByRef sConText As String, ByRef vConValue As Object, ByRef cXMin As Decimal, ByRef cYMin As Decimal, ByRef cX1S As Decimal, ByRef cY1S As Decimal, ByRef sText As String, ByRef cX1 As Decimal, ByRef cY1 As Decimal, ByRef cTfs As Decimal, ByRef sInArea As String, ByVal cRowHeight As Decimal, ByVal cBaseY1 As Decimal, ByRef sConTextLine As String, ByRef cConTextLineY As Decimal, ByRef lCurrentPage As Integer, ByRef clsMatrix As ClassAnalyzeAsGrid, ByRef sConTextLineWithY As String) As Object
        ' Records whether the most recent X/Y VALUE token was a start coordinate (XS, YS) or a
        ' plain one (XZ, YZ). INAREA reads it to choose the "S" or "Z" prefix of sInArea. It
        ' starts False, so with no such token the prefix is "Z".
        Dim bSFlg As Boolean
        Dim i As Integer, j As Integer
        Dim k As Integer
        Dim v As Object
        ' Number of values currently on the stack, which is also the index of the next free slot.
        ' The top value is always vStack(lStackPoint - 1).
        Dim lStackPoint As Integer
        Dim vStack() As Object
        Dim sLeft As String, sRight As String
        Dim sSubs() As String

        ' Failures such as a wrong operand type, an out-of-range stack index or a bad split index
        ' do not stop evaluation. The next token is processed, and the recorded error is reported
        ' once by ShowError after the loop.
        On Error Resume Next
        sLeft = ""
        sRight = ""
        ' sInArea is cleared on each call, so it describes only an INAREA operator evaluated in
        ' this expression, the last one if there are several.
        sInArea = ""
        lStackPoint = 0
        ' One slot per token column is enough, because no operator leaves more values than it
        ' consumed tokens. Only a comma-separated NUM list pushes several values, and it enlarges
        ' the array itself.
        ReDim vStack(UBound(vStackValue, 2))

        For j = 0 To UBound(vStackValue, 2) - 1
            Select Case vStackValue(0, j)
                Case "NUM"
                    ' A NUM token whose text holds commas becomes several stack values, one per
                    ' piece. For example "1,2,3" pushes 1, 2 and 3 in that order.
                    If InStr(vStackValue(1, j), ",") Then
                        'カンマ区切り複数要素の場合
                        sSubs = Split(CType(vStackValue(1, j), String), ",")
                        ' The NUM column already owns one slot, so the array grows by the piece
                        ' count minus one. Three pieces add two slots.
                        ReDim Preserve vStack(UBound(vStack, 1) + sSubs.Length - 1)
                        For i = 0 To sSubs.GetUpperBound(0)
                            If IsNumeric(sSubs(i)) Then
                                vStack(lStackPoint) = ThatsNullNum(sSubs(i))
                            Else
                                ' A piece that is not numeric is evaluated by a recursive call,
                                ' which gets the same context arguments but an empty sInArea.
                                vStack(lStackPoint) = CalcStackSub(sSubs(i), sConText, vConValue, cXMin, cYMin, cX1S, cY1S, sText, cX1, cY1, cTfs, "", cRowHeight, cBaseY1, sConTextLine, cConTextLineY, lCurrentPage, clsMatrix, sConTextLineWithY)
                            End If
                            lStackPoint = lStackPoint + 1
                        Next
                        sSubs = Nothing
                    Else
                        'カンマ区切り単一要素の場合
                        vStack(lStackPoint) = ThatsNullNum(vStackValue(1, j))
                        lStackPoint = lStackPoint + 1
                    End If
                Case "STR"
                    ' STR text carries one enclosing character at each end, and the Mid call on
                    ' the next line drops them. A 5-character token keeps its middle 3 characters.
                    vStack(lStackPoint) = ThatsNull(vStackValue(1, j))
                    vStack(lStackPoint) = Mid(CStr(vStack(lStackPoint)), 2, Len(vStack(lStackPoint)) - 2)
                    lStackPoint = lStackPoint + 1

                Case "CONST"
                    ' SplitStackValue divides the constant's text into sLeft, the group (REP,
                    ' MUSI, SPECIAL, C, BODYDELIMITER), and sRight, the member within that group.
                    SplitStackValue(CStr(vStackValue(1, j)), sLeft, sRight)
                    Select Case sLeft
                        Case "REP"
                            vStack(lStackPoint) = CInt(mcoToId(EnumIndex.eiReport)(sRight))
                        Case "MUSI"
                            Select Case sRight
                                Case "NONE"
                                    vStack(lStackPoint) = EnumMusi.emusiNone
                                Case "ONTHIS"
                                    vStack(lStackPoint) = EnumMusi.emusiOnThis
                                Case "ONUNDER"
                                    vStack(lStackPoint) = EnumMusi.emusiOnUnder
                                Case "ONTHISUNDER"
                                    ' The combined MUSI names push the bitwise Or of two EnumMusi
                                    ' flags, so a single value carries both the "this" and "under"
                                    ' settings.
                                    vStack(lStackPoint) = EnumMusi.emusiOnThis Or EnumMusi.emusiOnUnder
                                Case "OFFTHIS"
                                    vStack(lStackPoint) = EnumMusi.emusiOffThis
                                Case "OFFUNDER"
                                    vStack(lStackPoint) = EnumMusi.emusiOffUnder
                                Case "OFFTHISUNDER"
                                    vStack(lStackPoint) = EnumMusi.emusiOffThis Or EnumMusi.emusiOffUnder
                                Case "ONTHISFIRST"
                                    vStack(lStackPoint) = mlMUSI_ON_THIS_FIRST
                                Case "ONTHISJYOKEN"
                                    vStack(lStackPoint) = mlMUSI_ON_THIS_JYOKEN
                                Case Else
                                    Call ShowError()
                            End Select
                        Case "SPECIAL"
                            vStack(lStackPoint) = sRight
                        Case "C"
                            Select Case sRight
                                Case "CRLF"
                                    vStack(lStackPoint) = vbCrLf
                                Case "KANMA"
                                    vStack(lStackPoint) = ","
                                Case "TAB"
                                    vStack(lStackPoint) = vbTab
                                Case "SPACE"
                                    vStack(lStackPoint) = " "
                                Case "EMPTY"
                                    ' C.EMPTY pushes Nothing rather than a string, so later
                                    ' comparisons and concatenations see it through late binding.
                                    vStack(lStackPoint) = Nothing
                                Case Else
                                    Call ShowError()
                            End Select
                        Case "BODYDELIMITER"
                            Select Case sRight
                                Case "HEADTOP"
                                    vStack(lStackPoint) = EnumBodyDelimiter.eBODYDELIMITER_HEADTOP
                                Case "HEADEND"
                                    vStack(lStackPoint) = EnumBodyDelimiter.eBODYDELIMITER_HEADEND
                                Case "HEADTOPTHIS"
                                    vStack(lStackPoint) = EnumBodyDelimiter.eBODYDELIMITER_HEADTOPTHIS
                                Case "HEADENDNEXT"
                                    vStack(lStackPoint) = EnumBodyDelimiter.eBODYDELIMITER_HEADENDNEXT
                                Case "NONE"
                                    ' BODYDELIMITER.NONE pushes the plain number 0, not an
                                    ' EnumBodyDelimiter member.
                                    vStack(lStackPoint) = 0
                                Case Else
                                    Call ShowError()
                            End Select
                        Case Else
                            Call ShowError()
                    End Select
                    ' The pointer advances even after ShowError for an unknown constant, so the
                    ' slot still counts as one operand and later operators keep their positions.
                    lStackPoint = lStackPoint + 1

                ' CType to Boolean accepts the token text, for example "True" or "False". Text
                ' that does not convert raises an error that is handled at the end of the method.
                Case "BOOL"
                    vStack(lStackPoint) = CType(vStackValue(1, j), Boolean)
                    lStackPoint = lStackPoint + 1

                Case "VALUE"
                    Select Case vStackValue(1, j)
                        Case "TEXTCON"
                            ' TEXTCON yields the accumulated context text with the current item's
                            ' text appended directly, with no separator.
                            vStack(lStackPoint) = sConText & sText
                        Case "TEXTCONLINE"
                            ' A cConTextLineY of -999 means no context line has been recorded. In
                            ' that case, or when the current item has the same Y, the text joins
                            ' the same line. A different Y inserts a CR LF first.
                            If cY1 = cConTextLineY Or cConTextLineY = -999 Then
                                vStack(lStackPoint) = sConTextLine & sText
                            Else
                                vStack(lStackPoint) = sConTextLine & vbCrLf & sText
                            End If
                        Case "TEXTCONLINEWITHY"
                            ' TEXTCONLINEWITHY appends a new line holding the current item's X and
                            ' Y joined by a comma, for example "...", CR LF, "120,45".
                            vStack(lStackPoint) = sConTextLineWithY & vbCrLf & ThatsNull(cX1) & "," & ThatsNull(cY1)
                        Case "VALUECON"
                            vStack(lStackPoint) = vConValue
                        ' Pushing XZ/XS/YZ/YS also sets bSFlg, so an INAREA later in the same
                        ' expression labels its record by the kind of coordinate last pushed.
                        Case "XZ"
                            vStack(lStackPoint) = cX1
                            bSFlg = False
                        Case "XS"
                            vStack(lStackPoint) = cX1S
                            bSFlg = True
                        Case "YZ"
                            vStack(lStackPoint) = cY1
                            bSFlg = False
                        Case "YS"
                            vStack(lStackPoint) = cY1S
                            bSFlg = True
                        Case "XMIN"
                            vStack(lStackPoint) = cXMin
                        Case "YMIN"
                            vStack(lStackPoint) = cYMin
                        Case "TEXT"
                            vStack(lStackPoint) = sText
                        Case "TFS"
                            vStack(lStackPoint) = cTfs
                        Case "ROWHEIGHT"
                            ' A negative cRowHeight means none was supplied. The height is then
                            ' derived from the current Y and cBaseY1 by
                            ' GetRowHeightFromHorizontalLine.
                            If cRowHeight > -1 Then
                                vStack(lStackPoint) = cRowHeight
                            Else
                                vStack(lStackPoint) = GetRowHeightFromHorizontalLine(cY1, cBaseY1)
                            End If
                        ' The range is a string comparison, so any text sorting between LINE0X and
                        ' LINE9Y matches, including longer forms such as LINE999Y.
                        Case "LINE0X" To "LINE9Y"
                            'LINE0X-LINE9Y
                            If vStackValue(1, j) = "LINE1X" Then
                                vStack(lStackPoint) = mcRowFromHorizontalLineX
                            Else
                                ' Only LINE1X reads mcRowFromHorizontalLineX. Every other token in
                                ' the range, whether its suffix is X or Y, indexes
                                ' mcRowFromHorizontalLineY with k - 1. A k of 3 reads element 2,
                                ' and a k of 999 reads the last element.
                                k = CInt(Val(CutLeftStr(CStr(vStackValue(1, j)), 4)))
                                If k <> 999 Then
                                    vStack(lStackPoint) = mcRowFromHorizontalLineY(k - 1)
                                Else
                                    vStack(lStackPoint) = mcRowFromHorizontalLineY(UBound(mcRowFromHorizontalLineY))
                                End If
                            End If
                        Case "PAGENUMBER"
                            vStack(lStackPoint) = lCurrentPage
                        Case "GETBEFOREPAGEREPORTID"
                            vStack(lStackPoint) = mePreviousReportId


                        Case Else   '変数（KeyTerm)
                            ' Any other VALUE text is a variable term, split into a group name in
                            ' sLeft and its argument in sRight.
                            SplitStackValue(CStr(vStackValue(1, j)), sLeft, sRight)
                            Select Case sLeft
                                Case "MATRIXCOL"
                                    ' MATRIXCOL converts its argument to a number and asks
                                    ' clsMatrix for that column's data. MATRIXCOLRANGE passes the
                                    ' argument text unchanged to GetColDataRange.
                                    vStack(lStackPoint) = clsMatrix.GetColData(ThatsNullNum(sRight))
                                Case "MATRIXCOLRANGE"
                                    vStack(lStackPoint) = clsMatrix.GetColDataRange(sRight)

                                Case "REPORTID"
                                    Select Case sRight
                                        Case "COVER"
                                            vStack(lStackPoint) = EnumReport.erepCover
                                        Case "KUTIWAKE"
                                            vStack(lStackPoint) = EnumReport.erepKutiwake
                                        Case "UTIWAKE"
                                            vStack(lStackPoint) = EnumReport.erepUtiwake
                                        Case "MEISAI"
                                            vStack(lStackPoint) = EnumReport.erepMeisai
                                        Case "DAIKA1"
                                            vStack(lStackPoint) = EnumReport.erepDaika1
                                        Case "DAIKA2"
                                            vStack(lStackPoint) = EnumReport.erepDaika2
                                        Case "DAIKA3"
                                            vStack(lStackPoint) = EnumReport.erepDaika3
                                        Case "DAIKA4"
                                            vStack(lStackPoint) = EnumReport.erepDaika4
                                        Case "DAIKA5"
                                            vStack(lStackPoint) = EnumReport.erepDaika5
                                        Case "DAIKA6"
                                            vStack(lStackPoint) = EnumReport.erepDaika6
                                        Case "DAIKA7"
                                            vStack(lStackPoint) = EnumReport.erepDaika7
                                        Case "DAIKA8"
                                            vStack(lStackPoint) = EnumReport.erepDaika8
                                        Case "DAIKA9"
                                            vStack(lStackPoint) = EnumReport.erepDaika9
                                        Case Else
                                            ' An unrecognised report name yields erepNone instead
                                            ' of calling ShowError, so a comparison against it
                                            ' simply evaluates to False.
                                            vStack(lStackPoint) = EnumReport.erepNone
                                    End Select

                                Case Else
                                    '変数ではない
                                    Call ShowError()
                            End Select
                    End Select
                    ' Shared by every VALUE branch: each VALUE token adds exactly one stack slot,
                    ' including the ShowError case.
                    lStackPoint = lStackPoint + 1

                Case "PROC"
                    Select Case vStackValue(1, j)
                        ' Binary operators combine vStack(lStackPoint - 2), the left operand, with
                        ' vStack(lStackPoint - 1), the right operand. The result goes into the
                        ' left slot and one slot is popped. Tokens NUM 7, NUM 5, PROC "-" leave 2.
                        ' With fewer than two values on the stack, the negative index raises an
                        ' error that is reported at the end.
                        Case "AND"
                            vStack(lStackPoint - 2) = vStack(lStackPoint - 2) And vStack(lStackPoint - 1)
                            lStackPoint = lStackPoint - 1
                        Case "OR"
                            vStack(lStackPoint - 2) = vStack(lStackPoint - 2) Or vStack(lStackPoint - 1)
                            lStackPoint = lStackPoint - 1
                        Case "NOT"
                            ' Unary operators such as NOT rewrite the top slot in place and leave
                            ' the stack depth unchanged.
                            vStack(lStackPoint - 1) = Not vStack(lStackPoint - 1)
                        Case "="
                            ' Operands are Object values compared with late binding under Option
                            ' Strict Off, so mixed string and number operands follow VB's runtime
                            ' conversion rules.
                            vStack(lStackPoint - 2) = (vStack(lStackPoint - 2) = vStack(lStackPoint - 1))
                            lStackPoint = lStackPoint - 1
                        Case "<>"
                            vStack(lStackPoint - 2) = (vStack(lStackPoint - 2) <> vStack(lStackPoint - 1))
                            lStackPoint = lStackPoint - 1
                        Case "<"
                            vStack(lStackPoint - 2) = (vStack(lStackPoint - 2) < vStack(lStackPoint - 1))
                            lStackPoint = lStackPoint - 1
                        Case "<="
                            vStack(lStackPoint - 2) = (vStack(lStackPoint - 2) <= vStack(lStackPoint - 1))
                            lStackPoint = lStackPoint - 1
                        Case ">"
                            vStack(lStackPoint - 2) = (vStack(lStackPoint - 2) > vStack(lStackPoint - 1))
                            lStackPoint = lStackPoint - 1
                        Case ">="
                            vStack(lStackPoint - 2) = (vStack(lStackPoint - 2) >= vStack(lStackPoint - 1))
                            lStackPoint = lStackPoint - 1
                        Case "BETWEEN"
                            '99 between A,B
                            v = False
                            If vStack(lStackPoint - 3) >= vStack(lStackPoint - 2) Then
                                If vStack(lStackPoint - 3) <= vStack(lStackPoint - 1) Then
                                    v = True
                                End If
                            End If
                            vStack(lStackPoint - 3) = v
                            lStackPoint = lStackPoint - 2
                        Case "LIKE"
                            ' Pattern matching uses the VB Like operator, with the pattern as the
                            ' top operand.
                            vStack(lStackPoint - 2) = vStack(lStackPoint - 2) Like vStack(lStackPoint - 1)
                            lStackPoint = lStackPoint - 1
                        ' With late binding, "+" on two strings concatenates them and on numbers
                        ' adds them. Use "&" when concatenation is always wanted.
                        Case "+"
                            vStack(lStackPoint - 2) = vStack(lStackPoint - 2) + vStack(lStackPoint - 1)
                            lStackPoint = lStackPoint - 1
                        Case "-"
                            vStack(lStackPoint - 2) = vStack(lStackPoint - 2) - vStack(lStackPoint - 1)
                            lStackPoint = lStackPoint - 1
                        Case "*"
                            vStack(lStackPoint - 2) = vStack(lStackPoint - 2) * vStack(lStackPoint - 1)
                            lStackPoint = lStackPoint - 1
                        Case "/"
                            ' A zero divisor raises an error. The left slot keeps its old value,
                            ' the pointer still drops, and ShowError runs after the loop.
                            vStack(lStackPoint - 2) = vStack(lStackPoint - 2) / vStack(lStackPoint - 1)
                            lStackPoint = lStackPoint - 1
                        Case "MOD"
                            vStack(lStackPoint - 2) = vStack(lStackPoint - 2) Mod vStack(lStackPoint - 1)
                            lStackPoint = lStackPoint - 1
                        Case "&"
                            vStack(lStackPoint - 2) = vStack(lStackPoint - 2) & vStack(lStackPoint - 1)
                            lStackPoint = lStackPoint - 1
                        Case "INSTR"
                            ' INSTR pushes a Boolean for "contains", while INSTRREVN pushes the
                            ' numeric 1-based position of the last occurrence, or 0 when there is
                            ' none.
                            vStack(lStackPoint - 2) = InStr(CStr(vStack(lStackPoint - 2)), CStr(vStack(lStackPoint - 1))) > 0
                            lStackPoint = lStackPoint - 1
                        Case "INSTRREVN"
                            vStack(lStackPoint - 2) = InStrRev(CStr(vStack(lStackPoint - 2)), CStr(vStack(lStackPoint - 1)))
                            lStackPoint = lStackPoint - 1
                        Case "RIGHT"
                            ' A count of zero or less yields an empty string instead of calling
                            ' Right, Left or CarefulLeftB.
                            If vStack(lStackPoint - 1) > 0 Then
                                vStack(lStackPoint - 2) = Right(CStr(vStack(lStackPoint - 2)), CInt(vStack(lStackPoint - 1)))
                            Else
                                vStack(lStackPoint - 2) = ""
                            End If
                            lStackPoint = lStackPoint - 1
                        Case "LEFT"
                            If vStack(lStackPoint - 1) > 0 Then
                                vStack(lStackPoint - 2) = Left(CStr(vStack(lStackPoint - 2)), CInt(vStack(lStackPoint - 1)))
                            Else
                                vStack(lStackPoint - 2) = ""
                            End If
                            lStackPoint = lStackPoint - 1
                        Case "LEFTB"
                            ' LEFTB delegates the cut to CarefulLeftB with the same count, and
                            ' follows the same non-positive-count rule as LEFT.
                            If vStack(lStackPoint - 1) > 0 Then
                                vStack(lStackPoint - 2) = CarefulLeftB(CStr(vStack(lStackPoint - 2)), CInt(vStack(lStackPoint - 1)))
                            Else
                                vStack(lStackPoint - 2) = ""
                            End If
                            lStackPoint = lStackPoint - 1
                        Case "LEFTSPACECNT"
                            ' The text helpers on this and the following lines each take the top
                            ' value as text and replace it with the helper's result.
                            vStack(lStackPoint - 1) = GetLeftSpaceCnt(CStr(vStack(lStackPoint - 1)))

                        Case "RIGHTSPACECNT"
                            vStack(lStackPoint - 1) = GetRightSpaceCnt(CStr(vStack(lStackPoint - 1)))
                        Case "LINECNT"
                            vStack(lStackPoint - 1) = GetLineCnt(CStr(vStack(lStackPoint - 1)))
                        Case "LASTTEXTLINE"
                            vStack(lStackPoint - 1) = GetLastTextLine(CStr(vStack(lStackPoint - 1)))
                        Case "FIRSTTEXTLINE"
                            vStack(lStackPoint - 1) = GetFirstTextLine(CStr(vStack(lStackPoint - 1)))
                        Case "BELOWTEXTLINE"
                            vStack(lStackPoint - 2) = GetBelowTextLine(CStr(vStack(lStackPoint - 2)), CInt(vStack(lStackPoint - 1)))
                            lStackPoint = lStackPoint - 1
                        Case "NUMINTEXT"
                            vStack(lStackPoint - 1) = GetNumInText(CStr(vStack(lStackPoint - 1)))

                        Case "TRIM"
                            vStack(lStackPoint - 1) = Trim(CStr(vStack(lStackPoint - 1)))
                        Case "ATRIM"
                            vStack(lStackPoint - 1) = ATrim(CStr(vStack(lStackPoint - 1)))
                        Case "LEN"
                            vStack(lStackPoint - 1) = Len(CStr(vStack(lStackPoint - 1)))

                        Case "REPLACE"
                            ' REPLACE takes text, search text and replacement. ReplaceText is
                            ' called only when the search text occurs, and otherwise the text
                            ' stays as it was. Two slots are popped either way.
                            If InStr(CStr(vStack(lStackPoint - 3)), CStr(vStack(lStackPoint - 2))) > 0 Then
                                vStack(lStackPoint - 3) = ReplaceText(CStr(vStack(lStackPoint - 3)), CStr(vStack(lStackPoint - 2)), CStr(vStack(lStackPoint - 1)))
                            End If
                            lStackPoint = lStackPoint - 2
                        Case "ASC"
                            vStack(lStackPoint - 1) = StrConv(CStr(vStack(lStackPoint - 1)), VbStrConv.Narrow, 0)    '半角
                        Case "JIS"
                            vStack(lStackPoint - 1) = StrConv(CStr(vStack(lStackPoint - 1)), VbStrConv.Wide, 0)    '全角
                        Case "SPLIT"
                            ' SPLIT takes text, delimiter and zero-based index and keeps that
                            ' element. "A/B/C", "/", 1 gives "B". An index past the end raises an
                            ' error that is reported at the end.
                            sSubs = Split(CStr(vStack(lStackPoint - 3)), CStr(vStack(lStackPoint - 2)))
                            vStack(lStackPoint - 3) = sSubs(CType(ThatsNullNum(vStack(lStackPoint - 1)), Int32))
                            lStackPoint = lStackPoint - 2

                        Case "SPLITCRLF"
                            ' SPLITCRLF rewrites LF to CR, then CR CR to CR, so CR LF pairs and
                            ' lone LF end up as single CR separators before the indexed split.
                            ' Text with no line break is left unchanged whatever the index.
                            If InStr(CStr(vStack(lStackPoint - 2)), vbLf) > 0 _
                            Or InStr(CStr(vStack(lStackPoint - 2)), vbCr) > 0 Then
                                vStack(lStackPoint - 2) = ReplaceText(CStr(vStack(lStackPoint - 2)), vbLf, vbCr)
                                vStack(lStackPoint - 2) = ReplaceText(CStr(vStack(lStackPoint - 2)), vbCr & vbCr, vbCr)
                                sSubs = Split(CStr(vStack(lStackPoint - 2)), vbCr)
                                vStack(lStackPoint - 2) = sSubs(CType(ThatsNullNum(vStack(lStackPoint - 1)), Int32))
                            End If
                            lStackPoint = lStackPoint - 1

                        Case "SPLITCRLF2"
                            If InStr(CStr(vStack(lStackPoint - 2)), vbLf) > 0 _
                            Or InStr(CStr(vStack(lStackPoint - 2)), vbCr) > 0 Then
                                vStack(lStackPoint - 2) = ReplaceText(CStr(vStack(lStackPoint - 2)), vbLf, vbCr)
                                vStack(lStackPoint - 2) = ReplaceText(CStr(vStack(lStackPoint - 2)), vbCr & vbCr, vbCr)
                                sSubs = Split(CStr(vStack(lStackPoint - 2)), vbCr)
                                vStack(lStackPoint - 2) = sSubs(CType(ThatsNullNum(vStack(lStackPoint - 1)), Int32))
                            ElseIf ThatsNullNum(vStack(lStackPoint - 1)) > 0 Then
                                vStack(lStackPoint - 2) = ""
                            End If
                            lStackPoint = lStackPoint - 1

                        Case "JOIN2"
                            ' JOIN2 takes two parts and then the separator, which is on top.
                            ' Operands "A", "B", "-" give "A-B". JOIN4 joins four parts with one
                            ' separator the same way and pops four slots.
                            vStack(lStackPoint - 3) = ThatsNull(vStack(lStackPoint - 3)) & vStack(lStackPoint - 1) & ThatsNull(vStack(lStackPoint - 2))
                            lStackPoint = lStackPoint - 2
                        Case "JOIN4"
                            vStack(lStackPoint - 5) = ThatsNull(vStack(lStackPoint - 5)) & vStack(lStackPoint - 1) & ThatsNull(vStack(lStackPoint - 4)) _
                                                         & vStack(lStackPoint - 1) & ThatsNull(vStack(lStackPoint - 3)) _
                                                         & vStack(lStackPoint - 1) & ThatsNull(vStack(lStackPoint - 2))
                            lStackPoint = lStackPoint - 4

                        Case "MULTIFORMAT"
                            ' MULTIFORMAT takes four operands: text, split delimiter, join
                            ' delimiter and number format. Each piece is formatted by
                            ' FormatNumericDecimal and the pieces are rejoined. Empty text is left
                            ' as it is, and three slots are popped either way.
                            If 0 < ThatsNull(vStack(lStackPoint - 4)).Length Then
                                sSubs = Split(CType(vStack(lStackPoint - 4), String), CType(vStack(lStackPoint - 3), String))
                                For i = 0 To sSubs.GetUpperBound(0)
                                    sSubs(i) = FormatNumericDecimal(ThatsNullNum(sSubs(i)), CType(vStack(lStackPoint - 1), String))
                                Next
                                vStack(lStackPoint - 4) = Join(sSubs, vStack(lStackPoint - 2))
                            End If
                            lStackPoint = lStackPoint - 3
                        Case "DELETERANGE"
                            vStack(lStackPoint - 3) = DeleteRange(CStr(vStack(lStackPoint - 3)), CStr(vStack(lStackPoint - 2)), CStr(vStack(lStackPoint - 1)))
                            lStackPoint = lStackPoint - 2
                        Case "DELETECRLF"
                            vStack(lStackPoint - 1) = DeleteCrLf(CStr(vStack(lStackPoint - 1)))
                        Case "DELETECRLFAUTO"
                            vStack(lStackPoint - 1) = DeleteCrLfAuto(CStr(vStack(lStackPoint - 1)))
                        Case "REGFIND"
                            vStack(lStackPoint - 3) = RegFind(CStr(vStack(lStackPoint - 3)), CStr(vStack(lStackPoint - 2)), CInt(vStack(lStackPoint - 1)))
                            ' The third REGFIND operand is passed to RegFind as a mode. When it is
                            ' 0, the result is turned into a Boolean, so the expression can test
                            ' for a match directly.
                            If vStack(lStackPoint - 1) = 0 Then
                                vStack(lStackPoint - 3) = CBool(vStack(lStackPoint - 3))
                            End If
                            lStackPoint = lStackPoint - 2

                        Case "DELETELEFT"
                            '99 deleteleft("HOAHOA",2)
                            k = CInt(Len(vStack(lStackPoint - 2)) - vStack(lStackPoint - 1))
                            If k > 0 Then
                                vStack(lStackPoint - 2) = Right(CStr(vStack(lStackPoint - 2)), k)
                            Else
                                vStack(lStackPoint - 2) = ""
                            End If
                            lStackPoint = lStackPoint - 1
                        Case "DELETERIGHT"
                            '99 deleteright("HOAHOA",2)
                            k = CInt(Len(vStack(lStackPoint - 2)) - vStack(lStackPoint - 1))
                            If k > 0 Then
                                vStack(lStackPoint - 2) = Left(CStr(vStack(lStackPoint - 2)), k)
                            Else
                                vStack(lStackPoint - 2) = ""
                            End If
                            lStackPoint = lStackPoint - 1
                        Case "DELETELEFTNUM"
                            '99 deleteleftnum("567HO")
                            vStack(lStackPoint - 1) = DeleteLeftNum(CStr(vStack(lStackPoint - 1)))

                        Case "CCUR"
                            ' CCUR never fails on text: a non-numeric value becomes Decimal 0
                            ' rather than raising an error.
                            If IsNumeric(vStack(lStackPoint - 1)) Then
                                vStack(lStackPoint - 1) = CDec(vStack(lStackPoint - 1))
                            Else
                                vStack(lStackPoint - 1) = CDec(0)
                            End If
                        Case "CSTR"
                            vStack(lStackPoint - 1) = CStr(vStack(lStackPoint - 1))
                        Case "CBOOL"
                            vStack(lStackPoint - 1) = CBool(vStack(lStackPoint - 1))
                        Case "INT"
                            vStack(lStackPoint - 1) = Int(CDbl(vStack(lStackPoint - 1)))
                        Case "ISNUMERIC"
                            vStack(lStackPoint - 1) = IsNumeric(vStack(lStackPoint - 1))
                        Case "ABS"
                            vStack(lStackPoint - 1) = Math.Abs(vStack(lStackPoint - 1))
                        Case "INAREA"
                            ' INAREA takes six operands. GetInArea receives the first two, a
                            ' point, and the last four, which also make up the x1,y1,x2,y2 text of
                            ' sInArea. The five slots above the first are popped, and the Boolean
                            ' result replaces the first operand.
                            v = GetInArea(CDec(vStack(lStackPoint - 6)), CDec(vStack(lStackPoint - 5)), CDec(vStack(lStackPoint - 4)), CDec(vStack(lStackPoint - 3)), CDec(vStack(lStackPoint - 2)), CDec(vStack(lStackPoint - 1)))
                            If v = True Then
                                cXMin = GetMinNum(cXMin, CDec(vStack(lStackPoint - 6)))
                                cYMin = GetMinNum(cYMin, CDec(vStack(lStackPoint - 5)))
                            End If
                            ' The "S" or "Z" prefix comes from bSFlg, set by the last XS/YS or
                            ' XZ/YZ token, so that token must come before INAREA in the
                            ' expression.
                            If bSFlg Then
                                sInArea = "S" & ","
                            Else
                                sInArea = "Z" & ","
                            End If
                            ' sInArea is written whether or not the point was inside. Only cXMin
                            ' and cYMin are limited to hits, where they take the smaller of their
                            ' current value and the point.
                            sInArea = sInArea & vStack(lStackPoint - 4) & "," & vStack(lStackPoint - 3) & "," & vStack(lStackPoint - 2) & "," & vStack(lStackPoint - 1)  '<---x1,y1,x2,y2 
                            vStack(lStackPoint - 6) = v
                            lStackPoint = lStackPoint - 5

                        Case "STACKCOPY"
                            ' STACKCOPY duplicates the top value, so one computed value can feed
                            ' two operators without evaluating it again.
                            vStack(lStackPoint) = vStack(lStackPoint - 1)
                            lStackPoint = lStackPoint + 1

                        Case "IIF1" To "IIF9"
                            '99 iif1(vTrue,vFalse)  2項
                            '99 iif3(vTrue1,vFalse1,vTrue2,vtrue2,vTrue3,vFalse3)　4項　vFalseは最後のみ可


                            k = CInt(Right(CStr(vStackValue(1, j)), 1))   'IIF数 (2項、4項、6項・・）
                            ' IIFk expects 2k+1 operands: k conditions, then k matching results,
                            ' then one default. The first true condition selects its result. For
                            ' IIF2 with False, True, "A", "B", "C" the result is "B", and if no
                            ' condition is true it is "C".
                            For i = 0 To k - 1
                                If vStack(lStackPoint - k * 2 - 1 + i) Then Exit For    'IIF1-IIF9
                            Next
                            If i <= k - 1 Then  'True・・・True項
                                ' Condition i sits at lStackPoint - 2k - 1 + i and its result at
                                ' lStackPoint - k - 1 + i. The chosen value goes into the lowest
                                ' operand slot, which becomes the new top.
                                vStack(lStackPoint - k * 2 - 1) = vStack(lStackPoint - k + i - 1)
                            Else
                                vStack(lStackPoint - k * 2 - 1) = vStack(lStackPoint - 1)
                            End If
                            ' Removes 2k slots, so only the selected value remains of the 2k+1
                            ' operands.
                            lStackPoint = lStackPoint - k * 2

                        Case "ISANALYZEPAGE"
                            ' ISANALYZEPAGE consumes no operand. It pushes True when the current
                            ' page lies within the inclusive glAnalyzePageBegin to
                            ' glAnalyzePageEnd range of mdlPdf.
                            vStack(lStackPoint) = lCurrentPage >= mdlPdf.glAnalyzePageBegin And lCurrentPage <= mdlPdf.glAnalyzePageEnd
                            lStackPoint = lStackPoint + 1

                        Case "GETAREATEXT"
                            ' GETAREATEXT takes four coordinate operands and uses the current page
                            ' implicitly. The text returned by GetAreaText replaces the first
                            ' operand, and three slots are popped.
                            vStack(lStackPoint - 4) = GetAreaText(lCurrentPage, CDec(vStack(lStackPoint - 4)), CDec(vStack(lStackPoint - 3)), CDec(vStack(lStackPoint - 2)), CDec(vStack(lStackPoint - 1)))
                            lStackPoint = lStackPoint - 3

                        Case "STARTS"
                            ' ThatsNull converts both operands before StartsWith and EndsWith are
                            ' called on them, so each test runs on the converted strings.
                            vStack(lStackPoint - 2) = ThatsNull(vStack(lStackPoint - 2)).StartsWith(ThatsNull(vStack(lStackPoint - 1)))
                            lStackPoint = lStackPoint - 1
                            'str starts with
                        Case "ENDS"
                            vStack(lStackPoint - 2) = ThatsNull(vStack(lStackPoint - 2)).EndsWith(ThatsNull(vStack(lStackPoint - 1)))
                            lStackPoint = lStackPoint - 1
                            'str ends with

                        Case Else '--------------------------------OTHERWISE
                            Call ShowError()
                    End Select
                Case Else
                    Call ShowError()
            End Select
        Next

        ' The bottom slot is returned even when the expression was malformed. Any leftover
        ' operands are then reported by ShowError on the next line, but the result stands.
        CalcStackSub = vStack(0)
        If lStackPoint > 1 Then Call ShowError()

        ' Err still holds an error raised anywhere during evaluation, because Resume Next does not
        ' clear it. It is reported once and then cleared, so the caller does not see it in Err.
        If Err.Number Then Call ShowError()
        If Err.Number Then Err.Clear()

    End Function

End Class
