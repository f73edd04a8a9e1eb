' Evaluates a space-separated postfix (reverse Polish) formula. Placeholders such as $PRICE are
' replaced with the caller's values, each operand token is pushed onto an array stack, and each
' operator pops its operands and leaves its result on top. Runtime errors go to an error handler
' instead of propagating, and the button handler runs ShowBeforeVal and discards its errors.
Imports C1.Win.C1FlexGrid

Partial Public Class FormPackageSpe
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns the value left at the bottom of the stack, or an empty string for an empty formula;
    ''' for example, "$PRICE 3 *" with sPrice "200" pushes "200" and "3" and leaves 600.
    ''' </summary>
    Private Function CalcFormula(ByVal sFormula As String, ByVal sPrice As String, ByVal sAnswer As String, ByVal sStand As String, ByVal sUnit As String) As String
        Dim vSpace() As String, i As Integer
        Dim vS() As Object, t As Integer
        Dim xs As Object = Nothing, ys As Object = Nothing
        On Error GoTo ChkErr

        If Len(sFormula) > 0 Then
            ' Spaces become tabs before the placeholders are substituted, so a substituted value
            ' containing spaces stays one token, and $SPACE yields a literal space that is not a
            ' separator.
            sFormula = sFormula.Replace(" ", vbTab)

            sFormula = sFormula.Replace("$PRICE", sPrice)
            sFormula = sFormula.Replace("$ANSWER", sAnswer)
            sFormula = sFormula.Replace("$STAND", sStand)
            sFormula = sFormula.Replace("$UNIT", sUnit)
            sFormula = sFormula.Replace("$SPACE", " ")

            ' Two adjacent spaces give an empty token, which is pushed as an operand.
            vSpace = Split(sFormula, vbTab)

            ' vS is the stack and t the index of its top, -1 when empty; the stack never needs
            ' more slots than there are tokens.
            ReDim vS(UBound(vSpace))

            t = -1

            For i = 0 To UBound(vSpace) Step 1
                Select Case vSpace(i)
                    Case "=", "<>", "<", ">", "<=", ">="
                        xs = vS(t - 1)
                        ys = vS(t)

                        ' If either side of a comparison is numeric, a non-numeric side becomes 0,
                        ' and a numeric side is converted by ThatsNullCur if it is under 10
                        ' characters or has a decimal point; longer digit strings without a point
                        ' stay as they are.
                        If IsNumeric(xs) Or IsNumeric(ys) Then
                            If IsNumeric(xs) Then
                                If Len(ThatsNull(xs)) < 10 OrElse InStr(ThatsNull(xs), ".") > 0 Then
                                    xs = ThatsNullCur(xs, 0)
                                End If
                            Else
                                xs = 0
                            End If

                            If IsNumeric(ys) Then
                                If Len(ThatsNull(ys)) < 10 OrElse InStr(ThatsNull(ys), ".") > 0 Then
                                    ys = ThatsNullCur(ys, 0)
                                End If
                            Else
                                ys = 0
                            End If
                        End If
                End Select

                Select Case vSpace(i)
                    Case "=" : GoTo aEqual
                    Case "<>" : GoTo aMiddle
                    Case "<" : GoTo aLittle
                    Case ">" : GoTo aLarge
                    Case "<=" : GoTo aLillit
                    Case ">=" : GoTo aLargit

                    Case "+" : GoTo aAdd
                    Case "-" : GoTo aSub
                    Case "*" : GoTo aMulti
                    Case "/" : GoTo aDiv

                        ' 追加
                    Case "AND" : GoTo aAnd
                    Case "OR" : GoTo aOr
                    Case "&" : GoTo aConcat
                    Case "\" : GoTo aBS
                    Case "%" : GoTo aP
                    Case "^" : GoTo aSinn
                    Case "FRACT" : GoTo aFRACT
                    Case "ROUND" : GoTo aROUND
                    Case "ROUNDUP" : GoTo aROUNDUP
                    Case "ROUNDDOWN" : GoTo aROUNDDOWN
                    Case "EFFECT" : GoTo aEFFECT
                    Case "EFFECTUP" : GoTo aEFFECTUP
                    Case "EFFECTDOWN" : GoTo aEFFECTDOWN
                    Case "FORMAT" : GoTo aFORMAT
                    Case "REPLACE" : GoTo aREPLACE
                    Case "TRIM" : GoTo aTRIM
                    Case "ATRIM" : GoTo aATRIM

                    Case "LOG" : GoTo aLOG

                    Case Else : GoTo aOthers
                End Select

aEqual:
                ' Each binary operator writes its result into the lower operand's slot, and the
                ' shared decrement at aNext then pops the upper one.
                vS(t - 1) = xs = ys : GoTo aNext
aMiddle:
                vS(t - 1) = xs <> ys : GoTo aNext
aLittle:
                vS(t - 1) = xs < ys : GoTo aNext
aLarge:
                vS(t - 1) = xs > ys : GoTo aNext
aLillit:
                vS(t - 1) = xs <= ys : GoTo aNext
