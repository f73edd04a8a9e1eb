' Handles the price-list filter check boxes and the reloading of the group and list grids on the
' form. A check box change updates the bit mask mnFilter and re-evaluates each list row through
' GetRowFilter. RefreshList picks a loader by geCriKind, keyed from the selected row of
' gridGroup1, gridGroup2 or gridGroup3, then restores the old position or seeks a code in
' gridList. The loaders clear their grid to its fixed rows, fill it from a DataTable and select a
' first row, raising mbNoneRowColChange around that move. Every routine runs under On Error Resume
' Next and shows the last error only when gbStaffMode is set.
Option Strict Off
Option Explicit On

Imports EldeBex.CriMaster2023.mdlGlobalDeclarations
Imports EldeBex.CriMaster2023.mdlProc
Imports EldeBex.CriMaster2023.mdlMain
Imports EldeBex.CriMaster2023.mdlGrid
Imports C1.Win.C1FlexGrid
Imports EldeBex.CriMaster2023.mdlFile

Partial Friend Class formTop
    Inherits System.Windows.Forms.Form

    '-------------------------------------------------------------------------------
    '   単価Filter
    '-------------------------------------------------------------------------------

    Private Sub chkFilter_CheckStateChanged(ByVal sender As Object, ByVal eventArgs As System.EventArgs) Handles chkFilter3Ken.CheckStateChanged, chkFilter2User.CheckStateChanged, chkFilter1Land.CheckStateChanged, chkFilter0Stan.CheckStateChanged
        ' A failing statement is skipped and execution goes on, so the block at NextLine sees only
        ' the error still set when the routine ends.
        On Error Resume Next

        Dim i As Integer
        Dim arChk(3) As CheckBox

        arChk(0) = chkFilter0Stan
        arChk(1) = chkFilter1Land
        arChk(2) = chkFilter2User
        arChk(3) = chkFilter3Ken

        ' The sender is matched by comparing hash codes with each of the four boxes; if none
        ' matches, i keeps its default 0.
        Select Case sender.GetHashCode
            Case chkFilter0Stan.GetHashCode
                i = 0
            Case chkFilter1Land.GetHashCode
                i = 1
            Case chkFilter2User.GetHashCode
                i = 2
            Case chkFilter3Ken.GetHashCode
                i = 3
        End Select

        ' Bit i of mnFilter mirrors box i: checking chkFilter2User (i = 2) ORs in 4, and
        ' unchecking it clears that bit with And Not 4; CInt is needed because ^ yields a Double.
        If arChk(i).CheckState = CheckState.Checked Then
            '-----------------------------------------------------------------------
            mnFilter = (mnFilter Or CInt(2 ^ i))
        Else
            '-----------------------------------------------------------------------
            mnFilter = (mnFilter And Not CInt(2 ^ i))
        End If

        ' Package lists are not re-filtered here; only the mask is updated.
        If geCriKind <> genumCriKind.ePack Then
            Me.Cursor = Cursors.WaitCursor
            With gridList
                Dim ri As Integer

                .BeginUpdate()
                ' The loop stops at Count - 2, which leaves out the extra trailing row that
                ' LoadCri appends after the data rows.
                For ri = .Rows.Fixed To .Rows.Count - 2
                    '--------------------------------------------------------------------------------
                    .Rows(ri).Visible = GetRowFilter(ri)
                Next ri
                ' GridRowNumber runs after the visibility changes and before EndUpdate, so the
                ' grid is redrawn once with the new rows.
                GridRowNumber()
                .EndUpdate()
            End With
            Me.Cursor = Cursors.Default
        End If
