''' <summary>
''' Builds a cell grid for one page from ruled-line records, places text records into those cells,
''' joins side-by-side cells that have no vertical rule between them, and then serves cell text by
''' row and column or by a coordinate window inside a cell. Callers set PageNo (and optionally
''' NotTrim), call Analyze with the text rows and line rows, then pick a row through MatrixRow or
''' SetYtoRow and read it with GetColData or GetColDataRange. Analyze collects distinct X and Y
''' coordinates from the lines, then sorts them and folds near neighbours together with SortData and
''' ShellSort; each gap between consecutive coordinates becomes a column or row. The sorted
''' coordinates are kept in mcPointX and mcPointY, which CheckMatrixMergeCell and SetYtoRow read, so
''' both depend on Analyze having run first. msMatrix holds the joined text of each cell, while
''' mtMatrixDetail keeps each text piece with its offset inside the cell for MergeMatrixDetail and
''' GetColDataRange.
''' </summary>
Friend Class ClassAnalyzeAsGrid

    ''' <summary>
    ''' Only line and text rows whose PageNo equals this value are used, so it must be set before
    ''' Analyze.
    ''' </summary>
    Private mlPageNo As Integer ' 対象とするページ番号

    ''' <summary>
    ''' Indexed (row, column); row r lies between mcPointY(r) and mcPointY(r+1), and column c lies
    ''' between mcPointX(c) and mcPointX(c+1).
    ''' </summary>
    Private msMatrix(,) As String   '分析結果
    ''' <summary>
    ''' Filled by CheckMatrixMergeCell: True where a vertical rule runs along the left edge of cell
    ''' (row, column); a False cell in column 1 or above is folded into its left neighbour.
    ''' </summary>
    Private mbMatrixMerge(,) As Boolean ' 結合したマスかどうか
    ''' <summary>
    ''' Sorted grid X coordinates left after Analyze, with points closer than 2 to a kept one
    ''' removed; there is one more entry than there are columns.
    ''' </summary>
    Private mcPointX() As Decimal   '存在するX座標のリスト
    ''' <summary>
    ''' Sorted grid Y coordinates with one more entry than there are rows; SetYtoRow maps a Y value
    ''' to a row through this list.
    ''' </summary>
    Private mcPointY() As Decimal   '存在するY座標のリスト
    ''' <summary>
    ''' Row read by GetColData and GetColDataRange, set by MatrixRow or by SetYtoRow with its
    ''' default argument; -1 or any value past the last row makes both readers return an empty
    ''' string.
    ''' </summary>
    Private mlCurrentRow As Integer

    ''' <summary>
    ''' When True, Analyze and GetColDataRange keep trailing spaces; a single final line break is
    ''' still stripped.
    ''' </summary>
    Private mbNotTrim As Boolean

    Friend WriteOnly Property PageNo() As Integer
        Set(value As Integer)
            mlPageNo = value
        End Set
    End Property
    ''' <summary>
    ''' Selects the row for GetColData and GetColDataRange directly by index, with no range check at
    ''' this point.
    ''' </summary>
    Friend WriteOnly Property MatrixRow() As Integer
        Set(value As Integer)
            mlCurrentRow = value
        End Set
    End Property

    Friend WriteOnly Property NotTrim() As Boolean
        Set(value As Boolean)
            mbNotTrim = value
        End Set
    End Property


    ''' <summary>
    ''' Works in three passes: grid coordinates from targetRowLine, text placement from targetRow,
    ''' then vertical-rule merging and trimming. Both arrays are scanned from the start, and each
    ''' scan stops at the first row of a later page, so each array must be ordered by PageNo
    ''' ascending.
    ''' </summary>
    Friend Sub Analyze(ByRef targetRow() As DataRow, ByRef targetRowLine() As DataRow)

        ' データから罫線座標の座標一覧を作成
        Dim i As Integer, k As Integer
        Dim l As Integer, m As Integer

        ' Coordinates taken from the current line record; i and k say how many entries of cX and
        ' cY to add, from 0 to 2.
        Dim cX(1) As Decimal
        Dim cY(1) As Decimal

        ' Growing lists of distinct coordinates; each starts with one unused slot and is resized
        ' to the count as values are added.
        Dim cPointX(0) As Decimal
        Dim cPointY(0) As Decimal

        Dim lPointXcount As Integer
        Dim lPointYcount As Integer


        Dim n As Integer, o As Integer, p As Integer
        Dim cX1 As Decimal, cY1 As Decimal
        Dim cX2 As Decimal, cY2 As Decimal


        Dim sOperator As String

        ' 罫線データから座標リストを作る
        lPointXcount = 0
        lPointYcount = 0
        If targetRowLine IsNot Nothing AndAlso targetRowLine.Length > 0 Then
            For p = 0 To targetRowLine.Length - 1
                ' Reaching a later page ends the scan; rows from earlier pages are only skipped.
                If ThatsNullInt(targetRowLine(p).Item("PageNo"), 0) > mlPageNo Then
                    ' １行罫線の終了
                    Exit For
                End If
                If ThatsNullInt(targetRowLine(p).Item("PageNo"), 0) = mlPageNo Then
                    cX1 = ThatsNullNum(targetRowLine(p).Item("X1"), 0)
                    cX2 = ThatsNullNum(targetRowLine(p).Item("X2"), 0)
                    cY1 = ThatsNullNum(targetRowLine(p).Item("Y1"), 0)
                    cY2 = ThatsNullNum(targetRowLine(p).Item("Y2"), 0)
                    sOperator = ThatsNull(targetRowLine(p).Item("Operator"))
                    ' For F records, a vertical line adds its X; a horizontal line longer than
                    ' gwInitValueHorizontalLineXLonger adds its Y, plus both end Xs when
                    ' gbInitValueAnalyzeAsGridCheckHrzX is set; any other shape is a rectangle and
                    ' adds both Xs and both Ys. S records follow the same line rules but have no
                    ' rectangle branch. A shorter horizontal line does not add its own Y.
                    Select Case sOperator
                        Case "F" ' 塗り潰し
                            If cX1 = cX2 Then
                                ' 垂直線
                                i = 1
                                cX(0) = cX1
                                k = 0
                            ElseIf cY1 = cY2 Then
                                ' 水平線
                                If Math.Abs(cX1 - cX2) > gwInitValueHorizontalLineXLonger Then

                                    i = 0
                                    k = 1
                                    cY(0) = cY1
                                    If gbInitValueAnalyzeAsGridCheckHrzX Then
                                        i = 2
                                        cX(0) = cX1
                                        cX(1) = cX2
                                    End If
                                End If
                            Else
                                ' 四角形
                                i = 2
                                cX(0) = cX1
                                cX(1) = cX2
                                k = 2
                                cY(0) = cY1
                                cY(1) = cY2
                            End If
                        Case "S"
                            If cX1 = cX2 Then
                                ' 垂直線
                                i = 1
                                cX(0) = cX1
                                k = 0
                            ElseIf cY1 = cY2 Then
                                If Math.Abs(cX1 - cX2) > gwInitValueHorizontalLineXLonger Then
                                    ' 水平線
                                    i = 0
                                    k = 1
                                    cY(0) = cY1
                                    If gbInitValueAnalyzeAsGridCheckHrzX Then
                                        i = 2
                                        cX(0) = cX1
                                        cX(1) = cX2
                                    End If
                                End If
                            End If
                    End Select

                    ' A value is appended only when no exact match is already present, and
                    ' near-equal values are left for SortData to fold; after the inner loop, m
                    ' equals the count exactly when no match was found.
                    For l = 0 To i - 1
                        For m = 0 To lPointXcount - 1
                            If cPointX(m) = cX(l) Then
                                Exit For
                            End If
                        Next
                        If m > lPointXcount - 1 Then
                            lPointXcount += 1
                            ReDim Preserve cPointX(lPointXcount - 1)
                            cPointX(lPointXcount - 1) = cX(l)
                        End If
                    Next
                    For l = 0 To k - 1
                        For m = 0 To lPointYcount - 1
                            If cPointY(m) = cY(l) Then
                                Exit For
                            End If
                        Next
                        If m > lPointYcount - 1 Then
                            lPointYcount += 1
                            ReDim Preserve cPointY(lPointYcount - 1)
                            cPointY(lPointYcount - 1) = cY(l)
                        End If
                    Next
                End If
            Next
        End If

        ' When at least one point exists, sorting also shrinks the arrays and counts as close
        ' points are folded, so afterwards each count equals the length of its array.
        SortData(cPointX, lPointXcount)
        SortData(cPointY, lPointYcount)

        ' マスを作る
        If lPointYcount > 1 And lPointXcount > 1 Then
            ' N distinct Y points and M distinct X points give N-1 rows by M-1 columns; for
            ' example, Y {100,120,140} and X {10,50,90} give a 2 by 2 grid.
            ReDim msMatrix(lPointYcount - 2, lPointXcount - 2)
            ReDim mbMatrixMerge(lPointYcount - 2, lPointXcount - 2)
            ReDim mtMatrixDetail(lPointYcount - 2, lPointXcount - 2) ' 2022/02/17 桁数を渡すセルの座標を保存するために追加

            ' Each detail record starts empty and stores the cell's left, top, width and height;
            ' these fields are Integer, so the Decimal coordinates are rounded to whole numbers
            ' when stored.
            For n = 0 To mtMatrixDetail.GetUpperBound(0)
                For o = 0 To mtMatrixDetail.GetUpperBound(1)
                    ReDim mtMatrixDetail(n, o).Items(0)
                    mtMatrixDetail(n, o).Count = 0
                    mtMatrixDetail(n, o).LeftPos = cPointX(o)
                    mtMatrixDetail(n, o).Top = cPointY(n)
                    mtMatrixDetail(n, o).Width = cPointX(o + 1) - cPointX(o)
                    mtMatrixDetail(n, o).Height = cPointY(n + 1) - cPointY(n)
                Next
            Next
        Else
            ' With fewer than two points on either axis there is no cell, yet a 1 by 1 matrix is
            ' still created so that later bounds checks and reads have something to index; text
            ' placement then finds no cell and the matrix stays empty.
            ReDim msMatrix(0, 0)
            ReDim mbMatrixMerge(0, 0)
            ReDim mtMatrixDetail(0, 0) ' 2022/02/17 桁数を渡すセルの座標を保存するために追加
            ReDim mtMatrixDetail(0, 0).Items(0)
            mtMatrixDetail(0, 0).Count = 0
        End If

        ' Y of the last text placed in each cell; 0 means nothing has been placed yet, so the
        ' first piece gets no line break before it.
        Dim cOldY(msMatrix.GetUpperBound(0), msMatrix.GetUpperBound(1)) As Decimal
        ' マスにデータをならべる

        If targetRow IsNot Nothing AndAlso targetRow.Length > 0 Then
            For i = 0 To targetRow.Length - 1
                If ThatsNullInt(targetRow(i).Item("PageNo"), 0) > mlPageNo Then
                    ' 次ページに行った
                    Exit For
                End If
                If ThatsNullInt(targetRow(i).Item("PageNo"), 0) = mlPageNo Then
                    ' 対象ページ
                    For o = 0 To lPointXcount - 2
                        If ThatsNullNum(targetRow(i).Item("X1"), 0) >= cPointX(o) And ThatsNullNum(targetRow(i).Item("X1"), 0) <= cPointX(o + 1) Then
                            Exit For
                        End If
                    Next
                    ' Same search for the row by Y1, with the same inclusive bounds and the same
                    ' one-past-the-end result on no match.
                    For n = 0 To lPointYcount - 2
                        If ThatsNullNum(targetRow(i).Item("Y1"), 0) >= cPointY(n) And ThatsNullNum(targetRow(i).Item("Y1"), 0) <= cPointY(n + 1) Then
                            Exit For
                        End If
                    Next


                    ' Text outside the grid on either axis is dropped.
                    If n <= lPointYcount - 2 And o <= lPointXcount - 2 Then
                        ' A change of Y from the previous piece in the same cell starts a new
                        ' line, while pieces on the same Y are joined with nothing between them;
                        ' for example, "AB" at Y 105, "CD" at 105 and "E" at 112 give "ABCD", a
                        ' line break, then "E".
                        If cOldY(n, o) > 0 And cOldY(n, o) <> ThatsNullNum(targetRow(i).Item("Y1"), 0) Then
                            msMatrix(n, o) = msMatrix(n, o) & vbCrLf
                        End If
                        msMatrix(n, o) = msMatrix(n, o) & ThatsNull(targetRow(i).Item("Text"))

                        ' Each piece is also stored with its offset from the cell's left and top
                        ' edges; MergeMatrixDetail re-bases these offsets and GetColDataRange
                        ' filters on them.
                        mtMatrixDetail(n, o).Count += 1
                        ReDim Preserve mtMatrixDetail(n, o).Items(mtMatrixDetail(n, o).Count - 1)  ' 2022/02/17 桁数を渡すセルの座標を保存するために追加
                        mtMatrixDetail(n, o).Items(mtMatrixDetail(n, o).Count - 1).sText = ThatsNull(targetRow(i).Item("Text"))
                        mtMatrixDetail(n, o).Items(mtMatrixDetail(n, o).Count - 1).cX = ThatsNull(targetRow(i).Item("X1")) - cPointX(o)
                        mtMatrixDetail(n, o).Items(mtMatrixDetail(n, o).Count - 1).cY = ThatsNull(targetRow(i).Item("Y1")) - cPointY(n)

                        cOldY(n, o) = ThatsNullNum(targetRow(i).Item("Y1"), 0)

                    End If

                End If
            Next
        End If

        ' The grid must be stored here, before CheckMatrixMergeCell runs, because that method and
        ' SetYtoRow read these fields rather than the locals.
        mcPointX = cPointX
        mcPointY = cPointY

        ' Merging runs before trimming because it rebuilds merged cell text from the stored
        ' pieces.
        CheckMatrixMergeCell(targetRowLine)

        For n = 0 To msMatrix.GetUpperBound(0)
            For o = 0 To msMatrix.GetUpperBound(1)


                ' RTrim removes trailing spaces only, so a trailing line break is removed
                ' separately below, and at most one CRLF is stripped.
                If mbNotTrim = False Then
                    msMatrix(n, o) = RTrim(msMatrix(n, o))
                End If
                If Right(msMatrix(n, o), 2) = vbCrLf Then
                    msMatrix(n, o) = Left(msMatrix(n, o), Len(msMatrix(n, o)) - 2)
                End If


            Next
        Next

    End Sub
    ''' <summary>
    ''' Sorts the first lPointCount values ascending and drops every value less than 2 above the
    ''' last kept one, shrinking both the array and the count; for example, {10, 11, 15, 16.5, 30}
    ''' keeps 10, 15 and 30 and returns a count of 3. Each value is compared with the last kept one,
    ''' so 10, 11.5, 13 keeps 10 and 13.
    ''' </summary>
    Private Sub SortData(ByRef cPoint() As Decimal, ByRef lPointCount As Integer)

        ' データを並べ替える
        If lPointCount > 0 Then
            Dim cOldData As Decimal
            Dim lNewDataCount As Integer

            ' 並べ替え
            ShellSort(cPoint, lPointCount)

            ' 一旦小さい座標をチェック
            cOldData = cPoint(0)
            lNewDataCount = lPointCount
            For i As Integer = 1 To lPointCount - 1
                If cPoint(i) - cOldData < 2 Then
                    ' Dropped values are moved to the end by this large marker and the second
                    ' sort, so cutting the array to the new count removes exactly those values, as
                    ' long as real coordinates stay below the marker.
                    cPoint(i) = 999999
                    lNewDataCount -= 1
                Else
                    cOldData = cPoint(i)
                End If
            Next
            ShellSort(cPoint, lPointCount)
            lPointCount = lNewDataCount
            ReDim Preserve cPoint(lPointCount - 1)
        End If
    End Sub
    ''' <summary>
    ''' Sorts the first lCount entries ascending, starting with a gap of half the count and halving
    ''' it down to 1; for each gap, every chain k, k+span, k+2*span is insertion-sorted by swapping
    ''' backwards. Entries past lCount are left untouched.
    ''' </summary>
    Private Sub ShellSort(ByRef cData() As Decimal, ByVal lCount As Integer)
        On Error Resume Next
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim span As Integer
        Dim w As Decimal

        ' ソート（シェルソート）
        span = lCount \ 2
        Do While span > 0
            k = 0
            Do While k < span
                j = k + span
                Do While j < lCount
                    i = j - span
                    Do While i >= k
                        If cData(i + span) < cData(i) Then
                            w = cData(i + span)
                            cData(i + span) = cData(i)
                            cData(i) = w
                            i = i - span
                        Else
                            Exit Do
                        End If
                    Loop
                    j += span
                Loop
                k += 1
            Loop
            span = span \ 2
        Loop

    End Sub
    ''' <summary>
    ''' Finds which cells have a vertical rule on their left edge and joins each cell without one
    ''' into the cell to its left. Vertical lines of either operator and both vertical sides of F
    ''' rectangles are considered, and horizontal lines mark nothing.
    ''' </summary>
    Private Sub CheckMatrixMergeCell(ByRef targetRowLine() As DataRow)

        Dim i As Integer, k As Integer
        Dim cTemp As Decimal
        Dim cX(1) As Decimal
        Dim cY1V(1) As Decimal
        Dim cY2V(1) As Decimal
        Dim n As Integer
        Dim l As Integer
        Dim m As Integer
        Dim o As Integer, p As Integer
        Dim sOperator As String
        ' セルの結合チェック
        ' 縦線の始点・終点がマスをまたがっていたらそのマスは結合している
        If targetRowLine IsNot Nothing AndAlso targetRowLine.Length > 0 Then
            For o = 0 To targetRowLine.Length - 1
                If ThatsNullInt(targetRowLine(o).Item("PageNo"), 0) > mlPageNo Then
                    ' １行罫線の終了
                    Exit For
                End If
                If ThatsNullInt(targetRowLine(o).Item("PageNo"), 0) = mlPageNo Then
                    sOperator = ThatsNull(targetRowLine(o).Item("Operator"))
                    Select Case sOperator
                        Case "F"
                            If ThatsNullNum(targetRowLine(o).Item("X1"), 0) = ThatsNullNum(targetRowLine(o).Item("X2"), 0) Then
                                ' 垂直線
                                n = 1
                                cX(0) = ThatsNullNum(targetRowLine(o).Item("X1"), 0)
                                cY1V(0) = ThatsNullNum(targetRowLine(o).Item("Y1"), 0)
                                cY2V(0) = ThatsNullNum(targetRowLine(o).Item("Y2"), 0)
                            ElseIf ThatsNullNum(targetRowLine(o).Item("Y1"), 0) = ThatsNullNum(targetRowLine(o).Item("Y2"), 0) Then
                                ' 水平線
                                n = 0
                            Else
                                ' 四角形
                                n = 2

                                cX(0) = ThatsNullNum(targetRowLine(o).Item("X1"), 0)
                                cY1V(0) = ThatsNullNum(targetRowLine(o).Item("Y1"), 0)
                                cY2V(0) = ThatsNullNum(targetRowLine(o).Item("Y2"), 0)

                                cX(1) = ThatsNullNum(targetRowLine(o).Item("X2"), 0)
                                cY1V(1) = ThatsNullNum(targetRowLine(o).Item("Y1"), 0)
                                cY2V(1) = ThatsNullNum(targetRowLine(o).Item("Y2"), 0)
                            End If
                        Case "S"
                            If ThatsNullNum(targetRowLine(o).Item("X1"), 0) = ThatsNullNum(targetRowLine(o).Item("X2"), 0) Then
                                ' 垂直線
                                n = 1
                                cX(0) = ThatsNullNum(targetRowLine(o).Item("X1"), 0)
                                cY1V(0) = ThatsNullNum(targetRowLine(o).Item("Y1"), 0)
                                cY2V(0) = ThatsNullNum(targetRowLine(o).Item("Y2"), 0)
                            ElseIf ThatsNullNum(targetRowLine(o).Item("Y1"), 0) = ThatsNullNum(targetRowLine(o).Item("Y2"), 0) Then
                                ' 水平線
                                n = 0
                            End If
                    End Select

                    If n > 0 Then
                        For l = 0 To n - 1
                            ' Each endpoint is snapped to the largest grid point not more than 2
                            ' above it, scanning from the top of the list down; for example, with
                            ' Y points {100,120,140}, a Y1 of 118.5 snaps to 120 and 117 snaps to
                            ' 100. A value more than 2 below the first point stays unchanged.
                            For i = UBound(mcPointX) To 0 Step -1
                                If cX(l) >= mcPointX(i) - 2 Then
                                    cX(l) = mcPointX(i)
                                    Exit For
                                End If
                            Next
                        Next
                        For l = 0 To n - 1
                            For i = UBound(mcPointY) To 0 Step -1
                                If cY1V(l) >= mcPointY(i) - 2 Then
                                    cY1V(l) = mcPointY(i)
                                    Exit For
                                End If
                            Next
                        Next
                        For l = 0 To n - 1
                            For i = UBound(mcPointY) To 0 Step -1
                                If cY2V(l) >= mcPointY(i) - 2 Then
                                    cY2V(l) = mcPointY(i)
                                    Exit For
                                End If
                            Next
                        Next

                        ' Line ends may come in either order, so they are ordered before being
                        ' turned into a row range.
                        For l = 0 To n - 1
                            If cY1V(l) > cY2V(l) Then
                                cTemp = cY1V(l)
                                cY1V(l) = cY2V(l)
                                cY2V(l) = cTemp
                            End If
                        Next

                        ' A rule belongs to the column whose left edge it sits on, found with a
                        ' half-open span; a rule on the last X point has no column to its right
                        ' and is skipped.
                        For l = 0 To n - 1
                            For k = 0 To UBound(mcPointX) - 1
                                If cX(l) >= mcPointX(k) And cX(l) < mcPointX(k + 1) Then
                                    Exit For
                                End If
                            Next
                            If k <= UBound(mcPointX) - 1 Then
                                ' Marks rows from the one starting at Y1 up to the one ending at
                                ' Y2, without moving the current row. SetYtoRow returns one past
                                ' the last row for the last grid point, so a rule reaching the
                                ' bottom edge still covers the last row; for example, with Y
                                ' {100,120,140}, a rule from 100 to 140 gives m = 0 and p = 2 - 1
                                ' = 1.
                                m = SetYtoRow(cY1V(l), False)
                                p = SetYtoRow(cY2V(l), False) - 1
                                If m > -1 And p > -1 Then
                                    For i = m To p
                                        mbMatrixMerge(i, k) = True
                                    Next
                                End If
                            End If
                        Next
                    End If

                End If
            Next

            ' Walking columns right to left lets content cascade: if columns 1 and 2 of a row both
            ' lack a left rule, column 2 folds into 1 and then column 1, now holding both, folds
            ' into 0. Column 0 is never folded, and each vacated cell becomes an empty string.
            For i = 0 To mbMatrixMerge.GetUpperBound(0)
                For k = mbMatrixMerge.GetUpperBound(1) To 1 Step -1
                    If mbMatrixMerge(i, k) = False Then
                        msMatrix(i, k - 1) = MergeMatrixDetail(i, k - 1, k)
                        msMatrix(i, k) = ""
                    End If
                Next
            Next
        End If

    End Sub

    ''' <summary>
    ''' Geometry and text pieces for each cell, parallel to msMatrix and created in Analyze.
    ''' </summary>
    Private mtMatrixDetail(,) As TypeMatrixDetails ' 2022/02/17 桁数を渡すセルの座標を保存するために追加
    Friend Structure TypeMatrixDetails ' 2022/02/17 桁数を渡すセルの座標を保存するために追加
        Dim Items() As TypeMatrixDetail ' 座標、データをセットしたときの添字で保存
        Dim Count As Integer ' 複数のセルを結合したときの件数チェック用
        Dim LeftPos As Integer ' 行の左座標、マス検索の上で必要な変数ではないが結合後の差分計算に利用
        Dim Top As Integer ' 行の上座標
        Dim Width As Integer ' セルの幅
        Dim Height As Integer ' セルの高さ
        ''' <summary>
        ''' Gives target its own new Items array, because arrays are reference types and plain
        ''' assignment of the structure would share Items; with Count 0, target still gets one blank
        ''' item.
        ''' </summary>
        Friend Sub Clone(ByRef target As TypeMatrixDetails)
            Dim iはんてんカウンタ As Integer

            If Count > 0 Then
                ReDim target.Items(Count - 1)
                For iはんてんカウンタ = 0 To Count - 1
                    target.Items(iはんてんカウンタ).sText = Items(iはんてんカウンタ).sText
                    target.Items(iはんてんカウンタ).cX = Items(iはんてんカウンタ).cX
                    target.Items(iはんてんカウンタ).cY = Items(iはんてんカウンタ).cY
                Next
            Else
                ReDim target.Items(0)
                target.Items(0).sText = ""
                target.Items(0).cX = 0
                target.Items(0).cY = 0
            End If
            target.Count = Count
            target.LeftPos = LeftPos
            target.Top = Top
            target.Width = Width
            target.Height = Height

        End Sub
    End Structure
    ''' <summary>
    ''' One text piece; cX and cY are offsets from the owning cell's left and top edges.
    ''' </summary>
    Friend Structure TypeMatrixDetail
        Dim sText As String
        Dim cX As Decimal
        Dim cY As Decimal
    End Structure

    ''' <summary>
    ''' Moves the pieces of cell (lRow, lColSource) into (lRow, lColTarget), empties the source and
    ''' returns the target's rebuilt text. The target's width grows by the source width even when
    ''' the source is empty, so a default-width GetColDataRange later covers the joined span.
    ''' </summary>
    Private Function MergeMatrixDetail(ByVal lRow As Integer, ByVal lColTarget As Integer, ByVal lColSource As Integer) As String
        Dim i As Integer, k As Integer
        Dim lRowSaveCount As Integer
        Dim tMatrixDetailsTemp As TypeMatrixDetails
        Dim lSort() As Integer
        Dim sReturn As String = ""

        mtMatrixDetail(lRow, lColTarget).Width += mtMatrixDetail(lRow, lColSource).Width
        ' An empty source leaves the target text unchanged; the caller blanks the source's text in
        ' msMatrix.
        If mtMatrixDetail(lRow, lColSource).Count = 0 Then
            ' 空の場合
            Return msMatrix(lRow, lColTarget)
        End If

        lRowSaveCount = mtMatrixDetail(lRow, lColTarget).Count

        mtMatrixDetail(lRow, lColTarget).Count += mtMatrixDetail(lRow, lColSource).Count
        ReDim Preserve mtMatrixDetail(lRow, lColTarget).Items(mtMatrixDetail(lRow, lColTarget).Count - 1)
        For i = 0 To mtMatrixDetail(lRow, lColSource).Count - 1
            mtMatrixDetail(lRow, lColTarget).Items(i + lRowSaveCount).sText = mtMatrixDetail(lRow, lColSource).Items(i).sText
            ' Offsets are re-based from the source's left edge to the target's; for example,
            ' target LeftPos 100, source LeftPos 160 and piece cX 5 give 65.
            mtMatrixDetail(lRow, lColTarget).Items(i + lRowSaveCount).cX = mtMatrixDetail(lRow, lColSource).Items(i).cX + mtMatrixDetail(lRow, lColSource).LeftPos - mtMatrixDetail(lRow, lColTarget).LeftPos
            mtMatrixDetail(lRow, lColTarget).Items(i + lRowSaveCount).cY = mtMatrixDetail(lRow, lColSource).Items(i).cY

            ' Source pieces are cleared and its count is zeroed so that nothing is read from the
            ' source again later in the cascade or by GetColDataRange.
            mtMatrixDetail(lRow, lColSource).Items(i).sText = ""
            mtMatrixDetail(lRow, lColSource).Items(i).cX = 0
            mtMatrixDetail(lRow, lColSource).Items(i).cY = 0
        Next
        mtMatrixDetail(lRow, lColSource).Count = 0

        ' Ranks by counting: lSort(i) counts the pieces that come before piece i by cY, then cX,
        ' then original index, so the ranks are distinct and run from 0 to Count-1. For example,
        ' pieces (cY, cX) = (10,20), (5,0), (10,3) get ranks 2, 0 and 1.
        If mtMatrixDetail(lRow, lColTarget).Count > 1 Then
            ReDim lSort(mtMatrixDetail(lRow, lColTarget).Count - 1)
            For i = 0 To mtMatrixDetail(lRow, lColTarget).Count - 1
                For k = 0 To mtMatrixDetail(lRow, lColTarget).Count - 1
                    If k <> i Then
                        If mtMatrixDetail(lRow, lColTarget).Items(i).cY > mtMatrixDetail(lRow, lColTarget).Items(k).cY Then
                            lSort(i) += 1
                        ElseIf mtMatrixDetail(lRow, lColTarget).Items(i).cY = mtMatrixDetail(lRow, lColTarget).Items(k).cY Then
                            If mtMatrixDetail(lRow, lColTarget).Items(i).cX > mtMatrixDetail(lRow, lColTarget).Items(k).cX Then
                                lSort(i) += 1
                            ElseIf mtMatrixDetail(lRow, lColTarget).Items(i).cX = mtMatrixDetail(lRow, lColTarget).Items(k).cX Then
                                If i > k Then
                                    lSort(i) += 1
                                End If
                            End If
                        End If
                    End If
                Next
            Next

            ' Pieces are written to their rank position from a copy, because writing in place
            ' would overwrite pieces that have not been moved yet.
            mtMatrixDetail(lRow, lColTarget).Clone(tMatrixDetailsTemp)
            For i = 0 To mtMatrixDetail(lRow, lColTarget).Count - 1
                mtMatrixDetail(lRow, lColTarget).Items(lSort(i)).sText = tMatrixDetailsTemp.Items(i).sText
                mtMatrixDetail(lRow, lColTarget).Items(lSort(i)).cX = tMatrixDetailsTemp.Items(i).cX
                mtMatrixDetail(lRow, lColTarget).Items(lSort(i)).cY = tMatrixDetailsTemp.Items(i).cY
            Next

        End If

        ' Text is rebuilt in reading order with a line break wherever cY changes, the same way
        ' Analyze joins pieces.
        If mtMatrixDetail(lRow, lColTarget).Count > 0 Then
            sReturn = mtMatrixDetail(lRow, lColTarget).Items(0).sText
            For i = 1 To mtMatrixDetail(lRow, lColTarget).Count - 1
                If mtMatrixDetail(lRow, lColTarget).Items(i).cY <> mtMatrixDetail(lRow, lColTarget).Items(i - 1).cY Then
                    sReturn = sReturn & vbCrLf
                End If
                sReturn = sReturn & mtMatrixDetail(lRow, lColTarget).Items(i).sText
            Next
        End If


        Return sReturn

    End Function


    ''' <summary>
    ''' Maps a Y value to the row whose span holds it, with an inclusive lower and exclusive upper
    ''' bound. A value equal to the last grid point returns UBound(mcPointY), one past the last row,
    ''' and any other value outside the grid gives -1; for example, with points {100,120,140}, 130
    ''' gives 1, 140 gives 2, and 150 or 90 give -1. Unless bMoveCurrentRow is False, the result
    ''' also becomes the current row.
    ''' </summary>
    Friend Function SetYtoRow(ByVal cY1 As Decimal, Optional ByVal bMoveCurrentRow As Boolean = True) As Integer
        On Error Resume Next
        Dim i As Integer
        For i = 0 To UBound(mcPointY) - 1
            If cY1 >= mcPointY(i) And cY1 < mcPointY(i + 1) Then
                Exit For
            End If
        Next
        If i > UBound(mcPointY) - 1 Then
            If cY1 = mcPointY(UBound(mcPointY)) Then
                i = i

            Else
                i = -1
            End If
        End If

        SetYtoRow = i
        If bMoveCurrentRow Then
            mlCurrentRow = i
        End If

    End Function

    ''' <summary>
    ''' Returns the text of a column in the current row, or an empty string when the row or column
    ''' is out of range.
    ''' </summary>
    Friend Function GetColData(ByVal lCol As Integer) As String
        On Error Resume Next

        If mlCurrentRow < 0 Or mlCurrentRow > UBound(msMatrix) Then
            GetColData = ""
        Else
            If lCol < 0 Or lCol > UBound(msMatrix, 2) Then
                GetColData = ""
            Else
                GetColData = msMatrix(mlCurrentRow, lCol)
            End If
        End If


    End Function

    ''' <summary>
    ''' sPara is tab separated: the column, then X0, Y0, X1 and Y1 as offsets inside the cell.
    ''' Pieces whose offsets fall within these inclusive bounds are joined in stored order, with a
    ''' line break each time cY changes; for example, 3, 0, 0, 40, 0 takes column 3's pieces with cX
    ''' from 0 to 40 at any height within the cell.
    ''' </summary>
    Friend Function GetColDataRange(ByVal sPara As String) As String
        On Error Resume Next

        Dim st() As String
        Dim lCol As Integer
        Dim cX(1) As Decimal
        Dim cY(1) As Decimal

        Dim cOldY As Decimal
        Dim i As Integer
        GetColDataRange = ""

        st = Split(sPara, vbTab, , CompareMethod.Binary)
        ' Padding to five fields means shorter input can still index st(1) to st(4).
        ReDim Preserve st(4)
        lCol = ThatsNullNum(st(0), 0)
        cX(0) = ThatsNullNum(st(1), 0)
        cY(0) = ThatsNullNum(st(2), 0)
        cX(1) = ThatsNullNum(st(3), 0)
        cY(1) = ThatsNullNum(st(4), 0)

        If mlCurrentRow < 0 Or mlCurrentRow > UBound(msMatrix) Then
            GetColDataRange = ""
        Else
            If lCol < 0 Or lCol > UBound(msMatrix, 2) Then
                GetColDataRange = ""
            Else
                ' An X1 or Y1 of 0 stands for the full width or height of the cell, which after
                ' merging is the joined width.
                If cX(1) = 0 Then cX(1) = mtMatrixDetail(mlCurrentRow, lCol).Width ' 2022/02/17 桁数を渡すセルの座標を保存するために追加
                If cY(1) = 0 Then cY(1) = mtMatrixDetail(mlCurrentRow, lCol).Height

                ' -1 marks that nothing has been taken yet, so the first matching piece gets no
                ' break before it.
                cOldY = -1 ' 2022/02/17 桁数を渡すセルの座標を保存するために追加
                For i = 0 To mtMatrixDetail(mlCurrentRow, lCol).Count - 1
                    If mtMatrixDetail(mlCurrentRow, lCol).Items(i).cY >= cY(0) And mtMatrixDetail(mlCurrentRow, lCol).Items(i).cY <= cY(1) Then
                        If mtMatrixDetail(mlCurrentRow, lCol).Items(i).cX >= cX(0) And mtMatrixDetail(mlCurrentRow, lCol).Items(i).cX <= cX(1) Then
                            If cOldY <> -1 And cOldY <> mtMatrixDetail(mlCurrentRow, lCol).Items(i).cY Then
                                GetColDataRange = GetColDataRange & vbCrLf
                            End If
                            GetColDataRange = GetColDataRange & mtMatrixDetail(mlCurrentRow, lCol).Items(i).sText
                            cOldY = mtMatrixDetail(mlCurrentRow, lCol).Items(i).cY
                        End If
                    End If
                Next i
            End If
        End If

        ' Applies the same final trimming that Analyze applies to cell text.
        If mbNotTrim = False Then
            GetColDataRange = RTrim(GetColDataRange)
        End If
        If Right(GetColDataRange, 2) = vbCrLf Then
            GetColDataRange = Left(GetColDataRange, Len(GetColDataRange) - 2)
        End If


    End Function

End Class