aLargit:
                vS(t - 1) = xs >= ys : GoTo aNext

aAdd:
                vS(t - 1) = Val(vS(t - 1)) + Val(vS(t)) : GoTo aNext
aSub:
                vS(t - 1) = Val(vS(t - 1)) - Val(vS(t)) : GoTo aNext
aMulti:
                vS(t - 1) = Val(vS(t - 1)) * Val(vS(t)) : GoTo aNext
aDiv:
                ' Division, integer division and modulo by zero yield 0 instead of raising an
                ' error.
                If Val(vS(t)) = 0 Then vS(t - 1) = 0 : GoTo aNext
                vS(t - 1) = Val(vS(t - 1)) / Val(vS(t)) : GoTo aNext

                ' 追加
aAnd:
                vS(t - 1) = CType(vS(t - 1), Boolean) And CType(vS(t), Boolean) : GoTo aNext
aOr:
                vS(t - 1) = CType(vS(t - 1), Boolean) Or CType(vS(t), Boolean) : GoTo aNext
aConcat:
                vS(t - 1) = ThatsNull(vS(t - 1)) & ThatsNull(vS(t)) : GoTo aNext
aBS:
                If Val(vS(t)) = 0 Then vS(t - 1) = 0 : GoTo aNext
                vS(t - 1) = Int(Val(vS(t - 1)) / Val(vS(t))) : GoTo aNext
aP:
                If Val(vS(t)) = 0 Then vS(t - 1) = 0 : GoTo aNext
                vS(t - 1) = Val(vS(t - 1)) Mod Val(vS(t)) : GoTo aNext
aSinn:
                vS(t - 1) = Val(vS(t - 1)) ^ Val(vS(t)) : GoTo aNext
aFRACT:
                vS(t - 1) = Fract(vS(t - 1), ThatsNull(vS(t))) : GoTo aNext
aROUND:
                vS(t - 1) = RoundCur(vS(t - 1), vS(t)) : GoTo aNext
aROUNDUP:
                vS(t - 1) = RoundUpCur(vS(t - 1), vS(t)) : GoTo aNext
aROUNDDOWN:
                vS(t - 1) = RoundDownCur(ThatsNullCur(vS(t - 1), 0), vS(t)) : GoTo aNext
aEFFECT:
                vS(t - 1) = Effect(vS(t - 1), vS(t)) : GoTo aNext
aEFFECTUP:
                vS(t - 1) = EffectUp(vS(t - 1), vS(t)) : GoTo aNext
aEFFECTDOWN:
                vS(t - 1) = EffectDown(vS(t - 1), vS(t)) : GoTo aNext
aFORMAT:
                ' The 1E-8 added here shifts the value slightly upward before FormatNumericDecimal
                ' applies the format string taken from the top entry.
                vS(t - 1) = FormatNumericDecimal(Val(vS(t - 1)) + 0.00000001, ThatsNull(vS(t))) : GoTo aNext
aREPLACE:
                ' REPLACE takes three operands: after the first decrement, vS(t-1) is the text,
                ' vS(t) the search string and vS(t+1) the replacement, so two entries are removed
                ' in all.
                t = t - 1 : vS(t - 1) = Replace(ThatsNull(vS(t - 1)), ThatsNull(vS(t)), ThatsNull(vS(t + 1))) : GoTo aNext
aTRIM:
                ' Unary functions raise t here so that the decrement at aNext leaves the depth
                ' unchanged and the top entry is replaced in place.
                t = t + 1 : vS(t - 1) = Trim(ThatsNull(vS(t - 1))) : GoTo aNext
aATRIM:
                t = t + 1 : vS(t - 1) = Atrim(ThatsNull(vS(t - 1))) : GoTo aNext
aLOG:
                t = t + 1 : vS(t - 1) = Math.Log(vS(t - 1)) : GoTo aNext

aOthers:
                ' Any other token is an operand; the second increment offsets the decrement at
                ' aNext, so the net effect is a push.
                t = t + 1 : vS(t) = vSpace(i) : t = t + 1
aNext:
                t = t - 1
            Next

            ' A DBNull result is reported as 0.
            If IsDBNull(vS(0)) Then vS(0) = 0

            CalcFormula = ThatsNull(vS(0))
        Else
            CalcFormula = ""
        End If

        If Err.Number <> 0 Then
            Err.Clear()
        End If

        Exit Function
ChkErr:
        ' Overflow (6) and division by zero (11) put 0 in the current result slot; every error
        ' resumes at the next statement, so a malformed formula still returns whatever is in
        ' vS(0).
        Select Case Err.Number
            Case 6, 11
                vS(t - 1) = 0
                Resume Next
            Case Else
                Resume Next
        End Select
    End Function

    ''' <summary>
    ''' Runs ShowBeforeVal and discards any error it raises.
    ''' </summary>
    Private Sub ButtonShowBeforeVal_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonShowBeforeVal.Click
        On Error Resume Next

        ShowBeforeVal()

        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

End Class
