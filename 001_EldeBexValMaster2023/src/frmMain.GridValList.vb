' Handles editing of the value-list grid, from keyboard clipboard actions and the right-click menu
' through to writing each edited cell straight to the database. During an edit, StartEdit saves
' the cell's prior text in msBoforeText, ValidateEdit checks and normalises the editor text, and
' AfterEdit builds an UPDATE for the column. AfterEdit writes only when the text differs from
' msBoforeText. A code change goes to ValCodeChange and a sort-order change goes to
' SetUserSortOrder. Every handler runs under On Error Resume Next and checks Err afterwards, and
' gbStaffMode decides both what may be edited and whether errors are shown.
Imports C1.Win.C1FlexGrid
Imports System.Threading
Imports System.Globalization

Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form

#Region "GridValList"

    Private Sub gridValList_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles gridValList.KeyDown
        ' Errors are swallowed, and the description is shown only in staff mode.
        On Error Resume Next
        With gridValList
            ' Only data rows below the fixed header rows are passed to HandleGridClipBoard, so a
            ' selection on a header row ignores clipboard keys.
            If .Row >= .Rows.Fixed And .Row <= .Rows.Count - 1 Then
                HandleGridClipBoard(gridValList, e, False)
            End If
        End With
        If gbStaffMode = True Then
            If Err.Number <> 0 Then MsgBox(Err.Description)
        End If
    End Sub

    Private Sub gridValList_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles gridValList.MouseUp
        On Error Resume Next

        '右クリック
        If e.Button = MouseButtons.Right Then
            ' This moves the current cell to the one under the pointer, so the menu acts on the
            ' clicked cell rather than the earlier selection.
            gridValList.Row = gridValList.MouseRow
            gridValList.Col = gridValList.MouseCol

            Dim lRow As Integer = gridValList.Row
            Dim lCol As Integer = gridValList.Col
            With gridValList
                ' The menu appears only in staff mode, on a data row, and from column 2
                ' rightwards.
                If gbStaffMode AndAlso lRow >= .Rows.Fixed AndAlso lRow <= .Rows.Count - 1 And lCol >= 2 Then
                    .Row = lRow
                    .Col = lCol

                    menuRightClick = New ContextMenuStrip
                    ' Clearing drops every item of mnuEdit, and only the six items added to the
                    ' popup are restored afterwards.
                    mnuEdit.DropDownItems.Clear()
                    menuRightClick.Items.Add(mnuEditLineCut)
                    menuRightClick.Items.Add(mnuEditLinePut)
                    menuRightClick.Items.Add(mnuEditFind)
                    menuRightClick.Items.Add(mnuSep0)
                    menuRightClick.Items.Add(mnuEditJPer)
                    menuRightClick.Items.Add(mnuEditCalcPrice)
                    menuRightClick.TopLevel = True

                    menuRightClick.Show(Cursor.Position)

                    menuRightClick.Focus()
                    ' With the mouse captured, a click outside the menu reaches it and closes it (Mono
                    ' closes it otherwise only in its own message loop, which DoEvents does not run).
                    menuRightClick.Capture = True
                    mbMenuRightClickClose = False
                    ' This pumps messages every 250 ms until the menu closes (an item chosen, Escape or any
                    ' other click) and its Closing sets mbMenuRightClickClose.
                    Do While mbMenuRightClickClose = False
                        Application.DoEvents()
                        Thread.Sleep(250)
                    Loop
                    ' The items are detached before Dispose because disposing a ToolStrip also
                    ' disposes its items, and these same items go back into mnuEdit next.
                    menuRightClick.Items.Clear()
                    menuRightClick.Dispose()

                    ' The items were taken out of mnuEdit above (Mono's Add leaves an item in its old
                    ' strip), so they are put back here in their original order.
                    mnuEdit.DropDownItems.Add(mnuEditLineCut)
                    mnuEdit.DropDownItems.Add(mnuEditLinePut)
                    mnuEdit.DropDownItems.Add(mnuEditFind)
                    mnuEdit.DropDownItems.Add(mnuSep0)
                    mnuEdit.DropDownItems.Add(mnuEditJPer)
                    mnuEdit.DropDownItems.Add(mnuEditCalcPrice)

                    Me.Focus()
                End If
            End With
        End If
    End Sub

    Private Sub gridValList_StartEdit(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1FlexGrid.RowColEventArgs) Handles gridValList.StartEdit
        On Error Resume Next

        With eventArgs
            ' Columns 1 to 4 (code, name, standard, unit, as AfterEdit maps them) are editable
            ' only in staff mode.
            If .Col < 5 Then
                If gbStaffMode = False Then
                    .Cancel = True
                End If
            Else
                ' From column 5 onwards, a cell drawn in glHiddenColor cannot be edited. The
                ' colour is compared as an OLE value because glHiddenColor is held in that form.
                If ColorTranslator.ToOle(gridValList.GetCellRange(.Row, .Col).StyleDisplay.ForeColor) = glHiddenColor Then
                    .Cancel = True
                End If
            End If
        End With
        ' The prior text is captured even when the edit was cancelled, and AfterEdit compares
        ' against it to decide whether anything is written.
        msBoforeText = ThatsNull(gridValList.Item(eventArgs.Row, eventArgs.Col))
    End Sub

    Private Sub gridValList_ValidateEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.ValidateEditEventArgs) Handles gridValList.ValidateEdit
        On Error Resume Next
        Dim s As String = ""
        Dim sEdit As String
        With gridValList
            sEdit = .Editor.Text
            ' Empty input skips every check, so clearing a cell is always accepted here, and
            ' AfterEdit turns it into NULL or an empty string.
            If sEdit <> "" Then
                Select Case e.Col
                    Case 5, 6
                        s = GS_PriceError(sEdit)
                    Case 7
                        s = GS_JPerError(sEdit)
                    Case 8
                        ' Lengths are measured with GN_LenMbcs, not Len, and the limits are 15, 64
                        ' and 32 by column.
                        If GN_LenMbcs(sEdit) > 15 Then s = "入力した値が長すぎます"
                    Case 9
                        If GN_LenMbcs(sEdit) > 64 Then s = "入力した値が長すぎます"
                    Case 10, 11
                        If GN_LenMbcs(sEdit) > 32 Then s = "入力した値が長すぎます"
                    Case 12
                        ' The sort-order column must be numeric and at least 1, and its text is
                        ' then replaced by the integer from ThatsNullInt.
                        If sEdit <> "" Then
                            If Not IsNumeric(sEdit) Then s = "数値を入力してください"
                            If ThatsNullInt(sEdit) < 1 Then s = "1より大きい整数を入力してください"
                            sEdit = ThatsNullInt(sEdit).ToString
                        End If
                End Select
            End If

            If s = "" Then
                ' Writing sEdit back is what applies the column 12 normalisation, and other
                ' columns get their text unchanged.
                .Editor.Text = sEdit
            Else
                MsgBox(s, MsgBoxStyle.Critical, "入力エラー")
                ' Cancelling keeps the editor open with the rejected text after the error box
                ' closes.
                e.Cancel = True
            End If
        End With

        If Err.Number <> 0 Then
            MsgBox(Err.Description, MsgBoxStyle.Critical, "エラーメッセージ")
        End If

    End Sub

    Private Sub gridValList_AfterEdit(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1FlexGrid.RowColEventArgs) Handles gridValList.AfterEdit
        On Error Resume Next
        Dim sql As String
        Dim strSql As String = ""
        Dim sTemp() As String
        Me.Cursor = Cursors.WaitCursor
        With gridValList
            ' Each case builds only the SET clause, and the table name and WHERE clause are added
            ' below once the value is known to have changed.
            Select Case eventArgs.Col
                Case 1
                    If ThatsNull(.Item(eventArgs.Row, eventArgs.Col)) = "" Then
                        strSql = " SET [Code] = NULL "
                    Else
                        strSql = " SET [Code] = '" & EscapeSql(ThatsNull(.Item(eventArgs.Row, eventArgs.Col))) & "' "
                    End If

                Case 2
                    If ThatsNull(.Item(eventArgs.Row, eventArgs.Col)) = "" Then
                        strSql = " SET [vName] = NULL "
                    Else
                        strSql = " SET [vName] = '" & EscapeSql(ThatsNull(.Item(eventArgs.Row, eventArgs.Col))) & "' "
                    End If

                Case 3
                    ' A two-line cell "A" CRLF "B" becomes vStand='A', vStand2='B'. A single line
                    ' "A" is padded by the ReDim to {"A",""}, giving vStand2=NULL, and any third
                    ' line is ignored.
                    sTemp = Split(ThatsNull(.Item(eventArgs.Row, eventArgs.Col)), vbCrLf)
                    If UBound(sTemp) <= 0 Then
                        ReDim Preserve sTemp(1)
                    End If
                    If ThatsNull(sTemp(0)) = "" Then
                        sTemp(0) = "NULL"
                    Else
                        sTemp(0) = "'" & EscapeSql(ThatsNull(sTemp(0))) & "' "
                    End If
                    If ThatsNull(sTemp(1)) = "" Then
                        sTemp(1) = "NULL"
                    Else
                        sTemp(1) = "'" & EscapeSql(ThatsNull(sTemp(1))) & "' "
                    End If
                    strSql = " SET [vStand]=" & sTemp(0) & ",[vStand2]=" & sTemp(1) & " "

                Case 4
                    If ThatsNull(.Item(eventArgs.Row, eventArgs.Col)) = "" Then
                        strSql = " SET [vUnit] = NULL "
                    Else
                        strSql = " SET [vUnit] = '" & EscapeSql(ThatsNull(.Item(eventArgs.Row, eventArgs.Col))) & "' "
                    End If

                Case 5
                    ' A price of zero counts as no price, so the cell is blanked and the column
                    ' set to NULL.
                    If ThatsNullNum(.Item(eventArgs.Row, eventArgs.Col), 0) = 0 Then
                        .Item(eventArgs.Row, eventArgs.Col) = ""
                        strSql = " SET [ValPrice1] = NULL "
                    Else
                        ' The invariant culture keeps the decimal point a "." in the SQL whatever
                        ' the thread culture is.
                        strSql = " SET [ValPrice1] = " & CDbl(ThatsNull(.Item(eventArgs.Row, eventArgs.Col))).ToString(CultureInfo.InvariantCulture) & " "
                    End If

                Case 6
                    If ThatsNullNum(.Item(eventArgs.Row, eventArgs.Col), 0) = 0 Then
                        .Item(eventArgs.Row, eventArgs.Col) = ""
                        strSql = " SET [ValPrice2] = NULL "
                    Else
                        strSql = " SET [ValPrice2] = " & CDbl(ThatsNull(.Item(eventArgs.Row, eventArgs.Col))).ToString(CultureInfo.InvariantCulture) & " "
                    End If

                Case 7
                    If ThatsNull(gridValList.Item(eventArgs.Row, eventArgs.Col)) = "" Then
                        strSql = " SET [JPer] = NULL "
                    Else
                        ' Only the integer part is kept and written back to the cell, so "12.8" is
                        ' stored as 12.
                        .Item(eventArgs.Row, eventArgs.Col) = CStr(Int(Val(.Item(eventArgs.Row, eventArgs.Col))))
                        strSql = " SET [JPer] = " & ThatsNull(.Item(eventArgs.Row, eventArgs.Col)) & " "
                    End If

                Case 8
                    ' Columns 8 to 11 are always written as quoted strings, so an emptied cell is
                    ' stored as '' rather than NULL.
                    strSql = " SET [UserCode] = '" & EscapeSql(ThatsNull(.Item(eventArgs.Row, eventArgs.Col))) & "' "

                Case 9
                    strSql = " SET [Reference] = '" & EscapeSql(ConvertReferenceSave(ThatsNull(.Item(eventArgs.Row, eventArgs.Col)))) & "' "

                Case 10
                    strSql = " SET [Search1] = '" & EscapeSql(ThatsNull(.Item(eventArgs.Row, eventArgs.Col))) & "' "

                Case 11
                    strSql = " SET [Search2] = '" & EscapeSql(ThatsNull(.Item(eventArgs.Row, eventArgs.Col))) & "' "

                Case 12
                    strSql = ""

            End Select

            ' Nothing is written unless the text differs from what StartEdit recorded.
            If msBoforeText <> ThatsNull(.Item(eventArgs.Row, eventArgs.Col)) Then
                If eventArgs.Col = 1 Then
                    mnOldTable = 0
                    ' A code change can move the record between tables and rename it everywhere,
                    ' so it bypasses the single-table UPDATE built above.
                    ValCodeChange(msBoforeText, ThatsNull(.Item(eventArgs.Row, eventArgs.Col)))
                ElseIf eventArgs.Col = 12 Then
                    SetUserSortOrder(eventArgs.Row, ThatsNullInt(msBoforeText), ThatsNullInt(.Item(eventArgs.Row, eventArgs.Col)))
                Else
                    ' The table is named from the first two code characters plus "0", so a code
                    ' "12345" targets Val120, and a code that does not give Val### is refused.
                    Dim sTableName As String = "Val" & Strings.Left(ThatsNull(.Item(eventArgs.Row, 1)), 2) & "0"
                    If sTableName Like "Val###" Then
                        sql = "UPDATE " & sTableName & strSql & "WHERE [Code]='" & EscapeSql(ThatsNull(.Item(eventArgs.Row, 1))) & "';"
                        gclsDbVal.Execute(sql)
                    Else
                        ' Under Resume Next the raised error does not stop the method. It only
                        ' makes the end of the method beep and skip setting gbNeedSave.
                        Err.Raise(5)
                    End If

                    If eventArgs.Col = 5 OrElse eventArgs.Col = 6 Then
                        If ThatsNull(.Item(eventArgs.Row, eventArgs.Col)) <> "" Then
                            ' The thousands separators are added only after the SQL was built from
                            ' the plain number, so "1234567" is saved as 1234567 and shown as
                            ' "1,234,567".
                            .Item(eventArgs.Row, eventArgs.Col) = Format(ThatsNullNum(.Item(eventArgs.Row, eventArgs.Col), 0), "#,###")
                        End If
                    End If
                    ' The row/column-change handler is invoked for the edited cell as both its old
                    ' and new range.
                    gridValList_AfterRowColChange(gridValList, New C1.Win.C1FlexGrid.RangeEventArgs(gridValList.GetCellRange(eventArgs.Row, eventArgs.Col), gridValList.GetCellRange(eventArgs.Row, eventArgs.Col)))
                End If
            End If
        End With

        ' The row/column-change handler runs once more for every edit, this time with cell (0,0)
        ' as the old range.
        gridValList_AfterRowColChange(gridValList, New C1.Win.C1FlexGrid.RangeEventArgs(gridValList.GetCellRange(0, 0), gridValList.GetCellRange(eventArgs.Row, eventArgs.Col)))
        ' Any error from the steps above, including the refused table name, ends in a beep, and
        ' only a clean run marks the data as needing a save.
        If Err.Number > 0 Then
            Err.Clear()
            Beep()
        Else
            gbNeedSave = True
        End If

        Me.Cursor = Cursors.Default
    End Sub


    ''' <summary>
    ''' This renumbers column 12 so that moving one row's sort order shifts the rows in between by
    ''' one, and each change is written to Val160 as it is made.
    ''' </summary>
    Private Sub SetUserSortOrder(ByRef Row As Integer, ByRef lOldValue As Integer, lNewValue As Integer)
        On Error Resume Next
        With Me.gridValList
            Dim i As Integer
            Dim max As Integer = 1

            ' The ceiling is the largest order among the other rows, at least 1.
            For i = .Rows.Fixed To .Rows.Count - 1
                If Row <> i Then
                    If max < ThatsNullInt(.Item(i, 12)) Then
                        max = ThatsNullInt(.Item(i, 12))
                    End If
                End If
            Next
            ' A value past the end is clamped, so entering 9 when the others reach 5 gives 5.
            If lNewValue > max Then lNewValue = max

            Dim strVal160 As String = "Val160"
            For i = .Rows.Fixed To .Rows.Count - 1
                If Row <> i Then
                    ' For example, with orders A1 B2 C3 D4 E5 and B moved from 2 to 4, C and D
                    ' drop to 2 and 3 and B takes 4, giving A1 C2 D3 B4 E5. A move downwards
                    ' raises the rows in [new, old) instead.
                    If lOldValue < lNewValue Then '上げる
                        If ThatsNullInt(.Item(i, 12)) > lOldValue AndAlso ThatsNullInt(.Item(i, 12)) <= lNewValue Then
                            ' Rows with an order of 0 or empty are never shifted.
                            If ThatsNullInt(.Item(i, 12)) > 0 Then
                                .Item(i, 12) = ThatsNullInt(.Item(i, 12)) - 1
                                ' Every sort-order update targets Val160, whatever the row's code.
                                gclsDbVal.Execute("UPDATE " & strVal160 & " SET [SortOrder]=" & ThatsNull(.Item(i, 12)) & " WHERE Code='" & EscapeSql(ThatsNull(.Item(i, 1))) & "'")
                            End If
                        End If
                    Else
                        If ThatsNullInt(.Item(i, 12)) < lOldValue AndAlso ThatsNullInt(.Item(i, 12)) >= lNewValue Then
                            If ThatsNullInt(.Item(i, 12)) > 0 Then
                                .Item(i, 12) = ThatsNullInt(.Item(i, 12)) + 1
                                gclsDbVal.Execute("UPDATE " & strVal160 & " SET [SortOrder]=" & ThatsNull(.Item(i, 12)) & " WHERE Code='" & EscapeSql(ThatsNull(.Item(i, 1))) & "'")
                            End If
                        End If
                    End If
                End If
            Next
            .Item(Row, 12) = lNewValue
            gclsDbVal.Execute("UPDATE " & strVal160 & " SET [SortOrder]=" & ThatsNull(lNewValue) & " WHERE Code='" & EscapeSql(ThatsNull(.Item(Row, 1))) & "'")
        End With

        ' The error is cleared here, so AfterEdit sees no error and still sets gbNeedSave.
        If Err.Number <> 0 Then
            If gbStaffMode = True Then MsgBox(Err.Description, MsgBoxStyle.Critical, "SortOrder")
            Err.Clear()
        End If
    End Sub


    ''' <summary>
    ''' This renames a value code in every table that holds it, moving the record first when its
    ''' three-digit prefix changes.
    ''' </summary>
    Private Sub ValCodeChange(ByRef sOldCode As String, ByRef sNewCode As String)
        On Error Resume Next
        Dim i As Integer, n As Integer
        Dim sTable As String
        Dim strSql As String
        Dim tableNames() As String
        ' The record is moved only when both codes start with three digits and those digits
        ' differ. For example, 160010 becoming 170010 moves it from Val160/Val160s to
        ' Val170/Val170s.
        If Strings.Left(sOldCode, 3) <> Strings.Left(sNewCode, 3) AndAlso Strings.Left(sOldCode, 3) Like "###" AndAlso Strings.Left(sNewCode, 3) Like "###" Then
            ' The copies keep the old code, and the table loop below renames them in the new
            ' tables.
            strSql = "INSERT INTO Val" & Strings.Left(sNewCode, 3) & " SELECT * FROM Val" & Strings.Left(sOldCode, 3) & " WHERE [Code]='" & EscapeSql(sOldCode) & "';"
            gclsDbVal.Execute(strSql)
            strSql = "INSERT INTO Val" & Strings.Left(sNewCode, 3) & "s SELECT * FROM Val" & Strings.Left(sOldCode, 3) & "s WHERE [Code]='" & EscapeSql(sOldCode) & "';"
            gclsDbVal.Execute(strSql)
            strSql = "DELETE * FROM Val" & Strings.Left(sOldCode, 3) & " WHERE [Code]='" & EscapeSql(sOldCode) & "';"
            gclsDbVal.Execute(strSql)
            strSql = "DELETE * FROM Val" & Strings.Left(sOldCode, 3) & "s WHERE [Code]='" & EscapeSql(sOldCode) & "';"
            gclsDbVal.Execute(strSql)
        End If

        ' Every table named Val### gets its Code updated, and every Val###s table gets both Code
        ' and ValCode updated.
        tableNames = gclsDbVal.GetDbTableNames
        For i = 0 To tableNames.Length - 1
            sTable = tableNames(i)
            If sTable Like "Val###" Then
                strSql = "UPDATE " & sTable & " SET [Code]='" & EscapeSql(sNewCode) & "' WHERE [Code]='" & EscapeSql(sOldCode) & "';"
                gclsDbVal.Execute(strSql)
            End If
            If sTable Like "Val###s" Then
                strSql = "UPDATE " & sTable & " SET [Code]='" & EscapeSql(sNewCode) & "' WHERE [Code]='" & EscapeSql(sOldCode) & "';"
                gclsDbVal.Execute(strSql)
                strSql = "UPDATE " & sTable & " SET [ValCode]='" & EscapeSql(sNewCode) & "' WHERE [ValCode]='" & EscapeSql(sOldCode) & "';"
                gclsDbVal.Execute(strSql)
            End If
        Next

        n = Len(sOldCode)
        ' PlantTable entries that begin with the old code keep their suffix. With old "160010"
        ' (n=6) and new "160020", the entry "160010A" becomes "160020" & RIGHT("160010A",1) =
        ' "160020A".
        strSql = "UPDATE PlantTable SET [Code]='" & EscapeSql(sNewCode) & "' & RIGHT([Code],LEN([Code])-" & n & ") WHERE LEFT([Code]," & n & ")='" & EscapeSql(sOldCode) & "';"
        gclsDbSet.Execute(strSql)
    End Sub

    ''' <summary>
    ''' Doubling single quotes lets a value sit inside a '...' SQL literal, so "it's" becomes
    ''' 'it''s'. Callers use it only for quoted literals, and table names are checked with Like
    ''' patterns instead.
    ''' </summary>
    Private Function EscapeSql(ByVal s As String) As String
        Return Replace(s, "'", "''")
    End Function

#End Region

End Class
