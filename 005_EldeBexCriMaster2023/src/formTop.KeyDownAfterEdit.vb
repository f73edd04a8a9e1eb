Option Strict Off
Option Explicit On


Partial Friend Class formTop
    Inherits System.Windows.Forms.Form

    '=========================================================================
    ' 機能：分類グリッドで Enter を押すと右隣の（使える）グリッドへ移る（行を全て隠した小分類は飛ばす）
    '=========================================================================
    Private Sub gridGroup_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles gridGroup0.KeyDown, gridGroup1.KeyDown, gridGroup2.KeyDown, gridGroup3.KeyDown
        On Error Resume Next
        ' gridList is last, at index 4, so Enter in the last group grid that can take focus moves
        ' on to the list; the loop starts just after the sender's own index.
        Dim CriGrid() As C1FlexGrid = {gridGroup0, gridGroup1, gridGroup2, gridGroup3, gridList}

        If e.KeyCode = Keys.Enter Then
            For i As Integer = GetGridGroupIndex(sender) + 1 To 4
                ' A grid is skipped when it is disabled, hidden, or its first row is hidden.
                If CriGrid(i).Enabled AndAlso CriGrid(i).Visible AndAlso CriGrid(i).Rows(0).Visible Then
                    CriGrid(i).Focus()
                    Exit For
                End If
            Next
            ' Enter is marked handled even when no later grid takes focus, so the grid never runs
            ' its own Enter handling.
            e.Handled = True
        End If

        If Err.Number <> 0 Then Err.Clear()
    End Sub

    '=========================================================================
    ' 機能：一覧のセル編集をデータベースへ書き込む（最後の空行への入力は行の追加）
    '=========================================================================
    Private Sub gridList_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles gridList.AfterEdit
        On Error Resume Next
        Dim sValue As String = ThatsNull(gridList.Item(e.Row, e.Col))
        Dim sField As String = gridList.Cols(e.Col).Name
        Dim sTable As String = GetTableName(geCriKind)
        Dim sCode As String = ThatsNull(gridList.Item(e.Row, "Code"))
        Dim vValue As Object = sValue

        ' An unchanged value writes nothing and leaves gbNeedSave as it was.
        If msBeforeEdit = sValue Then Exit Sub

        With gridList
            ' The last row is the blank input row, so an edit there adds a new record with a
            ' freshly generated code, using the same column index + 1 layout of sAdd as the
            ' line-add dialogs.
            If e.Row = .Rows.Count - 1 Then
                Dim sAdd(.Cols.Count) As String
                Select Case geCriKind
                    Case genumCriKind.eWood, genumCriKind.eWoodKensetu
                        sAdd(.Cols("Code").Index + 1) = GetNewCodeWood()
                    Case genumCriKind.eWoodStand
                        sAdd(.Cols("Code").Index + 1) = GetNewCodeWoodSub()
                    Case Else
                        sAdd(.Cols("Code").Index + 1) = GetNewCodeCri()
                End Select
                sAdd(e.Col + 1) = sValue
                ' The typed text travels in sAdd, so the input row is emptied for the next entry.
                .Item(e.Row, e.Col) = ""
                Call LineAddUpdate(sAdd)
                gbNeedSave = True
                Exit Sub
            End If

            Select Case sField
                Case "Memo"
                    SaveCriMemo(sCode, sValue)
                Case "Index"
                    ' Index changes pass the old and new values as integers, with the old one
                    ' taken from msBeforeEdit.
                    Index(e.Row, ThatsNullInt(msBeforeEdit), ThatsNullInt(sValue))
                Case "IndexUser"
                    GetIndexUser2Index(e.Row, sValue)
                    Index(e.Row, ThatsNullInt(msBeforeEdit), ThatsNullInt(sValue))
                Case Else
                    ' HCDisplay edits are stored in the HC field as the number from
                    ' GetPlantHCWord2Num, and that number is also put into the grid's HC column.
                    If sField = "HCDisplay" Then
                        sField = "HC"
                        .Item(e.Row, "HC") = GetPlantHCWord2Num(sValue)
                        vValue = .Item(e.Row, "HC")
                    ElseIf sField Like "Price*" Then
                        vValue = ThatsNullNum(sValue)
                        .Item(e.Row, e.Col) = FormatNumComma(vValue)
                    End If
                    ' When the code itself was edited, the WHERE clause must match the old code.
                    If sField = "Code" Then sCode = msBeforeEdit
                    ' Package rows go to Cri_PackageStand, whose fields have other names; for
                    ' example, cName becomes pName and Price1 becomes Price.
                    If geCriKind = genumCriKind.ePack Then
                        Select Case sField
                            Case "cName", "cStand", "cUnit" : sField = "p" & Mid(sField, 2)
                            Case "Price1" : sField = "Price"
                            Case "Price2" : sField = "PriceKen"
                            Case "Price3" : sField = "PriceKei"
                            Case "Code" : sField = "PStandCode"
                        End Select
                        gclsDbCri.Execute("UPDATE Cri_PackageStand SET [" & sField & "]=? WHERE PStandCode=?", vValue, sCode)
                    ElseIf sTable = "Cri_Base" Then
                        gclsDbCri.Execute("UPDATE Cri_Base SET [" & sField & "]=? WHERE Code=?", vValue, sCode)
                    Else
                        ' For other tables each edit also stamps PriceDay with gsPriceDay, both in
                        ' the grid and in the record.
                        .Item(e.Row, "PriceDay") = gsPriceDay
                        gclsDbCri.Execute("UPDATE " & sTable & " SET [" & sField & "]=?, PriceDay=? WHERE Code=?", vValue, gsPriceDay, sCode)
                    End If
            End Select
        End With
        gbNeedSave = True

        ' Errors are shown only in staff mode and are always cleared.
        If Err.Number <> 0 Then
            If gbStaffMode Then MsgBox(Err.Description, MsgBoxStyle.Critical, "gridList_AfterEdit")
            Err.Clear()
        End If
    End Sub
End Class
