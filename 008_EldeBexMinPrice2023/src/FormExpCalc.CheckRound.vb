' Handles the check boxes, rounding combo boxes and buttons of the expense calculation form. Most
' handlers only turn on ButtonRenewal, so the form can tell that a setting changed since the last
' renewal. Each Enter handler fills TextToolTip by querying the Expenses table on the current mode
' meExpTemp, a fixed Mdl code and Sml -1. The rounding combos come in pairs numbered 0 and 1: the
' DropDown handler stores the current index in a per-pair array, and SelectedIndexChanged compares
' against it, so the DropDown must run first for the comparison to mean anything. Every handler
' runs under On Error Resume Next and clears Err before returning, so a failing step is skipped
' silently.
Imports EldeBex.MinPrice2023.mdlConst
Imports EldeBex.MinPrice2023.mdlKnsSync
Imports EldeBex.MinPrice2023.mdlMaruResouce
Imports EldeBex.MinPrice2023.mdlMe
Imports EldeBex.MinPrice2023.mdlProc
Imports EldeBex.MinPrice2023.mdlStructure
Imports C1.Win.C1FlexGrid
Partial Friend Class FormExpCalc
    Inherits System.Windows.Forms.Form


#Region "Check変更"
    ''' <summary>
    ''' Which controls are touched depends on meExpTemp. Modes eNoExp, ePipe and eUser2020 change no
    ''' styling. The modes listed in the inner test may also restyle GridAnything. Every other mode
    ''' shades the GridRitu1 row whose Mdl is "52".
    ''' </summary>
    Private Sub CheckImageUp_CheckStateChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckImageUp.CheckStateChanged


        ' A failing statement, such as a missing grid column, is skipped and execution continues
        ' with the next line. It does not abort the rest of the restyling or the ButtonRenewal
        ' update.
        On Error Resume Next

        '画像拡大項目
        Select Case meExpTemp

            ' These modes leave every grid alone, but they still fall through to enable
            ' ButtonRenewal after the Select.
            Case GEnumExpCalcMode.eNoExp, _
                GEnumExpCalcMode.ePipe, _
                GEnumExpCalcMode.eUser2020

                '変更なし

            Case Else

                ' Or evaluates every comparison, but each one reads only meExpTemp, so the result
                ' is just a membership test over the seven listed modes.
                If meExpTemp = GEnumExpCalcMode.eKokudo Or _
                    meExpTemp = GEnumExpCalcMode.eTotikairyo Or _
                    meExpTemp = GEnumExpCalcMode.eRindou Or _
                    meExpTemp = GEnumExpCalcMode.eNexco Or _
                    meExpTemp = GEnumExpCalcMode.eTosi Or _
                    meExpTemp = GEnumExpCalcMode.eSuidou Or _
                    meExpTemp = GEnumExpCalcMode.eUser2017 Then
                    '工場用区分は GEnumExpCalc.eDenryokuなので
                    If mnPlaceHoseiType = GEnumHosei.gh2020 OrElse mnPlaceHoseiType = GEnumHosei.gh2017 Then
                        ' The grid is restyled only when its Tag, read through ThatsNull, equals
                        ' the string "1". With any other Tag, GroupAnything and GridAnything keep
                        ' their current enabled state and colours.
                        If ThatsNull(GridAnything.Tag) = "1" Then
                            ' The group box and the grid both follow the check box, so unchecking
                            ' disables editing of the grid together with its container.
                            GroupAnything.Enabled = CheckImageUp.Checked
                            GridAnything.Enabled = CheckImageUp.Checked
                            ' SetColImage runs on every toggle, before the colours are chosen, in
                            ' both the checked and the unchecked state.
                            SetColImage(GridAnything)

                            ' The range runs from (0,0) to (Rows.Count-1, Cols.Count-1), so fixed
                            ' rows and columns are included. A grid of 5 rows and 3 columns is
                            ' styled over (0,0)-(4,2).
                            If CheckImageUp.Checked Then
                                '色:黒に変更する
                                Call SetGridTextEffect(GridAnything, 0, 0, GridAnything.Rows.Count - 1, GridAnything.Cols.Count - 1, C1.Win.C1FlexGrid.TextEffectEnum.Flat)
                                Call SetGridForeColor(GridAnything, 0, 0, GridAnything.Rows.Count - 1, GridAnything.Cols.Count - 1, SystemColors.WindowText)
                            Else
                                '色:淡色に設定する
                                Call SetGridTextEffect(GridAnything, 0, 0, GridAnything.Rows.Count - 1, GridAnything.Cols.Count - 1, C1.Win.C1FlexGrid.TextEffectEnum.Inset)
                                Call SetGridForeColor(GridAnything, 0, 0, GridAnything.Rows.Count - 1, GridAnything.Cols.Count - 1, SystemColors.ControlDark)
                            End If
                        End If
                    End If
                End If
                ' This step runs for every mode that reaches Case Else, whether or not the
                ' GridAnything block above applied.
                With GridRitu1
                    ' Searches the Mdl column from row 0 for an exact, case-sensitive match of
                    ' "52", without wrapping. The result is the row index, or -1 when no row
                    ' matches.
                    Dim nRow As Integer = .FindRow("52", 0, .Cols("Mdl").Index, True, True, False)
                    ' With no "52" row the grid is left unchanged, and the handler still goes on
                    ' to enable ButtonRenewal.
                    If nRow > -1 Then
                        '率から探してから背景色を変える
                        If CheckImageUp.CheckState = CheckState.Checked Then
                            ' Only the cells from the Name column through the Per column of the
                            ' found row are shaded. Columns outside that span keep their colours.
                            Call SetGridBackColor(GridRitu1, nRow, GridRitu1.Cols("Name").Index, nRow, GridRitu1.Cols("Per").Index, SystemColors.Window)
                            Call SetGridTextEffect(GridRitu1, nRow, GridRitu1.Cols("Name").Index, nRow, GridRitu1.Cols("Per").Index, C1.Win.C1FlexGrid.TextEffectEnum.Flat)
                        Else
                            ' When unchecked, the row gets the control background and inset text,
                            ' matching the dimmed look given to GridAnything above.
                            Call SetGridBackColor(GridRitu1, nRow, GridRitu1.Cols("Name").Index, nRow, GridRitu1.Cols("Per").Index, SystemColors.Control)
                            Call SetGridTextEffect(GridRitu1, nRow, GridRitu1.Cols("Name").Index, nRow, GridRitu1.Cols("Per").Index, C1.Win.C1FlexGrid.TextEffectEnum.Inset)
                        End If
                    End If
                End With

        End Select

        ' This is set for every mode, including those that change no styling, so any toggle marks
        ' the settings as changed.
        ButtonRenewal.Enabled = True

        ' A nonzero Err.Number converts to True, so any error left by a skipped statement is
        ' cleared before the handler returns.
        If Err.Number Then Err.Clear()

    End Sub

    ''' <summary>
    ''' Marks the settings as changed on every state change, with no comparison against a previous
    ''' value.
    ''' </summary>
    Private Sub CheckSabou_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckHoseiSabou.CheckStateChanged

        On Error Resume Next

        ButtonRenewal.Enabled = True

        If Err.Number Then Err.Clear()

    End Sub

    ''' <summary>
    ''' Shows the help text for the check box as it gains focus, looked up under Mdl 13 for the
    ''' current mode.
    ''' </summary>
    Private Sub CheckSabou_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckHoseiSabou.Enter

        On Error Resume Next

        ' The mode enters the query as its integer value. A mode whose value were 3 would give
        ' "[Big] = 3 And [Mdl] = 13 And [Sml] = -1". If the lookup throws, the text box keeps its
        ' previous text.
        TextToolTip.Text = gclsDbExp.ExecuteScalarString("SELECT [経費ToolTip] FROM Expenses WHERE [Big] = " & CInt(meExpTemp) & " And [Mdl] = 13 And [Sml] = -1;")

        If Err.Number Then Err.Clear()

    End Sub

    ''' <summary>
    ''' ButtonKikiKansetu can be used only while this check box is both enabled and checked.
    ''' </summary>
    Private Sub CheckKikiKansetu_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckKikiKansetu.CheckStateChanged

        On Error Resume Next

        ' Enabled is tested because a disabled check box can still hold a checked state, and in
        ' that case the button has to stay off.
        If CheckKikiKansetu.Enabled = True Then
            ButtonKikiKansetu.Enabled = CheckKikiKansetu.CheckState = CheckState.Checked
        Else
            ' A disabled check box always leaves the button disabled, whatever its CheckState.
            ButtonKikiKansetu.Enabled = False
        End If
        ButtonRenewal.Enabled = True

        If Err.Number Then Err.Clear()

    End Sub

    Private Sub CheckKikiKansetu_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckKikiKansetu.Enter

        On Error Resume Next

        TextToolTip.Text = gclsDbExp.ExecuteScalarString("SELECT [経費ToolTip] FROM Expenses WHERE [Big] = " & CInt(meExpTemp) & " AND [Mdl] = 29 AND [Sml] = -1;")

        If Err.Number Then Err.Clear()

    End Sub

    ''' <summary>
    ''' Marks a change, then lets ComboHisaiTiku follow the check box.
    ''' </summary>
    Private Sub CheckHisaiRoumu_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckHisaiRoumu.CheckStateChanged

        On Error Resume Next

        ButtonRenewal.Enabled = True

        ' ComboHisaiTiku follows the check box only while its Tag reads "1". With any other Tag,
        ' its Enabled state is left as it is.
        If ThatsNull(ComboHisaiTiku.Tag) = "1" Then
            ComboHisaiTiku.Enabled = CheckHisaiRoumu.Checked
        End If

        If Err.Number Then Err.Clear()

    End Sub

    Private Sub CheckHisaiRoumu_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckHisaiRoumu.Enter

        On Error Resume Next

        TextToolTip.Text = gclsDbExp.ExecuteScalarString("SELECT [経費ToolTip] FROM Expenses WHERE [Big] = " & CInt(meExpTemp) & " And [Mdl] = 33 And [Sml] = -1;")

        If Err.Number Then Err.Clear()

    End Sub

    ''' <summary>
    ''' Both holiday combos follow this check box, and each is gated separately by its own Tag. One
    ''' can follow while the other stays unchanged.
    ''' </summary>
    Private Sub CheckHoseiHoliday_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckHoseiHoliday.CheckStateChanged

        On Error Resume Next

        ButtonRenewal.Enabled = True

        ' Each combo's Tag is tested on its own, so the two combos do not have to share the same
        ' setting.
        If ThatsNull(ComboHoseiHoliday.Tag) = "1" Then
            ComboHoseiHoliday.Enabled = CheckHoseiHoliday.Checked
        End If
        If ThatsNull(ComboHoseiHolidayType.Tag) = "1" Then
            ComboHoseiHolidayType.Enabled = CheckHoseiHoliday.Checked
        End If

        If Err.Number Then Err.Clear()

    End Sub

    ''' <summary>
    ''' The Mdl code used for the lookup depends on whether the holiday-type combo is in use.
    ''' </summary>
    Private Sub CheckHoseiHoliday_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckHoseiHoliday.Enter

        On Error Resume Next
        ' A Tag of "1" on ComboHoseiHolidayType selects the text under Mdl 1101. Any other Tag
        ' selects the text under Mdl 46.
        If ThatsNull(ComboHoseiHolidayType.Tag) = "1" Then
            TextToolTip.Text = gclsDbExp.ExecuteScalarString("SELECT [経費ToolTip] FROM Expenses WHERE [Big] = " & CInt(meExpTemp) & " And [Mdl] = 1101 And [Sml] = -1;")
        Else
            TextToolTip.Text = gclsDbExp.ExecuteScalarString("SELECT [経費ToolTip] FROM Expenses WHERE [Big] = " & CInt(meExpTemp) & " And [Mdl] = 46 And [Sml] = -1;")
        End If

        If Err.Number Then Err.Clear()

    End Sub

    ''' <summary>
    ''' Marks a change only. There is no dependent control to enable.
    ''' </summary>
    Private Sub CheckHoseiIct_CheckStateChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckHoseiIct.CheckStateChanged

        On Error Resume Next

        ButtonRenewal.Enabled = True

        If Err.Number Then Err.Clear()

    End Sub

    ''' <summary>
    ''' Looks up the help text under Mdl 31 for the current mode.
    ''' </summary>
    Private Sub CheckHoseiIct_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckHoseiIct.Enter

        On Error Resume Next

        TextToolTip.Text = gclsDbExp.ExecuteScalarString("SELECT [経費ToolTip] FROM Expenses WHERE [Big] = " & CInt(meExpTemp) & " And [Mdl] = 31 And [Sml] = -1;")

        If Err.Number Then Err.Clear()

    End Sub

    ''' <summary>
    ''' Marks a change only, like the other simple check handlers.
    ''' </summary>
    Private Sub CheckAnything1_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckAnything1.CheckStateChanged

        On Error Resume Next

        ButtonRenewal.Enabled = True

        If Err.Number Then Err.Clear()

    End Sub

    ''' <summary>
    ''' Looks up the help text under Mdl 1103 for the current mode.
    ''' </summary>
    Private Sub CheckAnything1_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckAnything1.Enter

        On Error Resume Next

        TextToolTip.Text = gclsDbExp.ExecuteScalarString("SELECT [経費ToolTip] FROM Expenses WHERE [Big] = " & CInt(meExpTemp) & " And [Mdl] = 1103 And [Sml] = -1;")

        If Err.Number Then Err.Clear()

    End Sub

    ''' <summary>
    ''' Marks a change only.
    ''' </summary>
    Private Sub CheckAnything2_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckAnything2.CheckStateChanged

        On Error Resume Next

        ButtonRenewal.Enabled = True

        If Err.Number Then Err.Clear()

    End Sub

    ''' <summary>
    ''' Looks up the help text under Mdl 1104 for the current mode.
    ''' </summary>
    Private Sub CheckAnything2_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckAnything2.Enter

        On Error Resume Next

        TextToolTip.Text = gclsDbExp.ExecuteScalarString("SELECT [経費ToolTip] FROM Expenses WHERE [Big] = " & CInt(meExpTemp) & " And [Mdl] = 1104 And [Sml] = -1;")

        If Err.Number Then Err.Clear()

    End Sub

    ''' <summary>
    ''' Marks a change only. CheckTax has no Enter handler here, so entering it leaves TextToolTip
    ''' unchanged.
    ''' </summary>
    Private Sub CheckTax_CheckStateChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckTax.CheckStateChanged

        On Error Resume Next

        ButtonRenewal.Enabled = True

        If Err.Number Then Err.Clear()

    End Sub


