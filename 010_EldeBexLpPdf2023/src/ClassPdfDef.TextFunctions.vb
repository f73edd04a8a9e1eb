' Helpers measure and strip leading or trailing blanks, split and count CRLF-separated lines,
' remove or collapse spaces, and match text against a tab-separated token pattern in RegFind.
' ThatsNull and ThatsNullNum turn Nothing, DBNull or non-numeric input into empty text or 0, and
' several helpers rely on them. InitRowFromHorizontalLine fills the shared fields
' mcRowFromHorizontalLineY and mcRowFromHorizontalLineX from the horizontal line rows of one page.
' It must run before GetRowFromHorizontalLine, GetRowPosYSFromHorizontalLine and
' GetRowHeightFromHorizontalLine, which only read that array to place a Y value between two stored
' lines.
Imports EldeBex.LpPdf2023.ClassPdfDef

Partial Friend Class ClassPdfDef
    Private Function GetLeftSpaceCnt(ByVal sValue As String) As Integer
        Dim ret As Integer
        Dim i As Integer
        Dim sChar As String
        For i = 1 To Len(sValue)
            sChar = Mid(sValue, i, 1)
            Select Case sChar
                Case " "
                    ret = ret + 1
                Case "　"
                    ret = ret + 2
                Case vbTab
                    ret = ret + 1
                Case Else
                    Exit For
            End Select
        Next
        GetLeftSpaceCnt = ret
    End Function
    Private Function GetRightSpaceCnt(ByVal sValue As String) As Integer
        Dim ret As Integer
        Dim i As Integer
        Dim sChar As String
        For i = Len(sValue) To 1 Step -1
            sChar = Mid(sValue, i, 1)
            Select Case sChar
                Case " "
                    ret = ret + 1
                Case "　"
                    ret = ret + 2
                Case vbTab
                    ret = ret + 1
                Case Else
                    Exit For
            End Select
        Next
        GetRightSpaceCnt = ret
    End Function
    ''' <summary>
    ''' Counts CRLF pairs rather than lines. Each hit moves the search start two characters past it,
    ''' so "a" &amp; vbCrLf &amp; "b" gives 1 and text without CRLF gives 0.
    ''' </summary>
    Private Function GetLineCnt(ByVal sValue As String) As Integer
        Dim l As Integer
        Dim i As Integer
        i = InStr(sValue, vbCrLf)
        Do While i > 0
            l = l + 1
            i = i + 2
            i = InStr(i, sValue, vbCrLf)
        Loop
        GetLineCnt = l
    End Function
    Private Function GetLastTextLine(ByVal sValue As String) As String
        Dim ret As String
        Dim i As Integer
        ' InStrRev returns the position of the CR of the last pair, so the kept length is Len
        ' minus that position minus 1. For "ab" & vbCrLf & "cd", the length is 6 and i is 3, which
        ' keeps Right(2) = "cd".
        i = InStrRev(sValue, vbCrLf)
        If i > 0 Then
            ret = Right(sValue, Len(sValue) - i - 1)
        Else
            ret = sValue
        End If
        GetLastTextLine = ret
    End Function
    Private Function GetFirstTextLine(ByVal sValue As String) As String
        Dim ret As String
        Dim i As Integer
        ' Left(i - 1) stops just before the CR, so the first line never carries the break. Without
        ' a CRLF the whole text is returned.
        i = InStr(sValue, vbCrLf)
        If i > 0 Then
            ret = Left(sValue, i - 1)
        Else
            ret = sValue
        End If
        GetFirstTextLine = ret
    End Function
    ''' <summary>
    ''' Returns the text from the index-th line (counted from 1) to the end. An index below 1, empty
    ''' or Nothing text, or an index beyond the line count gives "".
    ''' </summary>
    Private Function GetBelowTextLine(sValue As String, index As Integer) As String
        On Error Resume Next

        If index < 1 Then Return ""
        If ThatsNull(sValue).Length = 0 Then Return ""

        Dim retText As String = ""
        If sValue.IndexOf(vbCrLf) = -1 Then
            If index = 1 Then
                retText = sValue
            End If
        Else
            ' The split is on CR alone, so every piece after the first still starts with its LF.
            ' Joining the pieces from index - 1 onward therefore keeps the later lines
            ' LF-separated.
            Dim splitValue As String() = sValue.Split(vbCr)
            If splitValue.Length >= index Then
                For i2 As Integer = index - 1 To splitValue.Length - 1
                    retText &= splitValue(i2)
                Next
            End If
        End If
        If Err.Number <> 0 Then Err.Clear()
        Return retText
    End Function
    ''' <summary>
    ''' Drops every CR and every LF character, whether or not they come in pairs, so a line break
    ''' joins its neighbours directly. Nothing gives "".
    ''' </summary>
    Private Function DeleteCrLf(ByVal sValue As String) As String
        Dim ret As String
        Dim i As Integer
        Dim sChar As String
        Dim r As System.Text.StringBuilder
        If sValue Is Nothing Then
            DeleteCrLf = ""
            Exit Function
        End If
        r = New System.Text.StringBuilder()
        For i = 0 To sValue.Length - 1
            sChar = sValue.Substring(i, 1)
            If sChar <> vbCr AndAlso sChar <> vbLf Then
                r.Append(sChar)
            End If
        Next
        ret = r.ToString()
        DeleteCrLf = ret
    End Function
    ''' <summary>
    ''' After all breaks are removed, at most one CRLF is inserted. It goes right after the part
    ''' CarefulLeftB returns for 127, and only when GetLenB reports more than 127. The rest of the
    ''' text is appended unchanged, even if it is long.
    ''' </summary>
    Private Function DeleteCrLfAuto(ByVal sValue As String) As String
        If sValue Is Nothing Then
            DeleteCrLfAuto = ""
            Exit Function
        End If
        sValue = DeleteCrLf(sValue)
        If 127 < GetLenB(sValue) Then
            Dim sTmp As String = CarefulLeftB(sValue, 127)
            sValue = sTmp & vbCrLf & Mid(sValue, Len(sTmp) + 1)
        End If
        DeleteCrLfAuto = sValue
    End Function
    ''' <summary>
    ''' Cuts from the first sStart through the character at which the next sEnd begins. For "a(b)c"
    ''' with "(" and ")", this gives "ac". If sEnd is empty or not found after sStart, everything
    ''' from sStart on is dropped. Text without sStart is returned as is.
    ''' </summary>
    Private Function DeleteRange(ByVal sValue As String, ByVal sStart As String, ByVal sEnd As String) As String
        Dim l As Integer, l2 As Integer
        l = InStr(sValue, sStart)
        If l > 0 Then
            If Len(sEnd) > 0 Then
                l2 = InStr(l, sValue, sEnd)
                If l2 > 0 Then
                    sValue = Left(sValue, l - 1) & Mid(sValue, l2 + 1)
                Else
                    sValue = Left(sValue, l - 1)
                End If
            Else
                sValue = Left(sValue, l - 1)
            End If
        End If
        DeleteRange = sValue
    End Function
    ''' <summary>
    ''' Replace runs only when IndexOf finds sFind, so unmatched text is passed back as the same
    ''' value.
    ''' </summary>
    Private Function ReplaceText(ByVal sValue As String, ByVal sFind As String, ByVal sReplace As String) As String
        If sValue.IndexOf(sFind) > -1 Then
            ReplaceText = Replace(sValue, sFind, sReplace)
        Else
            ReplaceText = sValue
        End If
    End Function
    Private Function ATrim(ByVal sValue As String) As String
        If Len(sValue) = 0 Then
            ATrim = ""
            Exit Function
        End If
        Dim sRet As String = sValue
        sRet = ReplaceText(sRet, " ", "")
        sRet = ReplaceText(sRet, "　", "")
        sRet = ReplaceText(sRet, vbTab, "")
        ATrim = sRet
    End Function
    ''' <summary>
    ''' sReg is a tab-separated list of tokens: \s* or \s+ for blanks, \d* or \d+ for digits, .* or
    ''' .+ for any text, and any other token as a literal. j is the shared 1-based cursor into
    ''' sText. Each token's matched text is stored in sRetArr at the same index. Text after the last
    ''' token does not have to match. With lGetRegIndex 0 the result is "TRUE" or "FALSE"; otherwise
    ''' it is the capture of token lGetRegIndex (counted from 1), or "" on failure.
    ''' </summary>
    Private Function RegFind(ByVal sText As String, ByVal sReg As String, ByVal lGetRegIndex As Integer) As String
        Dim ret As String = ""
        Dim sArr() As String = Split(sReg, vbTab)
        Dim sRetArr(UBound(sArr)) As String
        Dim i As Integer, j As Integer
        Dim c, rc As String, n As Integer
        j = 1
        Dim blnReturnFalse As Boolean = False
        For i = 0 To sArr.Length - 1
            Select Case sArr(i)
                Case "\s*", "\s+"
                    Dim l As Integer = 0
                    ' "For j = j" continues from the current cursor and leaves j on the first
                    ' non-blank character, or at Len + 1, for the next token.
                    For j = j To Len(sText)
                        c = Mid(sText, j, 1)
                        If c = " " Or c = "　" Or c = vbTab Then
                            sRetArr(i) = sRetArr(i) & c
                            l += 1
                        Else
                            Exit For
                        End If
                    Next
                    If sArr(i) = "\s+" And l = 0 Then blnReturnFalse = True
                Case "\d*", "\d+"   '数字。「*」はない場合もOKの意
                    Dim l As Integer = 0
                    For j = j To Len(sText)
                        c = Mid(sText, j, 1)
                        ' Each digit is appended through ThatsNullNum, so the capture holds the
                        ' converted value. Periods are kept and commas are skipped. For
                        ' "No.\t\s*\t\d+" on "No. 1,2", token 3 captures "12".
                        If (c >= "0" And c <= "9") Or (c >= "０" And c <= "９") Then
                            sRetArr(i) = sRetArr(i) & ThatsNullNum(c)
                            l += 1
                        ElseIf c = "." OrElse c = "．" Then
                            sRetArr(i) = sRetArr(i) & c
                        ElseIf c = "," OrElse c = "，" Then
                        Else
                            Exit For
                        End If
                    Next
                    If sArr(i) = "\d+" And l = 0 Then blnReturnFalse = True
                Case ".*", ".+"   '何でも可。「*」はない場合もOKの意
                    ' A wildcard stops where the following token could start: at the first blank,
                    ' at the first digit, or at the next occurrence of the following literal. When
                    ' the wildcard is the last token, it takes the rest of the text.
                    If i + 1 <= UBound(sArr) Then
                        Select Case sArr(i + 1)
                            Case "\s*", "\s+"
                                For j = j To Len(sText)
                                    c = Mid(sText, j, 1)
                                    If c = " " Or c = "　" Or c = vbTab Then
                                        Exit For
                                    Else
                                        sRetArr(i) = sRetArr(i) & c
                                    End If
                                Next
                            Case "\d*", "\d+"
                                For j = j To Len(sText)
                                    c = Mid(sText, j, 1)
                                    If (c >= "0" And c <= "9") OrElse (c >= "０" And c <= "９") Then
                                        Exit For
                                    Else
                                        sRetArr(i) = sRetArr(i) & c
                                    End If
                                Next
                            Case Else
                                If Len(sArr(i + 1)) = 0 Then
                                    n = Len(sText)
                                Else
                                    n = InStr(j, sText, sArr(i + 1))
                                End If
                                If n <= 0 Then blnReturnFalse = True
                                ' .+ needs at least one character before the next literal, so a
                                ' literal found right at the cursor (j = n) fails the match.
                                If blnReturnFalse = False AndAlso (sArr(i) = ".+" And j >= n) Then blnReturnFalse = True
                                If blnReturnFalse Then Exit For
                                sRetArr(i) = Mid(sText, j, n - j)
                                j = n
                        End Select
                    Else
                        sRetArr(i) = Mid(sText, j)
                    End If
                Case Else
                    ' A literal must appear exactly at the cursor. The cursor then moves past it.
                    If Mid(sText, j, Len(sArr(i))) = sArr(i) Then
                        j = j + Len(sArr(i))
                    Else
                        blnReturnFalse = True
                    End If
            End Select
            If blnReturnFalse Then Exit For
        Next
        If lGetRegIndex = 0 Then
            If blnReturnFalse = False Then
                ret = "TRUE"
            Else
                ret = "FALSE"
            End If
        Else
            If blnReturnFalse = False Then
                ret = sRetArr(lGetRegIndex - 1)
            End If
        End If
        RegFind = ret
    End Function

    ''' <summary>
    ''' Reads msColName indexed by the column enum. ColNameToColId goes the other way through the
    ''' mcoToId table chosen by EnumMstCol.ColName, keyed by name.
    ''' </summary>
    Private Function ColIdToColName(ByRef eCol As EnumCol) As String
        ColIdToColName = msColName(eCol)
    End Function
    Private Function ColNameToColId(ByRef sColName As String) As EnumCol
        ColNameToColId = mcoToId(EnumMstCol.ColName)(sColName)
    End Function
    ''' <summary>
    ''' Returns the number of leading tabs, so vbTab &amp; vbTab &amp; "x" gives 2. Empty text, or a
    ''' line whose first non-tab character is ";", gives -1. A line made only of tabs gives its
    ''' length.
    ''' </summary>
    Private Function GetLineLevel(ByRef sLine As String) As Integer
        Dim ret As Integer
        Dim sChar As String = ""
        Dim i As Integer
        If Len(sLine) <= 0 Then
            ret = -1
        Else
            For i = 1 To Len(sLine)
                sChar = Mid(sLine, i, 1)
                If sChar <> vbTab Then Exit For
            Next
            If sChar = ";" Then
                ret = -1
            Else
                ret = i - 1
            End If
        End If

        GetLineLevel = ret
    End Function

    ''' <summary>
    ''' Halves runs of doubled half-width spaces, and then of doubled full-width spaces, until none
    ''' remain, with at most about 101 passes for each kind. sText is ByRef, so the caller's
    ''' variable is rewritten too.
    ''' </summary>
    Private Function DeleteDoubleSpace(ByRef sText As String) As String
        On Error Resume Next
        Dim n As Integer
        Dim i100 As Integer
        n = InStr(sText, "  ")
        Do While n > 0
            sText = ReplaceText(sText, "  ", " ")
            n = InStr(sText, "  ")
            i100 += 1
            If i100 > 100 Then Exit Do
        Loop
        i100 = 0
        n = InStr(sText, "　　")
        Do While n > 0
            sText = ReplaceText(sText, "　　", "　")
            n = InStr(sText, "　　")
            i100 += 1
            If i100 > 100 Then Exit Do
        Loop
        DeleteDoubleSpace = sText
        If Err.Number <> 0 Then Err.Clear()
    End Function
    ''' <summary>
    ''' Nothing and DBNull become "". Any other value goes through VB's implicit conversion to
    ''' String, and a failed conversion is caught and also gives "".
    ''' </summary>
    Private Function ThatsNull(ByRef vValue As Object) As String
        Try
            If vValue Is Nothing Then
                ThatsNull = ""
            ElseIf IsDBNull(vValue) Then
                ThatsNull = ""
            ElseIf vValue Is Nothing Then
                ThatsNull = ""
            Else
                ThatsNull = vValue
            End If
        Catch
            ThatsNull = ""
            Err.Clear()
        End Try
    End Function
    ''' <summary>
    ''' Nothing, DBNull and any value IsNumeric rejects give 0. Other values are converted to
    ''' Decimal, and a failed conversion is caught and gives 0.
    ''' </summary>
    Private Function ThatsNullNum(ByRef vValue As Object) As Decimal
        Try
            If vValue Is Nothing Then
                ThatsNullNum = 0
            ElseIf IsDBNull(vValue) Then
                ThatsNullNum = 0
            ElseIf Not IsNumeric(vValue) Then
                ThatsNullNum = 0
            Else
                ThatsNullNum = vValue
            End If
        Catch
            ThatsNullNum = 0
            Err.Clear()
        End Try
    End Function

    ''' <summary>
    ''' s holds "x1,x2", the X range to look in. ReDim Preserve pads a missing second value, which
    ''' ThatsNullNum then turns into 0. The routine keeps the Y of horizontal lines on page lPageNo
    ''' and stores them in mcRowFromHorizontalLineY in the order they are met.
    ''' </summary>
    Private Sub InitRowFromHorizontalLine(ByVal s As String, ByVal cBaseY1 As Decimal, ByVal cBaseY2 As Decimal, ByVal eReport As EnumReport, ByVal lPageNo As Integer, ByRef targetRowLine() As DataRow)
        On Error Resume Next
        Dim cX(1) As Decimal
        Dim sArr() As String = Split(s, ",")
        ReDim Preserve sArr(1)
        cX(0) = ThatsNullNum(sArr(0))
        cX(1) = ThatsNullNum(sArr(1))
        Dim lRowFromHorizontalLineMax As Integer = 0
        Dim previousWork As Decimal = New Decimal(9999)
        mcRowFromHorizontalLineX = Nothing
        ReDim mcRowFromHorizontalLineY(0)
        If targetRowLine IsNot Nothing AndAlso targetRowLine.Length > 0 Then
            For i As Integer = 0 To targetRowLine.Length - 1
                ' The loop exits at the first row with a higher page number, so it relies on
                ' targetRowLine being ordered by PageNo.
                If targetRowLine(i).Item("PageNo") > lPageNo Then Exit For
                If targetRowLine(i).Item("PageNo") = lPageNo Then
                    Dim Ok As Boolean = False
                    ' A line qualifies only if all of these hold: its Operator is "S" or "F"; one
                    ' of its X ends lies in the range; one of its Y ends lies between cBaseY1 and
                    ' cBaseY2; Y1 equals Y2; and its X span exceeds
                    ' gwInitValueHorizontalLineXLonger in either direction.
                    Ok = targetRowLine(i).Item("Operator") = "S" Or targetRowLine(i).Item("Operator") = "F"
                    If Ok Then Ok = (targetRowLine(i).Item("X1") >= cX(0) And targetRowLine(i).Item("X1") <= cX(1) Or targetRowLine(i).Item("X2") >= cX(0) And targetRowLine(i).Item("X2") <= cX(1))
                    If Ok Then Ok = (targetRowLine(i).Item("Y1") >= cBaseY1 And targetRowLine(i).Item("Y1") <= cBaseY2 Or targetRowLine(i).Item("Y2") >= cBaseY1 And targetRowLine(i).Item("Y2") <= cBaseY2)
                    If Ok Then Ok = (targetRowLine(i).Item("Y1") = targetRowLine(i).Item("Y2") And ((targetRowLine(i).Item("X1") - targetRowLine(i).Item("X2")) > gwInitValueHorizontalLineXLonger Or (targetRowLine(i).Item("X2") - targetRowLine(i).Item("X1") > gwInitValueHorizontalLineXLonger)))
                    If Ok Then
                        Dim cX2 As Decimal, cY2 As Decimal
                        If targetRowLine(i).Item("x1") >= cX(0) And targetRowLine(i).Item("x1") <= cX(1) Then
                            cX2 = targetRowLine(i).Item("x1")
                        Else
                            cX2 = targetRowLine(i).Item("x2")
                        End If
                        cY2 = targetRowLine(i).Item("y1")
                        ' The stored Y is shifted by mcRowAnalyzeHLineHoseiY, and it is kept only
                        ' if the shifted value lies beyond cBaseY1.
                        If cY2 - cBaseY1 + mcRowAnalyzeHLineHoseiY > 0 Then
                            cY2 += mcRowAnalyzeHLineHoseiY
                            Dim j As Integer
                            ' A Y within gcInitValueAnalyzeRowHLineSpanY of an already stored Y
                            ' counts as the same line and is skipped. The first stored Y
                            ' overwrites the 0 that the earlier ReDim left at index 0.
                            For j = 0 To lRowFromHorizontalLineMax - 1
                                If Math.Abs(mcRowFromHorizontalLineY(j) - cY2) < gcInitValueAnalyzeRowHLineSpanY Then Exit For
                            Next
                            If j > lRowFromHorizontalLineMax - 1 Then
                                lRowFromHorizontalLineMax = lRowFromHorizontalLineMax + 1
                                ReDim Preserve mcRowFromHorizontalLineY(lRowFromHorizontalLineMax - 1)
                                mcRowFromHorizontalLineY(lRowFromHorizontalLineMax - 1) = cY2
                                ' mcRowFromHorizontalLineX ends up as the smallest in-range X end
                                ' among the stored lines. When no line is stored, it gets Nothing,
                                ' which is 0 for a Decimal.
                                If previousWork > cX2 Then
                                    previousWork = cX2
                                End If
                            End If
                        End If
                    End If
                End If
            Next
        End If
        If previousWork = 9999 Then previousWork = Nothing
        mcRowFromHorizontalLineX = previousWork

        If Err.Number <> 0 Then ShowError()

        If Err.Number <> 0 Then Err.Clear()
    End Sub
    ''' <summary>
    ''' Returns the count of leading array entries at or below cY, plus 1. With stored Y values
    ''' {100, 120, 140} and cY = 125, the scan stops at index 2 and returns 3. A cY past every line
    ''' returns the entry count plus 1.
    ''' </summary>
    Private Function GetRowFromHorizontalLine(ByRef cY As Decimal) As Decimal
        On Error Resume Next
        Dim i As Integer

        For i = 0 To UBound(mcRowFromHorizontalLineY)
            If mcRowFromHorizontalLineY(i) > cY Then
                Exit For
            End If
        Next
        GetRowFromHorizontalLine = i + 1

        If Err.Number <> 0 Then Err.Clear()
    End Function
    ''' <summary>
    ''' Uses the same scan as GetRowFromHorizontalLine. It returns the Y of the line before the stop
    ''' point (top) or of the line at it (bottom), each minus cBaseY1, and 0 when there is no such
    ''' line. With {100, 120, 140}, cY = 125 and cBaseY1 = 90, the top is 30 and the bottom is 50.
    ''' </summary>
    Private Function GetRowPosYSFromHorizontalLine(ByRef cY As Decimal, ByVal cBaseY1 As Decimal, ByVal bGetTopPos As Boolean) As Decimal
        On Error Resume Next
        Dim i As Integer

        For i = 0 To UBound(mcRowFromHorizontalLineY)
            If mcRowFromHorizontalLineY(i) > cY Then
                Exit For
            End If
        Next
        If bGetTopPos Then
            If i > 0 Then
                GetRowPosYSFromHorizontalLine = mcRowFromHorizontalLineY(i - 1) - cBaseY1
            Else
                GetRowPosYSFromHorizontalLine = 0
            End If
        Else
            If i <= UBound(mcRowFromHorizontalLineY) Then
                GetRowPosYSFromHorizontalLine = mcRowFromHorizontalLineY(i) - cBaseY1
            Else
                GetRowPosYSFromHorizontalLine = 0
            End If
        End If

        If Err.Number <> 0 Then Err.Clear()
    End Function
    ''' <summary>
    ''' Combines the top and bottom lookups and returns bottom minus top, with a missing bound
    ''' counted as 0. In the example above, 50 - 30 gives 20.
    ''' </summary>
    Private Function GetRowHeightFromHorizontalLine(ByRef cY1 As Decimal, ByVal cBaseY1 As Decimal) As Decimal
        On Error Resume Next
        Dim i As Integer
        Dim cY2 As Decimal
        Dim cY3 As Decimal

        For i = 0 To UBound(mcRowFromHorizontalLineY)
            If mcRowFromHorizontalLineY(i) > cY1 Then
                Exit For
            End If
        Next
        If i > 0 Then
            cY2 = mcRowFromHorizontalLineY(i - 1) - cBaseY1
        Else
            cY2 = 0
        End If
        If i <= UBound(mcRowFromHorizontalLineY) Then
            cY3 = mcRowFromHorizontalLineY(i) - cBaseY1
        Else
            cY3 = 0
        End If
        GetRowHeightFromHorizontalLine = cY3 - cY2

        If Err.Number <> 0 Then Err.Clear()
    End Function


#Region "CALC強調"
    ''' <summary>
    ''' Builds a 2-by-6 array in which row 0 holds a type tag ("STR" or "PROC") and row 1 holds the
    ''' value. String values keep their surrounding quote characters, and column 5 is left empty.
    ''' </summary>
    Private Sub TestCalcStackSub()
        Dim a(1, 5) As Object
        a(0, 0) = "STR"
        a(1, 0) = """2009/10/3"""
        a(0, 1) = "STR"
        a(1, 1) = """/"""
        a(0, 2) = "STR"
        a(1, 2) = """*"""
        a(0, 3) = "STR"
        a(1, 3) = """00"""
        a(0, 4) = "PROC"
        a(1, 4) = "MULITFORMAT"
    End Sub

#End Region

End Class
