' Saves the expense-calculation form's rate grids and check boxes into the ExpOption table and
' handles events on its option grids. Each Update method builds an UPDATE string keyed by [Big],
' the calculation mode, and a [Mdl] number. The rate-grid handlers share meExpTemp, the current
' mode, and reapply SetGridRituIME and SetGridRituAllowEditting after every edit, focus, click or
' cell move. Every handler clears errors through On Error Resume Next, except ValidateEdit, which
' jumps to a label that cancels the edit.
Option Strict Off
Option Explicit On

Imports InteropS = System.Runtime.InteropServices

Partial Friend Class FormExpCalc
    Inherits System.Windows.Forms.Form

    Private Sub UpdateDataJikkouTab(ByVal eExpDisp As GEnumExpCalcMode, ByVal Index As Integer)
        ' Under Resume Next, a failure for one Mdl does not stop the later ones; the error is
        ' cleared once, at the end.
        On Error Resume Next
        '// ここでは入力モードに係らず、メッシュの更新を行わない
        '// （原因が把握できないDBロック等を招くため）

        UpdateDataJikkouTabDetail(eExpDisp, 51, Index)
        UpdateDataJikkouTabDetail(eExpDisp, 52, Index)
        UpdateDataJikkouTabDetail(eExpDisp, 53, Index)
        UpdateDataJikkouTabDetail(eExpDisp, 54, Index)
        UpdateDataJikkouTabDetail(eExpDisp, 55, Index)
        If Err.Number Then
            Err.Clear()
        End If

    End Sub

    Private Sub UpdateDataJikkouTabDetail(ByVal eExpDisp As GEnumExpCalcMode, ByVal Mdl As Integer, ByVal Index As Integer)
        On Error Resume Next

        ' Choose is 1-based, so Index 0 picks GridRitu0 and 1 picks GridRitu1; any other Index
        ' yields Nothing, so the Execute below never runs.
        Dim gridTarget As C1.Win.C1FlexGrid.C1FlexGrid = Choose(Index + 1, GridRitu0, GridRitu1)


        ' FindRow returns -1 when no row's Mdl column matches the text of Mdl, and the UPDATE is
        ' then skipped.
        Dim RowNum As Integer = gridTarget.FindRow(ThatsNull(Mdl), 0, gridTarget.Cols("Mdl").Index, True, True, False) '//2015/02/18 True指定（上のみを検索）下も検索するように変更

        If RowNum > -1 Then

            ' Kind equals Index, so each grid writes only its own rows; e.g. Mdl 52 from GridRitu1
            ' stores that row's Per cell under Mdl=52 And Kind=1 for the given mode.
            MdlDatabase.gclsDbExp.Execute("UPDATE ExpOption SET Result=" & CStr(gridTarget.Item(RowNum, gridTarget.Cols("Per").Index)) & " WHERE [Big] = " & eExpDisp & " AND [Mdl]=" & Mdl & " And [Kind]=" & Index)
        End If
        gridTarget = Nothing
        If Err.Number Then
            Err.Clear()
        End If

    End Sub

    ''' <summary>
    ''' The CheckState number is stored directly in Result (0 unchecked, 1 checked, 2
    ''' indeterminate), under Mdl 17; the tax and display methods below do the same with Mdl 18 and
    ''' 19.
    ''' </summary>
    Private Sub UpdateDataImageUp(ByVal eExpDisp As GEnumExpCalcMode)
        On Error Resume Next
        '// ここでは入力モードに係らず、メッシュの更新を行わない
        '// （原因が把握できないDBロック等を招くため）
        gclsDbExp.Execute("UPDATE ExpOption SET Result=" & CheckImageUp.CheckState & " WHERE [Big] = " & eExpDisp & " AND [Mdl]=17")
        If Err.Number Then
            Err.Clear()
        End If

    End Sub

    Private Sub UpdateDataTax(ByVal eExpDisp As GEnumExpCalcMode)
        On Error Resume Next
        '// ここでは入力モードに係らず、メッシュの更新を行わない
        '// （原因が把握できないDBロック等を招くため）
        gclsDbExp.Execute("UPDATE ExpOption SET Result=" & CheckTax.CheckState & " WHERE [Big] = " & eExpDisp & " AND [Mdl]=18")
        If Err.Number Then
            Err.Clear()
        End If

    End Sub

    Private Sub UpdateDataExpDisp(ByVal eExpDisp As GEnumExpCalcMode)
        On Error Resume Next
        '// ここでは入力モードに係らず、メッシュの更新を行わない
        '// （原因が把握できないDBロック等を招くため）
        gclsDbExp.Execute("UPDATE ExpOption SET Result=" & CheckExpDisp.CheckState & " WHERE [Big] = " & eExpDisp & " AND [Mdl]=19")
        If Err.Number Then
            Err.Clear()
        End If

    End Sub

    Private Sub DialogExpCalc_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        On Error Resume Next

        ' Only a user close that leaves DialogResult at None, such as the title-bar close box,
        ' resets the mode to eNone; closes that set a DialogResult keep meExpTemp.
        If e.CloseReason = CloseReason.UserClosing AndAlso Me.DialogResult = DialogResult.None Then
            meExpTemp = GEnumExpCalcMode.eNone
        End If
        If Err.Number Then
            Err.Clear()
        End If
    End Sub

    Private Sub GridRitu_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles GridRitu1.AfterEdit _
                                                                                                            , GridRitu0.AfterEdit
        '0:割合 1:固定金額
        On Error Resume Next

        Dim Grid As C1.Win.C1FlexGrid.C1FlexGrid = sender

        ' The edited cell is rewritten through TenChaun before any total is recalculated from it.
        Grid.Item(e.Row, e.Col) = TenChaun(Grid.Item(e.Row, e.Col))

        ' Only eKenchiku mode recomputes the grid total after an edit; other modes change just the
        ' cell.
        Select Case meExpTemp
            '積算の場合に限り、
            Case GEnumExpCalcMode.eKenchiku '住宅
                SetGridKenchikuTotal()

        End Select

        ' Enter, MouseDown and RowColChange call this same pair, so IME and edit permission follow
        ' whichever cell is current.
        SetGridRituIME(Grid)
        SetGridRituAllowEditting(Grid)


        If Err.Number Then
            Err.Clear()
        End If
    End Sub

    Private Sub GridRitu_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles GridRitu0.Enter _
                                                                                            , GridRitu1.Enter
        On Error Resume Next

        Dim Grid As C1.Win.C1FlexGrid.C1FlexGrid = sender

        SetGridRituIME(Grid)
        SetGridRituAllowEditting(Grid)

        If Err.Number Then
            Err.Clear()
        End If
    End Sub

    Private Sub GridRitu_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles GridRitu0.MouseDown _
                                                                                                                        , GridRitu1.MouseDown
        On Error Resume Next

        Dim Grid As C1.Win.C1FlexGrid.C1FlexGrid = sender

        SetGridRituIME(Grid)
        SetGridRituAllowEditting(Grid)

        If Err.Number Then
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Only GridRitu0 is hooked; if it has no Result2 column nothing is drawn.
    ''' </summary>
    Private Sub GridRitu_OwnerDrawCell(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.OwnerDrawCellEventArgs) Handles GridRitu0.OwnerDrawCell
        On Error Resume Next

        With GridRitu0
            If .Cols.Item("Result2") IsNot Nothing Then
                ' A Result2 value of 99 marks a row that gets a separator line.
                If ThatsNullNum(.Item(e.Row, "Result2")) = 99 Then
                    DrawGridLine(GridRitu0, e, System.Drawing.SystemColors.ControlText)
                End If
                ' Row 0 has no row above to compare, so the Kind-change line starts at row 1.
                If e.Row > 0 Then
                    If ThatsNullNum(.Item(e.Row - 1, "Kind")) <> ThatsNullNum(.Item(e.Row, "Kind")) Then
                        DrawGridLine(GridRitu0, e, System.Drawing.SystemColors.ControlText)
                    End If
                End If
            End If
        End With
        If Err.Number Then
            Err.Clear()
        End If
    End Sub

    Private Sub GridRitu_RowColChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles GridRitu0.RowColChange _
                                                                                                    , GridRitu1.RowColChange
        '列で制御する必要が有る為
        On Error Resume Next

        Dim Grid As C1.Win.C1FlexGrid.C1FlexGrid = sender

        SetGridRituIME(Grid)
        SetGridRituAllowEditting(Grid)

        If Err.Number Then
            Err.Clear()
        End If
    End Sub

    Private Sub GridRitu_ValidateEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.ValidateEditEventArgs) Handles GridRitu0.ValidateEdit _
                                                                                                                            , GridRitu1.ValidateEdit
        On Error GoTo ErrHandle

        Dim Grid As C1.Win.C1FlexGrid.C1FlexGrid = sender

        ' The editor text is cut by CarefulLeftB to 20 before it is validated, so the check sees
        ' the shortened value.
        Grid.Editor.Text = CarefulLeftB(Grid.Editor.Text, 20)
        ' A True result from ValidateEditQuant cancels the edit and the value is not rounded.
        e.Cancel = ValidateEditQuant(Grid.Editor.Text)

        If e.Cancel = False Then
            Select Case meExpTemp
                Case GEnumExpCalcMode.eKenchiku '住宅
                    ' In eKenchiku mode values are rounded down to whole numbers; other modes keep
                    ' 4 decimals, e.g. 12.345678 becomes 12.3456.
                    Grid.Editor.Text = GW_RoundDown(ThatsNullNum(Grid.Editor.Text), 0)
                Case Else
                    Grid.Editor.Text = GW_RoundDown(ThatsNullNum(Grid.Editor.Text), 4)
            End Select


        End If

        ' The Renewal button is enabled only when the new value differs numerically from the
        ' cell's stored value; it is never disabled here.
        If ThatsNullNum(Grid.Item(e.Row, e.Col)) <> ThatsNullNum(FormatToString(Grid.Editor.Text)) Then
            ButtonRenewal.Enabled = True
        End If
        Grid = Nothing
