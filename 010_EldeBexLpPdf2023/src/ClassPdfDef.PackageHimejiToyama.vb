' Four routines reshape the rows of the shared table gdtHead that belong to one report, one layout
' per routine. Each selects the rows sorted by ReportNo then LineNo and treats the LineNo 0 row as
' the head of a package, remembering its index in kIdx. The following detail lines are folded into
' that head row's Outline1 or Temp2 and are then cleared, hidden through Musi or deleted. Rows
' with ReportNo 0, and detail rows before the first head row, are left untouched. Each routine
' runs under On Error Resume Next and clears any error at the end, so a failing step is skipped
' and the loop goes on.
Option Explicit On
Imports C1.Win.C1FlexGrid
Imports System.Data
Imports System.Data.OleDb

Partial Friend Class ClassPdfDef

    ''' <summary>
    ''' Builds a code list in the head row's Outline1 from the category heading rows that follow,
    ''' such as "K:qty,R:qty,R1:qty,", and moves the bracketed Temp1 text, prefixed with hName, into
    ''' Temp2 with spaces turned into line breaks.
    ''' </summary>
    Private Sub SetMdbStreamHeadSpecialPackageUshikusiH30(ByVal eTargetReport As EnumReport)

        On Error Resume Next

        Dim i As Integer
        Dim kIdx As Integer

        Dim sBunrui As String
        Dim sFunc As String
        Dim nNo As Integer

        sBunrui = ""
        ' The sort order matters, because each head row must be met before its own detail rows so
        ' that kIdx points at the right package.
        Dim drs() As DataRow = gdtHead.Select("ReportId=" & eTargetReport, "ReportNo,LineNo")
        If Not drs Is Nothing AndAlso drs.Length > 0 Then
            kIdx = -1
            For i = 0 To drs.Length - 1
                If drs(i)("ReportNo") > 0 Then
                    If drs(i)("LineNo") = 0 Then
                        '１行目
                        kIdx = i
                        ' Example: Temp1 "（A B,）" loses the opening bracket, then the closing
                        ' bracket, then the trailing comma, giving "A B"; with hName "X" the
                        ' result is "X", "A" and "B" on three lines.
                        sFunc = ThatsNull(drs(i).Item("Temp1"))
                        If sFunc.StartsWith("（") Then
                            sFunc = sFunc.Substring(1).Trim
                        End If
                        If sFunc.EndsWith("）") Then
                            sFunc = sFunc.Substring(0, sFunc.Length - 1).Trim
                        End If
                        If sFunc.EndsWith(",") Then
                            sFunc = sFunc.Substring(0, sFunc.Length - 1).Trim
                        End If
                        sFunc = (ThatsNull(drs(i).Item("hName")) & vbCrLf & sFunc).Replace(" ", vbCrLf)
                        ' Double spaces would otherwise leave blank lines; this is a single pass,
                        ' so three breaks in a row still become two.
                        sFunc = Replace(sFunc, vbCrLf & vbCrLf, vbCrLf)
                        drs(i)!Temp2 = sFunc
                        drs(i)!Temp1 = ""
                    Else
                        '２行目以降
                        If kIdx > -1 Then
                            'Outline1設定
                            Select Case StrConv(ThatsNull(drs(i).Item("hName")), VbStrConv.Narrow)
                                ' Each heading appends its letter with the quantity and resets nNo
                                ' to 1, so that the rows under it are numbered K1, K2 and so on.
                                Case "【機械】"
                                    drs(kIdx)!Outline1 &= "K:" & ThatsNull(drs(i).Item("Quantity1")) & ","
                                    sBunrui = "K"
                                    nNo = 1
                                Case "【労務】"
                                    drs(kIdx)!Outline1 &= "R:" & ThatsNull(drs(i).Item("Quantity1")) & ","
                                    sBunrui = "R"
                                    nNo = 1
                                Case "【材料】"
                                    drs(kIdx)!Outline1 &= "Z:" & ThatsNull(drs(i).Item("Quantity1")) & ","
                                    sBunrui = "Z"
                                    nNo = 1
                                Case "【市場単価】"
                                    drs(kIdx)!Outline1 &= "S:" & ThatsNull(drs(i).Item("Quantity1")) & ","
                                    sBunrui = "S"
                                    nNo = 1
                                ' Example: after 【労務】, the next two rows add "R1:qty," and
                                ' "R2:qty,". Rows whose Outline1 starts with その他 add nothing and
                                ' use no number. sBunrui and nNo carry over from the previous
                                ' package, and before any heading sBunrui is "", so codes like
                                ' "1:qty" result.
                                Case Else
                                    If Not ThatsNull(drs(i).Item("Outline1")).StartsWith("その他") Then
                                        drs(kIdx)!Outline1 &= sBunrui & nNo.ToString & ":" & ThatsNull(drs(i).Item("Quantity1")) & ","
                                        nNo = nNo + 1
                                    End If
                            End Select
                        End If
                    End If
                End If
            Next i
        End If

        ' Errors skipped by Resume Next are discarded here, so callers never see them.
        If Err.Number <> 0 Then
            Err.Clear()
        End If

    End Sub

    ''' <summary>
    ''' Compacts the head row's ratio text in Outline1 and copies the ［積算条件］ text of a detail row
    ''' into the head row's Temp2. A 積算単価 row and every later detail row of the same package are
    ''' deleted.
    ''' </summary>
    Private Sub SetMdbStreamHeadSpecialPackageFukui2021(ByVal eTargetReport As EnumReport)

        On Error Resume Next

        Dim i As Integer
        Dim kIdx As Integer
        Dim bDel As Boolean

        Dim drs() As DataRow = gdtHead.Select("ReportId=" & eTargetReport, "ReportNo,LineNo")
        If Not drs Is Nothing AndAlso drs.Length > 0 Then
            kIdx = -1
            For i = 0 To drs.Length - 1
                If drs(i)("ReportNo") > 0 Then
                    If drs(i)("LineNo") = 0 Then
                        Dim sDetailPage As String = ThatsNull(drs(i).Item("Outline1")).Replace("機械構成比", "K").Replace("%　労務構成比", ",R").Replace("%　材料構成比", ",Z").Replace("%　市場単価構成比", ",S").Replace("%", ",")
                        ' The compacted text, the selected rows and this row's index go to
                        ' GetPackageOutlineR1Per, and its result is what gets stored.
                        sDetailPage = GetPackageOutlineR1Per(sDetailPage, drs, i)
                        drs(i)("Outline1") = sDetailPage
                        kIdx = i
                        ' Deletion is switched on per package and must be reset at each head row.
                        bDel = False
                    Else
                        If kIdx > -1 Then
                            If ThatsNull(drs(i).Item("hName")) = "積算単価" Then
                                bDel = True
                            Else
                                If ThatsNull(drs(i).Item("Temp1")).StartsWith("［積算条件］") Then
                                    ' Substring(6) skips the six characters of the ［積算条件］ marker,
                                    ' and full-width spaces become line breaks.
                                    drs(kIdx)!Temp2 = ThatsNull(drs(i).Item("Temp1")).Substring(6).Trim.Replace("　", vbCrLf)
                                End If
                            End If
                            ' Temp1 is cleared on every detail row of a package, the 積算単価 row
                            ' included.
                            drs(i)!Temp1 = ""
                        End If
                        ' The marker row itself is deleted as well, since bDel was just set.
                        If bDel Then
                            drs(i).Delete()
                        End If
                    End If
                End If
            Next i
        End If

        If Err.Number <> 0 Then
            Err.Clear()
        End If

    End Sub

    ''' <summary>
    ''' Collects the condition lines that follow a row whose TEMP2 holds 積算単価 into the head row's
    ''' TEMP2, then deletes those rows. A head row left with no text gets "条件なし", applied when the
    ''' next package starts and once more after the loop for the last package.
    ''' </summary>
    Private Sub SetMdbStreamHeadSpecialPackageHimeji2021(ByVal eTargetReport As EnumReport)

        On Error Resume Next

        Dim i As Integer
        Dim kIdx As Integer
        Dim bDel As Boolean
        Dim sTemp1 As String
        Dim sTemp2 As String
        Dim sTemp3 As String

        Dim drs() As DataRow = gdtHead.Select("ReportId=" & eTargetReport, "ReportNo,LineNo")
        If Not drs Is Nothing AndAlso drs.Length > 0 Then
            kIdx = -1
            Dim sAdd As String = ""
            For i = 0 To drs.Length - 1
                If drs(i)("ReportNo") > 0 Then
                    If drs(i)("LineNo") = 0 Then
                        ' This finishes the previous package before kIdx moves on.
                        If kIdx > -1 Then
                            If ThatsNull(drs(kIdx).Item("TEMP2")) = "" Then
                                drs(kIdx).Item("TEMP2") = "条件なし"
                            End If
                        End If
                        kIdx = i
                        bDel = False
                    Else
                        If kIdx > -1 Then
                            If ThatsNull(drs(i).Item("TEMP2")).IndexOf("積算単価") > -1 Then
                                bDel = True
                                ' sAdd restarts at each marker, so one package's conditions never
                                ' run into another's.
                                sAdd = ""
                                drs(i).Delete()
                            Else
                                If bDel Then
                                    sTemp1 = ThatsNull(drs(i).Item("TEMP1")).Trim
                                    sTemp2 = ThatsNull(drs(i).Item("TEMP2")).Trim
                                    sTemp3 = ThatsNull(drs(i).Item("TEMP3")).Trim

                                    ' Only rows with TEMP1 text contribute, and TEMP2 and TEMP3
                                    ' are added only alongside it. Example: TEMP1 "A", empty TEMP2
                                    ' and TEMP3 "C" add "A", then a break, then "C", then a break.
                                    ' The row is deleted whether or not it contributed.
                                    If sTemp1.Length > 0 Then
                                        sAdd &= sTemp1 & vbCrLf
                                        If sTemp2.Length > 0 Then
                                            sAdd &= sTemp2 & vbCrLf
                                        End If
                                        If sTemp3.Length > 0 Then
                                            sAdd &= sTemp3 & vbCrLf
                                        End If
                                        ' The whole text gathered so far overwrites TEMP2, so the
                                        ' head row always holds every line up to this row.
                                        drs(kIdx).Item("TEMP2") = sAdd
                                    End If
                                    drs(i).Delete()
                                Else
                                    ' Before the marker, blank and 計 rows are deleted, and the
                                    ' other rows are kept with their TEMP columns emptied.
                                    Select Case ThatsNull(drs(i).Item("hName")).Trim
                                        Case "", "計"
                                            drs(i).Delete()
                                        Case Else
                                            drs(i).Item("TEMP1") = ""
                                            drs(i).Item("TEMP2") = ""
                                            drs(i).Item("TEMP3") = ""
                                    End Select
                                End If
                            End If
                        End If
                    End If
                End If
            Next i
            ' The last package is never followed by a head row, so its default is applied here.
            If kIdx > -1 Then
                If ThatsNull(drs(kIdx).Item("TEMP2")) = "" Then
                    drs(kIdx).Item("TEMP2") = "条件なし"
                End If
            End If
        End If

        If Err.Number <> 0 Then
            Err.Clear()
        End If

    End Sub

    ''' <summary>
    ''' Rewrites the head row's ratio text as a code list, appends the quantity of the first R row,
    ''' marks the rows after a 積算単価 or total row as hidden with Musi = 1, and gathers their lettered
    ''' formula lines into the head row's TEMP2.
    ''' </summary>
    Private Sub SetMdbStreamHeadSpecialPackageToyama2021(ByVal eTargetReport As EnumReport)

        On Error Resume Next

        Dim i As Integer
        Dim kIdx As Integer
        Dim sTemp As String = ""
        Dim bDel As Boolean
        Dim bPackageTitle As Boolean

        Dim drs() As DataRow = gdtHead.Select("ReportId=" & eTargetReport, "ReportNo,LineNo")
        If Not drs Is Nothing AndAlso drs.Length > 0 Then
            kIdx = -1
            For i = 0 To drs.Length - 1
                If drs(i)("ReportNo") > 0 Then
                    If drs(i)("LineNo") = 0 Then
                        ' Each appended block begins with a line break, so the leading break of
                        ' the previous package's TEMP2 is removed when a new package starts.
                        If kIdx > -1 Then
                            If ThatsNull(drs(kIdx).Item("TEMP2")).StartsWith(vbCrLf) Then
                                drs(kIdx).Item("TEMP2") = drs(kIdx).Item("TEMP2").Substring(2)
                            End If
                        End If
                        kIdx = i

                        '機械
                        sTemp = ThatsNull(drs(i).Item("Outline1"))
                        If sTemp.StartsWith("機械構成比") Then
                            ' Example: "機械構成比：10%労務構成比：20%" becomes "K:10,R:20,".
                            sTemp = sTemp.Replace("機械構成比：", "K:") _
                                         .Replace("%労務構成比：", ",R:") _
                                         .Replace("%材料構成比：", ",Z:") _
                                         .Replace("%市場単価構成比：", ",S:") _
                                         .Replace("%標準単価：", ",PRICE:") _
                                         .Replace("%", ",")
                        Else
                            ' Text not starting with 機械構成比 empties Outline1 and, through
                            ' bPackageTitle, stops any R1 being appended.
                            sTemp = ""
                        End If
                        drs(i).Item("Outline1") = sTemp
                        bDel = False
                        bPackageTitle = (sTemp <> "")
                    Else
                        If kIdx > -1 Then
                            ' Only the first R row before the hidden section counts. ",R1:" and
                            ' its quantity are appended once, after which bPackageTitle is false.
                            If bPackageTitle AndAlso Not (bDel) Then
                                If ThatsNull(drs(i).Item("Outline1")).StartsWith("R") Then
                                    drs(kIdx).Item("Outline1") = ThatsNull(drs(kIdx).Item("Outline1")) & ",R1:" & ThatsNull(drs(i).Item("Quantity1"))
                                    bPackageTitle = False
                                End If
                            End If
                            If ThatsNull(drs(i).Item("hName")) = "積算単価" Then
                                ' The marker row and every following row of the package are
                                ' flagged through Musi rather than deleted.
                                drs(i).Item("Musi") = 1
                                bDel = True
                            Else
                                ' ＊合計＊ and ＊単位当り＊ rows also start the hidden section.
                                If ThatsNull(drs(i).Item("Level0")).IndexOf("＊合計＊") > -1 OrElse _
                                    ThatsNull(drs(i).Item("Level0")).IndexOf("＊単位当り＊") > -1 Then

                                    drs(i).Item("Musi") = 1
                                    bDel = True

                                ElseIf bDel Then
                                    ' Rows inside the hidden section add text only when their
                                    ' first Level0 line starts with an uppercase letter A to Z
                                    ' followed by "=".
                                    drs(i).Item("Musi") = 1

                                    Dim saLevel0() As String = Split(ThatsNull(drs(i).Item("Level0")), vbCrLf)
                                    Dim saLevel1() As String = Split(ThatsNull(drs(i).Item("Level1")), vbCrLf)
                                    Dim saLevel2() As String = Split(ThatsNull(drs(i).Item("Level2")), vbCrLf)
                                    Dim saLevel3() As String = Split(ThatsNull(drs(i).Item("Level3")), vbCrLf)
                                    If saLevel0.Length > 0 Then
                                        Dim bWhich As Boolean = False
                                        ' Chr(65 + v) for v from 0 to 25 covers "A" to "Z".
                                        For v As Integer = 0 To 25
                                            If saLevel0(0).StartsWith(Chr(65 + v) & "=") Then
                                                bWhich = True
                                                Exit For
                                            End If
                                        Next v
                                        If bWhich Then
                                            Dim sLine As String = ""
                                            ' Example: Level0 "A=x" and "B=y" with Level1 "1" and
                                            ' "2" add the lines "A=x 1" and "B=y 2". A non-empty
                                            ' Level2 line adds a further line with its Level3
                                            ' partner, and missing partners become "".
                                            For s As Integer = 0 To saLevel0.Length - 1
                                                sLine &= vbCrLf & saLevel0(s) & " " & If(saLevel1.Length > s, saLevel1(s), "")
                                                If saLevel2.Length > s AndAlso saLevel2(s).Length > 0 Then
                                                    sLine &= vbCrLf & saLevel2(s) & " " & If(saLevel3.Length > s, saLevel3(s), "")
                                                End If
                                            Next s
                                            drs(kIdx).Item("TEMP2") &= sLine
                                        End If
                                    End If
                                End If
                            End If
                            ' The Level columns are cleared on every detail row of a package,
                            ' whether or not it is hidden.
                            drs(i).Item("Level0") = ""
                            drs(i).Item("Level1") = ""
                            drs(i).Item("Level2") = ""
                            drs(i).Item("Level3") = ""
                        End If
                    End If
                End If
            Next i
        End If
        ' The last package is trimmed here, since no later head row triggers it.
        If kIdx > -1 Then
            If ThatsNull(drs(kIdx).Item("TEMP2")).StartsWith(vbCrLf) Then
                drs(kIdx).Item("TEMP2") = drs(kIdx).Item("TEMP2").Substring(2)
            End If
        End If

        ' Any error that was skipped along the way is cleared before returning.
        If Err.Number <> 0 Then
            Err.Clear()
        End If

    End Sub

End Class
