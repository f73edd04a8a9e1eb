' Post-processes the rows of the shared table ModuleDataBase.gdtHead for one report, selecting
' them by ReportId and editing the returned DataRow objects in place, so every change lands in the
' table itself. Rows form groups by ReportNo and are ordered by LineNo, where LineNo 0 is a
' group's base row and higher numbers are its detail rows. Level0 to Level3, hName, hStand, Temp1
' to Temp3 and Outline1 hold text, and Quantity1 holds a number. Several methods carry state from
' row to row, so their results depend on the sort order passed to Select. Every method runs under
' On Error Resume Next and clears Err at the end, so a failing statement is skipped and no error
' reaches the caller.
Option Strict Off
Option Explicit On

Imports System.Data.OleDb   'Accessをインポート
Imports C1.Win.C1FlexGrid
Partial Friend Class ClassPdfDef

	''' <summary>
	''' Works one ReportNo group at a time. It finds the deepest heading level used by rows that
	''' have an hName, moves that level's text into hName, and deletes rows headed at a shallower
	''' level. A row's level is the index of its first non-empty Level column, or 4 when none is
	''' set. Example: hName rows headed at Level1 and Level2 give a top level of 2. Level2 rows then
	''' get hName = their Level2 text with all Level columns cleared, Level1 rows are deleted, and
	''' Level3 rows and rows with no level are left as they are.
	''' </summary>
	Private Sub SetMdbStreamHeadSpecialMiyazakiMeisai(ByVal eTargetReport As EnumReport)
        On Error Resume Next

        Dim iLv As Integer
        Dim dNum3 As Integer
        Dim iToplv As Integer
        Dim iBotomlv As Integer
        Dim iLvClear As Integer
        Dim iSelectDataNo As Integer
        Dim dataRows() As System.Data.DataRow
        Dim bKonyuBreak As Boolean

        ' Takes only detail rows (LineNo > 0) with a positive ReportNo, sorted so that each
        ' group's rows are contiguous.
        dataRows = ModuleDataBase.gdtHead.Select("ReportId=" & eTargetReport & " AND ReportNo > 0 AND LineNo > 0", "ReportNo,LineNo")
        If Not dataRows Is Nothing Then
            If dataRows.Length > 0 Then 'データが存在しないと判断し、関数を終了する

                '========================================================================
                '更新データの詳細設定

                iToplv = 0
                iBotomlv = 4

                iSelectDataNo = dataRows(0).Item("ReportNo")
                dNum3 = 0
                ' dNum3 walks the sorted rows, and iToplv holds the largest level seen so far
                ' among the current group's rows that have an hName.
                Do While dNum3 <= dataRows.Length - 1

                    If Len(ThatsNull(dataRows(dNum3).Item("hName"))) > 0 Then
                        ' Leaves iLv at the first non-empty Level index, or at 4 when Level0 to
                        ' Level3 are all empty.
                        For iLv = 0 To 3
                            If Len(ThatsNull(dataRows(dNum3).Item("Level" & iLv))) > 0 Then Exit For
                        Next

                        If iToplv < iLv Then iToplv = iLv
                        If iBotomlv > iLv Then iBotomlv = iLv
                    End If
                    dNum3 += 1
                    'データ切り変わり時+データ終端
                    If dNum3 > dataRows.Length - 1 Then                          '終端
                        bKonyuBreak = True
                    Else
                        If iSelectDataNo <> dataRows(dNum3).Item("ReportNo") Then '（データ切り替わり）
                            bKonyuBreak = True
                        Else
                            bKonyuBreak = False
                        End If
                    End If


                    If bKonyuBreak Then
                        Dim dataRows2() As System.Data.DataRow
                        ' Selects the group again, this time including rows without hName, so that
                        ' every line of the group is checked against the top level found above.
                        dataRows2 = ModuleDataBase.gdtHead.Select("ReportId=" & eTargetReport & " AND ReportNo = " & iSelectDataNo & " AND LineNo > 0", "ReportNo,LineNo")

                        If Not dataRows2 Is Nothing Then
                            If dataRows2.Length > 0 Then
                                For iLine = 0 To dataRows2.Length - 1
                                    For iLv = 0 To 3
                                        If Len(ThatsNull(dataRows2(iLine).Item("Level" & iLv))) > 0 Then Exit For
                                    Next

                                    ' If no row in the group had an hName, iToplv stays 0, so only
                                    ' rows headed at Level0 are promoted and nothing is deleted.
                                    If iLv = iToplv Then
                                        If iToplv < 4 Then
                                            If iToplv = iLv Then
                                                iToplv = iLv

                                                ' The row's heading text becomes its name, and
                                                ' clearing all four Level columns removes the row
                                                ' from the heading hierarchy.
                                                dataRows2(iLine).Item("hName") = dataRows2(iLine).Item("Level" & iLv)

                                                For iLvClear = 0 To 3
                                                    dataRows2(iLine).Item("Level" & iLvClear) = ""
                                                Next
                                            End If
                                        End If
                                    ElseIf iToplv > iLv Then
                                        ' Removes a row headed above the group's top level.
                                        ' Deleted rows drop out of later Select calls on the
                                        ' table, because Select returns current rows only.
                                        dataRows2(iLine).Delete()
                                    End If
                                Next
                            End If
                        End If

                        ' Resets the level trackers so the next group starts without carrying over
                        ' this group's levels.
                        iBotomlv = 4
                        iToplv = 0
                    End If
                    'セレクトしたデータの次の読込番地を記録しておく
                    If dNum3 <= dataRows.Length - 1 Then
                        ' Records the ReportNo of the next row so the end of its group can be
                        ' detected.
                        iSelectDataNo = dataRows(dNum3).Item("ReportNo")
                    End If
                Loop
                '========================================================================

            End If
        End If

        '====================================================
        'エラー処理
        If Err.Number <> 0 Then
            ' Errors skipped by On Error Resume Next are discarded here, so the caller never sees
            ' a failure.
            Err.Clear()
        End If

    End Sub

    ''' <summary>
    ''' Fixes zero quantities per group. A base row (LineNo 0) with Quantity1 0 is set to 1, and the
    ''' detail rows after it get Quantity1 0. dUnitG keeps the base row's original value, so the
    ''' detail rows still test against 0 after the base row has been changed. Example: a base row
    ''' with Quantity1 0 becomes 1 and its details become 0, while a base row with Quantity1 3
    ''' leaves the whole group untouched.
    ''' </summary>
    Private Sub SetMdbStreamHeadSpecialZeroUnit(ByVal eTargetReport As EnumReport)
        On Error Resume Next

        Dim iLine As Integer
        Dim dUnitG As Decimal
        Dim dataRow() As System.Data.DataRow

        ' Sorting by ReportNo,LineNo puts each group's base row ahead of its details, which the
        ' carried dUnitG relies on. With the LineNo >= 0 filter, the negative case below finds no
        ' rows.
        dataRow = ModuleDataBase.gdtHead.Select("ReportId=" & eTargetReport & " AND ReportNo > 0 AND LineNo >= 0", "ReportNo,LineNo")
        If Not dataRow Is Nothing Then
            If dataRow.Length > 0 Then 'データが存在しないと判断し、関数を終了する

                For iLine = 0 To dataRow.Length - 1
                    Select Case ThatsNullNum(dataRow(iLine).Item("LineNo"))
                        Case Is < 0
                            'EOF行の在処理
                        Case 0
                            ' inner row（基本行）の処理
                            dUnitG = ThatsNullNum(dataRow(iLine).Item("Quantity1"))
                            If dUnitG = 0 Then
                                dataRow(iLine).Item("Quantity1") = 1
                            End If
                        Case Is > 0
                            ' child rowの処理（明細、補正行）
                            If dUnitG = 0 Then
                                ' dUnitG is not reset between groups. Details in a group with no
                                ' LineNo 0 row are therefore judged by the previous group's base
                                ' value, or by 0 if no base row has been seen yet.
                                dataRow(iLine).Item("Quantity1") = 0
                            End If
                    End Select
                Next
            End If
        End If

        '====================================================
        'エラー処理
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' For each row with text in any of Temp1 to Temp3, appends that text to Outline1 with single
    ''' spaces between the parts. Trimming after each append stops empty parts from adding spaces:
    ''' Outline1 "A", an empty Temp1 and Temp2 "B" give "A B". The Temp columns are left filled, so
    ''' a second call appends them again.
    ''' </summary>
    Private Sub SetMdbStreamHeadSpecialMergeTemp2Outline(ByVal eTargetReport As EnumReport)
        On Error Resume Next

        Dim vTemp As String
        Dim iTempLen As Integer
        Dim iLine As Integer
        Dim dataRow() As System.Data.DataRow

        dataRow = ModuleDataBase.gdtHead.Select("ReportId=" & eTargetReport)
        If Not dataRow Is Nothing Then
            If dataRow.Length > 0 Then 'データが存在しないと判断し、関数を終了する

                For iLine = 0 To dataRow.Length - 1

                    ' The summed length is above zero exactly when at least one Temp column holds
                    ' text, so rows with none keep Outline1 unchanged.
                    iTempLen = Len(ThatsNull(dataRow(iLine).Item("Temp1")))
                    iTempLen += Len(ThatsNull(dataRow(iLine).Item("Temp2")))
                    iTempLen += Len(ThatsNull(dataRow(iLine).Item("Temp3")))

                    If iTempLen > 0 Then
                        vTemp = Trim(ThatsNull(dataRow(iLine).Item("Outline1")))
                        vTemp = Trim(vTemp & " " & ThatsNull(dataRow(iLine).Item("Temp1")))
                        vTemp = Trim(vTemp & " " & ThatsNull(dataRow(iLine).Item("Temp2")))
                        vTemp = Trim(vTemp & " " & ThatsNull(dataRow(iLine).Item("Temp3")))

                        dataRow(iLine).Item("Outline1") = vTemp

                    End If

                Next
            End If
        End If

        '====================================================
        'エラー処理
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub


    ''' <summary>
    ''' Moves hStand onto the row's first non-empty Level column, separated by a space, and then
    ''' clears hStand. When all Level columns are empty, hStand is kept. Example: Level1 "X", Level2
    ''' "Y" and hStand "S" give Level1 "X S".
    ''' </summary>
    Private Sub SetMdbStreamHeadSpecialMergeKousyuStand(ByVal eTargetReport As EnumReport)
        On Error Resume Next

        Dim vStand As String
        Dim vMaxLV As String
        Dim iLine As Integer
        Dim dataRow() As System.Data.DataRow

        dataRow = ModuleDataBase.gdtHead.Select("ReportId=" & eTargetReport)
        If Not dataRow Is Nothing Then
            If dataRow.Length > 0 Then 'データが存在しないと判断し、関数を終了する

                For iLine = 0 To dataRow.Length - 1
                    vStand = ThatsNull(dataRow(iLine).Item("hStand"))

                    If Len(vStand) > 0 Then


                        ' vMaxLV takes the index of the first filled column, checking from Level0
                        ' upward, and stays empty when none is filled.
                        If Len(ThatsNull(dataRow(iLine).Item("Level0"))) > 0 Then
                            vMaxLV = "0"
                        ElseIf Len(ThatsNull(dataRow(iLine).Item("Level1"))) > 0 Then
                            vMaxLV = "1"
                        ElseIf Len(ThatsNull(dataRow(iLine).Item("Level2"))) > 0 Then
                            vMaxLV = "2"
                        ElseIf Len(ThatsNull(dataRow(iLine).Item("Level3"))) > 0 Then
                            vMaxLV = "3"
                        Else
                            vMaxLV = ""
                        End If

                        If vMaxLV <> "" Then
                            dataRow(iLine).Item("Level" & vMaxLV) = ThatsNull(dataRow(iLine).Item("Level" & vMaxLV)) & " " & ThatsNull(dataRow(iLine).Item("hStand"))
                            dataRow(iLine).Item("hStand") = ""
                        End If
                    End If
                Next
            End If
        End If

        '====================================================
        'エラー処理
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Collapses each row's heading text into its first non-empty Level column. That column is
    ''' followed by the deeper Level columns and then hName, all joined with no separator, and the
    ''' deeper columns and hName are cleared. Example: Level1 "X", Level2 "Y" and hName "Z" give
    ''' Level1 "XYZ", with Level2 and hName empty. A row with no Level text keeps its hName.
    ''' </summary>
    Private Sub SetMdbStreamHeadSpecialMergeKousyuTopLevel(ByVal eTargetReport As EnumReport)
        On Error Resume Next

        Dim iLine As Integer

        Dim dataRow() As System.Data.DataRow

        dataRow = ModuleDataBase.gdtHead.Select("ReportId=" & eTargetReport)
        If Not dataRow Is Nothing Then
            If dataRow.Length > 0 Then 'データが存在しないと判断し、関数を終了する
                For iLine = 0 To dataRow.Length - 1
                    If Len(ThatsNull(dataRow(iLine).Item("Level0"))) > 0 Then
                        dataRow(iLine).Item("Level0") = dataRow(iLine).Item("Level0") & ThatsNull(dataRow(iLine).Item("Level1")) & ThatsNull(dataRow(iLine).Item("Level2")) & ThatsNull(dataRow(iLine).Item("Level3")) & ThatsNull(dataRow(iLine).Item("hName"))
                        dataRow(iLine).Item("Level1") = ""
                        dataRow(iLine).Item("Level2") = ""
                        dataRow(iLine).Item("Level3") = ""
                        dataRow(iLine).Item("hName") = ""
                    ElseIf Len(ThatsNull(dataRow(iLine).Item("Level1"))) > 0 Then
                        dataRow(iLine).Item("Level1") = dataRow(iLine).Item("Level1") & ThatsNull(dataRow(iLine).Item("Level2")) & ThatsNull(dataRow(iLine).Item("Level3")) & ThatsNull(dataRow(iLine).Item("hName"))
                        dataRow(iLine).Item("Level2") = ""
                        dataRow(iLine).Item("Level3") = ""
                        dataRow(iLine).Item("hName") = ""
                    ElseIf Len(ThatsNull(dataRow(iLine).Item("Level2"))) > 0 Then
                        dataRow(iLine).Item("Level2") = dataRow(iLine).Item("Level2") & ThatsNull(dataRow(iLine).Item("Level3")) & ThatsNull(dataRow(iLine).Item("hName"))
                        dataRow(iLine).Item("Level3") = ""
                        dataRow(iLine).Item("hName") = ""
                    ElseIf Len(ThatsNull(dataRow(iLine).Item("Level3"))) > 0 Then
                        dataRow(iLine).Item("Level3") = dataRow(iLine).Item("Level3") & ThatsNull(dataRow(iLine).Item("hName"))
                        dataRow(iLine).Item("hName") = ""
                    End If
                Next

            End If
        End If

        '====================================================
        'エラー処理
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Copies hUnit onto each base row (LineNo 0) of the report from a detail row that shares its
    ''' UserCode and UserCodeType. Base rows where either code is 0 or less are skipped.
    ''' </summary>
    Private Sub SetMdbStreamHeadSpecialUpperOnlyUnit(ByVal eTargetReport As EnumReport)
        On Error Resume Next


        Dim iUcode As Integer
        Dim iUtype As Integer

        Dim dataRow() As System.Data.DataRow

        dataRow = ModuleDataBase.gdtHead.Select("LineNo=0 AND ReportId=" & eTargetReport & "")
        For iHeadNow = 0 To dataRow.Length - 1


            ' The numbers go through ToString and back to Integer by implicit conversion, which
            ' Option Strict Off allows.
            iUcode = ThatsNullNum(dataRow(iHeadNow).Item("UserCode")).ToString()
            iUtype = ThatsNullNum(dataRow(iHeadNow).Item("UserCodeType")).ToString()

            If iUcode > 0 AndAlso iUtype > 0 Then
                Dim dataRow2() As System.Data.DataRow
                ' This lookup has no ReportId filter, so a matching detail row from any report in
                ' gdtHead can supply the unit.
                dataRow2 = ModuleDataBase.gdtHead.Select("LineNo<>0 AND UserCode=" & iUcode.ToString & " AND UserCodeType=" & iUtype.ToString)

                If Not dataRow2 Is Nothing Then
                    If dataRow2.Length > 0 Then
                        ' Only the first row returned is used, and an empty hUnit in that row
                        ' leaves the base row's unit as it was.
                        If ThatsNull(dataRow2(0).Item("hUnit")).Length > 0 Then
                            dataRow(iHeadNow).Item("hUnit") = dataRow2(0).Item("hUnit")
                        End If
                    End If
                End If
            End If
        Next
        '====================================================
        'エラー処理
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Scales detail quantities by a factor taken from the heading row above them. Any row with
    ''' Level text counts as a heading: a Quantity1 other than 0 or 1 becomes the factor, while 0 or
    ''' 1 turns scaling off. Each following row without Level text has its Quantity1 multiplied by
    ''' the current factor. Example: a heading with Quantity1 0.8 followed by a row with Quantity1
    ''' 10 gives 8.
    ''' </summary>
    Private Sub SetMdbStreamHeadSpecialSageken(ByVal eTargetReport As EnumReport)
        On Error Resume Next

        Dim iLv As Integer
        Dim bSage As Boolean
        Dim dSageritu As Decimal

        Dim dataRows() As System.Data.DataRow

        ' The factor carries from row to row in this sort order and is not reset when ReportNo
        ' changes. It can therefore reach rows of the next group until another heading row is met.
        dataRows = ModuleDataBase.gdtHead.Select("ReportId=" & eTargetReport & " AND ReportNo > 0 AND LineNo >= 0", "ReportNo,LineNo")
        If Not dataRows Is Nothing Then
            If dataRows.Length > 0 Then 'データが存在しないと判断し、関数を終了する

                For iHeadNow = 0 To dataRows.Length - 1
                    For iLv = 0 To 3
                        If Len(ThatsNull(dataRows(iHeadNow).Item("Level" & iLv))) > 0 Then Exit For
                    Next

                    Select Case iLv
                        Case Is < 4
                            Select Case ThatsNullNum(dataRows(iHeadNow).Item("Quantity1"))
                                ' Quantity1 of 0 or 1 turns scaling off for the rows that follow.
                                Case New Decimal(CSng("0")), New Decimal(CSng("1"))
                                    bSage = False
                                Case Else
                                    bSage = True
                                    dSageritu = ThatsNullNum(dataRows(iHeadNow).Item("Quantity1"))
                            End Select
                        Case Else
                            If bSage = True Then
                                dataRows(iHeadNow).Item("Quantity1") = dSageritu * dataRows(iHeadNow).Item("Quantity1")
                            End If
                    End Select
                Next

            End If
        End If

        '====================================================
        'エラー処理
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Applies a per-unit marker row, found among a group's details, to the group's base row. A
    ''' detail row with Outline1 "T#01" and an hName ending in 当り supplies a quantity and a unit,
    ''' the unit being hName minus its last two characters, and the marker row gets Musi = 1. If the
    ''' next base row's hUnit equals that unit, its Quantity1 is replaced by the marker's quantity.
    ''' Otherwise Quantity1 of every LineNo &gt; 0 row in that report group, the marker included, is
    ''' set to 0.
    ''' </summary>
    Private Sub SetMdbStreamHeadSpecialSageken2(ByVal eTargetReport As EnumReport)
        On Error Resume Next

        Dim bSage As Boolean
        Dim vSageritu As String
        Dim vStand As String
        Dim dSageritu As Decimal

        Dim dataRows() As System.Data.DataRow

        vSageritu = ""

        ' LineNo DESC puts each group's base row (LineNo 0) after its details, so a marker is read
        ' before the base row of its own group.
        dataRows = ModuleDataBase.gdtHead.Select("ReportId=" & eTargetReport & " AND ReportNo > 0 AND LineNo >= 0", "ReportNo,LineNo DESC")
        If Not dataRows Is Nothing Then
            If dataRows.Length > 0 Then 'データが存在しないと判断し、関数を終了する

                bSage = False
                For iHeadNow = 0 To dataRows.Length - 1
                    If ThatsNull(dataRows(iHeadNow).Item("Outline1")) = "T#01" Then
                        vStand = ThatsNull(dataRows(iHeadNow).Item("hName"))
                        If vStand Like "*当り" Then
                            bSage = True
                            dSageritu = ThatsNullNum(dataRows(iHeadNow).Item("Quantity1"))
                            ' Example: hName "10m当り" with Quantity1 5 gives vSageritu "10m" and
                            ' dSageritu 5.
                            vSageritu = Trim(Left(dataRows(iHeadNow).Item("hName"), Len(dataRows(iHeadNow).Item("hName")) - 2))
                            dataRows(iHeadNow).Item("Musi") = 1
                        End If
                    Else
                        If bSage = True Then
                            ' Only a LineNo 0 row uses the marker. Other detail rows seen while
                            ' bSage is set are passed over, and the marker stays set until the
                            ' next base row in sort order.
                            Select Case ThatsNullNum(dataRows(iHeadNow).Item("LineNo"))
                                Case 0
                                    If ThatsNull(dataRows(iHeadNow).Item("hUnit")) = vSageritu Then
                                        dataRows(iHeadNow).Item("Quantity1") = dSageritu
                                    Else
                                        ' Walks every row of gdtHead and sets Quantity1 to 0 for
                                        ' rows with the same ReportId and ReportNo and LineNo > 0.
                                        For iHead2 = 0 To gdtHead.Rows.Count - 1
                                            If gdtHead.Rows(iHead2).Item("ReportId") = ThatsNullNum(dataRows(iHeadNow).Item("ReportId")) Then
                                                If gdtHead.Rows(iHead2).Item("ReportNo") = ThatsNullNum(dataRows(iHeadNow).Item("ReportNo")) AndAlso gdtHead.Rows(iHead2).Item("LineNo") > 0 Then
                                                    gdtHead.Rows(iHead2).Item("Quantity1") = 0
                                                End If
                                            End If
                                        Next
                                    End If
                                    ' Clears the marker once its base row has been handled, so a
                                    ' marker applies to one base row only.
                                    bSage = False
                            End Select
                        End If
                    End If
                Next


            End If
        End If


        '====================================================
        'エラー処理
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub
End Class
