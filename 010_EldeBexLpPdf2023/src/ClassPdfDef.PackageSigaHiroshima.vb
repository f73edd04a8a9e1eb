' Rewrites package rows of one report in the shared head table for Shiga and Hiroshima print
' layouts, and scales quantities for Hiroshima. Both package methods walk rows in ReportNo, LineNo
' order. A LineNo 0 row becomes the base, and later title-change rows append their breakdown lines
' to that base's TEMP2. A unit or total marker row sets a flag so that only the rows after it are
' folded in and hidden through Musi. The quantity method multiplies quantities of rows with no
' level text by the last qualifying Level3 quantity.
Option Explicit On
Imports System.Runtime.InteropServices

Partial Friend Class ClassPdfDef


#Region "滋賀"
    ''' <summary>
    ''' 【滋賀】
    ''' 表題変更行のパッケージ名と内訳を、パッケージ先頭行のTEMP2にまとめる
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetMdbStreamHeadSpecialPackageSiga2021(ByVal eTargetReport As EnumReport)

        ' A failing statement is skipped and the loop goes on; any leftover error is cleared at
        ' the end.
        On Error Resume Next

        Dim drHead() As DataRow
        Dim i As Integer

        Dim flgR5Chg As Boolean

        Dim intR2OutlineBase As Integer

        drHead = gdtHead.Select("ReportId=" & eTargetReport, "ReportNo,LineNo")

        If drHead Is Nothing OrElse drHead.Length <= 0 Then Exit Sub


        intR2OutlineBase = -1

        For i = 0 To drHead.Length - 1

            If drHead(i)("ReportNo") <= 0 Then Continue For

            ' LineNo 0 opens a new package, so the previous base's TEMP2 loses the leading newline
            ' that each appended block starts with.
            If drHead(i)("LineNo") = 0 Then


                If intR2OutlineBase > -1 Then
                    If ThatsNull(drHead(intR2OutlineBase)("TEMP2")).StartsWith(vbNewLine) Then
                        drHead(intR2OutlineBase)("TEMP2") = drHead(intR2OutlineBase)("TEMP2").Substring(2)
                    End If
                End If

                intR2OutlineBase = i
                ' The flag resets per package, so breakdown folding starts only after that
                ' package's own 単位当り or 合計 row.
                flgR5Chg = False

            Else '表題変更行


                ' Title-change rows that come before any package head have no TEMP2 to receive
                ' their text.
                If intR2OutlineBase <= -1 Then Continue For

                If ThatsNull(drHead(i)("hName")) <> "単位当り" AndAlso ThatsNull(drHead(i)("hName")) <> "合計" Then

                    ' Before the marker row, the row stays visible: Temp3 is joined to Outline1,
                    ' and an empty unit gets a full-width space.
                    If Not flgR5Chg Then

                        If ThatsNull(drHead(i)("Temp3")) <> "" Then
                            drHead(i)("Outline1") = (ThatsNull(drHead(i)("Outline1")) & " " & ThatsNull(drHead(i)("Temp3"))).Trim()
                        End If

                        If ThatsNull(drHead(i)("hUnit")) = "" Then
                            drHead(i)("hUnit") = "　"
                        End If

                    Else
                        ' After the marker, the row is hidden and its Temp1 lines are paired by
                        ' position with Level0 to Level3.
                        drHead(i)("Musi") = 1

                        Dim strR5 = ThatsNull(drHead(i)("Temp1"))
                        Dim strR1 = Split(strR5, vbNewLine)

                        Dim strR2(3) As String

                        strR2(0) = ThatsNull(drHead(i)("Level0"))    'R2
                        strR2(1) = ThatsNull(drHead(i)("Level1"))    'R3
                        strR2(2) = ThatsNull(drHead(i)("Level2"))    'R4
                        strR2(3) = ThatsNull(drHead(i)("Level3"))    'R5

                        If strR1.Length > 0 Then

                            Dim flgChange As Boolean = False

                            ' Resizing drops level values past the Temp1 line count, or adds empty
                            ' entries when Temp1 has more than four lines.
                            ReDim Preserve strR2(strR1.Length - 1)

                            ' Folding happens only when the first Temp1 line starts with an
                            ' uppercase A to Z letter.
                            For x = 0 To 25
                                If strR1(0).StartsWith(Chr(65 + x)) Then
                                    flgChange = True
                                    Exit For
                                End If
                            Next

                            If flgChange Then

                                Dim strWork As String = ""
                                ' For example, Temp1 "A" and "B" with Level0 "x" and Level1 "y"
                                ' append newline, "A x", newline, "B y".
                                For z = 0 To strR1.Length - 1
                                    strWork &= vbNewLine & strR1(z) & " " & strR2(z)
                                Next

                                drHead(intR2OutlineBase)("TEMP2") &= strWork

                            End If


                        End If

                    End If

                Else
                    ' The marker row itself is hidden and arms folding for the rows that follow
                    ' it.
                    drHead(i)("Musi") = 1
                    flgR5Chg = True
                End If

                '除外するもの
                drHead(i)("Level0") = ""
                drHead(i)("Level1") = ""
                drHead(i)("Level2") = ""
                drHead(i)("Level3") = ""

                ' All of a title-change row's level and temp text is blanked whichever branch ran,
                ' so only the base keeps the gathered text.
                drHead(i)("Temp1") = ""
                drHead(i)("Temp2") = ""
                drHead(i)("Temp3") = ""


            End If

        Next

        ' The last package has no following head row to trim it, so its TEMP2 is trimmed here.
        If intR2OutlineBase > -1 Then
            If ThatsNull(drHead(intR2OutlineBase)("TEMP2")).StartsWith(vbNewLine) Then
                drHead(intR2OutlineBase)("TEMP2") = drHead(intR2OutlineBase)("TEMP2").Substring(2)
            End If
        End If


        If Err.Number Then Err.Clear()


    End Sub
#End Region

#Region "広島"
    ''' <summary>
    ''' 【広島】パッケージの構成比{Ｋ，Ｒ，Ｚ，Ｓ，ＰＲＩＣＥ}と内訳を設定する
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetMdbStreamHeadSpecialPackageHiroshima2021(ByVal eTargetReport As EnumReport)

        On Error Resume Next

        Dim drHead() As DataRow
        Dim i As Integer
        Dim strOutline1 As String = ""

        Dim intR2OutlineBase As Integer

        Dim flgR5Chg As Boolean

        drHead = gdtHead.Select("ReportId=" & eTargetReport, "ReportNo,LineNo")

        If drHead Is Nothing OrElse drHead.Length <= 0 Then Exit Sub

        intR2OutlineBase = -1

        For i = 0 To drHead.Length - 1

            If drHead(i)("ReportNo") <= 0 Then Continue For

            If drHead(i)("LineNo") = 0 Then

                If intR2OutlineBase > -1 Then
                    If ThatsNull(drHead(intR2OutlineBase)("TEMP2")).StartsWith(vbNewLine) Then
                        drHead(intR2OutlineBase)("TEMP2") = drHead(intR2OutlineBase)("TEMP2").Substring(2)
                    End If
                End If

                intR2OutlineBase = i

                ' On the head row, TEMP3 is merged into hStand and then emptied.
                If ThatsNull(drHead(i)("TEMP3")) <> "" Then
                    drHead(i)("hStand") = (ThatsNull(drHead(i)("hStand")) & " " & ThatsNull(drHead(i)("TEMP3"))).Trim()
                    drHead(i)("TEMP3") = ""  '2024-01-25
                End If


                strOutline1 = ThatsNull(drHead(i)("Outline1"))    'Outline1
                If strOutline1.StartsWith("機械構成比") Then
                    ' The labelled replacements must run before the bare "%" replacement, because
                    ' each label includes "%". For example,
                    ' "機械構成比:10%労務構成比:20%材料構成比:30%市場単価構成比:40%標準単価：1000" becomes
                    ' "K:10,R:20,Z:30,S:40,PRICE:1000".
                    strOutline1 = (strOutline1 _
                                                .Replace("機械構成比:", "K:") _
                                                .Replace("%労務構成比:", ",R:") _
                                                .Replace("%材料構成比:", ",Z:") _
                                                .Replace("%市場単価構成比:", ",S:") _
                                                .Replace("%標準単価：", ",PRICE:") _
                                                .Replace("%", ","))

                    ' A trailing comma is added so every value, PRICE included, ends in a comma
                    ' before the two helpers refine the string.
                    strOutline1 &= ","
                    strOutline1 = GetPackageOutlineR1Per(strOutline1, drHead, i)

                    strOutline1 = DeletePackageStandardPriceComma(strOutline1)

                Else
                    ' A head row whose Outline1 does not begin with 機械構成比 has its Outline1
                    ' cleared.
                    strOutline1 = ""
                End If
                drHead(i)("Outline1") = strOutline1  'Outline1

                flgR5Chg = False

            Else '表題変更行


                If intR2OutlineBase <= -1 Then Continue For


                ' A 積算単価 row, a ＊合計＊ or ＊単位当たり＊ standard, or a name ending in 当り is hidden and
                ' arms folding; it skips straight to clearing its levels.
                If ThatsNull(drHead(i)("hName")) = "積算単価" Then
                    drHead(i)("Musi") = 1
                    flgR5Chg = True
                    GoTo FreeLine
                Else

                    '2024-06-19【標準単価：】と「合計」と単位当りのレベルアップ
                    If ATrim(ThatsNull(drHead(i)("hStand"))).IndexOf("＊合計＊") > -1 _
                     OrElse ATrim(ThatsNull(drHead(i)("hStand"))).IndexOf("＊単位当たり＊") > -1 _
                     OrElse ATrim(ThatsNull(drHead(i)("hName"))).EndsWith("当り") Then


                        drHead(i)("Musi") = 1
                        flgR5Chg = True
                        GoTo FreeLine
                    End If

                End If

                ' Rows before the marker keep their visibility, and only their level text is
                ' cleared at FreeLine.
                If flgR5Chg Then

                    drHead(i)("Musi") = 1


                    '        TEMP2処理
                    Dim strR2() As String = Split(ThatsNull(drHead(i)("Level0")), vbNewLine)
                    Dim strR3() As String = Split(ThatsNull(drHead(i)("Level1")), vbNewLine)
                    Dim strR4() As String = Split(ThatsNull(drHead(i)("Level2")), vbNewLine)
                    Dim strR5() As String = Split(ThatsNull(drHead(i)("Level3")), vbNewLine)

                    ' Unlike Shiga, the breakdown comes from the level columns themselves. Folding
                    ' requires Level0's first line to look like an uppercase letter followed by
                    ' "=".
                    If strR2.Length > 0 Then
                        Dim flgChange As Boolean = False

                        For x = 0 To 25
                            If strR2(0).StartsWith(Chr(65 + x) & "=") Then
                                flgChange = True
                                Exit For
                            End If
                        Next

                        If flgChange Then

                            ' Level1 to Level3 are fitted to Level0's line count, so each Level0
                            ' line can index them without going past the end.
                            ReDim Preserve strR3(strR2.Length - 1)
                            ReDim Preserve strR4(strR2.Length - 1)
                            ReDim Preserve strR5(strR2.Length - 1)


                            Dim strWork As String = ""

                            ' Each Level0 line pairs with the same Level1 line, and a non-empty
                            ' Level2 line adds a second line with Level3. For example, "A=1" and
                            ' "m" give "A=1 m".
                            For z = 0 To strR2.Length - 1
                                strWork &= vbNewLine & (ThatsNull(strR2(z)) & " " & ThatsNull(strR3(z))).Trim()
                                If strR4.Length > z Then
                                    If ThatsNull(strR4(z)).Length > 0 Then
                                        strWork &= vbNewLine & (ThatsNull(strR4(z)) & " " & ThatsNull(strR5(z))).Trim
                                    End If
                                End If
                            Next

                            drHead(intR2OutlineBase)("TEMP2") &= strWork

                        End If

                    End If

                End If


' Only Level0 to Level3 are cleared here; the TEMP columns of title-change rows are left as they
' are.
FreeLine:

                '除外するもの
                drHead(i)("Level0") = ""
                drHead(i)("Level1") = ""
                drHead(i)("Level2") = ""
                drHead(i)("Level3") = ""


            End If

        Next

        ' The last package's TEMP2 has no later head row to trim it, so it is trimmed here.
        If intR2OutlineBase > -1 Then
            If ThatsNull(drHead(intR2OutlineBase)("TEMP2")).StartsWith(vbNewLine) Then
                drHead(intR2OutlineBase)("TEMP2") = drHead(intR2OutlineBase)("TEMP2").Substring(2)
            End If
        End If

        If Err.Number Then Err.Clear()


    End Sub
#End Region

#Region "【広島】数量訂正"
    ''' <summary>
    ''' 【広島】数量訂正
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetMdbStreamHeadSpecialHiroshimaKousyuQuant(ByVal eTargetReport As EnumReport)

        On Error Resume Next

        Dim drHead() As DataRow
        Dim i As Integer
        Dim j As Integer
        Dim strHead As String

        Dim flgChange As Boolean

        Dim decMaxNum As Decimal

        ' Unlike the package methods, only rows with positive ReportNo and non-negative LineNo are
        ' fetched.
        drHead = gdtHead.Select("ReportId=" & eTargetReport & " AND ReportNo > 0 AND LineNo >= 0", "ReportNo,LineNo")

        If drHead Is Nothing OrElse drHead.Length <= 0 Then Exit Sub

        For j = 0 To drHead.Length - 1

            ' i ends as the index of the first non-empty level, or 4 when all four are empty.
            For i = 0 To 3
                strHead = "Level" & i
                If ThatsNull(drHead(j)(strHead)) <> "" Then
                    Exit For
                End If
            Next

            Select Case i

                ' Case 3 means only Level3 has text; such a row decides whether the rows after it
                ' get scaled.
                Case 3

                    If ThatsNull(drHead(j)("Outline1")).IndexOf("単価割戻し") > -1 Then
                        flgChange = False
                        Continue For
                    End If


                    ' A quantity of 0 or 1 would leave following rows unchanged or zero them, so
                    ' it disables scaling instead.
                    Select Case ThatsNullNum(drHead(j)("Quantity1"))
                        Case 0, 1
                            flgChange = False
                            Continue For
                    End Select

                    flgChange = True
                    ' For example, a Level3 row with quantity 3 turns later all-empty-level
                    ' quantities of 2 into 6.
                    decMaxNum = ThatsNullNum(drHead(j)("Quantity1"))


                ' Case 4 rows do not reset the flag, so every consecutive all-empty row is
                ' multiplied. The flag also carries across a ReportNo change.
                Case 4
                    If flgChange Then
                        drHead(j)("Quantity1") = decMaxNum * drHead(j)("Quantity1")

                    End If


                ' A row whose first text is in Level0 to Level2 ends the scaled run.
                Case Else
                    flgChange = False

            End Select

        Next


        If Err.Number Then Err.Clear()

    End Sub

#End Region


End Class
