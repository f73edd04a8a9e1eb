' Three report-specific routines of ClassPdfDef rewrite the rows of the shared table gdtHead for
' one report, after the rows have been loaded. Each routine selects that report's rows sorted by
' ReportNo and LineNo. In those rows, a row with LineNo 0 heads a group and the rows that follow
' it are its details. Condition or parameter details are folded into the heading row's Temp2
' column as text and then deleted, and the remaining details are cleaned or deleted. Each routine
' runs under On Error Resume Next and clears Err before it returns.
Option Strict Off
Option Explicit On

Partial Friend Class ClassPdfDef
    ''' <summary>
    ''' Works in two passes. The first pass splits the plain detail rows and renumbers the rows
    ''' under each heading. The second pass reselects the rows, folds the condition rows into the
    ''' heading's Temp2 and cleans or deletes the rest.
    ''' </summary>
    Private Overloads Sub SetMdbStreamHeadSpecialPackageTakayamasi2024(ByVal eTargetReport As EnumReport)
        Dim bPack As Boolean
        Dim k As Integer
        ' With Resume Next, a runtime error skips only the failing statement, so a row can be left
        ' half-updated while the loops carry on.
        On Error Resume Next

        Dim nLineNoOya As Integer
        Dim dr() As DataRow
        ' The array is a snapshot, so rows added or deleted in this loop do not change which rows
        ' it visits.
        dr = gdtHead.Select("ReportId=" & eTargetReport, "ReportNo,LineNo")
        Dim i As Integer
        Dim nRowPack As DataRow

        If Not dr Is Nothing Then
            If dr.Length > 0 Then
                For i = 0 To dr.Length - 1

                    ' Rows with ReportNo 0 or less are left untouched by both passes.
                    If dr(i).Item("ReportNo") > 0 Then

                        '工種の場合
                        If dr(i).Item("LineNo") = 0 Then
                            ' Under each heading, line numbers are reassigned from 101 upward.
                            ' bPack records whether a condition row has been met yet under that
                            ' heading. Rows before the first heading start from k = 0.
                            k = 101
                            bPack = False
                        Else
                            '工種でない場合
                            If bPack = False Then
                                ' A row counts as the start of the conditions when its trimmed
                                ' hName begins with 条件名称 or its hName begins with J0.
                                If ATrim(ThatsNull(dr(i).Item("hName"))).StartsWith("条件名称") = False _
                                   AndAlso ThatsNull(dr(i).Item("hName")).StartsWith("J0") = False Then
                                    GoTo Continue_
                                End If
                            End If

                            ' From the first condition row on, every later row under the same
                            ' heading is only renumbered and never split.
                            bPack = True
                            dr(i).Item("LineNo") = k
                            k = k + 1
                            Continue For
Continue_:
                            ' Each plain detail row becomes two new rows: a copy with hStand
                            ' cleared, then a row whose name is the old hStand. For example, with
                            ' k = 101 they get LineNo 101 and 102, and the next row starts at 103.
                            nRowPack = ModuleDataBase.gdtHead.NewRow
                            Dim nRowParent As DataRow = ModuleDataBase.gdtHead.NewRow
                            For j As Integer = 0 To gdtHead.Columns.Count - 1
                                nRowPack.Item(j) = dr(i).Item(j)
                                nRowParent.Item(j) = dr(i).Item(j)
                            Next

                            nRowPack.Item("LineNo") = k
                            nRowPack.Item("hStand") = ""
                            nRowPack.Item("Quantity2") = 0

                            k = k + 1

                            nRowParent.Item("LineNo") = k
                            ' The second row moves the hStand text into hName and the Quantity2
                            ' value into Quantity1, so each row keeps a single name and quantity.
                            nRowParent.Item("hName") = ThatsNull(nRowParent.Item("hStand"))
                            nRowParent.Item("hStand") = ""
                            nRowParent.Item("Quantity1") = nRowParent.Item("Quantity2")
                            nRowParent.Item("Quantity2") = 0

                            k = k + 1

                            ModuleDataBase.gdtHead.Rows.Add(nRowPack)
                            ModuleDataBase.gdtHead.Rows.Add(nRowParent)
                            ' The original is deleted only after both copies have been added, so
                            ' its values are still readable while they are built.
                            dr(i).Delete()

                        End If
                    End If
                Next
            End If
        End If

        ' Reselecting picks up the rows added above in their new LineNo order, and Select's
        ' default current-rows state leaves out the deleted originals.
        dr = gdtHead.Select("ReportId=" & eTargetReport, "ReportNo,LineNo")
        If Not dr Is Nothing Then
            If dr.Length > 0 Then
                nLineNoOya = -1
                For i = 0 To dr.Length - 1

                    If dr(i).Item("ReportNo") > 0 Then

                        '工種の場合
                        If dr(i).Item("LineNo") = 0 Then
                            ' nLineNoOya is the heading's index in this array. Later condition
                            ' rows write into dr(nLineNoOya), so a heading must come first.
                            nLineNoOya = i
                            bPack = False
                        Else

                            '工種でない場合
                            If bPack = False Then
                                If ATrim(ThatsNull(dr(i).Item("hName"))).StartsWith("条件名称") = False _
                                   AndAlso ThatsNull(dr(i).Item("hName")).StartsWith("J0") = False Then
                                    GoTo Continue_2
                                End If
                            End If

                            bPack = True
                            Dim strTemp As String
                            strTemp = ThatsNull(dr(i).Item("Temp1"))
                            ' The line breaks are normalized before splitting. Split always
                            ' returns at least one element, so the real test below is whether
                            ' Temp1 and Temp3 have the same number of lines.
                            Dim strThis1() As String = strTemp.Replace(vbCrLf, vbLf).Split(vbLf)
                            strTemp = ThatsNull(dr(i).Item("Temp3"))
                            Dim strThis3() As String = strTemp.Replace(vbCrLf, vbLf).Split(vbLf)
                            Dim strTemp2Add As String
                            strTemp2Add = ""
                            If strThis1.Length > 0 _
                            AndAlso strThis1.Length = strThis3.Length Then
                                Dim iLine As Integer = 0
                                ' A first line starting with 条件名称 is taken as a heading line and
                                ' is not paired.
                                If ATrim(strThis1(0)).StartsWith("条件名称") Then iLine = 1
                                Dim strTemp2 As String
                                For j As Integer = iLine To strThis1.Length - 1
                                    ' Example: Temp1 "条件名称\r\nA\r\nB" with Temp3 "X\r\n1\r\n2"
                                    ' appends "\r\nA=1\r\nB=2".
                                    strTemp2Add = strTemp2Add & vbCrLf & ThatsNull(strThis1(j)) & "=" & ThatsNull(strThis3(j))
                                Next
                                strTemp2 = ThatsNull(dr(nLineNoOya).Item("Temp2")) & strTemp2Add
                                ' When the heading's Temp2 was empty, the text would begin with
                                ' the separator, so the leading two characters are cut.
                                If strTemp2.StartsWith(vbCrLf) Then
                                    strTemp2 = strTemp2.Substring(2)
                                End If
                                dr(nLineNoOya).Item("Temp2") = strTemp2
                            End If
                            ' The condition row is deleted even when the line counts differ, in
                            ' which case its text is not carried over.
                            dr(i).Delete()
                            Continue For
Continue_2:
                            ' The checks are tried in order. A tab-separated 当り pattern in hName
                            ' deletes the row, and the same pattern in hStand clears hStand and
                            ' the Temp columns but keeps the row.
                            If CBool(RegFind(ThatsNull(dr(i).Item("hName")), "\d*" & vbTab & ".*" & vbTab & "当り", 0)) Then
                                dr(i).Delete()
                            ElseIf CBool(RegFind(ThatsNull(dr(i).Item("hStand")), "\d*" & vbTab & ".*" & vbTab & "当り", 0)) Then
                                dr(i).Item("hStand") = ""
                                dr(i).Item("Temp1") = ""
                                dr(i).Item("Temp2") = ""
                                dr(i).Item("Temp3") = ""
                            ElseIf ATrim(ThatsNull(dr(i).Item("hStand"))).StartsWith("条件名称") Then
                                dr(i).Delete()
                            Else
                                dr(i).Item("Temp1") = ""
                                dr(i).Item("Temp2") = ""
                                dr(i).Item("Temp3") = ""
                            End If
                        End If
                    End If
                Next
            End If
        End If

        ' Clearing Err keeps an error that was skipped here from showing in the caller's Err
        ' state.
        If Err.Number Then Err.Clear()


    End Sub

    ''' <summary>
    ''' A heading whose name starts with SP is marked as a package, and the SP prefix is removed
    ''' from it and from its matching detail rows. Numbered parameter rows are collected into the
    ''' heading's Temp2, and a 合計 row can replace the heading's quantity and unit.
    ''' </summary>
    Private Overloads Sub SetMdbStreamHeadSpecialPackageTotikairyo2022(ByVal eTargetReport As EnumReport)
        On Error Resume Next

        Dim nLineNo As Integer
        Dim strTemp As String = ""
        Dim strPack As String = ""

        Dim dr() As DataRow
        dr = gdtHead.Select("ReportId=" & eTargetReport, "ReportNo,LineNo")
        If Not dr Is Nothing Then
            If dr.Length > 0 Then
                nLineNo = -1
                For i As Integer = 0 To dr.Length - 1
                    If dr(i).Item("ReportNo") > 0 Then
                        If dr(i).Item("LineNo") = 0 Then
                            ' The test on "SP" alone also covers "SP ". The longer prefix is
                            ' checked first below, so the space goes too.
                            If (ThatsNull(dr(i).Item("hName")).Trim.StartsWith("SP ") = False _
                                   AndAlso ThatsNull(dr(i).Item("hName")).Trim.StartsWith("SP") = False) Then
                                GoTo Continue_
                            End If
                            Dim strSP As String = ""
                            If ThatsNull(dr(i).Item("hName")).Trim.StartsWith("SP ") Then
                                strSP = "SP "
                            Else
                                strSP = "SP"
                            End If
                            dr(i).Item("hName") = ThatsNull(dr(i).Item("hName")).Trim.Substring(strSP.Length)
                            dr(i).Item("IsPackage") = 1

                            Dim dr2() As DataRow
                            ' The matching rows are found by UserCode, UserCodeType and LineNo > 0
                            ' across the whole table, not only within this report.
                            dr2 = gdtHead.Select("UserCode=" & dr(i).Item("UserCode") _
                                     & " AND UserCodeType=" & dr(i).Item("UserCodeType").ToString _
                                     & " AND LineNo>0")
                            For j As Integer = 0 To dr2.Length - 1
                                ' The prefix test uses the untrimmed name, and the cut is made on
                                ' the trimmed name. Matching rows also get " SP" appended to
                                ' Outline1.
                                If ThatsNull(dr2(j).Item("hName")).StartsWith(strSP) Then
                                    dr2(j).Item("hName") = ThatsNull(dr2(j).Item("hName")).Trim.Substring(strSP.Length)
                                    dr2(j).Item("Outline1") = (ThatsNull(dr2(j).Item("Outline1")) & " SP").Trim
                                End If
                            Next