#End Region

#Region "丸め_Pos:Index"
    ''' <summary>
    ''' Shared by both position combos of the total rounding. The sender is mapped to its pair
    ''' index, 0 or 1, and that index selects both the stored value and the combo.
    ''' </summary>
    Private Sub ComboTotalRoundPos_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboTotalRoundPos0.SelectedIndexChanged, _
        ComboTotalRoundPos1.SelectedIndexChanged

        ' This call comes before On Error Resume Next, so an error here is not suppressed by that
        ' statement.
        Dim nIndex As Integer = GetComboTotalRoundPosIndex(sender)
        On Error Resume Next

        ' Compares against the index stored when the list was last dropped down, and enables
        ' ButtonRenewal only on a real change. For example, if 2 was stored and the user picks 3,
        ' the button turns on. The stored value is not updated here.
        If mnComboTotalRoundPosIndex(nIndex) <> GetComboTotalRoundPosObject(nIndex).SelectedIndex Then
            ButtonRenewal.Enabled = True
        End If

        If Err.Number Then Err.Clear()

    End Sub
    ''' <summary>
    ''' Records the selection held before the user picks, giving the baseline that
    ''' SelectedIndexChanged compares against.
    ''' </summary>
    Private Sub ComboTotalRoundPos_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboTotalRoundPos0.DropDown, _
       ComboTotalRoundPos1.DropDown

        Dim nRound As Integer = GetComboTotalRoundPosIndex(sender)
        On Error Resume Next

        ' The value is taken when the list opens, so it reflects the selection before the user's
        ' choice.
        mnComboTotalRoundPosIndex(nRound) = GetComboTotalRoundPosObject(nRound).SelectedIndex

        If Err.Number Then Err.Clear()
    End Sub

    ''' <summary>
    ''' Works like the total-rounding handler, but it can also recompute the building-mode total
    ''' grid before marking the change.
    ''' </summary>
    Private Sub ComboTyokuRoundPos_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboTyokuRoundPos0.SelectedIndexChanged, _
       ComboTyokuRoundPos1.SelectedIndexChanged
        On Error Resume Next

        Dim nIndex As Integer = GetComboTyokuRoundPosIndex(sender)
        If mnComboTyokuRoundPosIndex(nIndex) <> GetComboTyokuRoundPosObject(nIndex).SelectedIndex Then
            ' Only pair 0 in eKenchiku mode recomputes, through SetGridKenchikuTotal. Pair 1, and
            ' every other mode, only enable ButtonRenewal.
            If nIndex = 0 AndAlso meExpTemp = GEnumExpCalcMode.eKenchiku Then
                SetGridKenchikuTotal()
            End If
            ButtonRenewal.Enabled = True
        End If
        If Err.Number Then Err.Clear()
    End Sub
    ''' <summary>
    ''' Stores the pre-choice index for the SelectedIndexChanged comparison above.
    ''' </summary>
    Private Sub ComboTyokuRoundPos_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboTyokuRoundPos0.DropDown, _
        ComboTyokuRoundPos1.DropDown

        Dim nIndex As Integer = GetComboTyokuRoundPosIndex(sender)
        On Error Resume Next
        mnComboTyokuRoundPosIndex(nIndex) = GetComboTyokuRoundPosObject(nIndex).SelectedIndex
        If Err.Number Then Err.Clear()
    End Sub

    ''' <summary>
    ''' Same detect-then-enable pattern, using the Kyotu arrays and combos.
    ''' </summary>
    Private Sub ComboKyotuRoundPos_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboKyotuRoundPos0.SelectedIndexChanged, _
       ComboKyotuRoundPos1.SelectedIndexChanged

        Dim nIndex As Integer

        On Error Resume Next

        nIndex = GetComboKyotuRoundPosIndex(sender)

        If mnComboKyotuRoundPosIndex(nIndex) <> GetComboKyotuRoundPosObject(nIndex).SelectedIndex Then
            ButtonRenewal.Enabled = True
        End If

        If Err.Number Then Err.Clear()

    End Sub
    ''' <summary>
    ''' Here On Error is set before the index lookup, unlike in the Total and Tyoku DropDown
    ''' handlers.
    ''' </summary>
    Private Sub ComboKyotuRoundPos_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboKyotuRoundPos0.DropDown, _
        ComboKyotuRoundPos1.DropDown

        On Error Resume Next

        Dim nIndex As Integer = GetComboKyotuRoundPosIndex(sender)
        mnComboKyotuRoundPosIndex(nIndex) = GetComboKyotuRoundPosObject(nIndex).SelectedIndex
        If Err.Number Then Err.Clear()

    End Sub

    ''' <summary>
    ''' Same pattern for the Genba combos. Renewal is enabled only when the index differs from the
    ''' stored one.
    ''' </summary>
    Private Sub ComboGenbaRoundPos_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboGenbaRoundPos0.SelectedIndexChanged, _
       ComboGenbaRoundPos1.SelectedIndexChanged

        Dim nIndex As Integer
        On Error Resume Next

        nIndex = GetComboGenbaRoundPosIndex(sender)

        If mnComboGenbaRoundPosIndex(nIndex) <> GetComboGenbaRoundPosObject(nIndex).SelectedIndex Then
            ButtonRenewal.Enabled = True
        End If
        If Err.Number Then Err.Clear()
    End Sub
    ''' <summary>
    ''' Stores the baseline index for the Genba comparison.
    ''' </summary>
    Private Sub ComboGenbaRoundPos_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboGenbaRoundPos0.DropDown, _
        ComboGenbaRoundPos1.DropDown

        Dim nIndex As Integer
        On Error Resume Next
        nIndex = GetComboGenbaRoundPosIndex(sender)
        mnComboGenbaRoundPosIndex(nIndex) = GetComboGenbaRoundPosObject(nIndex).SelectedIndex
        If Err.Number Then Err.Clear()

    End Sub

    ''' <summary>
    ''' Same pattern for the Ippan combos.
    ''' </summary>
    Private Sub ComboIppanRoundPos_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboIppanRoundPos0.SelectedIndexChanged, _
        ComboIppanRoundPos1.SelectedIndexChanged

        Dim nIndex As Integer
        On Error Resume Next
        nIndex = GetComboIppanRoundPosIndex(sender)
        If mnComboIppanRoundPosIndex(nIndex) <> GetComboIppanRoundPosObject(nIndex).SelectedIndex Then
            ButtonRenewal.Enabled = True
        End If
        If Err.Number Then Err.Clear()

    End Sub
    ''' <summary>
    ''' Stores the baseline index for the Ippan comparison.
    ''' </summary>
    Private Sub ComboIppanRoundPos_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboIppanRoundPos0.DropDown, _
                ComboIppanRoundPos1.DropDown

        Dim nIndex As Integer

        On Error Resume Next

        nIndex = GetComboIppanRoundPosIndex(sender)
        mnComboIppanRoundPosIndex(nIndex) = GetComboIppanRoundPosObject(nIndex).SelectedIndex
        If Err.Number Then Err.Clear()

    End Sub
#End Region

#Region "丸め_Kind:Index"
    ''' <summary>
    ''' Rounding-kind combos follow the same DropDown baseline scheme as the position combos, with
    ''' arrays of their own.
    ''' </summary>
    Private Sub ComboTotalRoundKind_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboTotalRoundKind0.SelectedIndexChanged, _
        ComboTotalRoundKind1.SelectedIndexChanged

        Dim nIndex As Integer

        On Error Resume Next

        nIndex = GetComboTotalRoundKindIndex(sender)

        ' A selection equal to the stored index leaves ButtonRenewal untouched. It is not switched
        ' back off.
        If mnComboTotalRoundKindIndex(nIndex) <> GetComboTotalRoundKindObject(nIndex).SelectedIndex Then
            ButtonRenewal.Enabled = True
        End If
        If Err.Number Then Err.Clear()

    End Sub

    ''' <summary>
    ''' Stores the pre-choice kind index for the comparison above.
    ''' </summary>
    Private Sub ComboTotalRoundKind_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboTotalRoundKind0.DropDown, _
        ComboTotalRoundKind1.DropDown

        Dim nIndex As Integer

        On Error Resume Next

        nIndex = GetComboTotalRoundKindIndex(sender)
        mnComboTotalRoundKindIndex(nIndex) = GetComboTotalRoundKindObject(nIndex).SelectedIndex
        If Err.Number Then Err.Clear()

    End Sub

    '-----------------------------
    Private Sub ComboTyokuRoundKind_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboTyokuRoundKind0.SelectedIndexChanged, _
        ComboTyokuRoundKind1.SelectedIndexChanged

        Dim nIndex As Integer
        On Error Resume Next

        nIndex = GetComboTyokuRoundKindIndex(sender)

        ' As in the position handler, only pair 0 in eKenchiku mode calls SetGridKenchikuTotal.
        If mnComboTyokuRoundKindIndex(nIndex) <> GetComboTyokuRoundKindObject(nIndex).SelectedIndex Then
            '受入数量計用
            If nIndex = 0 AndAlso meExpTemp = GEnumExpCalcMode.eKenchiku Then
                SetGridKenchikuTotal()
            End If
            ButtonRenewal.Enabled = True
        End If
        If Err.Number Then Err.Clear()
    End Sub
    ''' <summary>
    ''' Stores the baseline for the Tyoku kind comparison.
    ''' </summary>
    Private Sub ComboTyokuRoundKind_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboTyokuRoundKind0.DropDown, _
        ComboTyokuRoundKind1.DropDown

        Dim nIndex As Integer
        On Error Resume Next

        nIndex = GetComboTyokuRoundKindIndex(sender)
        mnComboTyokuRoundKindIndex(nIndex) = GetComboTyokuRoundKindObject(nIndex).SelectedIndex
        If Err.Number Then Err.Clear()

    End Sub

    '-----------------------------
    Private Sub ComboKyotuRoundKind_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboKyotuRoundKind0.SelectedIndexChanged, _
        ComboKyotuRoundKind1.SelectedIndexChanged

        Dim nIndex As Integer
        On Error Resume Next

        nIndex = GetComboKyotuRoundKindIndex(sender)
        ' Enables renewal only on a real change of the Kyotu kind.
        If mnComboKyotuRoundKindIndex(nIndex) <> GetComboKyotuRoundKindObject(nIndex).SelectedIndex Then
            ButtonRenewal.Enabled = True
        End If
        If Err.Number Then Err.Clear()
    End Sub

    ''' <summary>
    ''' Stores the baseline for the Kyotu kind comparison.
    ''' </summary>
    Private Sub ComboKyotuRoundKind_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboKyotuRoundKind0.DropDown, _
        ComboKyotuRoundKind1.DropDown

        Dim nIndex As Integer
        On Error Resume Next

        nIndex = GetComboKyotuRoundKindIndex(sender)
        mnComboKyotuRoundKindIndex(nIndex) = GetComboKyotuRoundKindObject(nIndex).SelectedIndex
        If Err.Number Then Err.Clear()
    End Sub
    '-----------------------------
    Private Sub ComboGenbaRoundKind_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboGenbaRoundKind0.SelectedIndexChanged, _
        ComboGenbaRoundKind1.SelectedIndexChanged

        Dim nIndex As Integer
        On Error Resume Next

        nIndex = GetComboGenbaRoundKindIndex(sender)
        ' Enables renewal only on a real change of the Genba kind.
        If mnComboGenbaRoundKindIndex(nIndex) <> GetComboGenbaRoundKindObject(nIndex).SelectedIndex Then
            ButtonRenewal.Enabled = True
        End If
        If Err.Number Then Err.Clear()

    End Sub

    ''' <summary>
    ''' Stores the baseline for the Genba kind comparison.
    ''' </summary>
    Private Sub ComboGenbaRoundKind_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboGenbaRoundKind0.DropDown, _
        ComboGenbaRoundKind1.DropDown

        Dim nIndex As Integer
        On Error Resume Next

        nIndex = GetComboGenbaRoundKindIndex(sender)
        mnComboGenbaRoundKindIndex(nIndex) = GetComboGenbaRoundKindObject(nIndex).SelectedIndex
        If Err.Number Then Err.Clear()
    End Sub
    '-----------------------------
    Private Sub ComboIppanRoundKind_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboIppanRoundKind0.SelectedIndexChanged, _
        ComboIppanRoundKind1.SelectedIndexChanged

        Dim nIndex As Integer
        On Error Resume Next

        nIndex = GetComboIppanRoundKindIndex(sender)
        ' Enables renewal only on a real change of the Ippan kind.
        If mnComboIppanRoundKindIndex(nIndex) <> GetComboIppanRoundKindObject(nIndex).SelectedIndex Then
            ButtonRenewal.Enabled = True
        End If
        If Err.Number Then Err.Clear()

    End Sub
    ''' <summary>
    ''' Stores the baseline for the Ippan kind comparison.
    ''' </summary>
    Private Sub ComboIppanRoundKind_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboIppanRoundKind0.DropDown, _
        ComboIppanRoundKind1.DropDown

        Dim nIndex As Integer
        On Error Resume Next

        nIndex = GetComboIppanRoundKindIndex(sender)
        mnComboIppanRoundKindIndex(nIndex) = GetComboIppanRoundKindObject(nIndex).SelectedIndex
        If Err.Number Then Err.Clear()
    End Sub