NextLine:
        ' NextLine is reached by normal flow; any error left by the statements above is shown in
        ' staff mode and then cleared.
        If Err.Number Then
            If gbStaffMode Then MsgBox(Err.Description, MsgBoxStyle.Critical, "chkFilter_Click")
            Err.Clear()
        End If
    End Sub


    '-------------------------------------------------------------------------------
    '   一覧表を再取込する
    '-------------------------------------------------------------------------------
    Friend Sub RefreshList(Optional ByRef sCode As String = "", _
                           Optional ByRef bKeepNowPos As Boolean = False)
        On Error Resume Next

        Dim arTmp As String
        Dim i As Integer
        Dim iTopRow As Integer
        Dim iRow As Integer
        Dim iCol As Integer

        ' Scroll top, row and column are saved before the loader below clears and refills
        ' gridList.
        If bKeepNowPos Then
            iTopRow = gridList.TopRow
            iRow = gridList.Row
            iCol = gridList.Col
        End If

        ' The loader and its keys depend on the kind: wood kinds pass gridGroup1 column 0 as an
        ' integer and the name in gridGroup2 column 1, prefecture passes three gridGroup3 columns,
        ' and the default passes gridGroup3 columns 1 and 2 as the start and end codes of LoadCri.
        Select Case geCriKind
            Case genumCriKind.eWood, genumCriKind.eWoodKensetu
                i = ThatsNullInt(gridGroup1(gridGroup1.Row, 0))
                LoadWood(i, ThatsNull(gridGroup2(gridGroup2.Row, 1)))
            Case genumCriKind.eWoodStand
                arTmp = ThatsNull(gridGroup1(gridGroup1.Row, 0))
                LoadWoodSub(arTmp)
            Case genumCriKind.ePref
                LoadCriBase(CInt(gridGroup3(gridGroup3.Row, 0)), _
                            CInt(gridGroup3(gridGroup3.Row, 1)), _
                            ThatsNull(gridGroup3(gridGroup3.Row, 2)))
            Case genumCriKind.ePack
                LoadCriPackage(ThatsNull(gridGroup1(gridGroup1.Row, 0)))
            Case Else
                arTmp = ThatsNull(gridGroup3(gridGroup3.Row, 1))
                Dim arTmp2 As String
                arTmp2 = ThatsNull(gridGroup3(gridGroup3.Row, 2))
                LoadCri(arTmp, arTmp2)
        End Select

        With gridList
            ' The saved row is restored only if it still exists: if row 40 was current and the
            ' reload gives 30 rows, only Col and TopRow are set back.
            If bKeepNowPos Then
                .Col = iCol
                .TopRow = iTopRow
                If .Rows.Count > .Rows.Fixed Then
                    If iRow <= .Rows.Count - 1 Then
                        .Row = iRow
                        .ShowCell(iRow, .Col)
                    End If
                End If
            Else
                ' Without a kept position, the first row whose Code equals sCode is selected and
                ' scrolled into view at the cName column; the last row is not searched.
                If Len(sCode) > 0 Then
                    For i = .Rows.Fixed To .Rows.Count - 2
                        If ThatsNull(.Item(i, "Code")) = sCode Then
                            .Row = i
                            .ShowCell(i, .Cols("cName").Index)
                            Exit For
                        End If
                    Next
                End If
            End If
        End With
        '------------------------------------------------------------------------

NextLine:
        If Err.Number Then
            If gbStaffMode Then MsgBox(Err.Description, MsgBoxStyle.Critical, "RefreshList")
            Err.Clear()
        End If
    End Sub

    '-------------------------------------------------------------------------------
    '   全て再取込する
    '   　改訂でデータの追加を行う時の為に作成する.
    '-------------------------------------------------------------------------------
    Friend Sub RefreshAll()
        On Error Resume Next

        ' These checks run before the labels below, which read gbExistCriKensetu and
        ' gbExistExterior.
        Call CheckExistCriBase()
        Call CheckExistCriKensetu()
        Call InitGridList()

        With gridGroup0
            Dim i As Integer
            ' The top cell shows the title followed by the database directory in brackets.
            .Item(1, 1) = gsOyaTitle & "(" & gsMdbDir & ")"

            ' Each row of gridGroup0 carries its genumCriKind in UserData; memo rows need nothing.
            For i = .Rows.Fixed To .Rows.Count - 1
                Select Case CType(ThatsNullInt(.Rows(i).UserData), genumCriKind)
                    Case genumCriKind.eMemo
                    Case genumCriKind.eRoumu, genumCriKind.eUser
                        ' Row goes to 0 with mbNoneRowColChange set and then to i with the flag
                        ' cleared, so the assignment of i is a real change even when i was already
                        ' current; with several such rows the last one stays selected.
                        mbNoneRowColChange = True
                        .Row = 0
                        mbNoneRowColChange = False
                        .Row = i
                    Case genumCriKind.eSizaiSekisan
                        If gbExistCriKensetu = False Then
                            .Item(i, 1) = "材料単価"
                        Else
                            .Item(i, 1) = "材料単価 - 積算資料"
                        End If
                    Case genumCriKind.eWood
                        If gbExistCriKensetu Then
                            .Item(i, 1) = "樹木単価 - 積算資料"
                        Else
                            .Item(i, 1) = "樹木単価"
                        End If
                    Case genumCriKind.eExt
                        ' When no exterior data exists, the row is hidden both by zero height and
                        ' by Visible = False.
                        If gbExistExterior Then
                            gridGroup0.Rows(i).Height = .Rows.DefaultSize
                            .Rows(i).Visible = True
                        Else
                            gridGroup0.Rows(i).Height = 0
                            .Rows(i).Visible = False
                        End If
                End Select
            Next
        End With
