' Reads the expense-calculation form's grids, check boxes and combo boxes as integer option values
' keyed by module number, and saves the chosen options to the expense database when the update
' button is pressed. GetExpDetailValue and GetGridOptIndex take a grid's selection from the first
' row whose Value column is 1 and return that row's Sml. ButtonRenewal_Click opens a transaction
' on gclsDbExp, picks a writer by the current mode in meExpTemp, and commits only if neither the
' writer nor the database reported an error. The readers swallow their own errors, but the writers
' raise theirs again so the save can be rolled back.
Imports C1.Win.C1FlexGrid
Imports System.Runtime.InteropServices
Imports EldeBex.MinPrice2023.mdlProc
Imports EldeBex.MinPrice2023.mdlMe
Imports EldeBex.MinPrice2023.mdlConst

Partial Friend Class FormExpCalc
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' The result depends only on nMdl and the current control states. A control whose Tag is not
    ''' "1" gives -1. Numbers not listed, and those in the list near the end, give 0. Any runtime
    ''' error is absorbed, so the value at the time of the failure is returned.
    ''' </summary>
    Private Function GetExpDetailValue(ByVal nMdl As Integer) As Integer
        On Error Resume Next
        Dim nReturn As Integer = 0
        Select Case nMdl
            ' Grid-backed modules return the Sml of the selected row, or 0 if no row has Value 1.
            Case 1, 2, 4, 5, 6, 7, 10, 45
                Dim grid As C1FlexGrid
                Select Case nMdl
                    Case 1, 2
                        grid = GridKousyu
                    Case 4, 5, 6
                        grid = GridBasyo
                    Case 7
                        grid = GridMaebarai
                    Case 45
                        grid = GridAnything
                    Case Else
                        ' The outer case admits only the listed numbers, so this branch is reached
                        ' only for module 10.
                        grid = GridKeiyaku
                End Select
                With grid
                    Dim ii As Integer
                    ' The scan starts below the fixed header rows and stops at the first flagged
                    ' row. For example, rows with Value 0, 1, 1 and Sml 3, 7, 9 give 7.
                    For ii = .Rows.Fixed To .Rows.Count - 1
                        If ThatsNullInt(.Item(ii, "Value")) = 1 Then
                            nReturn = ThatsNullInt(.Item(ii, "Sml"))
                            Exit For
                        End If
                    Next ii
                End With
                ' For module 6 the grid result is replaced by 1 whenever ComboDaitoshi's Tag is
                ' "1" and its selected item data is above 0.
                If nMdl = 6 Then
                    If ThatsNull(ComboDaitoshi.Tag) = "1" AndAlso GetComboSelectItemData(ComboDaitoshi, 0) > 0 Then
                        nReturn = 1
                    End If
                End If
            Case 17 ' Image Up
                ' CheckState converts to 0 for unchecked, 1 for checked and 2 for indeterminate.
                nReturn = CheckImageUp.CheckState
            Case 18
                nReturn = CheckTax.CheckState
            Case 11
                Select Case ThatsNull(CheckYusou.Tag)
                    Case "1"
                        nReturn = CheckYusou.CheckState
                    Case Else
                        nReturn = -1
                End Select
            Case 13
                Select Case ThatsNull(CheckHoseiSabou.Tag)
                    Case "1"
                        nReturn = CheckHoseiSabou.CheckState
                    Case Else
                        nReturn = -1
                End Select
            Case 14
                Select Case ThatsNull(LabelDouroIji.Tag)
                    Case "1"
                        ' Returns the ItemData of the selected ComboDouroIji item.
                        nReturn = CType(ComboDouroIji.Items(ComboDouroIji.SelectedIndex), ClassComboBoxItem).ItemData
                    Case Else
                        nReturn = -1
                End Select
            Case 27
                Select Case ThatsNull(ComboDaitoshi.Tag)
                    Case "1"
                        nReturn = GetComboSelectItemData(ComboDaitoshi, 0)
                    Case Else
                        nReturn = -1
                End Select
            Case 28
                Select Case ThatsNull(ComboDaitoshi.Tag)
                    Case "1"
                        nReturn = GetComboSelectItemData(ComboDaitoshi, 0)
                    Case Else
                        nReturn = -1
                End Select
            Case 29
                Select Case ThatsNull(CheckKikiKansetu.Tag)
                    Case "1"
                        nReturn = CheckKikiKansetu.CheckState
                    Case Else
                        nReturn = -1
                End Select
            Case 31
                Select Case ThatsNull(CheckHoseiIct.Tag)
                    Case "1"
                        nReturn = CheckHoseiIct.CheckState
                    Case Else
                        nReturn = -1
                End Select
            Case 33
                Select Case ThatsNull(CheckHisaiRoumu.Tag)
                    Case "1"
                        nReturn = CheckHisaiRoumu.CheckState
                        ' A checked box is replaced by the district combo's ItemData if that
                        ' combo's Tag is "1" and an item is selected. Otherwise the result stays
                        ' 1, and an unchecked box gives 0.
                        If ThatsNull(ComboHisaiTiku.Tag) = "1" AndAlso nReturn = 1 Then
                            If ComboHisaiTiku.SelectedIndex > -1 Then
                                nReturn = CType(ComboHisaiTiku.Items(ComboHisaiTiku.SelectedIndex), ClassComboBoxItem).ItemData
                            End If
                        End If
                    Case Else
                        nReturn = -1
                End Select
            Case 34
                Select Case ThatsNull(CheckHisaiRoumu.Tag)
                    Case "1"
                        nReturn = CheckHisaiRoumu.CheckState
                        If ThatsNull(ComboHisaiTiku.Tag) = "1" AndAlso nReturn = 1 Then
                            If ComboHisaiTiku.SelectedIndex > -1 Then
                                nReturn = CType(ComboHisaiTiku.Items(ComboHisaiTiku.SelectedIndex), ClassComboBoxItem).ItemData
                            End If
                        End If
                    Case Else
                        nReturn = -1
                End Select
            Case 38, 39
                ' Returns -1 when Expenses has no row for this mode and module. The query is built
                ' by joining the integer values into the text.
                If gclsDbExp.ExecuteScalarInteger("SELECT COUNT(Mdl) FROM Expenses WHERE [Big] = " & meExpTemp & " And [Mdl] = " & nMdl & ";") = 0 Then
                    nReturn = -1
                Else
                    nReturn = 0
                    ' Gives 1 only when ComboDaitoshi is not active with a positive value, the
                    ' place setting matches the correction type, and the work category is listed.
                    ' Example: correction type 0, place 1, mode eKokudo and category 7 give 1;
                    ' category 6 gives 0.
                    If Not (ThatsNull(ComboDaitoshi.Tag) = "1" AndAlso GetComboSelectItemData(ComboDaitoshi, -1) > 0) AndAlso
                                    ((mnPlaceHoseiType = 0 And mValue.工事場所.Value = 1) Or (mnPlaceHoseiType = 2017 And mValue.工事場所.Value = 5)) Then
                        If meExpTemp = GEnumExpCalcMode.eKokudo Then
                            Select Case mValue.工種区分.Value
                                Case 5, 7, 10, 11, 22
                                    nReturn = 1
                                ' Categories 6, 8 and 9 are listed but assign nothing, so they
                                ' keep 0.
                                Case 6 '軌道工事（ジャーマー）
                                Case 8 '海上構造物
                                Case 9 '浚渫工事
                            End Select
                        Else
                            If meExpTemp = GEnumExpCalcMode.eRindou Then
                                Select Case mValue.工種区分.Value
                                    Case 8, 10, 12, 14
                                        nReturn = 1
                                End Select
                            End If
                        End If
                    End If
                End If
            Case 46
                Select Case ThatsNull(CheckHoseiHoliday.Tag)
                    Case "1"
                        nReturn = CheckHoseiHoliday.CheckState
                        ' This follows the same rule as modules 33 and 34, using the holiday check
                        ' box and its combo.
                        If ThatsNull(ComboHoseiHoliday.Tag) = "1" AndAlso nReturn = 1 Then
                            If ComboHoseiHoliday.SelectedIndex > -1 Then
                                nReturn = CType(ComboHoseiHoliday.Items(ComboHoseiHoliday.SelectedIndex), ClassComboBoxItem).ItemData
                            End If
                        End If
                    Case Else
                        nReturn = -1
                End Select
            Case 47
                Select Case ThatsNull(CheckHoseiHoliday.Tag)
                    Case "1"
                        nReturn = CheckHoseiHoliday.CheckState
                        If ThatsNull(ComboHoseiHoliday.Tag) = "1" AndAlso nReturn = 1 Then
                            If ComboHoseiHoliday.SelectedIndex > -1 Then
                                nReturn = CType(ComboHoseiHoliday.Items(ComboHoseiHoliday.SelectedIndex), ClassComboBoxItem).ItemData
                            End If
                        End If
                    Case Else
                        nReturn = -1
                End Select
            Case 1101
                Select Case ThatsNull(ComboHoseiHolidayType.Tag)
                    Case "1"
                        nReturn = 0
                        ' The type combo is read only while CheckHoseiHoliday is checked;
                        ' otherwise the result is 0.
                        If CheckHoseiHoliday.Checked = True Then
                            If ComboHoseiHolidayType.SelectedIndex > -1 Then
                                nReturn = CType(ComboHoseiHolidayType.Items(ComboHoseiHolidayType.SelectedIndex), ClassComboBoxItem).ItemData
                            End If
                        End If
                    Case Else
                        nReturn = -1
                End Select

            Case 1103
                nReturn = CheckAnything1.CheckState
            Case 1104
                nReturn = CheckAnything2.CheckState
            ' These modules fall through with the default 0.
            Case 3, 8, 9, 12, 15, 16, 19, 20, 21, 22, 23, 24, 25, 26, 30, 32, 35, 36, 37, 1102 '実行
        End Select
        ' The error is cleared so it does not reach the caller.
        If Err.Number Then Err.Clear()
        Return nReturn
    End Function

    ''' <summary>
    ''' This is the grid scan from GetExpDetailValue for any grid. It returns 0 when the grid has no
    ''' Value column or no row is flagged.
    ''' </summary>
    Private Function GetGridOptIndex(ByRef grid As C1FlexGrid) As Integer
        On Error Resume Next
        If grid.Cols("Value") Is Nothing Then
            Return 0 '2003.8.24
        End If
        Dim nVal As Integer = 0
        With grid
            Dim i As Integer
            For i = .Rows.Fixed To .Rows.Count - 1
                If ThatsNullInt(.Item(i, "Value")) = 1 Then
                    nVal = ThatsNullInt(.Item(i, "Sml"))
                    Exit For
                End If
            Next i
        End With
        If Err.Number Then Err.Clear()
        Return nVal
    End Function

    Private Sub ButtonCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonCancel.Click
        On Error Resume Next
        ' The mode is reset to eNone before the dialog closes with Cancel.
        meExpTemp = GEnumExpCalcMode.eNone
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        If Err.Number Then Err.Clear()
    End Sub

    Private Sub ButtonRenewal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonRenewal.Click
        On Error Resume Next
        ' The writers' rows go in one transaction. A writer raises its own error to here, and a failed
        ' statement is kept for GetLastErrNumber; either one undoes the whole save.
        gclsDbExp.ClearErr()
        gclsDbExp.BeginTrans()
        Select Case meExpTemp
            Case GEnumExpCalcMode.eDenryoku
                UpdateDataDenryoku()
            Case GEnumExpCalcMode.eMinkan
                UpdateDataMinkan()
            Case GEnumExpCalcMode.eKenchiku
                UpdateDataKenchiku()
            Case GEnumExpCalcMode.eSuidouSai
                UpdateDataSuidouSai()
            ' All five user modes share one writer through this enum range.
            Case GEnumExpCalcMode.eUser1 To GEnumExpCalcMode.eUser5
                UpdateDataUser()
            Case Else
                UpdateDataEtc()
        End Select
        ' Err.Number catches errors raised again by a writer; GetLastErrNumber catches failures
        ' that gclsDbExp recorded without raising.
        If Err.Number <> 0 OrElse gclsDbExp.GetLastErrNumber <> 0 Then
            gclsDbExp.Rollback()
            MsgBox("保存に失敗しました。", MsgBoxStyle.OkOnly, "確認メッセージ")
            Err.Clear()
            ' Leaving here keeps ButtonRenewal enabled, so the save can be tried again after a
            ' rollback.
            Exit Sub
        End If
        gclsDbExp.CommitTrans()
        ButtonOK.Focus()
        ' The button is disabled only after a successful commit.
        ButtonRenewal.Enabled = False
        If Err.Number Then Err.Clear()
    End Sub

    Private Sub UpdateDataDenryoku()
        ' The first failing update jumps to the exit and skips every later write in this routine.
        ' The error is then raised again to the caller, which rolls the save back.
        On Error GoTo ExitHandler
        ' Stores the Sml selected in GridKousyu as Result on the ExpOption row for this mode with
        ' Mdl 2 and Kind -1.
        gclsDbExp.Execute("UPDATE ExpOption SET Result=" & GetGridOptIndex(GridKousyu) & _
                            " WHERE [Big] = " & meExpTemp & _
                            " AND [Mdl] = 2 And [Kind] = -1")
        ' The tab, tax and display writers run in this order after the option row, all in the
        ' caller's transaction.
        UpdateDataJikkouTab(meExpTemp, 1)
        UpdateDataTax(meExpTemp)
        UpdateDataExpDisp(meExpTemp)
' A successful run also falls through this label, but Err.Number is 0 then, so nothing is raised.
ExitHandler:
        If Err.Number Then Err.Raise(Err.Number, , Err.Description)
    End Sub
    ''' <summary>
    ''' Writes the selections of two grids to option modules 2 and 5, then detail modules 51 to 58,
    ''' then the rounding, image, tax and display settings. Any failure stops the rest and is raised
    ''' to ButtonRenewal_Click.
    ''' </summary>
    Private Sub UpdateDataSuidouSai()
        On Error GoTo ExitHandler
        gclsDbExp.Execute("UPDATE ExpOption SET Result=" & GetGridOptIndex(GridKousyu) & _
                            " WHERE [Big] = " & meExpTemp & _
                            " AND [Mdl]=2 And [Kind]=-1")
        gclsDbExp.Execute("UPDATE ExpOption SET Result=" & GetGridOptIndex(GridBasyo) & _
                            " WHERE [Big] = " & meExpTemp & _
                            " AND [Mdl]=5 And [Kind]=-1")
        ' Each detail module from 51 to 58 is written with the same third argument of 1.
        UpdateDataJikkouTabDetail(meExpTemp, 51, 1)
        UpdateDataJikkouTabDetail(meExpTemp, 52, 1)
        UpdateDataJikkouTabDetail(meExpTemp, 53, 1)
        UpdateDataJikkouTabDetail(meExpTemp, 54, 1)
        UpdateDataJikkouTabDetail(meExpTemp, 55, 1)
        UpdateDataJikkouTabDetail(meExpTemp, 56, 1)
        UpdateDataJikkouTabDetail(meExpTemp, 57, 1)
        UpdateDataJikkouTabDetail(meExpTemp, 58, 1)
        UpdateDataRound(meExpTemp)
        UpdateDataImageUp(meExpTemp)              '2001.12.14
        UpdateDataTax(meExpTemp)
        UpdateDataExpDisp(meExpTemp)
ExitHandler:
        ' Raising again passes the number and description up to the caller, which rolls back the
        ' whole transaction.
        If Err.Number Then Err.Raise(Err.Number, , Err.Description)
    End Sub

End Class
