' Keeps three header grids in step and builds a minimum-price explanation from them.
' AddGridHeadRow inserts one row into GridHead0 and a matching pair into GridHead1 and GridHead2,
' so GridHead0 row n pairs with rows 2n - 1 and 2n. It also advances gSetPos(eKousyu), which
' CalcMinPrice uses as the end of its scan. CalcMinPrice loads qualifying rows into mclsMinPrice
' and, in multi-row mode, into mclsMinPriceLower, then calls SetResultMinPrice to rebuild
' GridExplain from their results. Every routine runs under On Error Resume Next, so a failing
' statement is skipped and the rest still runs.
Imports C1.Win.C1FlexGrid

Partial Friend Class FormHead
    Inherits System.Windows.Forms.Form

    Private Sub AddGridHeadRow(lRow As Integer)
        On Error Resume Next

        With GridHead0
            Call .AddItem("", lRow)

            ' Both AddItem calls insert at the same index, so the second pushes the first one
            ' down. For lRow = 3, the new pair occupies rows 5 and 6 of GridHead1 and GridHead2.
            Call GridHead1.AddItem("", lRow * 2 - 1)
            Call GridHead1.AddItem("", lRow * 2 - 1)

            Call GridHead2.AddItem("", lRow * 2 - 1)
            Call GridHead2.AddItem("", lRow * 2 - 1)

            ' The GridHead0 row is double height so it lines up with the two single-height rows of
            ' its pair in the other grids.
            .Rows(lRow).Height = gGridHeight * 2

            For i1 As Integer = 0 To .Cols.Count - 1
                Select Case .Cols(i1).Name
                    Case "Name", "Stand"               '検索名
                        .Cols(i1).TextAlign = TextAlignEnum.LeftCenter
                    Case "Unit"
                        .Cols(i1).TextAlign = TextAlignEnum.CenterCenter
                    Case "No"                               '連番
                        .Cols(i1).TextAlign = TextAlignEnum.RightCenter
                    Case Else
                        .Cols(i1).TextAlign = TextAlignEnum.LeftCenter
                End Select
            Next i1

        End With

        With GridHead1
            ' In multi-row mode both rows of the pair show at single height. Otherwise the upper
            ' row takes the full double height and the lower row is hidden at height 0, so the
            ' pair still matches the GridHead0 row.
            If gMoveWay(GEnumMoveWay.制限価格複数行) Then
                .Rows(lRow * 2 - 1).Height = gGridHeight
                .Rows(lRow * 2 - 0).Height = gGridHeight
            Else
                .Rows(lRow * 2 - 1).Height = gGridHeight * 2
                .Rows(lRow * 2 - 0).Height = 0
            End If


            .Cols(.Cols("ReQuant").Index).TextAlign = TextAlignEnum.LeftCenter

            ' The lower row of the pair is coloured HeadLowerBack, as GridHead2 does below, so it
            ' stands apart from the upper row.
            Call SetGridBackColorOLE(GridHead1, lRow * 2 - 0, 3, gtColorValue.HeadLowerBack)
        End With

        With GridHead2
            .Styles.Normal.TextAlign = TextAlignEnum.LeftCenter
            If gMoveWay(GEnumMoveWay.制限価格複数行) Then
                .Rows(lRow * 2 - 1).Height = gGridHeight
                .Rows(lRow * 2 - 0).Height = gGridHeight
            Else
                .Rows(lRow * 2 - 1).Height = gGridHeight * 2
                .Rows(lRow * 2 - 0).Height = 0
            End If
            Call SetGridBackColorOLE(GridHead2, lRow * 2 - 0, 1, gtColorValue.HeadLowerBack)
        End With


        Call SetGridHeadBackColor(1, 0, 0, GEnumOptMain.eKousyu)
        ' CalcMinPrice scans GridHead0 only up to gSetPos(eKousyu) - 1, so without this increment
        ' the new row would be left out of the calculation.
        gSetPos(GEnumOptMain.eKousyu) += 1


        ' Clears any error swallowed above so it does not carry over in Err after this routine.
        If Err.Number <> 0 Then Err.Clear()
    End Sub

    ''' <summary>
    ''' Rebuilds GridExplain as label/value rows. It writes one 名称 row, then for each sub item a 基準名
    ''' row, up to three input rows, a 基準額 row and a 計算式 row. Lower-tier 基準額 and 計算式 rows are added
    ''' when mclsMinPriceLower is active.
    ''' </summary>
    Private Sub SetResultMinPrice()
        On Error Resume Next


        Dim sName As String
        Dim sCompareTargetValue As String
        Dim i1 As Integer
        Dim i2 As Integer
        Dim iTargetHead0Row(0) As Integer
        Dim iTargetHead0Count As Integer
        Dim sSplit As String()
        Dim dTargetPrice As Decimal
        Dim dCalcPrice As Decimal
        Dim dCalcPrice2 As Decimal

        With GridExplain
            .BeginUpdate()
            ' Cutting back to the fixed rows drops the previous output; if BigIndex is -1 the grid
            ' is left empty.
            .Rows.Count = .Rows.Fixed

            If mclsMinPrice.BigIndex > -1 Then
                .Rows.Count += 1
                sName = mclsMinPrice.GetData("MainName")
                '1行目 名称
                .Item(.Rows.Count - 1, 0) = "名称"
                .Item(.Rows.Count - 1, 1) = sName
                For i1 = 1 To mclsMinPrice.SubCount
                    .Rows.Count += 1
                    sName = mclsMinPrice.GetData("SubName", i1)
                    '1行目 名称
                    .Item(.Rows.Count - 1, 0) = "基準名"
                    .Item(.Rows.Count - 1, 1) = sName

                    sCompareTargetValue = mclsMinPrice.GetData("CompareTargetRecode", i1)
                    Call GetTargetRow(sCompareTargetValue, iTargetHead0Row, iTargetHead0Count)

                    For i2 = 1 To 3
                        ' Each InputValue holds label, value and description separated by tabs.
                        ' ReDim Preserve pads the split to three elements, so a missing
                        ' description gives a zero-length sSplit(2). An empty label ends the
                        ' inputs for this sub item.
                        sName = mclsMinPrice.GetData("InputValue" & i2, i1)
                        sSplit = Split(sName, vbTab)
                        ReDim Preserve sSplit(2)
                        If Len(sSplit(0)) = 0 Then Exit For

                        .Rows.Count += 1
                        .Item(.Rows.Count - 1, 0) = sSplit(0)
                        .Item(.Rows.Count - 1, 1) = sSplit(1)
                        ' The indices are stored zero-based; for example, i1 = 2 and i2 = 1 store
                        ' "1,0".
                        .Rows(.Rows.Count - 1).UserData = i1 - 1 & "," & i2 - 1    'セルを行列値保存

                        Call SetGridBackColorOLE(GridExplain, .Rows.Count - 1, 1, gtColorValue.制限価格手入力)
                        If Len(sSplit(2)) > 0 Then
                            .Rows.Count += 1
                            .Item(.Rows.Count - 1, 0) = "説明"
                            .Item(.Rows.Count - 1, 1) = sSplit(2)
                        End If
                    Next i2

                    dTargetPrice = ThatsNullNum(mclsMinPrice.GetData("TargetPrice", i1), 0)
                    dCalcPrice = ThatsNullNum(mclsMinPrice.GetData("CalcPrice", i1), 0)
                    dCalcPrice2 = ThatsNullNum(mclsMinPrice.GetData("CalcPrice2", i1), 0)
                    .Rows.Count += 1
                    .Item(.Rows.Count - 1, 0) = "基準額"
                    ' The 【上段】 prefix is written only when a lower tier exists; the next line then
                    ' appends the comparison text after it.
                    If mclsMinPriceLower.BigIndex > -1 Then .Item(.Rows.Count - 1, 1) = "【上段】"
                    .Item(.Rows.Count - 1, 1) = ThatsNull(.Item(.Rows.Count - 1, 1)) & mclsMinPrice.GetData("CompareTarget", i1) & " = " & TenChaun(CStr(dCalcPrice)) & "　"
                    ' The second comparison is appended only when CalcPrice2 is non-zero; a
                    ' missing CalcPrice2 is read as 0 and so is left out.
                    If dCalcPrice2 <> 0 Then .Item(.Rows.Count - 1, 1) = .Item(.Rows.Count - 1, 1) & "  " & mclsMinPrice.GetData("CompareTarget2", i1) & " = " & TenChaun(dCalcPrice2) & "　"
                    .Rows.Count += 1
                    .Item(.Rows.Count - 1, 0) = "計算式"
                    .Item(.Rows.Count - 1, 1) = mclsMinPrice.GetData("FormulaCalc", i1)

                    ' Up to nine extra formula lines are appended, each after a line break; empty
                    ' ones are skipped, so numbering gaps add no blank lines.
                    For i2 = 1 To 9
                        sSplit(0) = mclsMinPrice.GetData("FormulaCalc", i1, i2)
                        If Len(sSplit(0)) > 0 Then
                            .Item(.Rows.Count - 1, 1) = .Item(.Rows.Count - 1, 1) & vbCrLf & sSplit(0)
                        End If
                    Next i2
                    ' The lower-tier rows use the same sub index i1 as the upper tier, relying on
                    ' CalcMinPrice having loaded both calculators from the same selection of head
                    ' rows.
                    If mclsMinPriceLower.BigIndex > -1 Then
                        dCalcPrice = ThatsNullNum(mclsMinPriceLower.GetData("CalcPrice", i1), 0)
                        dCalcPrice2 = ThatsNullNum(mclsMinPriceLower.GetData("CalcPrice2", i1), 0)
                        .Rows.Count += 1
                        .Item(.Rows.Count - 1, 0) = "基準額"
                        .Item(.Rows.Count - 1, 1) = "【下段】" & mclsMinPriceLower.GetData("CompareTarget", i1) & " = " & TenChaun(CStr(dCalcPrice)) & "　"
                        If dCalcPrice2 <> 0 Then .Item(.Rows.Count - 1, 1) = .Item(.Rows.Count - 1, 1) & "  " & mclsMinPriceLower.GetData("CompareTarget2", i1) & " = " & TenChaun(dCalcPrice2) & "　"
                        Call SetGridBackColorOLE(GridExplain, .Rows.Count - 1, 1, gtColorValue.HeadLowerBack)

                        .Rows.Count += 1
                        .Item(.Rows.Count - 1, 0) = "計算式"
                        .Item(.Rows.Count - 1, 1) = mclsMinPriceLower.GetData("FormulaCalc", i1)
                        For i2 = 1 To 9
                            sSplit(0) = mclsMinPriceLower.GetData("FormulaCalc", i1, i2)
                            If Len(sSplit(0)) > 0 Then
                                .Item(.Rows.Count - 1, 1) = .Item(.Rows.Count - 1, 1) & vbCrLf & sSplit(0)
                            End If
                        Next i2
                        Call SetGridBackColorOLE(GridExplain, .Rows.Count - 1, 1, gtColorValue.HeadLowerBack)
                    End If
                Next i1
            End If

            .EndUpdate()
            .AutoSizeCol(0)
            ' Column 0 is fitted to its labels. Row heights are then fitted to column 1 only, with
            ' 2 of extra space, so multi-line 計算式 cells show every line.
            .AutoSizeRows(0, 1, .Rows.Count - 1, 1, 2, AutoSizeFlags.None)
        End With

        If Err.Number <> 0 Then Err.Clear()
    End Sub

    ''' <summary>
    ''' Collects the GridHead0 rows whose column 2 exactly matches each comma-separated code in
    ''' sValue (case-sensitive, no wrap). Codes with no match are skipped: for "A,B" where only B is
    ''' found, lTargetCount is 1 and lTargetRow(0) holds B's row. With no matches the array keeps a
    ''' single 0, so read lTargetCount, not the array length.
    ''' </summary>
    Private Sub GetTargetRow(sValue As String, ByRef lTargetRow As Integer(), ByRef lTargetCount As Integer)
        On Error Resume Next

        Dim iloop1 As Integer
        Dim iCurRow As Integer
        Dim sSplit As String()

        lTargetCount = 0
        ReDim lTargetRow(0)

        sSplit = Split(sValue, ",")

        For iloop1 = 0 To UBound(sSplit)
            iCurRow = GridHead0.FindRow(sSplit(iloop1), 0, 2, True, True, False)
            If iCurRow > -1 Then
                lTargetCount += 1
                ReDim Preserve lTargetRow(lTargetCount - 1)
                lTargetRow(lTargetCount - 1) = iCurRow
            End If
        Next iloop1

        If Err.Number <> 0 Then Err.Clear()
    End Sub

    ''' <summary>
    ''' Recomputes the minimum price from the header grids and refreshes GridExplain.
    ''' </summary>
    Private Sub CalcMinPrice()
        On Error Resume Next

        Dim iloop1 As Integer
        Dim sCurSikibetsu As String
        ' Without a GridHead0 row whose column 2 is exactly "4000", only the explanation grid is
        ' cleared; the calculators are not touched.
        If GridHead0.FindRow("4000", 0, 2, True, True, False) = -1 Then
            GridExplain.Rows.Count = GridExplain.Rows.Fixed
            Exit Sub
        End If
        Call mclsMinPrice.ClearHeadData()
        If mlMinPriceBigIndex > -1 Then
            With GridHead0

                mclsMinPrice.BigIndex = mlMinPriceBigIndex
                ' Scans only the rows counted by gSetPos. A row qualifies when its column 1 code
                ' is five characters starting with 5 (other than 50001), or longer than five with
                ' a non-empty column 2. For row n, the four amounts come from GridHead1 row 2n -
                ' 1, columns 6, 9, 12 and 15, with missing values passed as 0; row 4, for example,
                ' reads GridHead1 row 7.
                For iloop1 = .Rows.Fixed To gSetPos(GEnumOptMain.eKousyu) - 1
                    sCurSikibetsu = ThatsNull(.Item(iloop1, 1))
                    If sCurSikibetsu.Length = 5 AndAlso sCurSikibetsu.Substring(0, 1) = "5" AndAlso sCurSikibetsu <> "50001" Then
                        mclsMinPrice.SetHeadData(.Item(iloop1, 2), sCurSikibetsu, ThatsNullNum(GridHead1.Item(iloop1 * 2 - 1, 6), 0), ThatsNullNum(GridHead1.Item(iloop1 * 2 - 1, 9), 0), ThatsNullNum(GridHead1.Item(iloop1 * 2 - 1, 12), 0), ThatsNullNum(GridHead1.Item(iloop1 * 2 - 1, 15), 0))
                    ElseIf sCurSikibetsu.Length > 5 AndAlso ThatsNull(GridHead0.Item(iloop1, 2)).Length > 0 Then
                        mclsMinPrice.SetHeadData(.Item(iloop1, 2), sCurSikibetsu, ThatsNullNum(GridHead1.Item(iloop1 * 2 - 1, 6), 0), ThatsNullNum(GridHead1.Item(iloop1 * 2 - 1, 9), 0), ThatsNullNum(GridHead1.Item(iloop1 * 2 - 1, 12), 0), ThatsNullNum(GridHead1.Item(iloop1 * 2 - 1, 15), 0))
                    End If
                Next iloop1
            End With
            ' HoseiHeadPrice is applied to the loaded head data before Calc runs.
            mclsMinPrice.HoseiHeadPrice()
            mclsMinPrice.Calc()
            ' Outside multi-row mode, BigIndex -1 marks the lower tier inactive, which makes
            ' SetResultMinPrice skip its 【下段】 rows.
            If gMoveWay(GEnumMoveWay.制限価格複数行) = False Then
                mclsMinPriceLower.BigIndex = -1

            Else
                mclsMinPriceLower.BigIndex = mlMinPriceBigIndex
                With GridHead0
                    ' Selects the same rows as the upper tier, but passes column 12 of the upper
                    ' GridHead1 row for all four amounts.
                    For iloop1 = .Rows.Fixed To gSetPos(GEnumOptMain.eKousyu) - 1
                        sCurSikibetsu = ThatsNull(.Item(iloop1, 1))
                        If sCurSikibetsu.Length = 5 AndAlso sCurSikibetsu.Substring(0, 1) = "5" AndAlso sCurSikibetsu <> "50001" Then
                            mclsMinPriceLower.SetHeadData(.Item(iloop1, 2), sCurSikibetsu, ThatsNullNum(GridHead1.Item(iloop1 * 2 - 1, 12), 0), ThatsNullNum(GridHead1.Item(iloop1 * 2 - 1, 12), 0), ThatsNullNum(GridHead1.Item(iloop1 * 2 - 1, 12), 0), ThatsNullNum(GridHead1.Item(iloop1 * 2 - 1, 12), 0))
                        ElseIf sCurSikibetsu.Length > 5 AndAlso ThatsNull(GridHead0.Item(iloop1, 2)).Length > 0 Then
                            mclsMinPriceLower.SetHeadData(.Item(iloop1, 2), sCurSikibetsu, ThatsNullNum(GridHead1.Item(iloop1 * 2 - 1, 12), 0), ThatsNullNum(GridHead1.Item(iloop1 * 2 - 1, 12), 0), ThatsNullNum(GridHead1.Item(iloop1 * 2 - 1, 12), 0), ThatsNullNum(GridHead1.Item(iloop1 * 2 - 1, 12), 0))
                        End If
                    Next iloop1
                End With
                mclsMinPriceLower.HoseiHeadPrice()
                mclsMinPriceLower.Calc()
            End If

            ' Runs only after both calculators are refreshed, since it reads their results.
            Call SetResultMinPrice()
        Else
            ' A negative big index leaves nothing to show, so the explanation grid is emptied.
            GridExplain.Rows.Count = GridExplain.Rows.Fixed
        End If
        If Err.Number <> 0 Then Err.Clear()
    End Sub

End Class
