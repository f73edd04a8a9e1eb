' Builds three C1FlexGrid layouts on the expense-calculation form from records that gclsDbExp
' returns for the current mode meExpTemp. Each routine first sets the grid's columns by name. It
' then queries a table filtered by [Big] = meExpTemp and a [Mdl] value or range, and adds or fills
' one grid row per record with zeroed amount cells. Finally it applies alignment, colours and row
' heights through shared SetGrid helpers. GridRitu0 is laid out by both DispInitGridRituKenchiku
' and DispInitGridRitu with Index 0, so whichever runs last decides its columns. Runtime errors
' jump to ErrorHandle, skip the remaining styling and are cleared, which can leave a grid partly
' built.
Partial Class FormExpCalc
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills GridAnything with the expense items stored under [Mdl] 45. The record whose Sml is -1
    ''' becomes the caption and tooltip of GroupAnything instead of a grid row.
    ''' </summary>
    Private Sub DispInitGridAnything()

        On Error GoTo ErrorHandle

        With GridAnything
            ' There is no header row, so items start at row 0. Sml and Value are fixed, zero-width
            ' data columns, and ToolTip is hidden as well.
            .Rows.Count = 0
            .Rows.Fixed = 0
            .Cols.Count = 5
            .Cols.Fixed = 2
            .Styles.Normal.Border.Style = C1.Win.C1FlexGrid.BorderStyleEnum.None
            .Cols(0).Name = "Sml"
            .Cols("Sml").Width = 0
            .Cols(1).Name = "Value"
            .Cols("Value").Width = 0
            .Cols(2).Name = "Opt"
            .Cols("Opt").Width = 20
            .Cols(3).Name = "Name"
            .Cols("Name").Width = 1
            .Cols(4).Name = "ToolTip"
            .Cols("ToolTip").Width = 0
        End With

        Dim lMdl As Integer = 45

        Dim sSQL As String
        sSQL = "SELECT Sml, 経費Name, 経費ToolTip FROM Expenses " _
            & "WHERE [Big] = " & meExpTemp _
            & " And [Mdl] = " & lMdl & " " _
            & "ORDER BY [ID] ;"

        Dim ds As DataTable = gclsDbExp.DataTable(sSQL)
        ' A Nothing or empty result leaves the grid without rows and leaves GroupAnything
        ' unchanged.
        If Not ds Is Nothing AndAlso ds.Rows.Count > 0 Then

            For i As Integer = 0 To ds.Rows.Count - 1

                Dim dSml As Decimal = ThatsNullNum(ds.Rows(i)("Sml"))

                ' Sml acts as a role marker: -1 is the group header record, values from 1 to 98
                ' become grid rows, and any other value, such as 0 or 99, is skipped.
                If dSml = -1 Then

                    GroupAnything.Text = ThatsNull(ds.Rows(i)("経費Name"))
                    ToolTip1.SetToolTip(GroupAnything, ThatsNull(ds.Rows(i)("経費ToolTip")))
                    ' GroupAnything is only made visible here; nothing in this routine hides it
                    ' when no header record exists.
                    GroupAnything.Visible = True

                ElseIf dSml >= 1 AndAlso dSml <= 98 Then

                    With GridAnything
                        .Rows.Count += 1
                        .SetData(.Rows.Count - 1, .Cols("Sml").Index, ThatsNullNum(ds.Rows(i)("Sml")))
                        ' Every item starts with a Value of 0.
                        .SetData(.Rows.Count - 1, .Cols("Value").Index, 0)
                        .SetData(.Rows.Count - 1, "Name", ThatsNull(ds.Rows(i)("経費Name")))
                        .SetData(.Rows.Count - 1, .Cols("ToolTip").Index, ThatsNull(ds.Rows(i)("経費ToolTip")))
                    End With

                End If

            Next

        End If

        ' With Rows.Fixed = 0 this needs Rows.Count >= 1, so image alignment and SetGridOpt run
        ' whenever at least one item was added.
        If GridAnything.Rows.Count > GridAnything.Rows.Fixed Then
            SetGridImageAlign(GridAnything, GridAnything.Rows.Fixed, GridAnything.Cols("Opt").Index, GridAnything.Rows.Count - 1, GridAnything.Cols("Opt").Index, C1.Win.C1FlexGrid.ImageAlignEnum.CenterCenter)
            SetGridOpt(GridAnything, 0)
        End If

        ' This runs even when no items were loaded.
        SetGridAllColTextAlign(GridAnything.Cols, C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter)