NextLine:
        If Err.Number Then
            If gbStaffMode Then MsgBox(Err.Description, MsgBoxStyle.Critical, "RefreshAll")
            Err.Clear()
        End If
    End Sub
    '-------------------------------------------------------------------------------
    '
    '-------------------------------------------------------------------------------
    Private Sub LoadWoodBig()
        On Error Resume Next

        Dim k As Integer
        With gridGroup1
            Dim ri As Integer

            .BeginUpdate()
            ' Setting Count to Fixed drops all data rows before the reload.
            .Rows.Count = .Rows.Fixed


            ' Column 0 receives the ID and column 1 the BigIndex of each Woody_Index row, in ID
            ' order.
            Dim dt As DataTable = gclsDbCri.DataTable("SELECT * FROM Woody_Index ORDER BY [ID];")

            'Try
                If Not dt Is Nothing Then
                    If 0 < dt.Rows.Count Then
                        ' The grid is grown once by the row count, and then rows are filled from
                        ' Fixed upward.
                        .Rows.Count = .Rows.Count + dt.Rows.Count
                        ri = .Rows.Fixed
                        For k = 0 To dt.Rows.Count - 1
                            .Item(ri, 0) = dt.Rows(k)("ID")
                            .Item(ri, 1) = ThatsNull(dt.Rows(k)("BigIndex"))
                            ri += 1
                        Next
                    End If
                End If
            'Finally
                If dt IsNot Nothing Then dt.Dispose()
            'End Try

            If .Rows.Fixed < .Rows.Count Then
                ' The first data row is selected with mbNoneRowColChange raised around the
                ' assignment.
                mbNoneRowColChange = True
                .Row = .Rows.Fixed
                mbNoneRowColChange = False
            End If

            ' In staff mode every row of gridGroup3 is made visible, not those of gridGroup1.
            If gbStaffMode Then SetGridAllRowVisible(gridGroup3, True)

            .EndUpdate()
        End With

