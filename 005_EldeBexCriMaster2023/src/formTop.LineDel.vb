' Inserts and removes rows of the price-list grid gridList and keeps the database tables in step
' with it. LineDel works on the current row: it checks that the row may be deleted, asks for
' confirmation, optionally hands the code to ToGomibako, deletes the record and its memo, then
' drops the grid row. LineAddUpdate inserts a blank row at the current position from a value
' array, shifts the ordering Index in the grid and in the tables when needed, fills the cells and
' writes an INSERT to the table chosen by geCriKind. Both depend on the shared geCriKind,
' gsPriceDay and gbStaffMode, and both run under On Error Resume Next, reporting the last error
' only in staff mode.
Imports C1.C1Excel
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1FlexGrid.Util
Imports C1.Win.C1FlexGrid.Util.Excel
Imports System.ComponentModel
Partial Friend Class formTop
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' lMsg is ByRef, so the answer from the confirmation box goes back to the caller; passing a
    ''' nonzero value such as vbOK skips the prompt, which lets one answer cover several calls.
    ''' </summary>
    Friend Sub LineDel(Optional ByRef lMsg As Integer = 0,
                       Optional ByRef bMoveToGomibako As Boolean = True)

        ' A failing statement is skipped and execution carries on, so a half-finished deletion is
        ' possible; the error is checked only once, after the With block.
        On Error Resume Next

        With gridList
            ' There are no data rows, only fixed ones.
            If .Rows.Count = .Rows.Fixed Then Exit Sub

            ' The last grid row can never be deleted: with one fixed row and Rows.Count = 5, only
            ' rows 1 to 3 qualify.
            If .Row >= .Rows.Fixed And .Row <= .Rows.Count - 2 Then

                ' Codes 10 or 15 characters long are protected from deletion unless gbStaffMode is
                ' on.
                If (Len(.Item(.Row, "Code")) = 10 Or Len(.Item(.Row, "Code")) = 15) And gbStaffMode = False Then
                    MsgBox("基準単価を削除することはできません。", MsgBoxStyle.Exclamation, gsTitle)
                Else
                    ' The prompt appears only when the caller passed 0.
                    If lMsg = 0 Then

                        If geCriKind = genumCriKind.eWoodStand Then
                            lMsg = MsgBox(ThatsNull(.Item(.Row, "cName")) & vbNewLine &
                                          ThatsNull(.Item(.Row, "cStand")) & vbNewLine & vbNewLine &
                                          "削除してもよろしいですか？",
                                          MsgBoxStyle.Exclamation + MsgBoxStyle.OkCancel, "確認メッセージ")
                        Else
                            lMsg = MsgBox(ThatsNull(.Item(.Row, "cName")) & vbNewLine &
                                          ThatsNull(.Item(.Row, "cStand")) & vbNewLine & vbNewLine &
                                          "ごみ箱に移しますか？",
                                          MsgBoxStyle.Exclamation + MsgBoxStyle.OkCancel, "確認メッセージ")
                        End If


                    End If

                    If lMsg = vbOK Then
                        MyBase.Cursor = Cursors.WaitCursor

                        ' ToGomibako runs before the DELETE, while the record still exists.
                        If bMoveToGomibako = True And geCriKind <> genumCriKind.eWoodStand Then
                            ToGomibako(ThatsNull(.Item(.Row, "Code")), geCriKind)
                        End If

                        ' Single quotes in the code are doubled so the literal stays intact.
                        gclsDbCri.Execute("DELETE FROM " & GetTableName(geCriKind) &
                                          " WHERE Code='" & Replace(ThatsNull(.Item(.Row, "Code")), "'", "''") & "';")
                        ' The memo for the same code is saved as an empty string.
                        SaveCriMemo(ThatsNull(.Item(.Row, "Code")), "")

                        ' Every read of the row's cells happens above this line, because
                        ' RemoveItem shifts .Row onto a different record.
                        .RemoveItem(.Row)
                        Call GridRowNumber()

                        If geCriKind = genumCriKind.eWood OrElse geCriKind = genumCriKind.eWoodKensetu Then
                            ' When only two rows remain after the removal, the current group row
                            ' in gridGroup2 is removed too. LoadWood then reloads the list from
                            ' columns 0 and 1 of whichever group row becomes current.
                            If .Rows.Count = 2 Then
                                gridGroup2.RemoveItem(gridGroup2.Row)
                                Call LoadWood(ThatsNullInt(gridGroup2.Item(gridGroup2.Row, 0)),
                                              ThatsNull(gridGroup2.Item(gridGroup2.Row, 1)))
                            End If

                        End If


                        ' Flags unsaved changes for code elsewhere in the form.
                        gbNeedSave = True

                        MyBase.Cursor = Cursors.Default
                    End If
                End If
            End If
        End With
        ' Err holds only the last error raised under Resume Next; it is shown in staff mode and
        ' always cleared.
        If Err().Number Then
            If gbStaffMode = True Then
                MsgBox(Err().Description, MsgBoxStyle.Critical, "LineDel")
            End If
            Err().Clear()
        End If
    End Sub

    ''' <summary>
    ''' sAry is indexed one past the grid column index: the value for column "Code" sits at
    ''' sAry(.Cols("Code").Index + 1).
    ''' </summary>
    Friend Sub LineAddUpdate(ByRef sAry() As String)

        On Error Resume Next

        Dim lRow As Integer, lRow2 As Integer, iLine As Integer, iMax As Integer
        Dim bGoodDanka As Boolean
        Dim sSQL As String

        With gridList

            ' Because of Resume Next, EndUpdate at the end is still reached after an error, so
            ' redrawing is not left suspended.
            .BeginUpdate()

            ' AddItem at lRow inserts the new row at this position and pushes the current row down
            ' by one.
            lRow = .Row

            Select Case geCriKind
                Case genumCriKind.eSizaiSekisan, genumCriKind.eRoumu, genumCriKind.eExt, genumCriKind.eUser, genumCriKind.eKikai, genumCriKind.eOther
                    ' A row whose code is 11 characters long and whose cStand contains "⇒" keeps
                    ' the existing Index numbering and is not renumbered.
                    If Len(sAry(.Cols("Code").Index + 1)) = 11 And
                       InStr(sAry(.Cols("cStand").Index + 1), "⇒") > 0 Then bGoodDanka = True

                    If bGoodDanka = False Then
                        ' When the current row has no Index, take the largest Index from here up
                        ' to row 1 and add one: if the rows above hold 3 and 5, iLine becomes 6.
                        If ThatsNullInt(.Item(lRow, "Index")) = 0 Then
                            iMax = 0
                            For lRow2 = lRow To 1 Step -1
                                If ThatsNullInt(.Item(lRow2, "Index")) > iMax Then iMax = ThatsNullInt(.Item(lRow2, "Index"))
                            Next
                            iLine = iMax + 1
                        Else
                            iLine = ThatsNullInt(.Item(lRow, "Index"))
                        End If

                        ' Every row with Index >= iLine moves up by one, freeing iLine for the new
                        ' row so no two rows share it.
                        For lRow2 = .Rows.Fixed To .Rows.Count - 1
                            If ThatsNullInt(.Item(lRow2, "Index")) >= iLine Then
                                .Item(lRow2, "Index") = ThatsNullInt(.Item(lRow2, "Index")) + 1
                            End If
                        Next
                    End If

                    .AddItem("", lRow)

                    If bGoodDanka = False Then
                        ' The new row takes the freed Index.
                        .Item(lRow, "Index") = iLine

                        sSQL = ""
                        ' The same shift is made in the database; the Cri_KB branch applies only
                        ' when geCriKind is eSizaiKensetu.
                        If geCriKind <> genumCriKind.eSizaiKensetu Then
                            sSQL = sSQL & "UPDATE Cri "
                        Else
                            sSQL = sSQL & "UPDATE Cri_KB "
                        End If
                        sSQL = sSQL & "SET [Index]=[Index]+1 "
                        sSQL = sSQL & "WHERE [Index]>=" & iLine & " AND "
                        ' The shift is limited to codes from gridGroup3's column 1 value
                        ' (inclusive) up to its column 2 value (exclusive), so other groups keep
                        ' their numbering.
                        sSQL = sSQL & "[Code]>='" & Replace(ThatsNull(gridGroup3.Item(gridGroup3.Row, 1)), "'", "''") & "' AND "
                        sSQL = sSQL & "[Code]< '" & Replace(ThatsNull(gridGroup3.Item(gridGroup3.Row, 2)), "'", "''") & "';"

                        gclsDbCri.Execute(sSQL)
                        ' The same shift runs on gclsDbBox against table Cri.
                        gclsDbBox.Execute(sSQL.Replace("Cri_KB", "Cri"))
                    End If


                ' Other kinds insert the row with no Index handling.
                Case Else
                    .AddItem("", lRow)

            End Select

            Call GridRowNumber()
            ' These run before the cells are filled, so the Index read for the Cri INSERT is
            ' whatever they leave in the row.
            Call SetIndexUser()

            .Item(lRow, "Code") = sAry(.Cols("Code").Index + 1)
            If geCriKind = genumCriKind.eWood OrElse geCriKind = genumCriKind.eWoodKensetu OrElse geCriKind = genumCriKind.eWoodStand Then

                gridList.Item(lRow, "HC") = sAry(.Cols("HC").Index + 1)
                ' HCDisplay holds the text from GetPlantHCNum2Word for the stored HC value.
                gridList.Item(lRow, "HCDisplay") = GetPlantHCNum2Word(ThatsNull(gridList.Item(lRow, "HC")))
            End If

            .Item(lRow, "cName") = sAry(.Cols("cName").Index + 1)
            .Item(lRow, "cStand") = sAry(.Cols("cStand").Index + 1)
            .Item(lRow, "cUnit") = sAry(.Cols("cUnit").Index + 1)

            If geCriKind <> genumCriKind.eWoodStand Then
                ' Only the first GetPriceCount() price columns are copied, formatted by
                ' FormatNumComma; eWoodStand has no prices.
                For lRow2 = 1 To GetPriceCount()
                    .Item(lRow, "Price" & lRow2) = FormatNumComma(sAry(.Cols("Price" & lRow2).Index + 1))
                Next
            End If

            If geCriKind = genumCriKind.eWood OrElse geCriKind = genumCriKind.eWoodKensetu Then
                .Item(lRow, "Extra1") = sAry(.Cols("Extra1").Index + 1)
                .Item(lRow, "Extra2") = sAry(.Cols("Extra2").Index + 1)

                ' AddWoodMidle receives the new row's name for the wood kinds only.
                Call AddWoodMidle(sAry(.Cols("cName").Index + 1))

            End If

            ' Every inserted row is stamped with the current gsPriceDay.
            .Item(lRow, "PriceDay") = gsPriceDay
            .Item(lRow, "Memo") = sAry(.Cols("Memo").Index + 1)

            Select Case geCriKind
                Case genumCriKind.eWood
                    ' In the INSERTs below, text values have quotes doubled and numbers pass
                    ' through ThatsNullNum; all ten price columns are written even if
                    ' GetPriceCount() is smaller.
                    sSQL = "INSERT INTO Woody(Code,HC,cName,cStand,cUnit,"
                    sSQL = sSQL & " Price1,Price2,Price3,Price4,Price5,"
                    sSQL = sSQL & " Price6,Price7,Price8,Price9,Price10,Extra1,Extra2,PriceDay) "
                    sSQL = sSQL & "VALUES('" & Replace(sAry(.Cols("Code").Index + 1), "'", "''") & "'," &
                        ThatsNullNum(sAry(.Cols("HC").Index + 1)) & ",'" &
                        Replace(sAry(.Cols("cName").Index + 1), "'", "''") & "','" &
                        Replace(sAry(.Cols("cStand").Index + 1), "'", "''") & "','" &
                        Replace(sAry(.Cols("cUnit").Index + 1), "'", "''") & "',"

                    sSQL = sSQL & " " & ThatsNullNum(sAry(.Cols("Price1").Index + 1)) & "," &
                        ThatsNullNum(sAry(.Cols("Price2").Index + 1)) & "," &
                        ThatsNullNum(sAry(.Cols("Price3").Index + 1)) & "," &
                        ThatsNullNum(sAry(.Cols("Price4").Index + 1)) & "," &
                        ThatsNullNum(sAry(.Cols("Price5").Index + 1)) & ","

                    sSQL = sSQL & " " & ThatsNullNum(sAry(.Cols("Price6").Index + 1)) & "," &
                        ThatsNullNum(sAry(.Cols("Price7").Index + 1)) & "," &
                        ThatsNullNum(sAry(.Cols("Price8").Index + 1)) & "," &
                        ThatsNullNum(sAry(.Cols("Price9").Index + 1)) & "," &
                        ThatsNullNum(sAry(.Cols("Price10").Index + 1)) & ",'" &
                        Replace(sAry(.Cols("Extra1").Index + 1), "'", "''") & "','" &
                        Replace(sAry(.Cols("Extra2").Index + 1), "'", "''") & "','" &
                        gsPriceDay & "');"

                    gclsDbCri.Execute(sSQL)

                Case genumCriKind.eWoodKensetu
                    ' Same layout as Woody, but written to Woody_KB.
                    sSQL = "INSERT INTO Woody_KB(Code,HC,cName,cStand,cUnit,"
                    sSQL = sSQL & " Price1,Price2,Price3,Price4,Price5,"
                    sSQL = sSQL & " Price6,Price7,Price8,Price9,Price10,Extra1,Extra2,PriceDay) "
                    sSQL = sSQL & "VALUES('" & Replace(sAry(.Cols("Code").Index + 1), "'", "''") & "'," &
                        ThatsNullNum(sAry(.Cols("HC").Index + 1)) & ",'" &
                        Replace(sAry(.Cols("cName").Index + 1), "'", "''") & "','" &
                        Replace(sAry(.Cols("cStand").Index + 1), "'", "''") & "','" &
                        Replace(sAry(.Cols("cUnit").Index + 1), "'", "''") & "',"

                    sSQL = sSQL & " " & ThatsNullNum(sAry(.Cols("Price1").Index + 1)) & "," &
                        ThatsNullNum(sAry(.Cols("Price2").Index + 1)) & "," &
                        ThatsNullNum(sAry(.Cols("Price3").Index + 1)) & "," &
                        ThatsNullNum(sAry(.Cols("Price4").Index + 1)) & "," &
                        ThatsNullNum(sAry(.Cols("Price5").Index + 1)) & ","

                    sSQL = sSQL & " " & ThatsNullNum(sAry(.Cols("Price6").Index + 1)) & "," &
                        ThatsNullNum(sAry(.Cols("Price7").Index + 1)) & "," &
                        ThatsNullNum(sAry(.Cols("Price8").Index + 1)) & "," &
                        ThatsNullNum(sAry(.Cols("Price9").Index + 1)) & "," &
                        ThatsNullNum(sAry(.Cols("Price10").Index + 1)) & ",'" &
                        Replace(sAry(.Cols("Extra1").Index + 1), "'", "''") & "','" &
                        Replace(sAry(.Cols("Extra2").Index + 1), "'", "''") & "','" &
                        gsPriceDay & "');"

                    gclsDbCri.Execute(sSQL)


                Case genumCriKind.eWoodStand
                    sSQL = "INSERT INTO WoodySub(Code,HC,cName,cStand,cUnit,PriceDay)"
                    sSQL = sSQL & "VALUES('" & Replace(sAry(.Cols("Code").Index + 1), "'", "''") & "'," &
                        ThatsNullNum(sAry(.Cols("HC").Index + 1)) & ",'" &
                        Replace(sAry(.Cols("cName").Index + 1), "'", "''") & "','" &
                        Replace(sAry(.Cols("cStand").Index + 1), "'", "''") & "','" &
                        Replace(sAry(.Cols("cUnit").Index + 1), "'", "''") & "','" & gsPriceDay & "');"

                    gclsDbCri.Execute(sSQL)

                Case genumCriKind.eSizaiKensetu
                    ' Cri_KB takes no Index column, unlike Cri below.
                    sSQL = "INSERT INTO Cri_KB(Code,cName,cStand,cUnit,"
                    sSQL = sSQL & " Price1,Price2,Price3,Price4,Price5,"
                    sSQL = sSQL & " Price6,Price7,Price8,Price9,Price10,PriceDay) "

                    sSQL = sSQL & "VALUES('" &
                                  Replace(sAry(.Cols("Code").Index + 1), "'", "''") & "','" &
                                  Replace(sAry(.Cols("cName").Index + 1), "'", "''") & "','" &
                                  Replace(sAry(.Cols("cStand").Index + 1), "'", "''") & "','" &
                                  Replace(sAry(.Cols("cUnit").Index + 1), "'", "''") & "',"

                    sSQL = sSQL & " " & ThatsNullNum(sAry(.Cols("Price1").Index + 1)) & "," &
                        ThatsNullNum(sAry(.Cols("Price2").Index + 1)) & "," &
                        ThatsNullNum(sAry(.Cols("Price3").Index + 1)) & "," &
                        ThatsNullNum(sAry(.Cols("Price4").Index + 1)) & "," &
                        ThatsNullNum(sAry(.Cols("Price5").Index + 1)) & ","

                    sSQL = sSQL & " " & ThatsNullNum(sAry(.Cols("Price6").Index + 1)) & "," &
                        ThatsNullNum(sAry(.Cols("Price7").Index + 1)) & "," &
                        ThatsNullNum(sAry(.Cols("Price8").Index + 1)) & "," &
                        ThatsNullNum(sAry(.Cols("Price9").Index + 1)) & "," &
                        ThatsNullNum(sAry(.Cols("Price10").Index + 1)) & ",'" &
                        gsPriceDay & "');"

                    gclsDbCri.Execute(sSQL)


                Case Else

                    ' Cri also stores [Index], read from the grid row via ToNullString rather than
                    ' from sAry.
                    sSQL = "INSERT INTO Cri(Code,cName,cStand,cUnit,"
                    sSQL = sSQL & " Price1,Price2,Price3,Price4,Price5,"
                    sSQL = sSQL & " Price6,Price7,Price8,Price9,Price10,[Index],PriceDay) "
                    sSQL = sSQL & "VALUES('" &
                        Replace(sAry(.Cols("Code").Index + 1), "'", "''") & "','" &
                        Replace(sAry(.Cols("cName").Index + 1), "'", "''") & "','" &
                        Replace(sAry(.Cols("cStand").Index + 1), "'", "''") & "','" &
                        Replace(sAry(.Cols("cUnit").Index + 1), "'", "''") & "',"

                    sSQL = sSQL & " " & ThatsNullNum(sAry(.Cols("Price1").Index + 1)) & "," &
                        ThatsNullNum(sAry(.Cols("Price2").Index + 1)) & "," &
                        ThatsNullNum(sAry(.Cols("Price3").Index + 1)) & "," &
                        ThatsNullNum(sAry(.Cols("Price4").Index + 1)) & "," &
                        ThatsNullNum(sAry(.Cols("Price5").Index + 1)) & ","

                    sSQL = sSQL & " " & ThatsNullNum(sAry(.Cols("Price6").Index + 1)) & "," &
                        ThatsNullNum(sAry(.Cols("Price7").Index + 1)) & "," &
                        ThatsNullNum(sAry(.Cols("Price8").Index + 1)) & "," &
                        ThatsNullNum(sAry(.Cols("Price9").Index + 1)) & "," &
                        ThatsNullNum(sAry(.Cols("Price10").Index + 1)) & "," &
                        ToNullString(.Item(lRow, "Index")) & ",'" &
                        gsPriceDay & "');"

                    gclsDbCri.Execute(sSQL)

            End Select


            ' The memo is saved apart from the row, under the same code, then the row colour and
            ' row numbers are refreshed.
            Call SaveCriMemo(sAry(.Cols("Code").Index + 1), sAry(.Cols("Memo").Index + 1))
            Call RowForeColor(lRow)
            Call GridRowNumber()

            .EndUpdate()

        End With

        ' As in LineDel, only the last error is reported, and only in staff mode.
        If Err().Number Then
            If gbStaffMode = True Then
                MsgBox(Err().Description, MsgBoxStyle.Critical, "LineAddUpdate")
            End If
            Err().Clear()
        End If
    End Sub

End Class