' Both SP and non-SP headings reach this point. The heading's Level0 text is moved into strPack
' and cleared from the row.
Continue_:
                            If ThatsNull(dr(i).Item("Level0")) <> "" Then
                                strPack = ThatsNull(dr(i).Item("Level0"))
                                dr(i).Item("Level0") = ""
                            Else
                                strPack = ""
                            End If
                            nLineNo = i
                            ' strTemp is reset so that parameters from the previous heading do not
                            ' carry over.
                            strTemp = ""
                        Else
                            If nLineNo > -1 Then

                                ' The patterns match a name that starts with one or two digits
                                ' followed by ")".
                                If ThatsNull(dr(i).Item("hName")) Like "#)*" _
                               OrElse ThatsNull(dr(i).Item("hName")) Like "##)*" Then
                                    If strTemp <> "" Then strTemp = strTemp & vbCrLf
                                    ' Example: hName "1)A" with Temp1 "5" and hStand "2)B" with
                                    ' Temp2 "7" adds "1)A = 5\r\n2)B = 7".
                                    strTemp = strTemp & ThatsNull(dr(i).Item("hName")) _
                                    & " = " & ThatsNull(dr(i).Item("Temp1"))
                                    If ThatsNull(dr(i).Item("hStand")) <> "" Then
                                        If strTemp <> "" Then strTemp = strTemp & vbCrLf
                                        strTemp = strTemp & ThatsNull(dr(i).Item("hStand")) _
                                        & " = " & ThatsNull(dr(i).Item("Temp2"))
                                    End If
                                    ' The heading's Temp2 is overwritten with the whole
                                    ' accumulated text each time, so after the last numbered row
                                    ' it holds all of them.
                                    dr(nLineNo).Item("Temp2") = strTemp

                                    dr(i).Delete()
                                    ' The jump lands just before Next, so the deleted row is not
                                    ' examined further.
                                    GoTo Continue_2

                                ElseIf ThatsNull(dr(i).Item("hName")).Trim = "" Then

                                    ' Rows with a blank name are handled by their hStand. 合計 and
                                    ' empty rows are deleted, and any other value leaves the row
                                    ' unchanged.
                                    Select Case ATrim(ThatsNull(dr(i).Item("hStand")))
                                        Case "合計"

                                            'この合計行がある工種に対して後処理する
                                            If strPack <> "" Then

                                                ' Full-width and half-width spaces are removed so
                                                ' that the tab-separated pattern can match.
                                                Dim strWork As String = ThatsNull(dr(i).Item("Outline1")).Replace("　", "").Replace(" ", "")
                                                If strWork <> "" Then
                                                    ' A match is read from the "TRUE" string that
                                                    ' RegFind returns for part 0. Parts 2 and 3 are then
                                                    ' taken as the quantity and the unit.
                                                    If RegFind(strWork, "算出数量" & vbTab & "\d+" & vbTab & ".*", 0) = "TRUE" Then

                                                        Dim TestQuantity As Decimal = ThatsNullNum(RegFind(strWork, "算出数量" & vbTab & "\d+" & vbTab & ".*", 2))
                                                        Dim strUnit As String
                                                        strUnit = RegFind(strWork, "算出数量" & vbTab & "\d+" & vbTab & ".*", 3)
                                                        If TestQuantity > 0 AndAlso strUnit <> "" Then
                                                            ' The heading's Quantity1 and hUnit are replaced
                                                            ' only when the quantity is positive and the unit
                                                            ' differs from the heading's former Level0 text.
                                                            If strPack <> strUnit Then
                                                                dr(nLineNo).Item("Quantity1") = ModulePdfProc.GetNumInText(ThatsNull(TestQuantity))
                                                                dr(nLineNo).Item("hUnit") = strUnit
                                                            End If
                                                        End If

                                                    End If
                                                End If

                                            End If

                                            '集約行を削除する
                                            dr(i).Delete()

                                        Case ""
                                            dr(i).Delete()

                                    End Select
                                Else
                                    ' Other named detail rows stay, with their Temp1 and Temp2
                                    ' cleared.
                                    dr(i).Item("Temp1") = ""
                                    dr(i).Item("Temp2") = ""
                                End If
                            End If
                        End If
                    End If
