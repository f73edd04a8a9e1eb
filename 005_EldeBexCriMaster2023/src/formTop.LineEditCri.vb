' Edits one row of the price grid through a dlgEditCri dialog and stores the result, and copies a
' single record from the gclsDbCri database into gclsDbBox. LineEditCri loads the row into the
' dialog and picks a dialog mode from the shared geCriKind. After a confirmed edit it first
' updates the grid, then builds SQL from the updated grid cells, so the table receives exactly
' what the grid shows. geCriKind also decides which table is written: Cri_Base plus Cri,
' Cri_PackageStand, Cri_KB or Cri. ToGomibako looks up a code in Woody, Woody_KB, Cri or Cri_KB
' and replaces any existing copy of it in gclsDbBox. Both methods report a pending Err to the user
' only when gbStaffMode is set.
Partial Friend Class formTop
    Inherits System.Windows.Forms.Form

#Region "行編集"
    ''' <summary>
    ''' Row is a gridList row index. The dialog is filled from that row, and after a confirmed edit
    ''' the same row is written to the grid, then to the database and the memo store.
    ''' </summary>
    Private Sub LineEditCri(ByVal Row As Integer)
        Dim i As Integer
        ' Returns before any dialog opens when the grid's current row, not Row, is its last row.
        If gridList.Row = gridList.Rows.Count - 1 Then Exit Sub
        Dim sql As String
        Using dlg As New dlgEditCri
            dlg.Code = ThatsNull(gridList.Item(Row, "Code"))
            dlg.cName = ThatsNull(gridList.Item(Row, "cName"))
            dlg.cStand = ThatsNull(gridList.Item(Row, "cStand"))
            dlg.cUnit = ThatsNull(gridList.Item(Row, "cUnit"))
            dlg.Memo = ThatsNull(gridList.Item(Row, "Memo"))
            ' The CriKind value sent to the dialog depends on geCriKind: 2 for ePref, 3 for ePack,
            ' 4 for eSizaiKensetu and 1 for every other kind. The number of prices loaded is
            ' chosen the same way.
            Select Case geCriKind
                Case genumCriKind.ePref
                    dlg.CriKind = 2
                    ' TikuName and KenInfo come from the row currently selected in gridGroup3, not
                    ' from Row. An ePref edit therefore depends on the selection in gridGroup3.
                    dlg.TikuName = ThatsNull(gridGroup3.Item(gridGroup3.Row, 2))
                    dlg.KenCode = ThatsNull(gridList(Row, "県Code"))
                    dlg.KenInfo = ThatsNull(gridGroup3.Rows(gridGroup3.Row).UserData)
                    ' Prices go into the dialog's zero-based default indexer, so grid column
                    ' Price1 maps to dlg(0). This continues up to glPrefPriceFieldMax.
                    For i = 1 To glPrefPriceFieldMax
                        dlg(i - 1) = ThatsNull(gridList.Item(Row, "Price" & i))
                    Next i
                Case genumCriKind.ePack
                    dlg.CriKind = 3
                    Dim sTikuName As String = ""
                    For i = 1 To 3
                        dlg.Item(i - 1) = ThatsNull(gridList.Item(Row, "Price" & i))
                        ' TikuName is built from the Price1 to Price3 cells of grid row 0, and
                        ' each value is followed by ";". For example, cells "A", "B" and "C" give
                        ' "A;B;C;".
                        sTikuName = sTikuName & ThatsNull(gridList.Item(0, "Price" & i)) & ";"
                    Next
                    dlg.TikuName = sTikuName
                Case genumCriKind.eSizaiKensetu
                    dlg.CriKind = 4
                    For i = 1 To 10
                        dlg.Item(i - 1) = ThatsNull(gridList.Item(Row, "Price" & i))
                    Next i
                ' The kinds not listed above open in mode 1 with ten prices.
                Case Else
                    If geCriKind <> genumCriKind.eSizaiKensetu Then
                        dlg.CriKind = 1
                    Else
                        dlg.CriKind = 4
                    End If
                    For i = 1 To 10
                        dlg.Item(i - 1) = ThatsNull(gridList.Item(Row, "Price" & i))
                    Next i
            End Select
            dlg.ShowEdit()
            ' The grid is updated before any SQL is built, because every statement below reads its
            ' values back from the grid cells, not from the dialog.
            If dlg.Cancel = False Then
                gridList.Item(Row, "cName") = dlg.cName
                gridList.Item(Row, "cStand") = dlg.cStand
                gridList.Item(Row, "cUnit") = dlg.cUnit
                ' PriceDay is set for every kind. Only the Cri_KB statement and the final Cri
                ' statement below write it to the database.
                gridList.Item(Row, "PriceDay") = gsPriceDay
                gridList.Item(Row, "Memo") = dlg.Memo
                Select Case geCriKind
                    Case genumCriKind.ePref
                        ' Each kind writes back the same number of price columns it loaded:
                        ' glPrefPriceFieldMax for ePref, three for ePack and ten otherwise. Only
                        ' ePref also writes 県Code.
                        For i = 1 To glPrefPriceFieldMax
                            gridList.Item(Row, "Price" & i) = dlg(i - 1)
                        Next
                        gridList.Item(Row, "県Code") = dlg.KenCode
                    Case genumCriKind.ePack
                        For i = 1 To 3
                            gridList.Item(Row, "Price" & i) = dlg.Item(i - 1)
                        Next
                    Case Else
                        For i = 1 To 10
                            gridList.Item(Row, "Price" & i) = dlg.Item(i - 1)
                        Next
                End Select

                ' Text values are embedded with their single quotes doubled. Prices pass through
                ' ThatsNullNum and are not quoted.
                sql = ""
                Select Case geCriKind
                    Case genumCriKind.ePref
                        ' ePref needs two statements. The Cri_Base update, which carries the
                        ' prices and 県Code, runs at once. The Cri update, which carries only name,
                        ' standard and unit, is left in sql for the shared Execute after the
                        ' Select.
                        sql = sql & "UPDATE Cri_Base "
                        sql = sql & "SET cName='" & Replace(ThatsNull(gridList.Item(Row, "cName")), "'", "''") & "',"
                        sql = sql & "cStand='" & Replace(ThatsNull(gridList.Item(Row, "cStand")), "'", "''") & "',"
                        sql = sql & "cUnit='" & Replace(ThatsNull(gridList.Item(Row, "cUnit")), "'", "''") & "',"
                        For i = 1 To glPrefPriceFieldMax
                            sql = sql & "Price" & i & "=" & ThatsNullNum(gridList.Item(Row, "Price" & i)) & ","
                        Next
                        sql = sql & "[県Code]='" & Replace(ThatsNull(gridList.Item(Row, "県Code")), "'", "''") & "' "
                        sql = sql & "WHERE Code='" & Replace(ThatsNull(gridList.Item(Row, "Code")), "'", "''") & "';"
                        gclsDbCri.Execute(sql)
                        sql = ""
                        sql = sql & "UPDATE Cri "
                        sql = sql & "SET cName='" & Replace(ThatsNull(gridList.Item(Row, "cName")), "'", "''") & "',"
                        sql = sql & "cStand='" & Replace(ThatsNull(gridList.Item(Row, "cStand")), "'", "''") & "',"
                        sql = sql & "cUnit='" & Replace(ThatsNull(gridList.Item(Row, "cUnit")), "'", "''") & "'"
                        sql = sql & " WHERE Code='" & Replace(ThatsNull(gridList.Item(Row, "Code")), "'", "''") & "';"
                    Case genumCriKind.ePack
                        ' The package table uses its own column names. Grid Price1, Price2 and
                        ' Price3 map to Price, PriceKen and PriceKei, and the row is keyed by
                        ' PStandCode.
                        sql = sql & "UPDATE Cri_PackageStand "
                        sql = sql & "SET pName='" & Replace(ThatsNull(gridList.Item(Row, "cName")), "'", "''") & "',"
                        sql = sql & "pStand='" & Replace(ThatsNull(gridList.Item(Row, "cStand")), "'", "''") & "',"
                        sql = sql & "pUnit='" & Replace(ThatsNull(gridList.Item(Row, "cUnit")), "'", "''") & "'  ,"
                        sql = sql & "Price=" & ThatsNullNum(gridList.Item(Row, "Price1")) & ", "
                        sql = sql & "PriceKen=" & ThatsNullNum(gridList.Item(Row, "Price2")) & ", "
                        sql = sql & "PriceKei=" & ThatsNullNum(gridList.Item(Row, "Price3")) & " "
                        sql = sql & "WHERE PStandCode='" & Replace(ThatsNull(gridList.Item(Row, "Code")), "'", "''") & "';"
                    Case genumCriKind.eSizaiKensetu
                        sql = sql & "UPDATE Cri_KB "
                        sql = sql & "SET cName='" & Replace(ThatsNull(gridList.Item(Row, "cName")), "'", "''") & "',"
                        sql = sql & "cStand='" & Replace(ThatsNull(gridList.Item(Row, "cStand")), "'", "''") & "',"
                        sql = sql & "cUnit='" & Replace(ThatsNull(gridList.Item(Row, "cUnit")), "'", "''") & "'  ,"
                        For i = 1 To 10
                            sql = sql & "Price" & i & "=" & ThatsNullNum(gridList.Item(Row, "Price" & i)) & ", "
                        Next
                        ' Index goes through ToNullString and ChangeCode through AddSingleQuote,
                        ' not through the inline quoting used for the text columns.
                        sql = sql & "[Index]=" & ToNullString(gridList.Item(Row, "Index")) & ","
                        sql = sql & "ChangeCode=" & AddSingleQuote(gridList.Item(Row, "ChangeCode")) & ", "
                        sql = sql & "PriceDay='" & Replace(ThatsNull(gridList.Item(Row, "PriceDay")), "'", "''") & "' "
                        sql = sql & "WHERE Code='" & Replace(ThatsNull(gridList.Item(Row, "Code")), "'", "''") & "';"
                    Case Else
                        sql = sql & "UPDATE Cri "
                        sql = sql & "SET cName='" & Replace(ThatsNull(gridList.Item(Row, "cName")), "'", "''") & "',"
                        sql = sql & "cStand='" & Replace(ThatsNull(gridList.Item(Row, "cStand")), "'", "''") & "',"
                        sql = sql & "cUnit='" & Replace(ThatsNull(gridList.Item(Row, "cUnit")), "'", "''") & "'  ,"
                        For i = 1 To 10
                            sql = sql & "Price" & i & "=" & ThatsNullNum(gridList.Item(Row, "Price" & i)) & ", "
                        Next
                        sql = sql & "[Index]=" & ToNullString(gridList.Item(Row, "Index")) & ","
                        sql = sql & "ChangeCode=" & AddSingleQuote(gridList.Item(Row, "ChangeCode")) & ", "
                        sql = sql & "PriceDay='" & Replace(ThatsNull(gridList.Item(Row, "PriceDay")), "'", "''") & "' "
                        sql = sql & "WHERE Code='" & Replace(ThatsNull(gridList.Item(Row, "Code")), "'", "''") & "';"
                End Select
                ' Runs whichever statement the chosen branch left in sql. For ePref this is the
                ' second of its two statements.
                gclsDbCri.Execute(sql)
                ' The memo is not part of any UPDATE and is stored separately under the row's
                ' Code. gbNeedSave is then raised so other code can tell there are unsaved
                ' changes.
                SaveCriMemo(ThatsNull(gridList.Item(Row, "Code")), ThatsNull(gridList.Item(Row, "Memo")))
                gbNeedSave = True
            End If
        End Using
        ' When Err holds an error here, its description is shown only in staff mode. Err is then
        ' cleared so the error does not stay pending for the caller.
        If Err.Number <> 0 Then
            If gbStaffMode Then MsgBox(Err.Description, MsgBoxStyle.Critical, "LineEditCri")
            Err.Clear()
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Both parameters are passed ByRef but are only read. eKind chooses the source table in
    ''' gclsDbCri and the target table in gclsDbBox.
    ''' </summary>
    Friend Sub ToGomibako(ByRef sCode As String, ByRef eKind As genumCriKind)
        ' Resume Next lets a failed lookup, delete or insert continue with the next statement. The
        ' check at the end sees the error still recorded in Err.
        On Error Resume Next

        Dim sql As String
        Select Case eKind
            Case genumCriKind.eWood, genumCriKind.eWoodKensetu

                ' eWood reads Woody and eWoodKensetu reads Woody_KB. Both are copied into the
                ' Woody table of gclsDbBox.
                If eKind <> genumCriKind.eWoodKensetu Then
                    sql = "SELECT * FROM Woody " & "WHERE [Code]='" & Replace(sCode, "'", "''") & "'"
                Else
                    sql = "SELECT * FROM Woody_KB " & "WHERE [Code]='" & Replace(sCode, "'", "''") & "'"
                End If

                ' Only the first matching row is used. Nothing is copied when the lookup returns
                ' Nothing or no rows.
                Using dT As DataTable = gclsDbCri.DataTable(sql)
                    If Not dT Is Nothing Then
                        If dT.Rows.Count > 0 Then
                            ' Deleting the code first means a repeated call replaces the earlier
                            ' copy instead of adding a second row.
                            gclsDbBox.Execute("DELETE FROM Woody " & "WHERE [Code]='" & Replace(sCode, "'", "''") & "';")
                            ' Source cName, cStand and cUnit fill bName, bStand and bUnit. DelDate
                            ' receives gsPriceDay, while PriceDay keeps the source row's value.
                            gclsDbBox.Execute("INSERT INTO Woody([Code],[HC],[bName],[bStand],[bUnit],[Price1],[Price2],[Price3],[Price4],[Price5],[Price6],[Price7],[Price8],[Price9],[Price10],[Extra1],[Extra2],[DelDate],PriceDay)" &
                                              " VALUES(" & AddSingleQuote(sCode) & "," & ToNullString(dT.Rows(0)("HC")) & "," & AddSingleQuote(dT.Rows(0)("cName")) & "," & AddSingleQuote(dT.Rows(0)("cStand")) & "," & AddSingleQuote(dT.Rows(0)("cUnit")) & "," &
                                              ToNullString(dT.Rows(0)("Price1")) & "," & ToNullString(dT.Rows(0)("Price2")) & "," & ToNullString(dT.Rows(0)("Price3")) & "," & ToNullString(dT.Rows(0)("Price4")) & "," & ToNullString(dT.Rows(0)("Price5")) & "," &
                                              ToNullString(dT.Rows(0)("Price6")) & "," & ToNullString(dT.Rows(0)("Price7")) & "," & ToNullString(dT.Rows(0)("Price8")) & "," & ToNullString(dT.Rows(0)("Price9")) & "," & ToNullString(dT.Rows(0)("Price10")) & "," &
                                              AddSingleQuote(dT.Rows(0)("Extra1")) & "," & AddSingleQuote(dT.Rows(0)("Extra2")) & "," & AddSingleQuote(gsPriceDay) & "," & AddSingleQuote(dT.Rows(0)("PriceDay")) & ");")
                        End If
                    End If
                End Using
            ' eWoodStand copies nothing.
            Case genumCriKind.eWoodStand

            Case Else

                ' eSizaiKensetu reads Cri_KB and every other kind reads Cri. Both are copied into
                ' the Cri table of gclsDbBox.
                If eKind <> genumCriKind.eSizaiKensetu Then
                    sql = "SELECT * FROM Cri " & "WHERE [Code]='" & Replace(sCode, "'", "''") & "'"
                Else
                    sql = "SELECT * FROM Cri_KB " & "WHERE [Code]='" & Replace(sCode, "'", "''") & "'"
                End If

                Using dT As DataTable = gclsDbCri.DataTable(sql)
                    If Not dT Is Nothing Then
                        If dT.Rows.Count > 0 Then
                            gclsDbBox.Execute("DELETE FROM Cri " & "WHERE [Code]='" & Replace(sCode, "'", "''") & "';")
                            ' The mapping matches the Woody copy without HC, Extra1 and Extra2,
                            ' and adds Index and ChangeCode. DelDate again receives gsPriceDay.
                            gclsDbBox.Execute("INSERT INTO Cri([Code],[bName],[bStand],[bUnit],[Price1],[Price2],[Price3],[Price4],[Price5],[Price6],[Price7],[Price8],[Price9],[Price10],[Index],[DelDate],[ChangeCode],[PriceDay])" &
                                              " VALUES(" & AddSingleQuote(sCode) & "," & AddSingleQuote(dT.Rows(0)("cName")) & "," & AddSingleQuote(dT.Rows(0)("cStand")) & "," & AddSingleQuote(dT.Rows(0)("cUnit")) & "," &
                                              ToNullString(dT.Rows(0)("Price1")) & "," & ToNullString(dT.Rows(0)("Price2")) & "," & ToNullString(dT.Rows(0)("Price3")) & "," & ToNullString(dT.Rows(0)("Price4")) & "," & ToNullString(dT.Rows(0)("Price5")) & "," &
                                              ToNullString(dT.Rows(0)("Price6")) & "," & ToNullString(dT.Rows(0)("Price7")) & "," & ToNullString(dT.Rows(0)("Price8")) & "," & ToNullString(dT.Rows(0)("Price9")) & "," & ToNullString(dT.Rows(0)("Price10")) & "," &
                                              ToNullString(dT.Rows(0)("Index")) & "," & AddSingleQuote(gsPriceDay) & "," & AddSingleQuote(dT.Rows(0)("ChangeCode")) & "," & AddSingleQuote(dT.Rows(0)("PriceDay")) & ");")
                        End If
                    End If
                End Using
        End Select
        ' Reports the last error recorded under Resume Next, only in staff mode, and then clears
        ' it.
        If Err.Number <> 0 Then
            If gbStaffMode Then MsgBox(Err.Description, MsgBoxStyle.Critical, "ToGomibako")
            Err.Clear()
        End If
    End Sub

End Class
