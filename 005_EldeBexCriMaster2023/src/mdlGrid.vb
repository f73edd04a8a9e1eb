' Sets visibility, height, width and alignment for every row or column of a C1FlexGrid, and
' colours single cells or rectangles through named cell styles. A cell's colours are kept in its
' style name as underscore-separated words such as FC: or BC: followed by an OLE colour number, so
' cells with the same look share one style from the grid's Styles collection. SetGridForeColor and
' SetGridBackColor turn a colour into such a word and pass it to SetGridStyle. SetGridStyle merges
' the word with the cell's current style name, orders and de-duplicates the words in
' SortStyleName, and creates a missing style through MakeGridStyle, which reads the FC: and BC:
' words back into colours. The clear routines strip one kind of word with ClearGridStyleWord and
' reassign the cell, while CompareGridBackColor checks the back colour a cell shows.
Option Strict On
Option Explicit On

Imports System.Drawing
Imports System.Drawing.Color
Imports C1.Win.C1FlexGrid

Module mdlGrid

    ''' <summary>
    ''' The loop starts at index 0, so fixed header rows are shown or hidden together with the data
    ''' rows; an empty grid leaves the loop without running.
    ''' </summary>
    Friend Sub SetGridAllRowVisible( _
                            ByRef objGrid As C1.Win.C1FlexGrid.C1FlexGrid, _
                            ByVal bVisible As Boolean)

        Dim lLoopIndex As Integer

        With objGrid
            For lLoopIndex = 0 To .Rows.Count - 1
                .Rows(lLoopIndex).Visible = bVisible
            Next
        End With

    End Sub

    ''' <summary>
    ''' Gives every row, fixed rows included, the same height.
    ''' </summary>
    Friend Sub SetGridAllRowHeight(ByRef objGrid As C1.Win.C1FlexGrid.C1FlexGrid, ByVal lHeight As Int32)

        Dim lLoopIndex As Int32

        With objGrid
            For lLoopIndex = 0 To .Rows.Count - 1
                .Rows(lLoopIndex).Height = lHeight
            Next
        End With

    End Sub

    ''' <summary>
    ''' Gives every column, fixed columns included, the same width.
    ''' </summary>
    Friend Sub SetGridAllColWidth( _
                            ByRef objGrid As C1.Win.C1FlexGrid.C1FlexGrid, _
                            ByVal lWidth As Int32)

        Dim lLoopIndex As Int32

        With objGrid
            For lLoopIndex = 0 To .Cols.Count - 1
                .Cols(lLoopIndex).Width = lWidth
            Next
        End With

    End Sub

    ''' <summary>
    ''' TextAlignFixed is the alignment used in the fixed cells of each column, so scrollable cells
    ''' are left to SetGridAllColTextAlign.
    ''' </summary>
    Friend Sub SetGridAllColTextAlignFixed(ByRef objGrid As C1.Win.C1FlexGrid.C1FlexGrid, _
                            ByVal eTextAlign As C1.Win.C1FlexGrid.TextAlignEnum)

        Dim lLoopIndex As Int32

        With objGrid
            For lLoopIndex = 0 To .Cols.Count - 1
                .Cols(lLoopIndex).TextAlignFixed = eTextAlign
            Next
        End With

    End Sub

    ''' <summary>
    ''' Sets the alignment of the scrollable cells in every column; the fixed cells keep what
    ''' SetGridAllColTextAlignFixed gave them.
    ''' </summary>
    Friend Sub SetGridAllColTextAlign(ByRef objGrid As C1.Win.C1FlexGrid.C1FlexGrid, _
                            ByVal eTextAlign As C1.Win.C1FlexGrid.TextAlignEnum)

        Dim lLoopIndex As Int32

        With objGrid
            For lLoopIndex = 0 To .Cols.Count - 1
                .Cols(lLoopIndex).TextAlign = eTextAlign
            Next
        End With

    End Sub

    ''' <summary>
    ''' Returns True when a cell's back colour matches the given OLE colour. GetCellStyle gives the
    ''' cell's own style, or Nothing when none is assigned, in which case the grid's own BackColor
    ''' is compared instead.
    ''' </summary>
    Friend Function CompareGridBackColor( _
                            ByRef objGrid As C1.Win.C1FlexGrid.C1FlexGrid, _
                            ByVal lRow As Int32, _
                            ByVal lCol As Int32, _
                            ByVal lOleColor As Int32) As Boolean

        Dim csTarget As C1.Win.C1FlexGrid.CellStyle

        csTarget = objGrid.GetCellStyle(lRow, lCol)

        If Not csTarget Is Nothing Then
            ' Colours are compared by ToArgb rather than by Color equality, so a named colour and
            ' the same RGB value made by FromOle count as equal.
            CompareGridBackColor = csTarget.BackColor.ToArgb = System.Drawing.ColorTranslator.FromOle(lOleColor).ToArgb
        Else
            CompareGridBackColor = objGrid.BackColor.ToArgb = System.Drawing.ColorTranslator.FromOle(lOleColor).ToArgb
        End If

    End Function

    ''' <summary>
    ''' The OLE number is turned into a Color for the range version, which turns it back into an OLE
    ''' number for the style name.
    ''' </summary>
    Friend Sub SetGridForeColorOLE( _
                            ByRef grid As C1.Win.C1FlexGrid.C1FlexGrid, _
                            ByVal r1 As Int32, _
                            ByVal c1 As Int32, _
                            ByVal r2 As Int32, _
                            ByVal c2 As Int32, _
                            ByVal oleColor As Int32)

        SetGridForeColor(grid, r1, c1, r2, c2, System.Drawing.ColorTranslator.FromOle(oleColor))

    End Sub

    ''' <summary>
    ''' Passing the start cell again as the end cell colours just that one cell.
    ''' </summary>
    Friend Sub SetGridForeColorOLE( _
                            ByRef grid As C1.Win.C1FlexGrid.C1FlexGrid, _
                            ByVal r1 As Int32, _
                            ByVal c1 As Int32, _
                            ByVal oleColor As Int32)

        SetGridForeColor(grid, r1, c1, r1, c1, System.Drawing.ColorTranslator.FromOle(oleColor))

    End Sub

    ''' <summary>
    ''' Colours a rectangle by giving each cell a style whose name carries an FC: word, while the
    ''' cell's other style words are kept.
    ''' </summary>
    Friend Sub SetGridForeColor( _
                            ByRef grid As C1.Win.C1FlexGrid.C1FlexGrid, _
                            ByVal r1 As Int32, _
                            ByVal c1 As Int32, _
                            ByVal r2 As Int32, _
                            ByVal c2 As Int32, _
                            ByVal systemColor As System.Drawing.Color)

        Dim rLoopIndex As Int32
        Dim cLoopIndex As Int32
        Dim EndRow As Int32
        Dim EndCol As Int32

        ' An end index of zero means the same as the start, so (3, 2, 0, 0) colours only cell 3,2;
        ' a rectangle that ends on row or column 0 is reached only by passing 0 as the start.
        If r2 = 0 Then r2 = r1
        If c2 = 0 Then c2 = c1

        ' Start and end are swapped when given backwards, so (5, 4, 2, 1) covers rows 2 to 5 and
        ' columns 1 to 4.
        If r1 > r2 Then
            EndRow = r1
            r1 = r2
            r2 = EndRow
        End If

        If c1 > c2 Then
            EndCol = c1
            c1 = c2
            c2 = EndCol
        End If

        For rLoopIndex = r1 To r2
            For cLoopIndex = c1 To c2
                ' The word is '_FC:' plus the OLE number, for example '_FC:255'; the leading
                ' underscore gives an empty first word that SortStyleName discards. SetGridStyle
                ' catches its own errors, so a failing cell does not stop this loop.
                Call SetGridStyle(grid, rLoopIndex, cLoopIndex, "_FC:" & System.Drawing.ColorTranslator.ToOle(systemColor))
            Next
        Next


    End Sub

    Friend Sub SetGridForeColor( _
                            ByRef grid As C1.Win.C1FlexGrid.C1FlexGrid, _
                            ByVal r1 As Int32, _
                            ByVal c1 As Int32, _
                            ByVal systemColor As System.Drawing.Color)

        SetGridForeColor(grid, r1, c1, r1, c1, systemColor)

    End Sub

    ''' <summary>
    ''' Removes the fore colour from each cell of a rectangle, with the same zero-end and swap rules
    ''' as SetGridForeColor; cells without a style are skipped.
    ''' </summary>
    Friend Sub SetGridForeColorClear( _
                            ByRef grid As C1.Win.C1FlexGrid.C1FlexGrid, _
                            ByVal r1 As Int32, _
                            ByVal c1 As Int32, _
                            ByVal r2 As Int32, _
                            ByVal c2 As Int32)

        Dim cr As CellRange
        Dim rLoopIndex As Int32
        Dim cLoopIndex As Int32
        Dim EndRow As Int32
        Dim EndCol As Int32

        If r2 = 0 Then r2 = r1
        If c2 = 0 Then c2 = c1

        If r1 > r2 Then
            EndRow = r1
            r1 = r2
            r2 = EndRow
        End If

        If c1 > c2 Then
            EndCol = c1
            c1 = c2
            c2 = EndCol
        End If

        ' Any exception ends the whole loop and is discarded, so cells after the failing one keep
        ' their colour while earlier ones are already cleared.
        Try
            For rLoopIndex = r1 To r2
                For cLoopIndex = c1 To c2
                    cr = grid.GetCellRange(rLoopIndex, cLoopIndex)
                    If Not cr.Style Is Nothing Then
                        ' cr.Style is the shared named style, so the cell is moved to the style
                        ' named without its FC: word and other cells keep their colour.
                        Call ClearGridStyleWord(grid, cr, "FC:")
                    End If
                Next
            Next

        Catch
            Err.Clear()
        End Try

    End Sub

    ''' <summary>
    ''' The OLE overloads of the back colour convert with FromOle in the same way as the fore colour
    ''' ones.
    ''' </summary>
    Friend Sub SetGridBackColorOLE( _
                            ByRef grid As C1.Win.C1FlexGrid.C1FlexGrid, _
                            ByVal r1 As Int32, _
                            ByVal c1 As Int32, _
                            ByVal r2 As Int32, _
                            ByVal c2 As Int32, _
                            ByVal oleColor As Int32)

        SetGridBackColor(grid, r1, c1, r2, c2, System.Drawing.ColorTranslator.FromOle(oleColor))

    End Sub

    Friend Sub SetGridBackColorOLE( _
                            ByRef grid As C1.Win.C1FlexGrid.C1FlexGrid, _
                            ByVal r1 As Int32, _
                            ByVal c1 As Int32, _
                            ByVal oleColor As Int32)

        SetGridBackColor(grid, r1, c1, r1, c1, System.Drawing.ColorTranslator.FromOle(oleColor))

    End Sub

    ''' <summary>
    ''' Same range rules and per-cell SetGridStyle calls as SetGridForeColor, but with a '_BC:' word
    ''' so the colour goes to the background.
    ''' </summary>
    Friend Sub SetGridBackColor( _
                            ByRef grid As C1.Win.C1FlexGrid.C1FlexGrid, _
                            ByVal r1 As Int32, _
                            ByVal c1 As Int32, _
                            ByVal r2 As Int32, _
                            ByVal c2 As Int32, _
                            ByVal systemColor As System.Drawing.Color)

        Dim rLoopIndex As Int32
        Dim cLoopIndex As Int32
        Dim EndRow As Int32
        Dim EndCol As Int32

        If r2 = 0 Then r2 = r1
        If c2 = 0 Then c2 = c1

        If r1 > r2 Then
            EndRow = r1
            r1 = r2
            r2 = EndRow
        End If

        If c1 > c2 Then
            EndCol = c1
            c1 = c2
            c2 = EndCol
        End If

        Try
            For rLoopIndex = r1 To r2
                For cLoopIndex = c1 To c2
                    Call SetGridStyle(grid, rLoopIndex, cLoopIndex, "_BC:" & System.Drawing.ColorTranslator.ToOle(systemColor))
                Next
            Next
        Catch
            Err.Clear()
        End Try


    End Sub

    Friend Sub SetGridBackColor( _
                            ByRef grid As C1.Win.C1FlexGrid.C1FlexGrid, _
                            ByVal r1 As Int32, _
                            ByVal c1 As Int32, _
                            ByVal systemColor As System.Drawing.Color)

        SetGridBackColor(grid, r1, c1, r1, c1, systemColor)

    End Sub

    ''' <summary>
    ''' Removes the BC: word from each cell of a rectangle; an exception ends the loop and is
    ''' discarded.
    ''' </summary>
    Friend Sub SetGridBackColorClear( _
                            ByRef grid As C1.Win.C1FlexGrid.C1FlexGrid, _
                            ByVal r1 As Int32, _
                            ByVal c1 As Int32, _
                            ByVal r2 As Int32, _
                            ByVal c2 As Int32)

        Dim cr As CellRange
        Dim rLoopIndex As Int32
        Dim cLoopIndex As Int32
        Dim EndRow As Int32
        Dim EndCol As Int32

        If r2 = 0 Then r2 = r1
        If c2 = 0 Then c2 = c1

        If r1 > r2 Then
            EndRow = r1
            r1 = r2
            r2 = EndRow
        End If

        If c1 > c2 Then
            EndCol = c1
            c1 = c2
            c2 = EndCol
        End If

        Try
            For rLoopIndex = r1 To r2
                For cLoopIndex = c1 To c2
                    cr = grid.GetCellRange(rLoopIndex, cLoopIndex)
                    If Not cr.Style Is Nothing Then
                        ' Same shared-style rule as the fore colour clear: the cell is moved to
                        ' the style named without its BC: word.
                        Call ClearGridStyleWord(grid, cr, "BC:")
                    End If
                Next
            Next

        Catch
            Err.Clear()
        End Try

    End Sub

    ''' <summary>
    ''' A single cell is cleared by passing it as both start and end.
    ''' </summary>
    Friend Sub SetGridBackColorClear( _
                            ByRef grid As C1.Win.C1FlexGrid.C1FlexGrid, _
                            ByVal r1 As Int32, _
                            ByVal c1 As Int32)

        Call SetGridBackColorClear(grid, r1, c1, r1, c1)

    End Sub

    ''' <summary>
    ''' Applies a style word to each cell of a rectangle. Unless the name contains INIT_, the word
    ''' is combined with the cell's current style name and the result is sorted, so cells with the
    ''' same combination of words share one style.
    ''' </summary>
    Friend Sub SetGridStyle( _
                            ByRef grid As C1.Win.C1FlexGrid.C1FlexGrid, _
                            ByVal r1 As Int32, _
                            ByVal c1 As Int32, _
                           ByVal r2 As Int32, _
                            ByVal c2 As Int32, _
                            ByVal sStyleName As String)

        Dim cr As CellRange
        Dim rLoopIndex As Int32
        Dim cLoopIndex As Int32
        Dim EndRow As Int32
        Dim EndCol As Int32
        Dim sCellStyleName As String

        If r2 = 0 Then r2 = r1
        If c2 = 0 Then c2 = c1

        If r1 > r2 Then
            EndRow = r1
            r1 = r2
            r2 = EndRow
        End If

        If c1 > c2 Then
            EndCol = c1
            c1 = c2
            c2 = EndCol
        End If

        Try
            Dim csTarget As C1.Win.C1FlexGrid.CellStyle
            For rLoopIndex = r1 To r2
                For cLoopIndex = c1 To c2
                    cr = grid.GetCellRange(rLoopIndex, cLoopIndex)
                    sCellStyleName = sStyleName
                    ' A name containing INIT_ in any case is used exactly as given: it replaces
                    ' the cell's style instead of merging with it, and it is not sorted.
                    If sCellStyleName.ToUpper.IndexOf("INIT_") = -1 Then
                        If Not cr.Style Is Nothing Then
                            ' The new word goes in front of the existing name so that, in
                            ' SortStyleName, it wins over an older word of the same group.
                            sCellStyleName = sCellStyleName & "_" & GetStyleName(sCellStyleName, cr.Style, grid)
                        End If
                        ' For example, '_BC:200' on a cell styled 'BC:100_FC:255' becomes
                        ' '_BC:200_BC:100_FC:255', which sorts to 'BC:200_FC:255'.
                        sCellStyleName = SortStyleName(sCellStyleName)
                    End If
                    csTarget = grid.Styles(sCellStyleName)
                    ' A missing style is created once and then reused by every later cell with the
                    ' same name.
                    If csTarget Is Nothing Then
                        csTarget = MakeGridStyle(grid, sCellStyleName)
                    End If
                    cr.Style = grid.Styles(sCellStyleName)
                Next
            Next

        Catch
            ' Any exception stops the remaining cells and is discarded without a report.
            Err.Clear()
        End Try

    End Sub

    Friend Sub SetGridStyle( _
                            ByRef grid As C1.Win.C1FlexGrid.C1FlexGrid, _
                            ByVal r1 As Int32, _
                            ByVal c1 As Int32, _
                            ByVal sStyleName As String)

        Call SetGridStyle(grid, r1, c1, r1, c1, sStyleName)

    End Sub

    ''' <summary>
    ''' Calls Clear on the style object each cell points to; the cell stays assigned to that named
    ''' style, and every other cell assigned the same style shares the emptied object.
    ''' </summary>
    Friend Sub SetGridStyleClear( _
                            ByRef grid As C1.Win.C1FlexGrid.C1FlexGrid, _
                            ByVal r1 As Int32, _
                            ByVal c1 As Int32, _
                            ByVal r2 As Int32, _
                            ByVal c2 As Int32)

        Dim cr As CellRange
        Dim rLoopIndex As Int32
        Dim cLoopIndex As Int32
        Dim EndRow As Int32
        Dim EndCol As Int32

        If r2 = 0 Then r2 = r1
        If c2 = 0 Then c2 = c1

        If r1 > r2 Then
            EndRow = r1
            r1 = r2
            r2 = EndRow
        End If

        If c1 > c2 Then
            EndCol = c1
            c1 = c2
            c2 = EndCol
        End If

        Try
            For rLoopIndex = r1 To r2
                For cLoopIndex = c1 To c2
                    cr = grid.GetCellRange(rLoopIndex, cLoopIndex)
                    If Not cr.Style Is Nothing Then
                        cr.Style.Clear()
                    End If
                Next
            Next

        Catch
            Err.Clear()
        End Try

    End Sub

    Friend Sub SetGridStyleClear( _
                           ByRef grid As C1.Win.C1FlexGrid.C1FlexGrid, _
                           ByVal r1 As Int32, _
                           ByVal c1 As Int32)

        Call SetGridStyleClear(grid, r1, c1, r1, c1)

    End Sub

    ''' <summary>
    ''' Creates the named style and sets its colours from the words in the name, so the name alone
    ''' describes the style.
    ''' </summary>
    Private Function MakeGridStyle( _
                        ByVal gridTarget As C1.Win.C1FlexGrid.C1FlexGrid, _
                        ByVal sStyleName As String) As C1.Win.C1FlexGrid.CellStyle

        Dim li As Int32
        Dim ns() As String
        Dim i As Int32

        Dim g As C1.Win.C1FlexGrid.CellStyle = Nothing

        ' A style whose name matches when compared without case is removed first, so only the new
        ' one is left under that name.
        For i = 0 To gridTarget.Styles.Count - 1
            If gridTarget.Styles(i).Name.ToUpper = sStyleName.ToUpper Then
                gridTarget.Styles.Remove(i)
                Exit For
            End If
        Next

        g = gridTarget.Styles.Add(sStyleName)

        ' Only FC: and BC: words set anything here: the text after the three-character prefix is
        ' read through ThatsNullInt and converted with FromOle. The prefix test is case-sensitive,
        ' which names from SortStyleName meet because they are upper-cased there. Other words such
        ' as LEVEL1 or LEFT stay in the name but add no formatting here.
        ns = Split(sStyleName, "_")
        'ワードごと
        For i = 0 To ns.Length - 1
            If Left(ns(i), 3) = "FC:" Then
                li = ThatsNullInt(Mid(ns(i), 4))
                g.ForeColor = System.Drawing.ColorTranslator.FromOle(li)
            ElseIf Left(ns(i), 3) = "BC:" Then
                li = ThatsNullInt(Mid(ns(i), 4))
                g.BackColor = System.Drawing.ColorTranslator.FromOle(li)
            Else
            End If
        Next

        MakeGridStyle = g

    End Function

    ''' <summary>
    ''' Builds a canonical style name. It keeps the recognised words, at most one per group,
    ''' upper-cases them and joins them with underscores in the fixed keyword order. Unrecognised
    ''' words are dropped, and an input with none gives an empty string.
    ''' </summary>
    Private Function SortStyleName(ByVal sStyleName As String) As String

        Dim ns() As String
        Dim ss As String = ""
        Dim s As String = ""
        Dim bDoneList(2) As Boolean
        Dim ni As Int32

        'ワードに分割

        'スタイル要素のとりあえずの順番（一旦、ワードごと。複不可）
        'level1
        'lebel2
        'level3
        'level4
        'nidan
        'bc:
        'left,center,right
        'red
        'fc:


        ns = Split(sStyleName, "_")
        ' Three groups each allow one word. Group 0 is LEVEL1 to LEVEL4, NIDAN and BC:, group 1 is
        ' LEFT, CENTER and RIGHT, and group 2 is RED and FC:. Because these share a group, a BC:
        ' word put in front of LEVEL2 removes LEVEL2.
        bDoneList(0) = False
        bDoneList(1) = False
        bDoneList(2) = False

        ' The first pass walks the words in input order, so the earliest word of a group is kept
        ' and later words of that group are skipped.
        For ii As Int32 = 0 To ns.Length - 1

            For i As Int32 = 0 To 100

                Select Case i
                    Case 0
                        ss = "LEVEL1"
                        ni = 0
                    Case 1
                        ss = "LEVEL2"
                        ni = 0
                    Case 2
                        ss = "LEVEL3"
                        ni = 0
                    Case 3
                        ss = "LEVEL4"
                        ni = 0
                    Case 4
                        ss = "NIDAN"
                        ni = 0
                    Case 5
                        ss = "BC:"
                        ni = 0
                    Case 6
                        ss = "LEFT"
                        ni = 1
                    Case 7
                        ss = "CENTER"
                        ni = 1
                    Case 8
                        ss = "RIGHT"
                        ni = 1
                    Case 9
                        ss = "RED"
                        ni = 2
                    Case 10
                        ss = "FC:"
                        ni = 2
                    Case Else
                        Exit For
                End Select

                If bDoneList(ni) = False Then
                    If ns(ii).ToUpper = ss Then
                        s = s & "_" & ss
                        bDoneList(ni) = True
                    Else
                        ' A word also matches when it begins with a keyword, which keeps values
                        ' such as 'BC:123' whole.
                        If Left(ns(ii).ToUpper, Len(ss)) = ss Then
                            s = s & "_" & ns(ii).ToUpper
                            bDoneList(ni) = True
                        End If
                    End If
                End If

            Next

        Next

        '上で作ったワードを並び替える
        ns = Split(s, "_")
        ' The second pass emits the kept words in keyword order: '_center_LEVEL2_left' gives
        ' 'LEVEL2_CENTER', with 'left' already dropped by the first pass.
        s = ""

        For ii As Int32 = 0 To 100

            Select Case ii
                Case 0
                    ss = "LEVEL1"
                Case 1
                    ss = "LEVEL2"
                Case 2
                    ss = "LEVEL3"
                Case 3
                    ss = "LEVEL4"
                Case 4
                    ss = "NIDAN"
                Case 5
                    ss = "BC:"
                Case 6
                    ss = "LEFT"
                Case 7
                    ss = "CENTER"
                Case 8
                    ss = "RIGHT"
                Case 9
                    ss = "RED"
                Case 10
                    ss = "FC:"
                Case Else
                    Exit For
            End Select

            For i As Int32 = 0 To ns.Length - 1
                If ns(i).ToUpper = ss Then
                    s = s & ns(i) & "_"
                    Exit For
                Else
                    If Left(ns(i).ToUpper, Len(ss)) = ss Then
                        s = s & ns(i).ToUpper & "_"
                        Exit For
                    End If
                End If
            Next

        Next

        If s.Length > 0 Then
            ' Drops the trailing underscore left by the loop above.
            s = s.Substring(0, s.Length - 1)
        End If

        SortStyleName = s

    End Function

    ''' <summary>
    ''' Moves a cell to a style named like its current one, minus every word that starts with the
    ''' given prefix. Removing words keeps the rest in order, so a sorted name stays sorted;
    ''' 'BC:100_FC:255' without 'FC:' becomes 'BC:100'.
    ''' </summary>
    Private Sub ClearGridStyleWord( _
                    ByVal grid As C1.Win.C1FlexGrid.C1FlexGrid, _
                    ByVal cr As CellRange, _
                    ByVal sPrefix As String)

        Dim s As String = ""
        For Each sWord As String In Split(cr.Style.Name, "_")
            If Left(sWord.ToUpper, 3) <> sPrefix Then s = s & "_" & sWord
        Next
        If s.Length > 0 Then s = s.Substring(1)
        ' Nothing is reassigned when the cell has no such word.
        If s = cr.Style.Name Then Exit Sub
        If s.Length = 0 Then
            ' With no words left, the cell loses its style and falls back to the grid's own
            ' styling.
            cr.Style = Nothing
        Else
            If grid.Styles(s) Is Nothing Then MakeGridStyle(grid, s)
            cr.Style = grid.Styles(s)
        End If

    End Sub

    ''' <summary>
    ''' Returns the style's name, or an empty string for a cell without one; only the style argument
    ''' is read.
    ''' </summary>
    Private Function GetStyleName( _
                    ByVal sStyleName As String, _
                    ByVal cs As C1.Win.C1FlexGrid.CellStyle, _
                    ByVal grid As C1.Win.C1FlexGrid.C1FlexGrid) As String

        If cs Is Nothing Then GetStyleName = "" : Exit Function

        GetStyleName = cs.Name

    End Function

End Module
