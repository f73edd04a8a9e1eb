' Part of FormSpe: it builds delimited detail records for material rows, pulls quoted text out of
' expressions, evaluates tab-separated postfix expressions and maps property IDs to their internal
' names. GerCriDetail2 takes a price from the shared gdtUsedCri table when the code appears there,
' otherwise from the base price table or GetCriPrice, and joins the fields with gsSep. ProcCalc
' keeps its operand stack in one array indexed by nSp, and each token moves that index by a fixed
' net amount. The four functions share only module-level globals such as gdtUsedCri, gsSep,
' gclsDbCri and gsProcName.
Option Strict Off
Option Explicit On

Imports C1.Win.C1FlexGrid
Imports System.Runtime.InteropServices
Partial Friend Class FormSpe
    Inherits System.Windows.Forms.Form
#Disable Warning BC42105 ' Function does not return a value on all code paths
#Disable Warning BC42105 ' Function does not return a value on all code paths
#Disable Warning BC42105 ' Function does not return a value on all code paths
    Private Function GerCriDetail2(ByVal drCri As DataRow, ByRef dtCriBaseInd As DataTable, ByVal nKenId As Integer) As String
        ' Any failing statement is skipped, so a bad lookup leaves sCriPrice empty and the later
        ' fallbacks still run.
        On Error Resume Next
        Dim sCriCode As String = CStr(drCri("Code"))
        Dim sCriPrice As String = ""
        Dim nCri As Integer
        ' The loop does not exit on a match, so when several rows share the code, the last row's
        ' UsedPrice1 is used; a null there becomes "0", which is not empty and so blocks the
        ' fallbacks below.
        For nCri = 0 To gdtUsedCri.Rows.Count - 1
            If gdtUsedCri.Rows(nCri)("Code") = drCri("Code") Then
                sCriPrice = CStr(ThatsNullNum(gdtUsedCri.Rows(nCri)("UsedPrice1"), 0))
            End If
        Next nCri
        If Len(sCriPrice) = 0 Then
            Dim drExel As DataRow()
            If Len(drCri("Code")) = 14 Then
                '外構のとき
                drExel = dtCriBaseInd.Select("PrefId=" & nKenId & " AND Kind=" & drCri("種別ID"))
                If drExel IsNot Nothing Then
                    If drExel.Length > 0 Then
                        If drExel(0)("Used") > 0 Then
                            If ThatsNullNum(drExel(0)("Used"), 0) > 0 Then
                                ' The Used value picks the price column by number, so Used=2
                                ' queries Price2; any single quotes in the code are doubled for
                                ' the SQL literal.
                                sCriPrice = ThatsNull(gclsDbCri.ExecuteScalarDecimal("SELECT Price" & ThatsNull(drExel(0)("Used")) & " FROM Cri_Base WHERE Code = '" & Replace(sCriCode, "'", "''") & "'"))
                            End If
                        End If
                    End If
                End If
                drExel = Nothing
            Else
                Dim dmCriPrice As Decimal
                Dim dmPrice As Decimal
                Dim dmQuan As Decimal
                Dim sCriName2 As String = ""
                Dim dbDmmy As Decimal
                ' Only dmCriPrice is read back; the other arguments are receivers this caller
                ' ignores.
                GetCriPrice(drCri, dmCriPrice, dmPrice, True, sCriName2, dmQuan, dbDmmy)
                sCriPrice = ThatsNull(dmCriPrice)
            End If
        End If
        ' When neither the used table nor either fallback yields a value, the price field is
        ' written as "0".
        If Len(sCriPrice) = 0 Then
            sCriPrice = "0"
        End If

        If Err().Number <> 0 Then Err.Clear()
        ' The record has six fields in a fixed order: Index, Code, cName, cStand, cUnit and price,
        ' each separated by gsSep.
        Return drCri("Index") & gsSep _
             & ThatsNull(drCri("Code")) & gsSep _
             & ThatsNull(drCri("cName")) & gsSep _
             & ThatsNull(drCri("cStand")) & gsSep _
             & ThatsNull(drCri("cUnit")) & gsSep _
             & sCriPrice
    End Function
    ''' <summary>
    ''' Returns the text between the first two double quotes, so A"xyz"B gives xyz; with no quote or
    ''' only one, the whole input comes back unchanged.
    ''' </summary>
    Private Function GetInsideChon(ByVal sEquation As String) As String
        gsProcName = "formSpe.GetInsideChon(" & sEquation & ")"
        Dim nOpe As Integer
        nOpe = InStr(sEquation, """")
        Dim nClo As Integer
        If nOpe <> 0 Then
            nClo = InStr(nOpe + 1, sEquation, """")
        End If
        If nOpe > 0 And nClo > 0 Then
            Return Mid(sEquation, nOpe + 1, nClo - nOpe - 1)
        Else
            Return sEquation
        End If
    End Function
    ''' <summary>
    ''' Evaluates tab-separated postfix tokens on a stack where nSp is the top index and starts at
    ''' -1. An operand nets +1, a binary operator nets -1 leaving its result at nSp-1, REPLACE nets
    ''' -2, and TRIM, ATRIM and LOG net 0. For "3&lt;tab&gt;4&lt;tab&gt;+", 3 goes to slot 0, 4 to
    ''' slot 1, then "+" stores 7 in slot 0, which is returned.
    ''' </summary>
    Private Function ProcCalc(ByRef sPostfix As String) As Object
        Dim sWorks() As String
        Dim i As Integer
        Dim aWorks() As Object
        Dim nSp As Integer
        Dim dbL, dbR As Object
        Dim s As String

        On Error GoTo err1

        If Len(sPostfix) Then
            sWorks = Split(sPostfix, vbTab)
            ReDim aWorks(UBound(sWorks))
            nSp = -1
            For i = 0 To UBound(sWorks)
                s = sWorks(i)
                ' Comparison operands are prepared here; when neither side is numeric, both are
                ' compared as they stand.
                If s = "=" Or s = "<>" Or s = "<" Or s = ">" Or s = "<=" Or s = ">=" Then
                    dbL = aWorks(nSp - 1)
                    dbR = aWorks(nSp)
                    If IsNumeric(dbL) Or IsNumeric(dbR) Then
                        '片方が数字なら
                        If IsNumeric(dbL) Then
                            ' Numeric text of 10 or more characters with no decimal point stays
                            ' text, so heading symbols are not compared as numbers; a non-numeric
                            ' side facing a number becomes 0.
                            If Len(dbL) < 10 Or InStr(dbL, ".") Then
                                dbL = ThatsNullCur(dbL)
                            End If
                        Else
                            dbL = 0
                        End If
                        If IsNumeric(dbR) Then
                            If Len(dbR) < 10 Or InStr(dbR, ".") Then
                                '10以上の数字でないとき＝見出し記号は除外
                                dbR = ThatsNullCur(dbR)
                            End If
                        Else
                            dbR = 0
                        End If
                    End If
                End If
                Select Case sWorks(i)
                    Case "=" : aWorks(nSp - 1) = dbL = dbR
                    Case "<>" : aWorks(nSp - 1) = dbL <> dbR
                    Case "<" : aWorks(nSp - 1) = dbL < dbR
                    Case ">" : aWorks(nSp - 1) = dbL > dbR
                    Case "<=" : aWorks(nSp - 1) = dbL <= dbR
                    Case ">=" : aWorks(nSp - 1) = dbL >= dbR
                    ' Arithmetic goes through Val, so text that is not numeric counts as 0 instead
                    ' of raising an error.
                    Case "+" : aWorks(nSp - 1) = Val(aWorks(nSp - 1)) + Val(aWorks(nSp))
                    Case "-" : aWorks(nSp - 1) = Val(aWorks(nSp - 1)) - Val(aWorks(nSp))
                    Case "*" : aWorks(nSp - 1) = Val(aWorks(nSp - 1)) * Val(aWorks(nSp))
                    ' Division, integer division and modulo by zero all give 0 rather than
                    ' failing.
                    Case "/"
                        If Val(aWorks(nSp)) = 0 Then
                            aWorks(nSp - 1) = 0
                        Else
                            aWorks(nSp - 1) = Val(aWorks(nSp - 1)) / Val(aWorks(nSp))
                        End If
                    Case "AND" : aWorks(nSp - 1) = CBool(aWorks(nSp - 1)) And CBool(aWorks(nSp))
                    Case "OR" : aWorks(nSp - 1) = CBool(aWorks(nSp - 1)) Or CBool(aWorks(nSp))
                    Case "&" : aWorks(nSp - 1) = aWorks(nSp - 1) & aWorks(nSp)
                    Case "\"
                        If Val(aWorks(nSp)) = 0 Then
                            aWorks(nSp - 1) = 0
                        Else
                            ' Int floors the quotient toward negative infinity, so -7 \ 2 gives
                            ' -4.
                            aWorks(nSp - 1) = Int(Val(aWorks(nSp - 1)) / Val(aWorks(nSp)))
                        End If
                    Case "%"
                        If Val(aWorks(nSp)) = 0 Then
                            aWorks(nSp - 1) = 0
                        Else
                            aWorks(nSp - 1) = Val(aWorks(nSp - 1)) Mod Val(aWorks(nSp))
                        End If
                    Case "^" : aWorks(nSp - 1) = Val(aWorks(nSp - 1)) ^ Val(aWorks(nSp))
                    Case "FRACT" : aWorks(nSp - 1) = Fract(aWorks(nSp - 1), aWorks(nSp))
                    Case "ROUND" : aWorks(nSp - 1) = RoundCur(aWorks(nSp - 1), aWorks(nSp))
                    Case "ROUNDUP" : aWorks(nSp - 1) = RoundUpCur(aWorks(nSp - 1), aWorks(nSp))
                    Case "ROUNDDOWN" : aWorks(nSp - 1) = RoundDownCur(aWorks(nSp - 1), aWorks(nSp))
                    Case "EFFECT" : aWorks(nSp - 1) = Effect(aWorks(nSp - 1), aWorks(nSp))
                    Case "EFFECTUP" : aWorks(nSp - 1) = EffectUp(aWorks(nSp - 1), aWorks(nSp))
                    Case "EFFECTDOWN" : aWorks(nSp - 1) = EffectDown(aWorks(nSp - 1), aWorks(nSp))
                    ' The 1E-8 nudge lets a value held just below a rounding midpoint, such as
                    ' 0.125 stored as 0.12499999..., format as if it were exact.
                    Case "FORMAT" : aWorks(nSp - 1) = FormatNumericDecimal(Val(aWorks(nSp - 1)) + 0.00000001, aWorks(nSp))
                    Case "REPLACE"
                        ' REPLACE takes three operands: the source text, the text to find and its
                        ' replacement, with the result left in the lowest of the three slots.
                        nSp -= 1
                        aWorks(nSp - 1) = Replace(aWorks(nSp - 1), aWorks(nSp), aWorks(nSp + 1))
                    Case "TRIM"
                        ' These unary functions raise nSp first, so the shared decrement at the
                        ' loop end leaves the stack height unchanged and the result replaces the
                        ' top value.
                        nSp += 1
                        aWorks(nSp - 1) = Trim(aWorks(nSp - 1))
                    Case "ATRIM"
                        nSp += 1
                        aWorks(nSp - 1) = Atrim(aWorks(nSp - 1))
                    Case "LOG"
                        nSp += 1
                        aWorks(nSp - 1) = Math.Log(aWorks(nSp - 1))
                    Case Else
                        nSp += 1
                        ' Any token that is not an operator is an operand; GetFancyToReal turns it
                        ' into the value that is pushed.
                        aWorks(nSp) = GetFancyToReal(sWorks(i))
                        nSp += 1
                End Select
                nSp -= 1
            Next i
            ' A DBNull result is returned as 0; an empty postfix string returns "".
            If IsDBNull(aWorks(0)) Then aWorks(0) = 0
            ProcCalc = aWorks(0)
        Else
            ProcCalc = ""
        End If
        If Err().Number <> 0 Then Err.Clear()
        Exit Function
err1:
        Select Case Err().Number
            ' Error 6 (overflow) and error 11 (division by zero) write 0 into the current result
            ' slot; every other error just skips the failing statement.
            Case 6, 11 : aWorks(nSp - 1) = 0 : Resume Next
        End Select
        Resume Next
    End Function
    Private Function GetPropertyIdToName(ByRef eProperty As genmProperty) As String
        'プロパティーIDから内部の文字列に変換
        Select Case eProperty
            Case genmProperty.eType : Return "Type"
            Case genmProperty.eCaption : Return "Caption"
            Case genmProperty.eEnabled : Return "Enabled"
            Case genmProperty.eVisible : Return "Visible"
            Case genmProperty.eValue : Return "Value"
            Case genmProperty.eLines : Return "Lines"
            Case genmProperty.eItem : Return "Item"
            Case genmProperty.eGridItem : Return "GridItem"
            Case genmProperty.eListIndex : Return "ListIndex"
            Case genmProperty.eNo : Return "No"
            Case genmProperty.eTitle : Return "Title"
            Case genmProperty.eTitleBold : Return "TitleBold"
            Case genmProperty.eHead : Return "Head"
            Case genmProperty.eHeadBold : Return "HeadBold"
            Case genmProperty.eHip : Return "Hip"
            Case genmProperty.eInfo1 : Return "Info1"
            Case genmProperty.eInfo2 : Return "Info2"
            Case genmProperty.eText : Return "Text"
            ' Any value from eAns1 through eAns10 maps to "Ans" plus its offset plus one, so
            ' eAns1+2 gives "Ans3".
            Case genmProperty.eAns1 To genmProperty.eAns10 : Return "Ans" & CInt(eProperty) - genmProperty.eAns1 + 1
            Case genmProperty.eMaxBytes : Return "MaxBytes"
            Case genmProperty.eNumOnly : Return "NumOnly"
            Case genmProperty.eLimit : Return "Limit"
            Case genmProperty.eLocked : Return "Locked"
            Case genmProperty.eRound : Return "Round"
            Case genmProperty.ecCode : Return "CCode"
            Case genmProperty.eCName : Return "CName"
            Case genmProperty.ecStand : Return "CStand"
            Case genmProperty.eCUnit : Return "CUnit"
            Case genmProperty.eCPrice : Return "CPrice"
            Case genmProperty.eEditable : Return "Editable"
            Case genmProperty.eOther : Return "Other"
            Case genmProperty.eOther2 : Return "Other2"
            Case genmProperty.ePosition : Return "Position"
            Case genmProperty.eArgv : Return "Argv"
            Case genmProperty.eHeadBold : Return "ValInfo"
            Case genmProperty.eHead : Return "ValContent"
            Case genmProperty.eHistory : Return "History"
            ' IDs not listed map to "NOTHING".
            Case Else : Return "NOTHING"
        End Select
    End Function

End Class
