' Edits one row of the wood price grid through a modal dialog and writes the change back to the
' database. Each routine copies the row's cells into its dialog and shows it. Only if the user
' does not cancel does it copy the dialog values back into the grid, stamp the row with the global
' price day, and build an UPDATE keyed on the row's Code from the grid cells just written. It then
' saves the memo through a separate call and raises the shared gbNeedSave flag. LineEditWood
' serves the price tables chosen by geCriKind; LineEditWoodStand serves WoodySub, which has no
' prices.
Imports C1.Win.C1FlexGrid

Partial Friend Class formTop
    Inherits System.Windows.Forms.Form

#Region "行編集"
    '木材行編集
    Private Sub LineEditWood(Row As Integer)
        ' The grid's last row counts as the empty row, so nothing is edited when the grid's
        ' current row is that one; the check reads gridList.Row, not the Row argument.
        If gridList.Row = gridList.Rows.Count - 1 Then Exit Sub     'Empty Check
        Dim sSQL As String
        Dim iLp As Integer
        ' The dialog is created before the Try so that the Finally block can always reach it and
        ' dispose it.
        Dim editWood As New dlgEditWood

        Try
            'クラスの値をセット
            editWood.Code = mdlProc.ThatsNull(gridList.Item(Row, "Code"))
            editWood.cName = mdlProc.ThatsNull(gridList.Item(Row, "cName"))
            editWood.cStand = mdlProc.ThatsNull(gridList.Item(Row, "cStand"))
            editWood.cUnit = mdlProc.ThatsNull(gridList.Item(Row, "cUnit"))
            editWood.Memo = mdlProc.ThatsNull(gridList.Item(Row, "Memo"))  ''2015/02/06 add srt
            editWood.HC = mdlProc.ThatsNull(gridList.Item(Row, "HC"))
            editWood.UserCode = mdlProc.ThatsNull(gridList.Item(Row, "Extra1"))
            editWood.BasicCode = mdlProc.ThatsNull(gridList.Item(Row, "Extra2"))
            ' Any kind other than eSizaiKensetu opens the dialog in eWoodBig mode, so eWood and
            ' eWoodKensetu both map to eWoodBig.
            If geCriKind <> genumCriKind.eSizaiKensetu Then
                editWood.CriKind = dlgEditWood.genumCriKind.eWoodBig
            Else
                editWood.CriKind = dlgEditWood.genumCriKind.eSizaiKensetu
            End If


            ' Grid columns Price1 to Price10 map to the zero-based dialog array, so Price3 fills
            ' Price(2).
            For iLp = 1 To 10
                editWood.Price(iLp - 1) = mdlProc.ThatsNull(gridList.Item(Row, "Price" & iLp))
            Next

            'ダイアログ起動
            editWood.ShowEdit()

            'Cancel以外の場合はグリッドの値を更新
            If editWood.Cancel = False Then
                ' The grid is updated first because the SQL below reads every value from the grid
                ' cells, not from the dialog.
                gridList.Item(Row, "cName") = editWood.cName
                gridList.Item(Row, "cStand") = editWood.cStand
                gridList.Item(Row, "cUnit") = editWood.cUnit
                ' The row takes the global price day rather than a value from the dialog, so each
                ' saved edit re-dates the row.
                gridList.Item(Row, "PriceDay") = gsPriceDay
                gridList.Item(Row, "Memo") = editWood.Memo   ''2015/02/06 add srt
                gridList.Item(Row, "HC") = editWood.HC
                ' HC keeps the dialog's value, and HCDisplay is derived from it for display; the
                ' database gets the numeric form through GetPlantHCWord2Num.
                gridList.Item(Row, "HCDisplay") = mdlProc.GetPlantHCNum2Word(mdlProc.ThatsNull(gridList.Item(Row, "HC")))
                gridList.Item(Row, "Extra1") = editWood.UserCode
                gridList.Item(Row, "Extra2") = editWood.BasicCode
                For iLp = 1 To 10
                    gridList.Item(Row, "Price" & iLp) = editWood.Price(iLp - 1)
                Next

                'DB更新 一覧
                sSQL = ""
                '2015/02/05 change srt
                '種類を追加
                Select Case geCriKind
                    Case genumCriKind.eWood
                        sSQL = sSQL & "UPDATE Woody "
                        sSQL = sSQL & "SET HC=" & mdlProc.GetPlantHCWord2Num(mdlProc.ThatsNull(gridList.Item(Row, "HC"))) & ","
                        ' Each text value is quoted with its single quotes doubled, so a name such
                        ' as O'Neil is written as 'O''Neil'.
                        sSQL = sSQL & "cName='" & Replace(mdlProc.ThatsNull(gridList.Item(Row, "cName")), "'", "''") & "',"
                        sSQL = sSQL & "cStand='" & Replace(mdlProc.ThatsNull(gridList.Item(Row, "cStand")), "'", "''") & "',"
                        sSQL = sSQL & "cUnit='" & Replace(mdlProc.ThatsNull(gridList.Item(Row, "cUnit")), "'", "''") & "',"
                        For iLp = 1 To 10
                            ' Prices are written unquoted through ThatsNullNum, so each PriceN
                            ' column receives a numeric literal.
                            sSQL = sSQL & "Price" & iLp & "=" & mdlProc.ThatsNullNum(gridList.Item(Row, "Price" & iLp)) & ","
                        Next iLp
                        sSQL = sSQL & "Extra1='" & Replace(mdlProc.ThatsNull(gridList.Item(Row, "Extra1")), "'", "''") & "',"
                        sSQL = sSQL & "Extra2='" & Replace(mdlProc.ThatsNull(gridList.Item(Row, "Extra2")), "'", "''") & "', "
                        sSQL = sSQL & "PriceDay='" & Replace(mdlProc.ThatsNull(gridList.Item(Row, "PriceDay")), "'", "''") & "' "
                        ' The WHERE clause uses the grid's Code, which the dialog is never asked
                        ' to return, so the key of the row cannot change here.
                        sSQL = sSQL & "WHERE Code='" & Replace(mdlProc.ThatsNull(gridList.Item(Row, "Code")), "'", "''") & "';"
                        Exit Select
                    Case genumCriKind.eWoodKensetu
                        sSQL = sSQL & "UPDATE Woody_KB "
                        sSQL = sSQL & "SET HC=" & mdlProc.GetPlantHCWord2Num(mdlProc.ThatsNull(gridList.Item(Row, "HC"))) & ","
                        sSQL = sSQL & "cName='" & Replace(mdlProc.ThatsNull(gridList.Item(Row, "cName")), "'", "''") & "',"
                        sSQL = sSQL & "cStand='" & Replace(mdlProc.ThatsNull(gridList.Item(Row, "cStand")), "'", "''") & "',"
                        sSQL = sSQL & "cUnit='" & Replace(mdlProc.ThatsNull(gridList.Item(Row, "cUnit")), "'", "''") & "',"
                        For iLp = 1 To 10
                            sSQL = sSQL & "Price" & iLp & "=" & mdlProc.ThatsNullNum(gridList.Item(Row, "Price" & iLp)) & ","
                        Next iLp
                        sSQL = sSQL & "Extra1='" & Replace(mdlProc.ThatsNull(gridList.Item(Row, "Extra1")), "'", "''") & "',"
                        sSQL = sSQL & "Extra2='" & Replace(mdlProc.ThatsNull(gridList.Item(Row, "Extra2")), "'", "''") & "', "
                        sSQL = sSQL & "PriceDay='" & Replace(mdlProc.ThatsNull(gridList.Item(Row, "PriceDay")), "'", "''") & "' "
                        sSQL = sSQL & "WHERE Code='" & Replace(mdlProc.ThatsNull(gridList.Item(Row, "Code")), "'", "''") & "';"
                        Exit Select
                End Select
                '2015/02/05 change end
                gclsDbCri.Execute(sSQL)

                'メモセーブ
                mdlProc.SaveCriMemo(mdlProc.ThatsNull(gridList.Item(Row, "Code")), mdlProc.ThatsNull(gridList.Item(Row, "Memo")))  '2015/02/06 add srt

                ' gbNeedSave tells the rest of the form that unsaved changes exist.
                gbNeedSave = True
            End If
            editWood.Dispose()

        Finally
            If Not editWood Is Nothing Then editWood.Dispose()
        End Try


        ' Without a Catch, this block only reports an error left in the legacy Err object; the
        ' message is shown to staff users only, and Err is then cleared.
        If Err.Number <> 0 Then
            If gbStaffMode = True Then MsgBox(Err.Description, MsgBoxStyle.Critical, "LineEditWood")
            Err.Clear()
        End If

    End Sub

    '木材の規格（従属マスタ）　2015/10/26 add srt
    Private Sub LineEditWoodStand(Row As Integer)

        If gridList.Row = gridList.Rows.Count - 1 Then Exit Sub     'Empty Check
        Dim sSQL As String
        Dim editWoodStand As New dlgEditWoodSub
        Try
            'クラスの値をセット
            editWoodStand.Code = mdlProc.ThatsNull(gridList.Item(Row, "Code"))
            editWoodStand.cName = mdlProc.ThatsNull(gridList.Item(Row, "cName"))
            editWoodStand.cStand = mdlProc.ThatsNull(gridList.Item(Row, "cStand"))
            editWoodStand.cUnit = mdlProc.ThatsNull(gridList.Item(Row, "cUnit"))
            editWoodStand.Memo = mdlProc.ThatsNull(gridList.Item(Row, "Memo"))  ''2015/02/06 add srt
            editWoodStand.HC = mdlProc.ThatsNull(gridList.Item(Row, "HC"))

            'ダイアログ起動
            editWoodStand.ShowEdit()

            'Cancel以外の場合はグリッドの値を更新
            If editWoodStand.Cancel = False Then
                gridList.Item(Row, "cName") = editWoodStand.cName
                gridList.Item(Row, "cStand") = editWoodStand.cStand
                gridList.Item(Row, "cUnit") = editWoodStand.cUnit
                gridList.Item(Row, "PriceDay") = gsPriceDay
                gridList.Item(Row, "Memo") = editWoodStand.Memo   ''2015/02/06 add srt
                gridList.Item(Row, "HC") = editWoodStand.HC
                ' HCDisplay is recomputed from the updated HC cell, the same way as in
                ' LineEditWood.
                gridList.Item(Row, "HCDisplay") = mdlProc.GetPlantHCNum2Word(mdlProc.ThatsNull(gridList.Item(Row, "HC")))

                'DB更新　WoodySub
                sSQL = ""
                ' Always targets WoodySub whatever geCriKind holds, and it writes the same global
                ' price day into PriceDay.
                sSQL = sSQL & "UPDATE WoodySub "
                sSQL = sSQL & "SET HC=" & mdlProc.GetPlantHCWord2Num(mdlProc.ThatsNull(gridList.Item(Row, "HC"))) & ","
                sSQL = sSQL & "cName='" & Replace(mdlProc.ThatsNull(gridList.Item(Row, "cName")), "'", "''") & "',"
                sSQL = sSQL & "cStand='" & Replace(mdlProc.ThatsNull(gridList.Item(Row, "cStand")), "'", "''") & "',"
                sSQL = sSQL & "cUnit='" & Replace(mdlProc.ThatsNull(gridList.Item(Row, "cUnit")), "'", "''") & "', "
                sSQL = sSQL & "PriceDay='" & Replace(mdlProc.ThatsNull(gridList.Item(Row, "PriceDay")), "'", "''") & "' "
                sSQL = sSQL & "WHERE Code='" & Replace(mdlProc.ThatsNull(gridList.Item(Row, "Code")), "'", "''") & "';"
                gclsDbCri.Execute(sSQL)

                'メモセーブ
                mdlProc.SaveCriMemo(mdlProc.ThatsNull(gridList.Item(Row, "Code")), mdlProc.ThatsNull(gridList.Item(Row, "Memo")))  '2015/02/06 add srt

                gbNeedSave = True
            End If
            editWoodStand.Dispose()

        Finally
            If Not editWoodStand Is Nothing Then editWoodStand.Dispose()
        End Try


        ' Error reporting follows the same rule as LineEditWood, with this routine's name as the
        ' message box title.
        If Err.Number <> 0 Then
            If gbStaffMode = True Then MsgBox(Err.Description, MsgBoxStyle.Critical, "LineEditWoodStand")
            Err.Clear()
        End If

    End Sub

#End Region

End Class