Continue_2:
                Next
            End If
        End If

        If Err.Number Then Err.Clear()

    End Sub

    ''' <summary>
    ''' Detail rows before a marker row are kept, with their Level and Temp columns cleared. After a
    ''' marker, each detail row's Level texts are reformatted, appended to the heading's Temp2, and
    ''' the row is deleted.
    ''' </summary>
    Private Overloads Sub SetMdbStreamHeadSpecialConditionKyoto2021(ByVal eTargetReport As EnumReport)
        Dim bKeikei As Boolean
        On Error Resume Next

        Dim dr() As DataRow
        Dim i As Integer
        Dim j As Integer
        Dim nLineNoOya As Integer

        dr = gdtHead.Select("ReportId=" & eTargetReport, "ReportNo,LineNo")

        If Not dr Is Nothing Then
            If dr.Length > 0 Then
                nLineNoOya = -1
                For i = 0 To dr.Length - 1
                    If dr(i).Item("ReportNo") > 0 Then
                        If dr(i).Item("LineNo") = 0 Then
                            nLineNoOya = i
                            ' bKeikei is True just after a heading. It turns False at the first
                            ' marker row, and from there on the detail rows are treated as
                            ' conditions.
                            bKeikei = True
                        Else
                            '明細行
                            If ThatsNull(dr(i).Item("hName")) <> "計" _
                            AndAlso ThatsNull(dr(i).Item("hName")) <> "諸雑費（丸め）" _
                                AndAlso ThatsNull(dr(i).Item("hName")).IndexOf("単位当たり") = -1 Then

                                ' The check above treats a row named 計 or 諸雑費（丸め）, or one whose
                                ' name contains 単位当たり, as a marker. Only non-marker rows reach
                                ' this branch.
                                If bKeikei = True Then

                                    dr(i).Item("Level0") = ""
                                    dr(i).Item("Level1") = ""
                                    dr(i).Item("Level2") = ""
                                    dr(i).Item("Level3") = ""
                                    dr(i).Item("Temp1") = ""
                                    dr(i).Item("Temp2") = ""
                                Else

                                    Dim strTemp() As String
                                    Dim strTemp3() As String
                                    ' The segments of Temp1 and Temp2 are the values that the
                                    ' Level texts are padded around.
                                    strTemp = ThatsNull(dr(i).Item("Temp1")).Split(New String() {vbCrLf}, StringSplitOptions.None)
                                    strTemp3 = ThatsNull(dr(i).Item("Temp2")).Split(New String() {vbCrLf}, StringSplitOptions.None)
                                    Dim strLevel() As String = {"Level0", "Level1", "Level2", "Level3"}
                                    Dim strLevel2Add As String = ""
                                    Dim strTemp2 As String

                                    For j = 0 To 3

                                        Dim strLevel2 As String = ThatsNull(dr(i).Item(strLevel(j)))
                                        ' Empty Level columns and those beginning with [条件] are
                                        ' skipped.
                                        If strLevel2.StartsWith("[条件]") = False _
                                       AndAlso strLevel2.Length > 0 Then

                                            ' Example: Level0 "[A]x[B]y" with a Temp1 segment "x"
                                            ' becomes "\r\n[A]x \r\n[B]y". Each bracket starts a
                                            ' new line, and each value is followed by a space.
                                            strLevel2 = strLevel2.Replace("[", vbCrLf & "[")
                                            For k As Integer = 0 To strTemp.Length - 1

                                                If strTemp(k).Length > 0 Then
                                                    strLevel2 = strLevel2.Replace(strTemp(k), strTemp(k) & " ")
                                                End If
                                            Next

                                            For k As Integer = 0 To strTemp3.Length - 1
                                                If strTemp3(k).Length > 0 Then
                                                    strLevel2 = strLevel2.Replace(strTemp3(k), strTemp3(k) & " ")
                                                End If
                                            Next

                                            If strLevel2 <> "" Then
                                                strLevel2Add = strLevel2Add & strLevel2
                                            End If
                                        End If
                                    Next

                                    ' The Level text always starts with a line break, so when the
                                    ' heading's Temp2 was empty the first two characters are cut.
                                    strTemp2 = ThatsNull(dr(nLineNoOya).Item("Temp2")) & strLevel2Add
                                    If strTemp2.StartsWith(vbCrLf) Then
                                        strTemp2 = strTemp2.Substring(2)
                                    End If
                                    dr(nLineNoOya).Item("Temp2") = strTemp2

                                    dr(i).Delete()
                                End If
                            Else
                                ' A marker row is itself deleted and turns bKeikei off for the
                                ' rest of that heading's rows.
                                dr(i).Delete()
                                bKeikei = False
                            End If
                        End If
                    End If
                Next
            End If
        End If

        ' Clearing Err keeps a skipped error from reaching the caller.
        If Err.Number Then Err.Clear()

    End Sub

End Class