NextLine:
        If Err.Number Then
            If gbStaffMode Then MsgBox(Err.Description, MsgBoxStyle.Critical, "LoadWoodBig")
            Err.Clear()
        End If
    End Sub
    '-------------------------------------------------------------------------------
    '
    '-------------------------------------------------------------------------------
    Private Sub LoadCri(ByRef sStrtCode As String, _
                        ByRef sEndCode As String)
        On Error Resume Next
        Dim i As Integer
        Dim ii As Integer
        With gridList
            Dim k As Integer
            Dim ri As Integer
            Dim sql As String

            .BeginUpdate()
            .Rows.Count = .Rows.Fixed

            ' With both codes empty, no query runs and the list holds one empty row.
            If Len(sStrtCode) + Len(sEndCode) = 0 Then
                .Rows.Count = .Rows.Count + 1

            Else
                ii = 0
                ' Cri is read unless the kind is eSizaiKensetu, which uses Cri_KB; outside staff
                ' mode, rows with an 11-character code whose cStand contains '⇒' are left out;
                ' quotes in the codes are doubled.
                If geCriKind <> genumCriKind.eSizaiKensetu Then
                    If gbStaffMode Then
                        sql = "SELECT * FROM Cri " & _
                              "WHERE [Code] >= '" & Replace(sStrtCode, "'", "''") & "' " & _
                              "AND [Code] < '" & Replace(sEndCode, "'", "''") & "' " & _
                              "ORDER BY [Index],[Code];"
                    Else
                        sql = "SELECT * FROM Cri " & _
                              "WHERE [Code] >= '" & Replace(sStrtCode, "'", "''") & "' " & _
                              "AND [Code] < '" & Replace(sEndCode, "'", "''") & "' " & _
                              "AND (ISNULL([cStand]) OR " & _
                              "NOT(LEN([Code])=11 AND INSTR([cStand],'⇒')>0)) " & _
                              "ORDER BY [Index],[Code];"
                    End If

                    ' For Cri only, rows with an 11-character code and '⇒' in cStand get their
                    ' Index set to Null in the database; outside staff mode the query already
                    ' excludes them, so the loop finds none.
                    Using dt As DataTable = gclsDbCri.DataTable(sql)
                        If dt IsNot Nothing AndAlso 0 < dt.Rows.Count Then
                            For i = 0 To dt.Rows.Count - 1
                                If Len(ThatsNull(dt.Rows(i)("Code"))) = 11 And InStr(ThatsNull(dt.Rows(i)("cStand")), "⇒") > 0 Then
                                    gclsDbCri.Execute("UPDATE Cri SET [Index]=Null " & _
                                             "WHERE Code='" & Replace(ThatsNull(dt.Rows(i)("Code")), "'", "''") & "'")
                                End If
                            Next
                        End If
                    End Using
                Else
                    If gbStaffMode Then
                        sql = "SELECT * FROM Cri_KB " & _
                              "WHERE [Code] >= '" & Replace(sStrtCode, "'", "''") & "' " & _
                              "AND [Code] < '" & Replace(sEndCode, "'", "''") & "' " & _
                              "ORDER BY [Index],[Code];"
                    Else
                        sql = "SELECT * FROM Cri_KB " & _
                              "WHERE [Code] >= '" & Replace(sStrtCode, "'", "''") & "' " & _
                              "AND [Code] < '" & Replace(sEndCode, "'", "''") & "' " & _
                              "AND (ISNULL([cStand]) OR " & _
                              "NOT(LEN([Code])=11 AND INSTR([cStand],'⇒')>0)) " & _
                              "ORDER BY [Index],[Code];"
                    End If
                End If


                ' The query runs again after those updates, so the nulled Index values take part
                ' in the ORDER BY.
                Using dt As DataTable = gclsDbCri.DataTable(sql)
                    If dt IsNot Nothing AndAlso 0 < dt.Rows.Count Then
                        ' One row beyond the data is added, which is the trailing row that the
                        ' filter loops skip.
                        .Rows.Count = .Rows.Fixed + dt.Rows.Count + 1
                        ri = .Rows.Fixed
                        For k = 0 To dt.Rows.Count - 1
                            ' Fields are read by position: 0 Code, 1 name, 2 standard, 3 unit, 4
                            ' to 13 the prices (Price1 is column 3 + 1 = 4), 14 Index, 15
                            ' ChangeCode, and 16 PriceDay when that column exists.
                            .Item(ri, "Code") = ThatsNull(dt.Rows(k)(0))
                            .Item(ri, "Index") = ThatsNull(dt.Rows(k)(14))
                            .Item(ri, "cName") = ThatsNull(dt.Rows(k)(1))
                            .Item(ri, "cStand") = ThatsNull(dt.Rows(k)(2))
                            .Item(ri, "cUnit") = ThatsNull(dt.Rows(k)(3))
                            ' Prices are filled only for codes whose length is not 14.
                            If Len(ThatsNull(dt.Rows(k)(0))) <> 14 Then
                                For i = 1 To 10
                                    .Item(ri, "Price" & i) = FormatNumComma(dt.Rows(k)(3 + i))
                                Next
                            End If
                            .Item(ri, "ChangeCode") = ThatsNull(dt.Rows(k)(15))
                            If dt.Columns.Count - 1 >= 16 Then .Item(ri, "PriceDay") = ThatsNull(dt.Rows(k)(16))
                            .Item(ri, "Memo") = GetCriMemo(ThatsNull(dt.Rows(k)(0)))

                            ' Each row's visibility is set from the current filter as it is
                            ' filled, before the colour is applied.
                            .Rows(ri).Visible = GetRowFilter(ri)
                            RowForeColor(ri)
                            ri += 1
                        Next
                        SetIndexUser()
                    Else
                        .Rows.Count = .Rows.Count + 1
                    End If
                End Using
            End If

            ' For eSizaiKensetu the last row, the trailing extra or the single empty one, is
            ' hidden.
            If geCriKind = genumCriKind.eSizaiKensetu Then
                .Rows(.Rows.Count - 1).Visible = False
            End If

            Call GridRowNumber()
            ' Starting at row 1, the first visible row becomes the current row.
            For i = 1 To .Rows.Count - 1
                If .Rows(i).Visible Then
                    .Row = i
                    Exit For
                End If
            Next

            .EndUpdate()
        End With

