' Helpers that work on a C1FlexGrid passed in by the caller: checking columns and positions,
' styling single cells or rectangles, applying one setting to a whole row or column collection,
' reading colors and user data back, measuring the grid's pixel size, handling edit keys and
' painting a dashed line. The rectangle setters share one pattern: an end index of 0 falls back to
' the start index, reversed bounds are swapped, and then every cell in the inclusive range is
' visited. Each short overload forwards to its range version with the same start and end cell. The
' module keeps no state of its own.
Imports C1.Win.C1FlexGrid

Module ModuleGridConvert

    ''' <summary>
    ''' Scans the columns in order and returns True at the first whose Name equals sName, or False
    ''' if none does, including on an empty collection.
    ''' </summary>
    Friend Function CheckExistColName(ByVal colsTarget As C1.Win.C1FlexGrid.ColumnCollection, ByVal sName As String) As Boolean
        Dim bRet As Boolean = False
        For Each col As C1.Win.C1FlexGrid.Column In colsTarget
            If col.Name = sName Then
                bRet = True
                Exit For
            End If
        Next
        Return bRet
    End Function

    ''' <summary>
    ''' True only when the cell lies in the scrollable area and not in the last row or column, since
    ''' both upper bounds use Count - 1.
    ''' </summary>
    Friend Function CheckGridEnablePos(ByVal gridTarget As C1.Win.C1FlexGrid.C1FlexGrid, ByVal lRow As Integer, ByVal lCol As Integer) As Boolean
        Dim bRet As Boolean = False
        Try
            ' Example: with Rows.Fixed = 1 and Rows.Count = 10, only rows 1 through 8 pass. The
            ' And operators evaluate all four tests.
            bRet = lRow >= gridTarget.Rows.Fixed And
                    lRow < gridTarget.Rows.Count - 1 And
                    lCol >= gridTarget.Cols.Fixed And
                    lCol < gridTarget.Cols.Count - 1
        Catch
            ' Any error while reading the grid, such as a Nothing grid, is reported as an invalid
            ' position.
            bRet = False
            Err.Clear()
        End Try
        Return bRet

    End Function


    ''' <summary>
    ''' Converts an OLE color integer with ColorTranslator.FromOle and applies it over the
    ''' rectangle.
    ''' </summary>
    Friend Sub SetGridForeColorOLE(ByRef grid As C1.Win.C1FlexGrid.C1FlexGrid, ByVal r1 As Integer, ByVal c1 As Integer, ByVal r2 As Integer, ByVal c2 As Integer, ByVal oleColor As Integer)
        SetGridForeColor(grid, r1, c1, r2, c2, System.Drawing.ColorTranslator.FromOle(oleColor))
    End Sub

    Friend Sub SetGridForeColorOLE(ByRef grid As C1.Win.C1FlexGrid.C1FlexGrid, ByVal r1 As Integer, ByVal c1 As Integer, ByVal oleColor As Integer)
        SetGridForeColor(grid, r1, c1, r1, c1, System.Drawing.ColorTranslator.FromOle(oleColor))
    End Sub

    ''' <summary>
    ''' r2 or c2 equal to 0 means "same as the start", so a range that ends at row or column 0 can
    ''' only be given as a single cell at 0. Example: r1 = 3, r2 = 0 colors only row 3.
    ''' </summary>
    Friend Sub SetGridForeColor(ByRef grid As C1.Win.C1FlexGrid.C1FlexGrid, ByVal r1 As Integer, ByVal c1 As Integer, ByVal r2 As Integer, ByVal c2 As Integer, ByVal systemColor As System.Drawing.Color)
        If r2 = 0 Then r2 = r1
        If c2 = 0 Then c2 = c1
        Dim cr As CellRange
        Dim nNext As Integer
        Dim x As Integer
        Dim y As Integer


        ' Swapping lets callers pass the corners in either order. Example: r1 = 5, r2 = 2 becomes
        ' rows 2 to 5.
        If r1 > r2 Then
            nNext = r1
            r1 = r2
            r2 = nNext
        End If

        If c1 > c2 Then
            nNext = c1
            c1 = c2
            c2 = nNext
        End If
        For x = r1 To r2
            For y = c1 To c2
                ' Each cell is taken as its own one-cell range so that StyleNew puts the color on
                ' that cell's own style. Unlike the back color version, this loop has no Try, so
                ' an invalid cell raises to the caller.
                cr = grid.GetCellRange(x, y)
                cr.StyleNew.ForeColor = systemColor
            Next
        Next
    End Sub

    Friend Sub SetGridForeColor(ByRef grid As C1.Win.C1FlexGrid.C1FlexGrid, ByVal r1 As Integer, ByVal c1 As Integer, ByVal systemColor As System.Drawing.Color)
        SetGridForeColor(grid, r1, c1, r1, c1, systemColor)
    End Sub

    Friend Sub SetGridBackColorOLE(ByRef grid As C1.Win.C1FlexGrid.C1FlexGrid, ByVal r1 As Integer, ByVal c1 As Integer, ByVal r2 As Integer, ByVal c2 As Integer, ByVal oleColor As Integer)
        SetGridBackColor(grid, r1, c1, r2, c2, System.Drawing.ColorTranslator.FromOle(oleColor))
    End Sub

    Friend Sub SetGridBackColorOLE(ByRef grid As C1.Win.C1FlexGrid.C1FlexGrid, ByVal r1 As Integer, ByVal c1 As Integer, ByVal oleColor As Integer)
        SetGridBackColor(grid, r1, c1, r1, c1, System.Drawing.ColorTranslator.FromOle(oleColor))
    End Sub

    Friend Sub SetGridBackColor(ByRef grid As C1.Win.C1FlexGrid.C1FlexGrid, ByVal r1 As Integer, ByVal c1 As Integer, ByVal r2 As Integer, ByVal c2 As Integer, ByVal systemColor As System.Drawing.Color)
        ' Same normalization as the fore color setter: 0 as an end means the start index, and
        ' reversed corners are swapped.
        If r2 = 0 Then r2 = r1
        If c2 = 0 Then c2 = c1

        Dim cr As CellRange

        Dim nNext As Integer
        Dim x As Integer
        Dim y As Integer


        If r1 > r2 Then
            nNext = r1
            r1 = r2
            r2 = nNext
        End If

        If c1 > c2 Then
            nNext = c1
            c1 = c2
            c2 = nNext
        End If
        ' An error ends the loop at the first failing cell. Cells already changed keep the new
        ' color, and the error is cleared so the caller sees none.
        Try
            For x = r1 To r2
                For y = c1 To c2
                    cr = grid.GetCellRange(x, y)
                    cr.StyleNew.BackColor = systemColor
                Next
            Next

        Catch
            Err.Clear()
        End Try
    End Sub

    Friend Sub SetGridBackColor(ByRef grid As C1.Win.C1FlexGrid.C1FlexGrid, ByVal r1 As Integer, ByVal c1 As Integer, ByVal systemColor As System.Drawing.Color)
        SetGridBackColor(grid, r1, c1, r1, c1, systemColor)
    End Sub


    '----------------------------------------------------------------------------------------------------
    '機能：セルテキストのテキストアライン設定
    '----------------------------------------------------------------------------------------------------
    Friend Sub SetGridTextAlign(ByRef grid As C1.Win.C1FlexGrid.C1FlexGrid, ByVal r1 As Integer, ByVal c1 As Integer, ByVal textAlignValue As C1.Win.C1FlexGrid.TextAlignEnum)
        SetGridTextAlign(grid, r1, c1, r1, c1, textAlignValue)
    End Sub

    Friend Sub SetGridTextAlign(ByRef grid As C1.Win.C1FlexGrid.C1FlexGrid, ByVal r1 As Integer, ByVal c1 As Integer, ByVal r2 As Integer, ByVal c2 As Integer, ByVal textAlignValue As C1.Win.C1FlexGrid.TextAlignEnum)
        ' End index 0 means the start index; corners are normalized below before the loop.
        If r2 = 0 Then r2 = r1
        If c2 = 0 Then c2 = c1
        Dim cr As CellRange
        Dim nNext As Integer
        Dim x As Integer
        Dim y As Integer


        If r1 > r2 Then
            nNext = r1
            r1 = r2
            r2 = nNext
        End If

        If c1 > c2 Then
            nNext = c1
            c1 = c2
            c2 = nNext
        End If

        ' On an error the loop stops where it is, and earlier cells keep the new alignment.
        Try
            For x = r1 To r2
                For y = c1 To c2
                    cr = grid.GetCellRange(x, y)
                    cr.StyleNew.TextAlign = textAlignValue
                Next
            Next
        Catch
            Err.Clear()
        End Try
    End Sub

    '----------------------------------------------------------------------------------------------------
    '機能：セルテキストのTextEffect設定
    '----------------------------------------------------------------------------------------------------
    Friend Sub SetGridTextEffect(ByRef grid As C1.Win.C1FlexGrid.C1FlexGrid, ByVal r1 As Integer, ByVal c1 As Integer, ByVal textEffectValue As C1.Win.C1FlexGrid.TextEffectEnum)
        SetGridTextEffect(grid, r1, c1, r1, c1, textEffectValue)
    End Sub

    ''' <summary>
    ''' Same rectangle rules as the other style setters, applied to TextEffect.
    ''' </summary>
    Friend Sub SetGridTextEffect(ByRef grid As C1.Win.C1FlexGrid.C1FlexGrid, ByVal r1 As Integer, ByVal c1 As Integer, ByVal r2 As Integer, ByVal c2 As Integer, ByVal textEffectValue As C1.Win.C1FlexGrid.TextEffectEnum)
        If r2 = 0 Then r2 = r1
        If c2 = 0 Then c2 = c1
        Dim cr As CellRange
        Dim nNext As Integer
        Dim x As Integer
        Dim y As Integer


        If r1 > r2 Then
            nNext = r1
            r1 = r2
            r2 = nNext
        End If

        If c1 > c2 Then
            nNext = c1
            c1 = c2
            c2 = nNext
        End If
        ' A failing cell stops the loop silently, and the cells before it stay changed.
        Try
            For x = r1 To r2
                For y = c1 To c2
                    cr = grid.GetCellRange(x, y)
                    cr.StyleNew.TextEffect = textEffectValue
                Next
            Next
        Catch
            Err.Clear()
        End Try

    End Sub

    '----------------------------------------------------------------------------------------------------
    '機能：セルテキストのImageAlign設定
    '----------------------------------------------------------------------------------------------------
    Friend Sub SetGridImageAlign(ByRef grid As C1.Win.C1FlexGrid.C1FlexGrid, ByVal r1 As Integer, ByVal c1 As Integer, ByVal ImageAlignValue As C1.Win.C1FlexGrid.ImageAlignEnum)
        SetGridImageAlign(grid, r1, c1, r1, c1, ImageAlignValue)
    End Sub

    ''' <summary>
    ''' Same rectangle rules as the other style setters, applied to ImageAlign.
    ''' </summary>
    Friend Sub SetGridImageAlign(ByRef grid As C1.Win.C1FlexGrid.C1FlexGrid, ByVal r1 As Integer, ByVal c1 As Integer, ByVal r2 As Integer, ByVal c2 As Integer, ByVal ImageAlignValue As C1.Win.C1FlexGrid.ImageAlignEnum)
        If r2 = 0 Then r2 = r1
        If c2 = 0 Then c2 = c1
        Dim cr As CellRange
        Dim nNext As Integer
        Dim x As Integer
        Dim y As Integer


        If r1 > r2 Then
            nNext = r1
            r1 = r2
            r2 = nNext
        End If

        If c1 > c2 Then
            nNext = c1
            c1 = c2
            c2 = nNext
        End If

        Try
            For x = r1 To r2
                For y = c1 To c2
                    cr = grid.GetCellRange(x, y)
                    cr.StyleNew.ImageAlign = ImageAlignValue
                Next
            Next
        Catch
            Err.Clear()
        End Try
    End Sub

    ''' <summary>
    ''' Leaving an optional argument at its default keeps that part of the current font. The empty
    ''' name and -1 for size and style act as the "keep" markers.
    ''' </summary>
    Friend Sub SetGridFont(ByRef grid As C1.Win.C1FlexGrid.C1FlexGrid, ByVal r1 As Integer, ByVal c1 As Integer, Optional ByVal sFontName As String = "", Optional ByVal wFontSize As Single = -1, Optional ByVal nFontStyle As System.Drawing.FontStyle = -1)
        SetGridFont(grid, r1, c1, r1, c1, sFontName, wFontSize, nFontStyle)
    End Sub

    Friend Sub SetGridFont(ByRef grid As C1.Win.C1FlexGrid.C1FlexGrid, ByVal r1 As Integer, ByVal c1 As Integer, ByVal r2 As Integer, ByVal c2 As Integer, Optional ByVal sFontName As String = "", Optional ByVal wFontSize As Single = -1,
                           Optional ByVal nFontStyle As System.Drawing.FontStyle = -1)
        If r2 = 0 Then r2 = r1
        If c2 = 0 Then c2 = c1
        Dim cr As CellRange
        Dim nNext As Integer
        Dim x As Integer
        Dim y As Integer


        If r1 > r2 Then
            nNext = r1
            r1 = r2
            r2 = nNext
        End If

        If c1 > c2 Then
            nNext = c1
            c1 = c2
            c2 = nNext
        End If

        ' The kept parts come from the displayed font of the top-left cell after normalization.
        ' This read is outside the Try, so an invalid start cell raises to the caller.
        cr = grid.GetCellRange(r1, c1)
        If sFontName = "" Then
            sFontName = cr.StyleDisplay.Font.Name
        End If

        If wFontSize = -1 Then
            wFontSize = cr.StyleDisplay.Font.Size
        End If

        If nFontStyle = -1 Then
            nFontStyle = cr.StyleDisplay.Font.Style
        End If

        ' One Font object is built and assigned to every cell in the range. Example:
        ' SetGridFont(g, 2, 1, 4, 3, wFontSize:=12) keeps the name and style of cell (2,1) and
        ' sets size 12 on rows 2 to 4, columns 1 to 3.
        Dim wFont As New System.Drawing.Font(sFontName, wFontSize, nFontStyle)
        Try
            For x = r1 To r2
                For y = c1 To c2
                    cr = grid.GetCellRange(x, y)
                    cr.StyleNew.Font = wFont
                Next
            Next
        Catch
            Err.Clear()
        End Try
    End Sub

    ''' <summary>
    ''' UserData is set once on the whole range returned by GetCellRange, with no per-cell loop and
    ''' no swapping of reversed corners. Only the 0 end value is normalized here.
    ''' </summary>
    Friend Sub SetGridUserData(ByVal grid As C1.Win.C1FlexGrid.C1FlexGrid, r1 As Integer, c1 As Integer, r2 As Integer, c2 As Integer, sUserData As String)
        If r2 = 0 Then r2 = r1
        If c2 = 0 Then c2 = c1
        Dim cr As CellRange = grid.GetCellRange(r1, c1, r2, c2)
        cr.UserData = sUserData
    End Sub

    Friend Sub SetGridUserData(ByVal grid As C1.Win.C1FlexGrid.C1FlexGrid, r1 As Integer, c1 As Integer, sUserData As String)
        SetGridUserData(grid, r1, c1, r1, c1, sUserData)
    End Sub

    ''' <summary>
    ''' Returns the index of the first row at or after rowStart whose row UserData matches strFind,
    ''' or -1 if none does. Fixed rows are searched too when rowStart is within them.
    ''' </summary>
    Friend Function FindRowUserData(ByVal grid As C1.Win.C1FlexGrid.C1FlexGrid, strFind As String, rowStart As Integer, caseSensitive As Boolean, fullMatch As Boolean, wrap As Boolean) As Integer
        If wrap = True Then
            MsgBox("wrap未作成")
        End If

        ' A negative start is clamped to the first row.
        If rowStart < 0 Then rowStart = 0

        Dim lRow As Integer
        Dim strUserData As String
        For lRow = rowStart To grid.Rows.Count() - 1
            strUserData = ThatsNull(grid.Rows(lRow).UserData)
            ' Case is ignored by upper-casing both sides. strFind is upper-cased again on every
            ' pass, which gives the same result each time.
            If Not caseSensitive Then
                strUserData = strUserData.ToUpper()
                strFind = strFind.ToUpper()
            End If

            ' For a partial match the row value is cut to the length of strFind, so this is a
            ' prefix test. Example: "ABCDE" with strFind "ABC" becomes "ABC" and matches. A row
            ' value shorter than strFind is compared whole, so it never matches.
            If Not fullMatch AndAlso strUserData.Length > strFind.Length Then
                strUserData = Left(strUserData, strFind.Length)
            End If

            If strUserData = strFind Then
                Exit For
            End If
        Next
        ' When the loop runs out without Exit For, lRow ends at Rows.Count. Example: 5 rows and no
        ' match leave lRow = 5, which is returned as -1.
        If lRow > grid.Rows.Count() - 1 Then
            lRow = -1
        End If
        Return lRow
    End Function


    ''' <summary>
    ''' This and the following SetGridAll helpers do nothing for a Nothing collection. Otherwise
    ''' they assign the value to every item, fixed rows and columns included.
    ''' </summary>
    Friend Sub SetGridAllColAllowMerging(ByVal colCollection As C1.Win.C1FlexGrid.ColumnCollection, ByVal bColAllowMerging As Boolean)
        If Not colCollection Is Nothing Then
            For i As Integer = 0 To colCollection.Count - 1
                colCollection(i).AllowMerging = bColAllowMerging
            Next
        End If
    End Sub

    ''' <summary>
    ''' Assigns the same SortFlags to every column.
    ''' </summary>
    Friend Sub SetGridAllColSort(ByVal colCollection As C1.Win.C1FlexGrid.ColumnCollection, ByVal e As C1.Win.C1FlexGrid.SortFlags)
        If Not colCollection Is Nothing Then
            For i As Integer = 0 To colCollection.Count - 1
                colCollection.Item(i).Sort = e
            Next
        End If
    End Sub

    ''' <summary>
    ''' TextAlignFixed affects the fixed (header) cells of each column.
    ''' </summary>
    Friend Sub SetGridAllColTextAlignFixed(ByVal colCollection As C1.Win.C1FlexGrid.ColumnCollection, ByVal e As C1.Win.C1FlexGrid.TextAlignEnum)
        If Not colCollection Is Nothing Then
            For i As Integer = 0 To colCollection.Count - 1
                colCollection(i).TextAlignFixed = e
            Next
        End If
    End Sub

    Friend Sub SetGridAllColTextAlign(ByVal colCollection As C1.Win.C1FlexGrid.ColumnCollection, ByVal e As C1.Win.C1FlexGrid.TextAlignEnum)
        If Not colCollection Is Nothing Then
            For i As Integer = 0 To colCollection.Count - 1
                colCollection(i).TextAlign = e
            Next
        End If
    End Sub

    ''' <summary>
    ''' Every column, fixed ones too, gets the same width.
    ''' </summary>
    Friend Sub SetGridAllColWidth(ByVal colCollection As C1.Win.C1FlexGrid.ColumnCollection, ByVal lColWidth As Integer)
        If Not colCollection Is Nothing Then
            For i As Integer = 0 To colCollection.Count - 1
                colCollection(i).Width = lColWidth
            Next
        End If
    End Sub

    Friend Sub SetGridAllColVisible(ByVal colCollection As C1.Win.C1FlexGrid.ColumnCollection, ByVal bColVisible As Boolean)
        If Not colCollection Is Nothing Then
            For i As Integer = 0 To colCollection.Count - 1
                colCollection(i).Visible = bColVisible
            Next
        End If
    End Sub

    ''' <summary>
    ''' Row-side counterpart of the column merging helper.
    ''' </summary>
    Friend Sub SetGridAllRowAllowMerging(ByVal rowCollection As C1.Win.C1FlexGrid.RowCollection, ByVal bRowAllowMerging As Boolean)
        If Not rowCollection Is Nothing Then
            For i As Integer = 0 To rowCollection.Count - 1
                rowCollection(i).AllowMerging = bRowAllowMerging
            Next
        End If
    End Sub

    ''' <summary>
    ''' Every row, fixed ones too, gets the same height.
    ''' </summary>
    Friend Sub SetGridAllRowHeight(ByVal rowCollection As C1.Win.C1FlexGrid.RowCollection, ByVal lRowHeight As Integer)
        If Not rowCollection Is Nothing Then
            For i As Integer = 0 To rowCollection.Count - 1
                rowCollection(i).Height = lRowHeight
            Next
        End If
    End Sub

    ''' <summary>
    ''' Sets IsNode on every row in the collection.
    ''' </summary>
    Friend Sub SetGridAllRowIsNode(ByVal rowCollection As C1.Win.C1FlexGrid.RowCollection, ByVal bRowIsNode As Boolean)
        If Not rowCollection Is Nothing Then
            For i As Integer = 0 To rowCollection.Count - 1
                rowCollection(i).IsNode = bRowIsNode
            Next
        End If
    End Sub

    ''' <summary>
    ''' Row-side counterpart of the column visibility helper.
    ''' </summary>
    Friend Sub SetGridAllRowVisible(ByVal rowCollection As C1.Win.C1FlexGrid.RowCollection, ByVal bRowVisible As Boolean)
        If Not rowCollection Is Nothing Then
            For i As Integer = 0 To rowCollection.Count - 1
                rowCollection(i).Visible = bRowVisible
            Next
        End If
    End Sub

    ''' <summary>
    ''' A cell with no style of its own (Style is Nothing) reports the grid's Normal back color;
    ''' otherwise the displayed back color of the cell.
    ''' </summary>
    Friend Function GetGridCellBackColor(ByRef gridTarget As C1.Win.C1FlexGrid.C1FlexGrid, lRow As Integer, lCol As Integer) As System.Drawing.Color
        Dim clRet As System.Drawing.Color
        Dim cr As CellRange
        Try
            cr = gridTarget.GetCellRange(lRow, lCol)
            If Not cr.Style Is Nothing Then
                clRet = cr.StyleDisplay.BackColor
            Else
                clRet = gridTarget.Styles.Normal.BackColor
            End If
        Catch
            ' An invalid cell or grid yields White instead of an error.
            clRet = System.Drawing.Color.White
            Err.Clear()
        End Try
        Return clRet
    End Function

    ''' <summary>
    ''' Same lookup as GetGridCellBackColor for the fore color, but without error handling, so an
    ''' invalid cell raises to the caller.
    ''' </summary>
    Friend Function GetGridCellForeColor(ByRef gridTarget As C1.Win.C1FlexGrid.C1FlexGrid, lRow As Integer, lCol As Integer) As System.Drawing.Color
        Dim clRet As System.Drawing.Color
        Dim cr As CellRange
        cr = gridTarget.GetCellRange(lRow, lCol)
        If Not cr.Style Is Nothing Then
            clRet = cr.StyleDisplay.ForeColor
        Else
            clRet = gridTarget.Styles.Normal.ForeColor
        End If
        Return clRet
    End Function

    ''' <summary>
    ''' Reads the cell's UserData through ThatsNull. Any error returns an empty string.
    ''' </summary>
    Friend Function GetGridCellUserData(ByRef grid As C1.Win.C1FlexGrid.C1FlexGrid, lRow As Integer, lCol As Integer) As String
        Dim strRet As String = ""
        Try
            strRet = ThatsNull(grid.GetCellRange(lRow, lCol).UserData)
        Catch
            strRet = ""
        End Try
        Return strRet
    End Function

    ''' <summary>
    ''' Border thickness in pixels per side: 0 for None, 2 for Fixed3D, 1 for any other style.
    ''' GetGridTotalColWidth doubles it to cover both sides.
    ''' </summary>
    Friend Function GetGridEdgeWidth(ByRef gridTarget As C1.Win.C1FlexGrid.C1FlexGrid) As Integer
        Dim lEdgeWidth As Integer
        Select Case gridTarget.BorderStyle
            Case C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.None
                lEdgeWidth = 0
            Case C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.Fixed3D
                lEdgeWidth = 2
            Case Else
                lEdgeWidth = 1
        End Select
        Return lEdgeWidth

    End Function

    ''' <summary>
    ''' Vertical twin of GetGridEdgeWidth; GetGridHeight doubles it for top and bottom.
    ''' </summary>
    Friend Function GetGridEdgeHeight(ByRef gridTarget As C1.Win.C1FlexGrid.C1FlexGrid) As Integer
        Dim lEdgeHeight As Integer
        Select Case gridTarget.BorderStyle
            Case C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.None
                lEdgeHeight = 0
            Case C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.Fixed3D
                lEdgeHeight = 2
            Case Else
                lEdgeHeight = 1
        End Select
        Return lEdgeHeight
    End Function


    ''' <summary>
    ''' Height the control needs to show every visible row, fixed rows included, without scrolling.
    ''' Example: three visible rows of 20 pixels with a Fixed3D border give 60 + 2 * 2 = 64.
    ''' </summary>
    Friend Function GetGridHeight(ByRef gridTarget As C1.Win.C1FlexGrid.C1FlexGrid) As Integer
        Dim lRet As Integer
        Dim lRow As Integer
        Dim lGridAreaHeight As Integer
        With gridTarget
            For lRow = 0 To .Rows.Count - 1
                If .Rows(lRow).Visible Then
                    lGridAreaHeight += .Rows(lRow).HeightDisplay
                End If
            Next
        End With

        lRet = lGridAreaHeight + GetGridEdgeHeight(gridTarget) * 2
        Return lRet
    End Function

    ''' <summary>
    ''' Width counterpart of GetGridHeight: the sum of visible columns' display widths plus both
    ''' borders.
    ''' </summary>
    Friend Function GetGridTotalColWidth(ByRef gridTarget As C1.Win.C1FlexGrid.C1FlexGrid) As Integer
        Dim lRet As Integer
        Dim lCol As Integer
        Dim lGridAreaWidth As Integer
        With gridTarget
            For lCol = 0 To .Cols.Count - 1
                If .Cols(lCol).Visible Then
                    lGridAreaWidth += .Cols(lCol).WidthDisplay
                End If
            Next
        End With
        lRet = lGridAreaWidth + GetGridEdgeWidth(gridTarget) * 2
        Return lRet
    End Function


    ''' <summary>
    ''' Intended to be called from a KeyDown handler. Delete clears the current cell, Ctrl+C copies
    ''' it, Ctrl+V pastes into the cell's editor, and Ctrl+X copies then deletes.
    ''' </summary>
    Friend Sub HandleGridClipBoard(ByVal gridTarget As C1.Win.C1FlexGrid.C1FlexGrid, ByVal e As System.Windows.Forms.KeyEventArgs, Optional ByVal bAllowTab As Boolean = False)
        Dim sClip As String
        Dim bErr As Boolean = False
        Dim i As Integer

        ' Nothing happens unless editing is allowed and the cursor is in a non-fixed cell inside
        ' the grid.
        If Not gridTarget.AllowEditing Then
            bErr = True
        ElseIf gridTarget.Row < gridTarget.Rows.Fixed OrElse gridTarget.Row >= gridTarget.Rows.Count Then
            bErr = True
        ElseIf gridTarget.Col < gridTarget.Cols.Fixed OrElse gridTarget.Col >= gridTarget.Cols.Count Then
            bErr = True
        End If

        If bErr Then Exit Sub

        'Delキー処理
        If e.KeyCode = Keys.Delete AndAlso Not e.Shift Then

            ' Opening the editor and emptying its text leaves the value pending in the editor,
            ' where the grid's normal edit commit handles it.
            gridTarget.StartEditing()
            gridTarget.Editor.Text = ""

        ElseIf e.KeyCode = Keys.C AndAlso e.Control Then

            ' Clearing first means copying an empty cell leaves the clipboard empty, not holding
            ' older content.
            Clipboard.Clear()
            If Len(ThatsNull(gridTarget(gridTarget.Row, gridTarget.Col))) > 0 Then
                Clipboard.SetText(ThatsNull(gridTarget(gridTarget.Row, gridTarget.Col)))
            End If

        ElseIf e.KeyCode = Keys.V AndAlso e.Control Then

            '   ペースト
            '   カンマを含んだデータに要注意!

            sClip = Clipboard.GetText()

            ' With bAllowTab, text that has a tab after its first character keeps only the part
            ' before the first tab. Example: "A<tab>B" pastes as "A". A single tab at position 0
            ' does not trigger the split.
            If bAllowTab AndAlso sClip.LastIndexOf(vbTab) > 0 Then
                sClip = sClip.Split(ControlChars.Tab)(0)
            End If
            If Len(sClip) > 0 Then
                ' The paste goes through the active editor, so its value is committed like a typed
                ' edit.
                gridTarget.StartEditing()
                If TypeOf gridTarget.Editor Is System.Windows.Forms.TextBox Then
                    Dim txtEditor As TextBox = CType(gridTarget.Editor, TextBox)
                    txtEditor.Text = sClip
                    ' Puts the caret after the pasted text.
                    txtEditor.SelectionStart = sClip.Length
                ElseIf TypeOf gridTarget.Editor Is System.Windows.Forms.ComboBox Then

                    Dim cmbEditor As ComboBox = CType(gridTarget.Editor, ComboBox)

                    ' Looks for an item whose text equals the clipboard text. When the loop
                    ' finishes without a match, i equals Items.Count, which the checks below read
                    ' as "not found"; an empty list also gives i = 0 = Count.
                    For i = 0 To cmbEditor.Items.Count - 1
                        If cmbEditor.Items(i).ToString() = sClip Then
                            Exit For
                        End If
                    Next

                    ' A DropDownList combo cannot hold free text, so a paste that matches no item
                    ' is ignored.
                    If cmbEditor.DropDownStyle = ComboBoxStyle.DropDownList Then

                        If i < cmbEditor.Items.Count Then
                            cmbEditor.SelectedIndex = i
                        End If

                    Else

                        If i < cmbEditor.Items.Count Then
                            cmbEditor.SelectedIndex = i
                        Else
                            ' Editable combo with no matching item: the selection is cleared and
                            ' the raw text is typed in instead.
                            cmbEditor.SelectedIndex = -1
                            cmbEditor.Text = sClip
                            cmbEditor.SelectionStart = sClip.Length
                        End If
                    End If
                End If
            End If
        ElseIf e.KeyCode = Keys.X And e.Control Then
            '切り取り
            HandleGridClipBoard(gridTarget, New KeyEventArgs(Keys.C Or Keys.Control), False)
            ' Cut is built from the two branches above: a synthetic Ctrl+C copies the cell, then a
            ' synthetic Delete clears it. Both calls pass the same validity checks again.
            HandleGridClipBoard(gridTarget, New KeyEventArgs(Keys.Delete), False)
        End If

    End Sub

    ''' <summary>
    ''' For use in an OwnerDrawCell handler. The cell is painted normally first, then, in column
    ''' lColTarget below the fixed rows, a dashed vertical line in the cell's own back color is
    ''' drawn on the right edge.
    ''' </summary>
    Friend Sub DrawGridQuantDotedLine(ByVal gridTarget As C1.Win.C1FlexGrid.C1FlexGrid, ByVal e As OwnerDrawCellEventArgs, ByVal lColTarget As Integer)
        e.DrawCell()
        If e.Col = lColTarget And e.Row >= gridTarget.Rows.Fixed Then
            Dim pn As Drawing.Pen = New Drawing.Pen(gridTarget.GetCellRange(e.Row, e.Col).StyleDisplay.BackColor, 1)

            ' With a 1-pixel pen the line sits on the last pixel column inside the cell.
            Dim lX As Integer = CInt(e.Bounds.Right - pn.Width)
            ' Dash and gap lengths are a quarter of the cell height. CInt rounds halves to even,
            ' so a height of 18 gives 4. Example: height 20 gives 5, so dashes run from top+5 to
            ' top+10 and from top+15 to top+20.
            Dim lYBlank As Integer = CInt((e.Bounds.Bottom - e.Bounds.Top) / 4)
            Dim lY As Integer = e.Bounds.Top + lYBlank
            While lY < e.Bounds.Bottom
                e.Graphics.DrawLine(pn, lX, lY, lX, lY + lYBlank)
                lY += lYBlank * 2
            End While
            ' The pen is created per cell and released here.
            pn.Dispose()
        End If
        ' Marked handled for every cell because DrawCell has already painted it, so the grid does
        ' not paint it again.
        e.Handled = True
    End Sub

End Module