' The normal path also falls through this label, but Err.Number is then 0, so e.Cancel keeps its
' value.
ErrHandle:
        If Err.Number Then
            Err.Clear()
            e.Cancel = True
        End If
    End Sub
    Private Sub GridKeiyaku_AfterRowColChange(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RangeEventArgs) Handles GridKeiyaku.AfterRowColChange
        On Error Resume Next

        ' Clicks and cell moves both go to ChangeGridOpt, so the option follows either kind of
        ' selection.
        ChangeGridOpt(GridKeiyaku)

        If Err.Number Then
            Err.Clear()
        End If
    End Sub
    Private Sub GridKeiyaku_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles GridKeiyaku.Click
        On Error Resume Next

        ChangeGridOpt(GridKeiyaku)

        If Err.Number Then
            Err.Clear()
        End If
    End Sub
    Private Sub GridBasyo_AfterRowColChange(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RangeEventArgs) Handles GridBasyo.AfterRowColChange
        On Error Resume Next

        ChangeGridOpt(GridBasyo)

        ' Once the location selection changes, SetComboDaitoshiEnabled runs again for the new row.
        SetComboDaitoshiEnabled()

        If Err.Number Then
            Err.Clear()
        End If
    End Sub
    Private Sub GridBasyo_BeforeRowColChange(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RangeEventArgs) Handles GridBasyo.BeforeRowColChange
        On Error Resume Next
        ' Rows drawn in ControlDark cannot be selected; cancelling keeps the current row.
        If GetGridCellForeColor(GridBasyo, e.NewRange.r1) = System.Drawing.SystemColors.ControlDark Then
            e.Cancel = True
        End If

        If Err.Number Then
            Err.Clear()
        End If
    End Sub
    Private Sub GridBasyo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles GridBasyo.Click
        On Error Resume Next

        ChangeGridOpt(GridBasyo)

        If Err.Number Then
            Err.Clear()
        End If
    End Sub
    Private Sub GridKousyu_AfterRowColChange(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RangeEventArgs) Handles GridKousyu.AfterRowColChange
        On Error Resume Next

        ChangeGridOpt(GridKousyu)

        ' The GridBasyo enabled state is reset from the option index now selected in GridKousyu.
        SetGridBasyoEnabled(GetGridOptIndex(GridKousyu))

        If Err.Number Then
            Err.Clear()
        End If
    End Sub
End Class