NextLine:
        If Err.Number Then
            If gbStaffMode Then MsgBox(Err.Description, MsgBoxStyle.Critical, "LoadCri")
            Err.Clear()
        End If
    End Sub
    '-------------------------------------------------------------------------------
    '   樹木中分類を読み込む
    '-------------------------------------------------------------------------------
    Private Sub LoadWoodMiddle(ByVal lBigID As Integer)
        On Error Resume Next
        Dim sql As String

        With gridGroup2
            ' A non-positive big ID only clears the grid to its fixed rows.
            If 0 < lBigID Then
                .BeginUpdate()
                .Rows.Count = .Rows.Fixed

                If geCriKind <> genumCriKind.eWoodKensetu Then
                    sql = "SELECT DISTINCT cName FROM Woody "
                Else
                    sql = "SELECT DISTINCT cName FROM Woody_KB "
                End If

                ' The ID is matched as a code prefix: lBigID 12 gives LEFT([CODE],2)='12'.
                sql = sql & "WHERE LEFT([CODE]," & Len(CStr(lBigID)) & ")='" & lBigID & "' "

                ' Codes of 14 characters are included only while chkFilter3Ken is checked.
                If chkFilter3Ken.CheckState <> CheckState.Checked Then
                    sql = sql & "AND LEN([CODE])<>14 "
                End If
                sql = sql & "ORDER BY [cName];"

                Using dt As DataTable = gclsDbCri.DataTable(sql)
                    If dt IsNot Nothing Then
                        If 0 < dt.Rows.Count Then
                            .Rows.Count = .Rows.Count + dt.Rows.Count
                            Dim i As Integer = .Rows.Fixed
                            For j As Integer = 0 To dt.Rows.Count - 1
                                ' Each row keeps the big ID in column 0 and one distinct name in
                                ' column 1, the column that RefreshList reads from gridGroup2.
                                .Item(i, 0) = lBigID
                                .Item(i, 1) = ThatsNull(dt.Rows(j)("cName"))
                                i += 1
                            Next
                        End If
                    End If
                End Using

                .EndUpdate()

                ' The first row is selected after EndUpdate, with mbNoneRowColChange raised around
                ' the move.
                If .Rows.Fixed < .Rows.Count Then
                    mbNoneRowColChange = True
                    .Row = .Rows.Fixed
                    mbNoneRowColChange = False
                End If
            Else
                .Rows.Count = .Rows.Fixed
            End If

            ' As in LoadWoodBig, staff mode makes every gridGroup3 row visible, whichever branch
            ' ran.
            If gbStaffMode Then SetGridAllRowVisible(gridGroup3, True)

        End With
        '------------------------------------------------------------------------
NextLine:
        If Err.Number Then
            If gbStaffMode Then MsgBox(Err.Description, MsgBoxStyle.Critical, "LoadWoodMiddle")
            Err.Clear()
        End If
    End Sub

End Class
