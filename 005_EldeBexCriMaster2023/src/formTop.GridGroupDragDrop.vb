' Lets the user reorder rows by dragging them within and between the grids gridGroup1 to
' gridGroup3, and sets IME mode and validates edits on all four group grids. MouseDown stores the
' press position. MouseMove then starts a drag, saving the source grid and row in form fields that
' DragEnter, DragOver and DragDrop read. While the pointer is over the source grid, DragOver
' appends a placeholder row marked by a tab in column 1. DragDrop hands the source and target
' positions to ChangeCriIndexOrder, then removes the border styles and placeholder rows. Drag work
' only happens when geCriKind is eUser.
Imports C1.Win.C1FlexGrid

Partial Friend Class formTop
    Inherits System.Windows.Forms.Form

#Region "DragDrop処理用"
#End Region

    ''' <summary>
    ''' Runs at the end of the drag that MouseMove starts with DoDragDrop, using the source grid and
    ''' row it stored in mlDragSourceGrid and mlDragSourceRow.
    ''' </summary>
    Private Sub gridGroup_DragDrop(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles gridGroup0.DragDrop, gridGroup1.DragDrop, gridGroup2.DragDrop, gridGroup3.DragDrop
        On Error Resume Next

        Dim lGridIndex As Integer
        Dim lngRow As Integer
        Dim rngWk As CellRange
        Dim i As Integer
        Dim j As Integer
        ' Maps the index from GetGridGroupIndex to its grid; every handler here rebuilds this
        ' array so it can index grids by number.
        Dim CriGrid(3) As C1FlexGrid

        lGridIndex = GetGridGroupIndex(sender)

        CriGrid(0) = gridGroup0 : CriGrid(1) = gridGroup1
        CriGrid(2) = gridGroup2 : CriGrid(3) = gridGroup3

        ' Index 0 is excluded, so drops on gridGroup0 never reorder anything.
        If geCriKind = genumCriKind.eUser And lGridIndex > 0 Then

            '並び替え完了後に挿入用のカーソルを元に戻す
            Select Case True
                Case sender Is Me.gridGroup1, sender Is Me.gridGroup2, sender Is Me.gridGroup3

                    '行が変わった
                    lngRow = CriGrid(lGridIndex).MouseRow

                    '見出し行は除外
                    If lngRow >= CriGrid(lGridIndex).Rows.Fixed Then
                        ' Grids are matched by hash code, so a drop is ignored only when it lands
                        ' on the same grid and the same row it came from.
                        If sender.GetHashCode <> CriGrid(mlDragSourceGrid).GetHashCode Or mlDragSourceRow <> lngRow Then
                            ' The target row can be the placeholder row that DragOver appended,
                            ' because it sits past the fixed rows and is only removed below.
                            ChangeCriIndexOrder(mlDragSourceGrid, mlDragSourceRow, lGridIndex, lngRow)
                            Me.DoDragDrop(Me.gridGroup1, DragDropEffects.None)
                            Me.DoDragDrop(Me.gridGroup2, DragDropEffects.None)
                            Me.DoDragDrop(Me.gridGroup3, DragDropEffects.None)
                            e.Effect = DragDropEffects.None
                            ' Marks the reordered data as unsaved.
                            gbNeedSave = True
                        End If
                    End If

                    ' Runs whether or not a reorder happened, so every drop clears the highlight
                    ' borders and the placeholder row on all three grids.
                    For i = 1 To 3
                        With CriGrid(i)
                            rngWk = .GetCellRange(0, 0, .Rows.Count - 1, .Cols.Count - 1)
                            rngWk.Style = .Styles("BorderSettingNone")
                            ' Searches column 1 from row 0 for a cell that is exactly a tab,
                            ' case-sensitive and without wrapping; -1 means there is no
                            ' placeholder row.
                            j = .FindRow(vbTab, 0, 1, True, True, False)
                            If j > -1 Then
                                .RemoveItem(j)
                            End If
                        End With

                    Next i

            End Select

        End If

    End Sub
    ''' <summary>
    ''' Fires when a drag enters one of the grids; only gridGroup1 to gridGroup3 are handled.
    ''' </summary>
    Private Sub gridGroup_DragEnter(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles gridGroup0.DragEnter, gridGroup1.DragEnter, gridGroup2.DragEnter, gridGroup3.DragEnter
        On Error Resume Next

        Dim lngGridIndex As Integer
        Dim i As Integer
        Dim j As Integer
        Dim CriGrid(3) As C1FlexGrid
        Dim rngWk As CellRange

        lngGridIndex = GetGridGroupIndex(sender)

        CriGrid(0) = gridGroup0 : CriGrid(1) = gridGroup1
        CriGrid(2) = gridGroup2 : CriGrid(3) = gridGroup3

        If geCriKind = genumCriKind.eUser Then

            Select Case sender.GetHashCode
                Case gridGroup1.GetHashCode, gridGroup2.GetHashCode, gridGroup3.GetHashCode

                    ' A nonzero stored X means the press position from MouseDown has not been used
                    ' yet.
                    If mlDragMousePosX <> 0 Then
                        ' The effect becomes Copy only after a move of more than 50 in X or Y; for
                        ' example, a press at X 120 and an event at X 180 differ by 60. The
                        ' position is then zeroed, so later events take the Else branch.
                        If Math.Abs(e.X - mlDragMousePosX) > 50 Or Math.Abs(e.Y - mlDragMousePosY) > 50 Then
                            e.Effect = DragDropEffects.Copy
                            mlDragMousePosX = 0
                            mlDragMousePosY = 0
                        End If
                    Else
                        ' Once the press position is used up, entering a grid clears the old
                        ' borders and placeholder rows on all three grids.
                        With CriGrid(lngGridIndex)
                            For i = 1 To 3
                                With CriGrid(i)
                                    rngWk = .GetCellRange(0, 0, .Rows.Count - 1, .Cols.Count - 1)
                                    rngWk.Style = .Styles("BorderSettingNone")
                                    j = .FindRow(vbTab, 0, 1, True, True, False)
                                    If j > -1 Then
                                        .RemoveItem(j)
                                    End If
                                End With
                            Next i
                        End With
                    End If

            End Select
        End If

    End Sub

    ''' <summary>
    ''' Repeats as the pointer moves over a grid. It sets the effect, highlights the row border and
    ''' keeps one placeholder row at the end of the source grid.
    ''' </summary>
    Private Sub gridGroup_DragOver(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles gridGroup0.DragOver, gridGroup1.DragOver, gridGroup2.DragOver, gridGroup3.DragOver
        On Error Resume Next

        Dim lngGridIndex As Integer
        Dim i As Integer
        Dim CriGrid(3) As C1FlexGrid
        Dim rng As CellRange
        Dim bdr As CellBorder
        Dim lngMoveRow As Integer  '移動させられる行

        lngGridIndex = GetGridGroupIndex(sender)

        rng = New CellRange
        bdr = Nothing

        CriGrid(0) = gridGroup0 : CriGrid(1) = gridGroup1
        CriGrid(2) = gridGroup2 : CriGrid(3) = gridGroup3

        If geCriKind = genumCriKind.eUser Then
            Select Case sender.GetHashCode
                Case gridGroup1.GetHashCode, gridGroup2.GetHashCode, gridGroup3.GetHashCode

                    ' Allows Copy when the target grid's index is one lower than the source's, for
                    ' example dragging from gridGroup3 onto gridGroup2.
                    If mlDragSourceGrid - lngGridIndex = 1 Then
                        e.Effect = DragDropEffects.Copy
                    End If

                    If mlDragMousePosX <> 0 Then
                        If Math.Abs(e.X - mlDragMousePosX) > 50 Or Math.Abs(e.Y - mlDragMousePosY) > 50 Then
                            e.Effect = DragDropEffects.Copy
                            mlDragMousePosX = 0
                            mlDragMousePosY = 0
                        End If
                    Else
                        With CriGrid(lngGridIndex)
                            '行が変わった
                            If lngMoveRow <> .MouseRow Then
                                mlDragRow = .MouseRow
                                ' Outside the source grid lngMoveRow stays 0, which is below the
                                ' fixed rows, so the Else branch clears every border there.
                                If sender.GetHashCode = CriGrid(mlDragSourceGrid).GetHashCode Then
                                    lngMoveRow = mlDragRow
                                Else
                                    lngMoveRow = 0
                                End If

                                ' Border styles are taken from gridList's style collection rather
                                ' than from this grid's.
                                If lngMoveRow >= .Rows.Fixed Then
                                    rng = .GetCellRange(0, 0, .Rows.Count - 1, .Cols.Count - 1)
                                    rng.Style = gridList.Styles("BorderSettingNone")

                                    If lngGridIndex = mlDragSourceGrid Then
                                        ' Marks the row above the hovered row; hovering row 4
                                        ' styles row 3 with BorderSettingNoMove.
                                        rng = .GetCellRange(lngMoveRow - 1, 0, lngMoveRow - 1, .Cols.Count - 1)
                                        rng.Style = gridList.Styles("BorderSettingNoMove")
                                    Else
                                        If mlDragSourceGrid - lngGridIndex = 1 Then
                                            rng = .GetCellRange(lngMoveRow - 1, 0, lngMoveRow - 1, .Cols.Count - 1)
                                            rng.Style = gridList.Styles("BorderSettingMove")
                                        End If
                                    End If
                                Else
                                    rng = .GetCellRange(0, 0, .Rows.Count - 1, .Cols.Count - 1)
                                    rng.Style = gridList.Styles("BorderSettingNone")
                                End If
                            End If

                            ' The placeholder row is only added while the pointer is over the grid
                            ' the drag started from.
                            If sender.GetHashCode = CriGrid(mlDragSourceGrid).GetHashCode Then

                                i = .FindRow(vbTab, 0, 1, True, True, False)
                                If i = -1 Then
                                    .Rows.Count = .Rows.Count + 1
                                    ' The placeholder's column 0 is the previous last row's value
                                    ' plus 10000, 100 or 1 for grid 1, 2 or 3. For example, 10300
                                    ' in gridGroup2 gives 10400.
                                    .Item(.Rows.Count - 1, 0) = ThatsNullNum(.Item(.Rows.Count - 2, 0)) + ThatsNullNum(IIf(lngGridIndex = 1, 10000, IIf(lngGridIndex = 2, 100, 1)))
                                    ' This tab marks the row so the FindRow calls can find it and
                                    ' remove it.
                                    .Item(.Rows.Count - 1, 1) = vbTab
                                End If
                            End If

                        End With

                    End If

            End Select
        End If

    End Sub

    ''' <summary>
    ''' Turns the IME off for read-only grids and on for editable ones when a grid gets focus.
    ''' </summary>
    Private Sub gridGroup_Enter(sender As Object, e As System.EventArgs) Handles gridGroup0.Enter, gridGroup1.Enter, gridGroup2.Enter, gridGroup3.Enter
        On Error Resume Next

        Dim lngGridIndex As Integer
        Dim CriGrid(3) As C1FlexGrid

        lngGridIndex = GetGridGroupIndex(sender)

        CriGrid(0) = gridGroup0 : CriGrid(1) = gridGroup1
        CriGrid(2) = gridGroup2 : CriGrid(3) = gridGroup3


        ' 編集不可の場合専用のIMEモードを使って、ＩＭＥをOFF
        If CriGrid(lngGridIndex).AllowEditing = False Then
            CriGrid(lngGridIndex).ImeMode = ImeMode.Off
        Else
            CriGrid(lngGridIndex).ImeMode = ImeMode.On
        End If

        ' Errors skipped by Resume Next are shown only in staff mode, then cleared.
        If Err.Number <> 0 Then
            If (gbStaffMode) Then
                MsgBox(Err.Description, MsgBoxStyle.Critical, "gridGroup_GotFocus")
            End If
            Err.Clear()
        End If

    End Sub

    'セルの選択処理
    Private Sub gridGroup_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles gridGroup0.MouseDown, gridGroup1.MouseDown, gridGroup2.MouseDown, gridGroup3.MouseDown
        ' Zeroing these fields is how DragEnter and DragOver mark the press position as used, so a
        ' press at exactly X 0 is treated as already used.
        mlDragMousePosX = e.X
        mlDragMousePosY = e.Y

    End Sub

    ''' <summary>
    ''' No handler is attached for gridGroup0, so drags can only start from grids 1 to 3.
    ''' </summary>
    Private Sub gridGroup_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles gridGroup1.MouseMove, gridGroup2.MouseMove, gridGroup3.MouseMove
        On Error Resume Next

        Dim lngGridIndex As Integer
        Dim CriGrid(3) As C1FlexGrid

        lngGridIndex = GetGridGroupIndex(sender)

        CriGrid(0) = gridGroup0 : CriGrid(1) = gridGroup1
        CriGrid(2) = gridGroup2 : CriGrid(3) = gridGroup3

        If geCriKind = genumCriKind.eUser Then

            If e.Button = Windows.Forms.MouseButtons.Left Then
                If lngGridIndex > 0 Then

                    With CriGrid(lngGridIndex)
                        ' A press on a header row never starts a drag.
                        If .MouseRow < .Rows.Fixed Then Exit Sub
                        ' A move of more than 3 in either direction while the left button is held
                        ' counts as a drag.
                        If Math.Abs(e.X - mlDragMousePosX) > 3 Or Math.Abs(e.Y - mlDragMousePosY) > 3 Then
                            mlDragSourceGrid = lngGridIndex
                            ' Uses the grid's current row, not the row under the pointer, as the
                            ' row being moved.
                            mlDragSourceRow = CriGrid(lngGridIndex).Row
                            ' DoDragDrop blocks until the drop ends, so the DragEnter, DragOver
                            ' and DragDrop handlers run inside this call.
                            Me.DoDragDrop(sender, DragDropEffects.Copy)
                        End If
                    End With
                End If
            End If
        End If

    End Sub

    Private Sub gridGroup_StartEdit(sender As Object, e As RowColEventArgs) Handles gridGroup0.StartEdit, gridGroup1.StartEdit, gridGroup2.StartEdit, gridGroup3.StartEdit
        Dim lngGridIndex As Integer

        ' This call runs before On Error Resume Next is set, so an error here is not suppressed.
        lngGridIndex = GetGridGroupIndex(sender)

        On Error Resume Next

        '変更前の値を保持
        Dim CriGrid(3) As C1FlexGrid
        CriGrid(0) = gridGroup0 : CriGrid(1) = gridGroup1
        CriGrid(2) = gridGroup2 : CriGrid(3) = gridGroup3

        ' Saves the cell's value, passed through ThatsNull, before editing so other code can
        ' compare it with the edited value.
        msBeforeEdit = ThatsNull(CriGrid(lngGridIndex).Item(e.Row, e.Col))

        If Err.Number <> 0 Then
            Err.Clear()    'エラーをクリア
        End If
    End Sub

    ''' <summary>
    ''' Checks the editor's text before it is committed to the cell.
    ''' </summary>
    Private Sub gridGroup_ValidateEdit(sender As Object, e As ValidateEditEventArgs) Handles gridGroup0.ValidateEdit, gridGroup1.ValidateEdit, gridGroup2.ValidateEdit, gridGroup3.ValidateEdit
        Dim lngGridIndex As Integer

        lngGridIndex = GetGridGroupIndex(sender)
        On Error Resume Next


        Dim strErr As String = ""
        Dim strValue As String

        Dim CriGrid(3) As C1FlexGrid
        CriGrid(0) = gridGroup0 : CriGrid(1) = gridGroup1
        CriGrid(2) = gridGroup2 : CriGrid(3) = gridGroup3

        strValue = CriGrid(lngGridIndex).Editor.Text
        ' A non-empty result from CheckNameError is the error message to show.
        strErr = CheckNameError(strValue, True, 32)
        If strErr <> "" Then
            MsgBox(strErr, MsgBoxStyle.Critical, "入力エラー")
            ' Cancelling keeps the editor open with the rejected text, so the user must correct it
            ' or abandon the edit.
            e.Cancel = True
        End If

        If Err.Number <> 0 Then
            If (gbStaffMode) Then
                MsgBox(Err.Description, MsgBoxStyle.Critical, "gridGroup_ValidateEdit")
            End If
            Err.Clear()    'エラーをクリア

        End If
    End Sub
End Class