' Control reaches this label both by falling through after normal completion and on any runtime
' error. Err.Number is non-zero only in the error case, and clearing it means the caller never
' sees the exception.
ErrorHandle:

        If Err.Number <> 0 Then
            Err.Clear()
        End If

    End Sub

    ''' <summary>
    ''' Builds GridRitu0 as a two-sided breakdown that shares rows: direct construction cost items
    ''' with [Mdl] 150 to 153 go on the left (Name1/Total1), and deduction items with [Mdl] 160 to
    ''' 163 go on the right (Name2/Total2).
    ''' </summary>
    Private Sub DispInitGridRituKenchiku()

        On Error GoTo ErrorHandle

        GroupRitu0.Text = " 直接工事費 の 内訳入力 "
        GroupKouki.Visible = True

        With GridRitu0
            .Rows.Count = 1
            .Rows.Fixed = 1
            .Cols.Count = 10
            .Cols.Fixed = 2
            ' Total2 is the last column, so ExtendLastCol stretches it to fill the grid; Total1
            ' keeps its width of 1.
            .ExtendLastCol = True
            .Styles.Normal.Border.Style = C1.Win.C1FlexGrid.BorderStyleEnum.Flat
            .BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.Light3D
            .ScrollBars = ScrollBars.None
            .Cols(0).Name = "Kind"
            .SetData(0, "Kind", "Kind")
            .Cols("Kind").Width = 0
            .Cols(1).Name = "Fix"
            .SetData(0, "Fix", "見 積 書")
            .Cols("Fix").Width = 0
            .Cols(2).Name = "Mdl1"
            .SetData(0, "Mdl1", "Mdl1")
            .Cols("Mdl1").Width = 0
            .Cols(3).Name = "Result1"
            .SetData(0, "Result1", "Result1")
            .Cols("Result1").Width = 0
            .Cols(4).Name = "Name1"
            .SetData(0, "Name1", "直接工事費 項目")
            .Cols("Name1").Width = 186
            .Cols(5).Name = "Total1"
            ' Total1 gets the same header text as Name1, and Total2 the same as Name2. The free
            ' row merging set at the end therefore joins each pair into one header spanning both
            ' columns.
            .SetData(0, "Total1", "直接工事費 項目")
            .Cols("Total1").Width = 1
            .Cols(6).Name = "Mdl2"
            .SetData(0, "Mdl2", "Mdl2")
            .Cols("Mdl2").Width = 0
            .Cols(7).Name = "Result2"
            .SetData(0, "Result2", "Result2")
            .Cols("Result2").Width = 0
            .Cols(8).Name = "Name2"
            .SetData(0, "Name2", "控 除 項 目")
            .Cols("Name2").Width = 186
            .Cols(9).Name = "Total2"
            .SetData(0, "Total2", "控 除 項 目")
            .Cols("Total2").Width = 1
        End With

        Dim sSQL As String
        Dim ds As DataTable

        ' kRow is the next row for the right-hand list and moves independently of the rows that
        ' left-hand records append.
        Dim kRow As Integer = GridRitu0.Rows.Fixed

        ' Ordering by Kind, then Mdl, keeps each Kind's rows together, so the Fix titles can merge
        ' vertically and whole Kind groups can be hidden further down.
        sSQL = "SELECT * FROM ExpOption " _
            & "WHERE [Big] = " & meExpTemp _
            & " And [Mdl] BetWeen 150 And 169 " _
            & "ORDER BY [Kind], [Mdl] ;"

        ds = gclsDbExp.DataTable(sSQL)
        If Not ds Is Nothing AndAlso ds.Rows.Count > 0 Then

            For i As Integer = 0 To ds.Rows.Count - 1

                Dim lMdl As Integer = ThatsNullInt(ds.Rows(i)("Mdl"))

                If 150 <= lMdl AndAlso lMdl <= 153 Then

                    With GridRitu0

                        .Rows.Count += 1
                        .SetData(.Rows.Count - 1, .Cols("Mdl1").Index, ThatsNullNum(ds.Rows(i)("Mdl")))
                        .SetData(.Rows.Count - 1, .Cols("Name1").Index, ThatsNull(ds.Rows(i)("Comment")))
                        .SetData(.Rows.Count - 1, .Cols("Total1").Index, 0)
                        .SetData(.Rows.Count - 1, .Cols("Result1").Index, ThatsNullNum(ds.Rows(i)("Result")))               '実行するかどうか
                        .SetData(.Rows.Count - 1, .Cols("Kind").Index, ThatsNullNum(ds.Rows(i)("Kind")))

                        ' Fix shows the title for the row's Kind: 0, 2 and 3 map to gsMitTitle1,
                        ' gsMitTitle3 and gsMitTitle4, and any other Kind leaves Fix empty.
                        Select Case ThatsNullInt(.GetData(.Rows.Count - 1, "Kind"))
                            Case 0 : .SetData(.Rows.Count - 1, "Fix", gsMitTitle1)
                            Case 2 : .SetData(.Rows.Count - 1, "Fix", gsMitTitle3)
                            Case 3 : .SetData(.Rows.Count - 1, "Fix", gsMitTitle4)
                        End Select

                    End With

                ElseIf 160 <= lMdl AndAlso lMdl <= 163 Then

                    With GridRitu0

                        ' Right-hand records add no rows; they fill the rows that left-hand
                        ' records already created, starting at the first data row. They pair by
                        ' position, not by Kind, and rely on enough rows existing. For example, if
                        ' Kind 0 holds 150, 151 and 160, rows 1 and 2 are created and 160 lands in
                        ' row 1 beside 150.
                        .SetData(kRow, "Mdl2", ThatsNullNum(ds.Rows(i)("Mdl")))
                        .SetData(kRow, .Cols("Name2").Index, ThatsNull(ds.Rows(i)("Comment")))
                        .SetData(kRow, "Total2", 0)
                        .SetData(kRow, "Result2", ThatsNullNum(ds.Rows(i)("Result")))               '実行されるかどうか
                        kRow += 1

                    End With

                End If

            Next

        End If

        ' The header row is centred and data columns are right-aligned by default; the loop below
        ' overrides the text columns.
        SetGridAllColTextAlignFixed(GridRitu0.Cols, C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter)
        SetGridAllColTextAlign(GridRitu0.Cols, C1.Win.C1FlexGrid.TextAlignEnum.RightCenter)

        With GridRitu0
            For i As Integer = 0 To .Cols.Count - 1
                Select Case .Cols(i).Name
                    Case "Fix", "Name1", "Name2"
                        .Cols(i).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
                    Case "Total1", "Total2"
                        ' This format shows totals with thousands separators and no decimals, so
                        ' 1234567 appears as 1,234,567.
                        .Cols(i).Format = "#,##0"
                End Select
            Next
        End With

        ' Paints each side's label block, Mdl through Name, in the header colour on every data
        ' row, including rows that have no right-hand item.
        SetGridBackColor(GridRitu0, GridRitu0.Rows.Fixed, GridRitu0.Cols("Mdl1").Index, GridRitu0.Rows.Count - 1, GridRitu0.Cols("Name1").Index, GridRitu0.Styles.Fixed.BackColor)
        SetGridBackColor(GridRitu0, GridRitu0.Rows.Fixed, GridRitu0.Cols("Mdl2").Index, GridRitu0.Rows.Count - 1, GridRitu0.Cols("Name2").Index, GridRitu0.Styles.Fixed.BackColor)

        For i As Integer = GridRitu0.Rows.Fixed To GridRitu0.Rows.Count - 1

            ' The Result codes set the look of the amount cell. A value of 1 greys it, and 98
            ' blanks it. A value of 99 colours the span from Name to Total with the Level4 colour.
            ' Any other value leaves the row unchanged.
            Select Case ThatsNullNum(GridRitu0.GetData(i, "Result1"))

                Case 1
                    SetGridBackColor(GridRitu0, i, GridRitu0.Cols("Total1").Index, gtColorValue.Grid.Gray)

                Case 98
                    GridRitu0.SetData(i, "Total1", "")

                Case 99
                    SetGridBackColorOLE(GridRitu0, i, GridRitu0.Cols("Name1").Index, i, GridRitu0.Cols("Total1").Index, gtColorValue.Kousyumei.Level4)
                    ' A Result1 of 99 also paints Total1 in the same row with the header colour.
                    SetGridBackColor(GridRitu0, i, GridRitu0.Cols("Total1").Index, i, GridRitu0.Cols("Total1").Index, GridRitu0.Styles.Fixed.BackColor)

            End Select

            ' The right side uses the same codes, except that 98 also gives Total2 the header
            ' colour.
            Select Case ThatsNullNum(GridRitu0.GetData(i, "Result2"))

                Case 1
                    SetGridBackColor(GridRitu0, i, GridRitu0.Cols("Total2").Index, gtColorValue.Grid.Gray)
                Case 98
                    GridRitu0.SetData(i, "Total2", "")
                    SetGridBackColor(GridRitu0, i, GridRitu0.Cols("Total2").Index, GridRitu0.Styles.Fixed.BackColor)

                Case 99
                    SetGridBackColorOLE(GridRitu0, i, GridRitu0.Cols("Name2").Index, i, GridRitu0.Cols("Total2").Index, gtColorValue.Kousyumei.Level4)
                    SetGridBackColor(GridRitu0, i, GridRitu0.Cols("Total2").Index, i, GridRitu0.Cols("Total2").Index, GridRitu0.Styles.Fixed.BackColor)

            End Select

        Next

        For i As Integer = GridRitu0.Rows.Fixed To GridRitu0.Rows.Count - 1

            ' gMoveWay(20) and gMoveWay(21) control the Kind 2 and Kind 3 sections. A value of 0
            ' hides those rows, and any right-hand item sharing such a row is hidden with them.
            If gMoveWay(20) = 0 Then
                If ThatsNullInt(GridRitu0.GetData(i, "Kind")) = 2 Then
                    GridRitu0.Rows(i).Visible = False
                End If
            End If

            If gMoveWay(21) = 0 Then
                If ThatsNullInt(GridRitu0.GetData(i, "Kind")) = 3 Then
                    GridRitu0.Rows(i).Visible = False
                End If
            End If

        Next

        SetGridAllRowHeight(GridRitu0.Rows, 17)

        ' Free merging, with every row allowed to merge, joins equal neighbouring cells across a
        ' row, which produces the shared headers. AllowMerging on Fix joins repeated titles down
        ' the column, so each Kind shows its title once.
        GridRitu0.AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.Free
        SetGridAllRowAllowMerging(GridRitu0.Rows, True)
        GridRitu0.Cols("Fix").AllowMerging = True

ErrorHandle:

        If Err.Number <> 0 Then
            Err.Clear()
        End If

    End Sub

    ''' <summary>
    ''' Builds a Name and Per list in GridRitu0 or GridRitu1 from ExpOption records with [Mdl] 50 to
    ''' 59 whose [Kind] equals Index.
    ''' </summary>
    Private Sub DispInitGridRitu(ByRef Index As Integer)

        On Error GoTo ErrorHandle

        Dim sSQL As String

        ' Choose is 1-based, so Index 0 selects GridRitu0 and Index 1 selects GridRitu1. Any other
        ' Index yields Nothing, the first access to G raises an error, and the routine exits
        ' through ErrorHandle without touching either grid.
        Dim G As C1.Win.C1FlexGrid.C1FlexGrid = TryCast(Choose(Index + 1, GridRitu0, GridRitu1), C1.Win.C1FlexGrid.C1FlexGrid)

        With G
            .Rows.Count = 1
            .Rows.Fixed = 1
            .Cols.Count = 3
            .Cols.Fixed = 1
            .ExtendLastCol = True
            .ScrollBars = ScrollBars.None
            .Cols(0).Name = "Mdl"
            .SetData(0, "Mdl", "Mdl")
            .Cols("Mdl").Width = 0
            .Cols(1).Name = "Name"
            .SetData(0, "Name", "経 費 項 目")
            .Cols("Name").Width = 186
            .Cols(2).Name = "Per"
            .SetData(0, "Per", "経費率(%)")
            .Cols("Per").Width = 1
        End With

        Dim ds As DataTable

        ' In eDenryoku mode, only records with LclStr1 = '1' are listed; every other mode takes
        ' all records in the range.
        Select Case meExpTemp

            '動力設備工事費
            Case GEnumExpCalcMode.eDenryoku
                '1行目建設工事費または動力設備工事費を表すデータが必要。
                sSQL = "SELECT * FROM ExpOption " _
                    & "WHERE [Big] = " & meExpTemp _
                    & " And [Mdl] BetWeen 50 And 59 " _
                    & "And [Kind] = " & Index _
                    & " And [LclStr1] = '1' " _
                    & "ORDER BY [Mdl] ;"

            Case Else
                sSQL = "SELECT * FROM ExpOption " _
                    & "WHERE [Big] = " & meExpTemp _
                    & " And [Mdl] BetWeen 50 And 59 " _
                    & "And [Kind] = " & Index _
                    & " ORDER BY [Mdl] ;"
        End Select

        ds = gclsDbExp.DataTable(sSQL)
        If Not ds Is Nothing AndAlso ds.Rows.Count > 0 Then

            For i As Integer = 0 To ds.Rows.Count - 1

                With G
                    .Rows.Count += 1
                    .SetData(.Rows.Count - 1, "Mdl", ThatsNullNum(ds.Rows(i)("Mdl")))
                    .SetData(.Rows.Count - 1, "Name", ThatsNull(ds.Rows(i)("Comment")))
                    ' Each row starts with a Per of 0, while Mdl keeps the record key in a
                    ' zero-width column.
                    .SetData(.Rows.Count - 1, "Per", 0)
                End With

            Next

        End If

        SetGridAllColTextAlignFixed(G.Cols, C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter)
        SetGridAllColTextAlign(G.Cols, C1.Win.C1FlexGrid.TextAlignEnum.RightCenter)

        ' Name overrides the right-aligned default so that item text reads from the left.
        G.Cols("Name").TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter

        SetGridAllRowHeight(G.Rows, 20)

ErrorHandle:

        ' The same fall-through handler as above: errors are cleared and the remaining setup is
        ' skipped.
        If Err.Number <> 0 Then
            Err.Clear()
        End If

    End Sub

End Class
