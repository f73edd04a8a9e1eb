' Fills the gridList grid with rows from the wood price tables and maps a criteria kind to its
' table name. LoadWood reads Woody or Woody_KB, chosen by geCriKind, for one code prefix and name.
' LoadWoodSub reads WoodySub for a seven-character middle ID. Both clear the grid to its fixed
' rows and size it to the results plus one spare row. They copy result columns by position into
' named grid columns, apply GetRowFilter and RowForeColor to each row, renumber with
' GridRowNumber, then select a row. Errors are suppressed and shown only in staff mode.
Option Strict Off
Option Explicit On

Imports C1.Win.C1FlexGrid
Imports LpHandleDao

Partial Friend Class formTop
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' An lBigID of zero skips the query and leaves the grid with exactly two rows.
    ''' </summary>
    Private Sub LoadWood(ByVal lBigID As Integer, ByVal sName As String)
        On Error Resume Next
        Dim sSQL As String
        Dim i As Integer
        Dim lGrp As Integer

        With gridList
            .BeginUpdate()
            lGrp = 0
            ' Drops all data rows but keeps the fixed header rows, so a failed query leaves no
            ' stale rows.
            .Rows.Count = .Rows.Fixed

            If lBigID <> 0 Then
                .Rows.Count = .Rows.Fixed + 1
                If (geCriKind = genumCriKind.eWoodKensetu) Then
                    sSQL = "SELECT * FROM Woody_KB "
                Else
                    sSQL = "SELECT * FROM Woody "
                End If
                ' Matches codes by the length of the ID's decimal text, so lBigID 12 gives
                ' LEFT([CODE],2)='12'. Quotes in sName are doubled before it goes into the SQL.
                sSQL = sSQL & _
                       "WHERE LEFT([CODE]," & Len(CStr(lBigID)) & ")='" & lBigID & "' " & _
                       "AND cName='" & Replace(sName, "'", "''") & "' " & _
                       "ORDER BY [cName],[HC],[Code];"
                Using aDT As DataTable = gclsDbCri.DataTable(sSQL)
                    ' Keeps one spare row after the data. With one fixed row and three results,
                    ' the count is 5: rows 1 to 3 hold data and row 4 stays empty.
                    .Rows.Count = .Rows.Fixed + 1 + aDT.Rows.Count
                    If Not (aDT Is Nothing) Then


                        If (0 < aDT.Rows.Count) Then

                            lGrp = .Rows.Fixed
                            For i = 0 To aDT.Rows.Count - 1
                                ' Reads by column position from SELECT *, so this depends on the
                                ' table's column order: code, HC, name, standard, unit, ten
                                ' prices, two extras, price day.
                                .Item(lGrp, "Code") = ThatsNull(aDT.Rows(i).Item(0))
                                .Item(lGrp, "HC") = ThatsNull(aDT.Rows(i).Item(1))
                                .Item(lGrp, "HCDisplay") = GetPlantHCNum2Word(ThatsNull(aDT.Rows(i).Item(1)))
                                .Item(lGrp, "cName") = ThatsNull(aDT.Rows(i).Item(2))
                                .Item(lGrp, "cStand") = ThatsNull(aDT.Rows(i).Item(3))
                                .Item(lGrp, "cUnit") = ThatsNull(aDT.Rows(i).Item(4))
                                ' Price columns 5 to 14 are formatted with FormatNumComma, not
                                ' ThatsNull.
                                .Item(lGrp, "Price1") = FormatNumComma(aDT.Rows(i).Item(5))
                                .Item(lGrp, "Price2") = FormatNumComma(aDT.Rows(i).Item(6))
                                .Item(lGrp, "Price3") = FormatNumComma(aDT.Rows(i).Item(7))
                                .Item(lGrp, "Price4") = FormatNumComma(aDT.Rows(i).Item(8))
                                .Item(lGrp, "Price5") = FormatNumComma(aDT.Rows(i).Item(9))
                                .Item(lGrp, "Price6") = FormatNumComma(aDT.Rows(i).Item(10))
                                .Item(lGrp, "Price7") = FormatNumComma(aDT.Rows(i).Item(11))
                                .Item(lGrp, "Price8") = FormatNumComma(aDT.Rows(i).Item(12))
                                .Item(lGrp, "Price9") = FormatNumComma(aDT.Rows(i).Item(13))
                                .Item(lGrp, "Price10") = FormatNumComma(aDT.Rows(i).Item(14))

                                .Item(lGrp, "Extra1") = ThatsNull(aDT.Rows(i).Item(15))
                                .Item(lGrp, "Extra2") = ThatsNull(aDT.Rows(i).Item(16))
                                .Item(lGrp, "Priceday") = ThatsNull(aDT.Rows(i).Item(17))
                                .Item(lGrp, "Memo") = GetCriMemo(ThatsNull(aDT.Rows(i).Item(0)))

                                ' Visibility is decided only after every cell of the row is
                                ' filled, so GetRowFilter can test this row's values.
                                .Rows(lGrp).Visible = GetRowFilter(lGrp)
                                Call RowForeColor(lGrp)
                                lGrp = lGrp + 1
                            Next
                        End If
                    End If

                End Using
            Else
                .Rows.Count = 2
            End If
            ' For the Woody_KB kind, the last row is hidden. This is the spare row after the data,
            ' or the second row when lBigID is zero.
            If (geCriKind = genumCriKind.eWoodKensetu) Then
                .Rows(.Rows.Count - 1).Visible = False
            End If
            Call GridRowNumber()
            ' Selects the first visible row from row 1 on. If every row is hidden, the current row
            ' is left unchanged.
            For i = 1 To .Rows.Count - 1
                If .Rows(i).Visible = True Then .Row = i : Exit For
            Next
            .EndUpdate()
        End With

        ' Because of On Error Resume Next, a failing step does not stop the load. Only the last
        ' error is reported, and only in staff mode.
        If Err.Number <> 0 Then
            If gbStaffMode Then MsgBox(Err.Description, MsgBoxStyle.Critical, "LoadWood")
            Err.Clear()
        End If

    End Sub

    Private Sub LoadWoodSub(ByRef sMiddleID As String)
        On Error Resume Next
        Dim sSQL As String
        Dim i As Integer
        Dim lGrp As Integer

        With gridList
            .BeginUpdate()
            lGrp = 0
            .Rows.Count = .Rows.Fixed

            ' Takes codes whose first seven characters equal sMiddleID and whose last four
            ' characters are not 0000, ordered by HC.
            sSQL = "SELECT * FROM WoodySub " & _
                   "WHERE LEFT([CODE],7)='" & Replace(sMiddleID, "'", "''") & "' " & _
                   "AND RIGHT([CODE],4)<>'0000' " & _
                   "ORDER BY [HC];"
            Using aDT As DataTable = gclsDbCri.DataTable(sSQL)
                .Rows.Count = .Rows.Fixed + 1 + aDT.Rows.Count

                If Not (aDT Is Nothing) Then


                    If (0 < aDT.Rows.Count) Then
                        lGrp = .Rows.Fixed
                        For i = 0 To aDT.Rows.Count - 1
                            .Item(lGrp, "Code") = ThatsNull(aDT.Rows(i).Item(0))
                            .Item(lGrp, "HC") = ThatsNull(aDT.Rows(i).Item(1))
                            ' HCDisplay comes from the HC cell just written, not from the result
                            ' row.
                            .Item(lGrp, "HCDisplay") = GetPlantHCNum2Word(ThatsNull(.Item(lGrp, "HC")))
                            .Item(lGrp, "cName") = ThatsNull(aDT.Rows(i).Item(2))
                            .Item(lGrp, "cStand") = ThatsNull(aDT.Rows(i).Item(3))
                            .Item(lGrp, "cUnit") = ThatsNull(aDT.Rows(i).Item(4))
                            .Item(lGrp, "PriceDay") = ThatsNull(aDT.Rows(i).Item(5))
                            .Item(lGrp, "Memo") = GetCriMemo(ThatsNull(aDT.Rows(i).Item(0)))

                            .Rows(lGrp).Visible = GetRowFilter(lGrp)
                            Call RowForeColor(lGrp)
                            lGrp = lGrp + 1
                        Next
                    End If
                End If
            End Using

            Call GridRowNumber()
            ' Selects the first data row even when GetRowFilter has hidden it.
            .Row = .Rows.Fixed
            .EndUpdate()
        End With

        If Err.Number <> 0 Then
            If gbStaffMode Then MsgBox(Err.Description, MsgBoxStyle.Critical, "LoadWoodSub")
            Err.Clear()
        End If

    End Sub

    ''' <summary>
    ''' Returns the same table names the loaders query. Any kind not listed, such as a value outside
    ''' these cases, falls to "Cri".
    ''' </summary>
    Friend Function GetTableName(ByRef eKind As genumCriKind) As String
        On Error Resume Next

        Select Case eKind
            Case genumCriKind.eWood
                GetTableName = "Woody"
            Case genumCriKind.eWoodKensetu
                GetTableName = "Woody_KB"
            Case genumCriKind.eWoodStand
                GetTableName = "WoodySub"
            Case genumCriKind.ePref
                GetTableName = "Cri_Base"
            Case genumCriKind.eSizaiKensetu
                GetTableName = "Cri_KB"
            Case Else
                GetTableName = "Cri"
        End Select

        If Err.Number <> 0 Then
            Err.Clear()
        End If

    End Function
End Class