#End Region


    '*********10/04/17_施工との差を負に切り上げる
    Private Sub CheckTotalRoundAdd_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckTotalRoundAdd0.CheckStateChanged, _
        CheckTotalRoundAdd1.CheckStateChanged

        ' The pair index, 0 or 1, is found from the sender, as with the combos.
        Dim nIndex As Integer


        On Error Resume Next

        nIndex = GetCheckTotalRoundAddIndex(sender)

        ' No handler here stores this baseline, so the Checked state is compared with whatever
        ' mbCheckTotalRoundAdd holds for that index. Equal values leave ButtonRenewal unchanged.
        If mbCheckTotalRoundAdd(nIndex) <> GetCheckTotalRoundAddObject(nIndex).Checked Then
            ButtonRenewal.Enabled = True
        End If

        If Err.Number Then Err.Clear()


    End Sub

    ''' <summary>
    ''' Marks a change only.
    ''' </summary>
    Private Sub CheckYusou_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckYusou.CheckStateChanged

        On Error Resume Next

        ButtonRenewal.Enabled = True

        If Err.Number Then Err.Clear()

    End Sub

    '―自由設定ボタン―――――――――――――――――――――――――――――――――――――――
    Private Sub ButtonHosei_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonHosei.Click

        On Error Resume Next

        ' eDenryoku opens nothing. Every other mode opens the dialog.
        Select Case meExpTemp
            Case GEnumExpCalcMode.eDenryoku
                '電力には追加工事が無いため処理を行わない

            Case Else
                ' The dialog is created here and disposed of by Using as soon as LoadForm returns.
                ' It receives 0 and the current mode.
                Using frmDlgExpOther As DialogExpOther = New DialogExpOther
                    Call frmDlgExpOther.LoadForm(0, meExpTemp)
                End Using

        End Select

        If Err.Number Then Err.Clear()

    End Sub


    Private Sub ButtonKikiKansetu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonKikiKansetu.Click

        On Error Resume Next

        ' The dialog is disposed of when ShowDialog returns, so any result must be handled inside
        ' the dialog before it closes.
        Using frmDlgExpCalcKiki As DialogExpCalcKiki = New DialogExpCalcKiki

            ' NotReadSetting is set before ShowDialog, so the dialog has the flag before it is
            ' shown. Passing Me makes this form the dialog's owner.
            frmDlgExpCalcKiki.NotReadSetting = False
            Call frmDlgExpCalcKiki.ShowDialog(Me)

        End Using

        If Err.Number Then Err.Clear()

    End Sub

    Private Sub ButtonTouki_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonTouki.Click

        On Error Resume Next

        Using frmDlgTouki As DialogExpCalcTouki = New DialogExpCalcTouki()
            ' The mode is handed over as Big before the dialog is shown. Unlike the Kiki dialog,
            ' no owner window is passed.
            frmDlgTouki.Big = meExpTemp
            Call frmDlgTouki.ShowDialog()

        End Using

        If Err.Number Then Err.Clear()

    End Sub

    '****************************************
    Private Sub DialogExpCalc_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Errors during help setup are swallowed, so the form still loads if the help provider
        ' fails.
        On Error Resume Next

        ' The path is a plain concatenation, so gsAppPath must end with a directory separator for
        ' the Help folder to resolve under it.
        Me.HelpProv.HelpNamespace = gsAppPath & "Help\MinPrice.chm"
        Call Me.HelpProv.SetHelpNavigator(Me, HelpNavigator.TopicId)
        ' With TopicId navigation the keyword is read as a topic id. Here it is the IDH_2 context
        ' value, converted by ThatsNullInt and turned into a string.
        Call Me.HelpProv.SetHelpKeyword(Me, ThatsNullInt(genumHelpContextID.IDH_2).ToString)

        ' The help text box starts empty and is filled only when one of the check boxes that has
        ' an Enter handler gains focus.
        Me.TextToolTip.Text = ""

        If Err.Number Then Err.Clear()

    End Sub
End Class
