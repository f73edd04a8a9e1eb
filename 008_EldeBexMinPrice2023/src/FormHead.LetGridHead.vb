' Keeps a set of heading grids on the form in step and fills their two-row heading cells.
' GridFixed holds the user-resizable column layout; after a resize its widths are stored in
' mnColSizeKHead and copied onto GridHead0, GridHead1 and GridHead2, which sit side by side across
' GroupMain1. The three heading grids scroll together vertically, with mbInScroll1 guarding
' against the scroll handlers re-entering each other, and they are pinned to a horizontal position
' of zero. LetGridHeadQuantAll walks every item as a pair of rows: the upper row shows the
' heading-1 value and the lower row the heading-2 value, both read from hidden columns of the
' upper row.
Partial Friend Class FormHead
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' True only while one heading grid is pushing its scroll position to the other two. Assigning
    ''' ScrollPosition can raise AfterScroll on those grids, and the flag makes those nested calls
    ''' do nothing instead of echoing back.
    ''' </summary>
    Private mbInScroll1 As Boolean

    '//------------------------------------
    '// Grid_AfterScroll
    '// 機能   : スクロール時の処理
    '//------------------------------------
    Public Sub GridHead_AfterScroll(ByVal sender As System.Object, ByVal e As C1.Win.C1FlexGrid.RangeEventArgs) Handles GridHead2.AfterScroll, GridHead1.AfterScroll, GridHead0.AfterScroll
        ' The three branches are identical apart from which grid is the source. Each one first
        ' forces the source's X back to 0 while keeping its Y, then copies the whole position to
        ' the other two grids.
        Dim vFPoint As New Point
        If sender.Equals(GridHead0) Then
            If Not mbInScroll1 Then
                Try
                    '水平ポジションは常に「0」で良い。
                    If GridHead0.ScrollPosition.X <> 0 Then
                        vFPoint = New Point(0, GridHead0.ScrollPosition.Y)
                        GridHead0.ScrollPosition = vFPoint
                    End If

                    ' The flag is set only after the sender's own X has been corrected, so it
                    ' guards just the copies to the sibling grids.
                    mbInScroll1 = True
                    ' 垂直スクロールには同期する
                    GridHead1.ScrollPosition = GridHead0.ScrollPosition
                    GridHead2.ScrollPosition = GridHead0.ScrollPosition
                Finally
                    ' Finally clears the flag even if an assignment throws; otherwise every later
                    ' scroll would be ignored.
                    mbInScroll1 = False
                End Try
            End If
        ElseIf sender.Equals(GridHead1) Then
            If Not mbInScroll1 Then
                Try
                    '水平ポジションは常に「0」で良い。
                    If GridHead1.ScrollPosition.X <> 0 Then
                        vFPoint = New Point(0, GridHead1.ScrollPosition.Y)
                        GridHead1.ScrollPosition = vFPoint
                    End If

                    mbInScroll1 = True
                    ' 垂直スクロールには同期する
                    GridHead0.ScrollPosition = GridHead1.ScrollPosition
                    GridHead2.ScrollPosition = GridHead1.ScrollPosition
                Finally
                    mbInScroll1 = False
                End Try
            End If
        ElseIf sender.Equals(GridHead2) Then
            If Not mbInScroll1 Then
                Try
                    '水平ポジションは常に「0」で良い。
                    If GridHead2.ScrollPosition.X <> 0 Then
                        vFPoint = New Point(0, GridHead2.ScrollPosition.Y)
                        GridHead2.ScrollPosition = vFPoint
                    End If

                    mbInScroll1 = True
                    ' 垂直スクロールには同期する
                    GridHead0.ScrollPosition = GridHead2.ScrollPosition
                    GridHead1.ScrollPosition = GridHead2.ScrollPosition
                Finally
                    mbInScroll1 = False
                End Try
            End If
        End If
        ' This handler has no On Error Resume Next, so this only clears an Err value left over
        ' from earlier code.
        If Err.Number Then Err.Clear()
    End Sub

    '//------------------------------------
    '// GridExplain_DoubleClick
    '// 機能   : 説明企画グリッドにてダブルクリックされた時の処理
    '//------------------------------------
    Private Sub GridExplain_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles GridExplain.DoubleClick
        On Error Resume Next
        ' The dialog is used only while the explanation grid is read-only. In edit mode the
        ' double-click is left to in-place editing.
        If GridExplain.AllowEditing = False Then
            Using frm As DialogExpMinPriceEdit = New DialogExpMinPriceEdit
                ' A non-empty return from ShowForm is treated as "something was changed". The
                ' Using block disposes the dialog whichever way it closes.
                If frm.ShowForm(mlMinPriceBigIndex) <> "" Then
                    '修正されたので再計算する
                    CalcMinPrice()
                    SetLabelInfomation()

                    mbEdited = True
                End If
            End Using
        End If
        If Err.Number Then Err.Clear()
    End Sub

    '//------------------------------------
    '// Grid_AfterScroll
    '// 機能   : スクロール時の処理
    '//------------------------------------
    Private Sub GridFixed_AfterScroll(ByVal sender As System.Object, ByVal e As C1.Win.C1FlexGrid.RangeEventArgs) Handles GridFixed.AfterScroll
        On Error Resume Next
        Dim vFPoint As New Point
        With GridFixed
            '水平ポジションは常に「0」で良い。
            If .ScrollPosition.X <> 0 Then
                vFPoint = New Point(0, .ScrollPosition.Y)
                .ScrollPosition = vFPoint
            End If
        End With
        If Err.Number Then Err.Clear()
    End Sub

    '//------------------------------------
    '// GridFixed_AfterUserResize
    '// 機能   : 列幅変更後の処理
    '//------------------------------------
    Public Sub GridFixed_AfterUserResize(ByVal sender As System.Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles GridFixed.AfterResizeColumn
        On Error Resume Next
        ' GBase_Height and the final lWid from the loop below are not read later, because lWid is
        ' reset before each use.
        Dim GBase_Height As Short = 3

        Dim lWid As Integer = 0
        Dim nResizeColFrom As Short
        Dim nRowFrom As Integer
        Dim nRowTo As Integer
        Dim nColSel As Short
        Dim nColTo As Short

        With GridFixed
            .Top = GridHead0.Top
            ' GridFixed is kept aligned with GridHead0 and two grid rows tall. Its single row 0 is
            ' stretched to the full control height.
            .Height = gGridHeight * 2
            .Rows(0).Height = .Height

            '現在の列幅をテーブルに記録する
            lWid = 0
            ' Columns 0 to 17 of GridFixed are scanned. Columns 8, 9, 10 and 17 are skipped, so
            ' their entries in mnColSizeKHead keep whatever was stored earlier.
            For nResizeColFrom = 0 To 17
                Select Case nResizeColFrom
                    Case 8, 9, 10, 17
                        'ドラッグ不能
                    Case Else
                        mnColSizeKHead(nResizeColFrom) = .Cols(nResizeColFrom).WidthDisplay
                        '幅に"0"があれば、途中で緑線があっても広げていった時に読めない（"0"だと意味ない）のでドラッグされても"6"と記憶する
                        If mnColSizeKHead(nResizeColFrom) < 6 Then
                            mnColSizeKHead(nResizeColFrom) = 6
                        End If
                End Select
                lWid = lWid + .Cols(nResizeColFrom).WidthDisplay
            Next nResizeColFrom
        End With

        ' Scroll bars and drawing are switched off while the three grids are resized and moved.
        ' They are restored in the same order afterwards.
        GridHead0.ScrollBars = ScrollBars.None
        GridHead1.ScrollBars = ScrollBars.None
        GridHead2.ScrollBars = ScrollBars.None
        RedrawOFF(0)

        '----------1つ目
        With GridHead0
            .Left = 0
            ' GridHead0's columns 0 and 4 to 8 take stored widths 0 to 5. Columns 9 and 10 are
            ' hidden with width 0, and columns 1 to 3 keep their current widths.
            .Cols(0).Width = mnColSizeKHead(0)
            .Cols(4).Width = mnColSizeKHead(1)
            .Cols(5).Width = mnColSizeKHead(2)
            .Cols(6).Width = mnColSizeKHead(3)
            .Cols(7).Width = mnColSizeKHead(4)
            .Cols(8).Width = mnColSizeKHead(5)
            .Cols(9).Width = 0
            .Cols(10).Width = 0

            '１つ目のグリッドの幅を調整する
            lWid = 0
            ' The sum of the displayed widths of GridHead0's columns 0 to 10 is GridHead0's
            ' content width. It decides where GridHead1 starts, not GridHead0's own width, which
            ' spans to the right edge of GroupMain1.
            For nResizeColFrom = 0 To 10
                lWid = lWid + .Cols(nResizeColFrom).WidthDisplay
            Next nResizeColFrom
            .Width = GroupMain1.Width - .Left
        End With
        '----------


        '----------2つ目
        With GridHead1
            .Left = GridHead0.Left + lWid
            ' GridHead1's four columns take stored widths 8 to 11. Entries 8, 9 and 10 are never
            ' refreshed by the loop above, so only column 3 follows a user drag.
            .Cols(0).Width = mnColSizeKHead(8)
            .Cols(1).Width = mnColSizeKHead(9)
            .Cols(2).Width = mnColSizeKHead(10)
            .Cols(3).Width = mnColSizeKHead(11)

            '見出し全体の幅より「出力条件」の幅をはみ出さないように制御する
            lWid = .Cols(0).WidthDisplay + .Cols(1).WidthDisplay + .Cols(2).WidthDisplay + .Cols(3).WidthDisplay
            ' If GridHead1 would start beyond the group's right edge, its width is set to 0
            ' instead of a negative value.
            If GroupMain1.Width - .Left > 0 Then
                .Width = GroupMain1.Width - .Left
            Else
                .Width = 0
            End If
        End With
        '----------

        '----------3つ目
        With GridHead2
            '見出し全体の幅より「出力条件」の幅をはみ出さないように制御する
            If GroupMain1.Width - SystemInformation.VerticalScrollBarWidth < GridHead1.Left + lWid Then
                .Width = GroupMain1.Width - (GroupMain1.Width - SystemInformation.VerticalScrollBarWidth)
                .Left = GroupMain1.Width - SystemInformation.VerticalScrollBarWidth
            Else
                .Width = GroupMain1.Width - (GridHead1.Left + lWid)
                .Left = GridHead1.Left + lWid
            End If

            ' GridHead2's first column takes stored width 17, which the loop never records; its
            ' second column is a fixed 10 pixels.
            .Cols(0).Width = mnColSizeKHead(17)
            .Cols(1).Width = 10
        End With
        '----------

        GridHead0.ScrollBars = ScrollBars.Vertical
        GridHead1.ScrollBars = ScrollBars.Vertical
        GridHead2.ScrollBars = ScrollBars.Vertical
        RedrawON(1)

        '選択が見出し範囲なら操作範囲になり、何故か小計行まで選択してしまう（解らないバグ@C1GridだろうがVB6と違う)
        With GridHead1
            ' The selection is restored only when GridHead1 has rows below its fixed rows. Row,
            ' column and extents are GridHead1's own,
            ' read before any assignment.
            If .Rows.Count - 1 >= .Rows.Fixed Then
                ' Row, RowSel, Col and ColSel are written back in that order: anchor row, then
                ' extent row, then anchor column, then extent column.
                nRowFrom = .Row
                nRowTo = .RowSel
                nColSel = .Col
                nColTo = .ColSel
                .Row = nRowFrom
                .RowSel = nRowTo
                .Col = nColSel
                .ColSel = nColTo
            End If
        End With

        If Err.Number Then Err.Clear()
    End Sub

    Private Sub SetGridColHiddenUnitPrice(ByRef bValue As Boolean)
        On Error Resume Next

        If Err.Number Then Err.Clear()
    End Sub

    '//------------------------------------
    '// LetGridHeadQuantAll
    '// 機能   :   数量を表示する
    '//------------------------------------
    Public Sub LetGridHeadQuantAll()
        On Error Resume Next

        Dim nRow As Integer

        ' Each item occupies two rows, so only every upper row is visited; each Let routine fills
        ' row nRow + 1 itself. The row range comes from GridHead0 but the values are written to
        ' GridHead1 and GridHead2, so the grids are expected to have the same row count.
        For nRow = GridHead0.Rows.Fixed To GridHead0.Rows.Count - 1 Step 2
            '価格
            Call LetGridHeadPrice(GridHead1, nRow)
            '合計
            Call LetGridHeadTotal(GridHead1, nRow)
            '単価
            Call LetGridHeadUnitPrice(GridHead1, nRow)
            'アウトライン1,2
            Call LetGridHeadOutline1(GridHead2, nRow)
            Call LetGridHeadOutline2(GridHead2, nRow)
        Next nRow

        If Err.Number Then Err.Clear()
    End Sub

    '//------------------------------------
    '// LetGridHeadPrice
    '// 機能   : 価格を見出しグリッドに表示する
    '// 備考   : 価格は価格１と価格２をしたに表示している
    '                    但し、mintMoveWay(27) = 0の時は同じなら１段目は表示していない
    '//------------------------------------
    Public Sub LetGridHeadPrice(ByRef vsgTarget As C1.Win.C1FlexGrid.C1FlexGrid, ByVal lRowUpper As Integer)

        '戻り値
        '１ 【price1】 （見出し部表示）
        ' 1　見出し1 見出し2 （共に、見出し部表示)
        '＝外貨＝     ⇒ 【price】 （詳細品名のprice1~5設定内容)
        '２ ＝円貨＝ 　⇒ 【price】 （詳細品名のprice1~5設定内容)
        On Error Resume Next

        Dim i As Integer, a As Integer, b As Integer

        ' a is the lower row of the item. b and i are grid columns holding the price for headings
        ' chosen by gnCboItem(0) and gnCboItem(1).
        a = (lRowUpper + 1)
        b = GetColHead1(GEnumColHead1Index.ePrice1, gnCboItem(0) - 1)
        i = GetColHead1(GEnumColHead1Index.ePrice1, gnCboItem(1) - 1)

        With vsgTarget
            ' The upper row shows the heading-1 price; all source values are read from the upper
            ' row only.
            .Item(lRowUpper, 2) = TenChaun(ThatsNull(.Item(lRowUpper, b)))
            ' When gMoveWay(27) is 0, the lower row is left blank if both headings give the same
            ' text. Otherwise the heading-2 price is always shown.
            If gMoveWay(27) = 0 Then
                If ThatsNull(.Item(lRowUpper, b)) <> ThatsNull(.Item(lRowUpper, i)) Then
                    '数量か単価がどれかが違うなら結果を出力する
                    .Item(a, 2) = TenChaun(.Item(lRowUpper, i))
                Else
                    '数量と単価が同じなら出力なし（空白を入れる）
                    .Item(a, 2) = ""
                End If
            Else
                .Item(a, 2) = TenChaun(.Item(lRowUpper, i))
            End If

            '余白出力
            .Item(lRowUpper, 58) = .Item(lRowUpper, 2)
            .Item(a, 58) = .Item(a, 2)

            ' Both cells are reset to black first so that a cell that was red does not stay red
            ' after its value changes.
            Call SetGridForeColor(vsgTarget, lRowUpper, 2, Color.Black)
            Call SetGridForeColor(vsgTarget, a, 2, Color.Black)
            ' A cell turns red only when both its price and the matching SPrice column read as 0,
            ' with null counted as 0. Example: price empty and SPrice 0 gives red; price 0 and
            ' SPrice 150 stays black.
            If ThatsNullNum(.Item(lRowUpper, b), 0) = 0 Then
                If ThatsNullNum(.Item(lRowUpper, GetColHead1(GEnumColHead1Index.eSPrice1, gnCboItem(0) - 1)), 0) = 0 Then
                    Call SetGridForeColor(vsgTarget, lRowUpper, 2, Color.Red)
                End If
            End If
            If ThatsNullNum(.Item(lRowUpper, i), 0) = 0 Then
                If ThatsNullNum(.Item(lRowUpper, GetColHead1(GEnumColHead1Index.eSPrice1, gnCboItem(1) - 1)), 0) = 0 Then
                    Call SetGridForeColor(vsgTarget, a, 2, Color.Red)
                End If
            End If
        End With

        If Err.Number Then Err.Clear()
    End Sub

    '//------------------------------------
    '// LetGridHeadTotal
    '// 機能   : 合計を見出しグリッドに表示する
    '// 備考   : 合計は１段目は見出し１、２段目は見出し２を表示している
    '                    但し、mintMoveWay(27) = 0の時は同じなら１行は表示していない
    '//------------------------------------
    Public Sub LetGridHeadTotal(ByRef vsgTarget As C1.Win.C1FlexGrid.C1FlexGrid, ByVal lRowUpper As Integer)

        '戻り値
        '７　合計
        On Error Resume Next

        Dim i As Integer, a As Integer, b As Integer

        a = (lRowUpper + 1)
        ' Same two-row pattern as LetGridHeadPrice, using the total columns and writing to grid
        ' column 3, with no colouring.
        b = GetColHead1(GEnumColHead1Index.eTotal1, gnCboItem(0) - 1)
        i = GetColHead1(GEnumColHead1Index.eTotal1, gnCboItem(1) - 1)

        With vsgTarget
            '単価（見出し１として表示）
            .Item(lRowUpper, 3) = TenChaun(ThatsNull(.Item(lRowUpper, b)))
            If gMoveWay(27) = 0 Then
                If ThatsNull(.Item(lRowUpper, b)) <> ThatsNull(.Item(lRowUpper, i)) Then
                    '数量か単価がどれかが違うなら結果を出力する
                    .Item(a, 3) = TenChaun(ThatsNull(.Item(lRowUpper, i)))
                Else
                    '数量と単価が同じなら出力なし（空白を入れる）
                    .Item(a, 3) = ""
                End If
            Else
                '単価
                .Item(a, 3) = TenChaun(ThatsNull(.Item(lRowUpper, i)))
            End If
        End With

        If Err.Number Then Err.Clear()
    End Sub


    '//------------------------------------
    '// LetGridHeadUnitPrice
    '// 機能   : 単価を見出しグリッドに表示する
    '// 備考   : 単価は１段目は単価１、２段目は単価２を表示している
    '                    但し、mintMoveWay(27) = 0の時は同じなら１行は表示していない
    '//------------------------------------
    Public Sub LetGridHeadUnitPrice(ByRef vsgTarget As C1.Win.C1FlexGrid.C1FlexGrid, ByVal lRowUpper As Integer)

        On Error Resume Next
        Dim i As Integer, a As Integer, b As Integer, c As Integer, e As Integer, f As Integer

        a = (lRowUpper + 1)

        With vsgTarget
            'K,G,単価(UU),合計(UU)' *で書かれているものはＡＤＯ接続により取得した列番号ではなく固定
            '  Kに詳細設定     10→0　７列目 の項目を入れる
            '  Gに詳細設定     11→0　８列目
            '　単価に詳細設定   12→0　９行目
            '　合計に詳細設定  13→0　１０行目
            For f = 1 To 4
                ' Choose picks the f-th pair of enum members. b is the source field, mapped to
                ' real grid columns c and i through GetColHead1. e is used directly as the
                ' destination column number. Example: f = 3 reads the columns for eUUPrice1 and
                ' writes to column eUUPrice.
                b = CInt(Choose(f, GEnumColHead1Index.eUKPrice1, GEnumColHead1Index.eUGPrice1, GEnumColHead1Index.eUUPrice1, GEnumColHead1Index.eUUTotal1))
                e = CInt(Choose(f, GEnumColHead1Index.eUKPrice, GEnumColHead1Index.eUGPrice, GEnumColHead1Index.eUUPrice, GEnumColHead1Index.eUUTotal))

                '見出し定義テーブルの列をグリッドの列に直す
                c = GetColHead1(CType(b, GEnumColHead1Index), gnCboItem(0) - 1)
                i = GetColHead1(CType(b, GEnumColHead1Index), gnCboItem(1) - 1)

                '単価（見出し１として表示）
                .Item(lRowUpper, e) = TenChaun(ThatsNull(.Item(lRowUpper, c)))
                ' Per field, the lower row follows the same blank-when-equal rule as the price.
                If gMoveWay(27) = 0 Then                    '数量と単価が同じなら出力なし（空白を入れる）
                    If ThatsNull(.Item(lRowUpper, c)) <> ThatsNull(.Item(lRowUpper, i)) Then
                        .Item(a, e) = TenChaun(.Item(lRowUpper, i))
                    Else
                        .Item(a, e) = ""
                    End If
                Else        '単価
                    .Item(a, e) = TenChaun(.Item(lRowUpper, i))
                End If
            Next
        End With

        If Err.Number Then Err.Clear()
    End Sub

    '//------------------------------------
    '// LetGridHeadOutline1
    '// 機能   : アウトライン１を見出しグリッドに表示する
    '// 備考   : アウトライン１は１段目は見出し１、２段目は見出し２を表示している
    '                    但し、mintMoveWay(27) = 0の時は同じなら１行は表示していない
    '//------------------------------------
    Public Sub LetGridHeadOutline1(ByRef vsgTarget As C1.Win.C1FlexGrid.C1FlexGrid, ByVal lRowUpper As Integer)
        '戻り値
        '1     【outline1】 （詳細品名のoutline1設定箇所）
        '１　見出し1 見出し2 （共に、見出し部表示）
        '－ 外  貨 － 　　    ⇒ 　　【outline1】 （詳細品名の設定内容)
        '－ 内   貨 － 　　　　またはすべてが隠しであれば ⇒ 　　（行出力しない）
        '先頭が０以上で以降が０でなければ【出力範囲記号】を出力

        On Error Resume Next
        Dim a As Integer, b As Integer, c As Integer

        a = (lRowUpper + 1)

        ' Outline 1 is copied into column 0 without TenChaun, and its values are compared as they
        ' stand, without ThatsNull.
        b = GetColHead2(GEnumColHead2Index.eOut1, gnCboItem(0) - 1)
        c = GetColHead2(GEnumColHead2Index.eOut1, gnCboItem(1) - 1)

        With vsgTarget
            .Item(lRowUpper, 0) = .Item(lRowUpper, b)
            If gMoveWay(27) = 0 Then
                If .Item(lRowUpper, b) <> .Item(lRowUpper, c) Then
                    .Item(a, 0) = .Item(lRowUpper, c)
                Else
                    .Item(a, 0) = ""
                End If
            Else
                .Item(a, 0) = .Item(lRowUpper, c)
            End If
        End With

        If Err.Number Then Err.Clear()
    End Sub

    '//------------------------------------
    '// LetGridHeadOutline2
    '// 機能   : アウトライン２を見出しグリッドに表示する
    '// 備考   : アウトライン２は１段目は見出し１、２段目は見出し２を表示している
    '                    但し、mintMoveWay(27) = 0の時は同じなら１行は表示していない
    '//------------------------------------
    Public Sub LetGridHeadOutline2(ByRef vsgTarget As C1.Win.C1FlexGrid.C1FlexGrid, ByVal lRowUpper As Integer)

        '戻り値
        '１　見出し1 見出し2 （共に、見出し部表示）
        '－ 外  貨 － 　　    ⇒ 　　【outline2】 （詳細品名の設定内容)
        '－ 内   貨 － 　　　　またはすべてが隠しであれば ⇒ 　　（行出力しない）
        '先頭が０以上で以降が０でなければ【出力範囲記号】を出力

        On Error Resume Next
        Dim a As Integer, b As Integer, c As Integer

        a = (lRowUpper + 1)

        ' Outline 2 goes to column 1 using the same rules as outline 1.
        b = GetColHead2(GEnumColHead2Index.eOut2, gnCboItem(0) - 1)
        c = GetColHead2(GEnumColHead2Index.eOut2, gnCboItem(1) - 1)

        With vsgTarget
            .Item(lRowUpper, 1) = .Item(lRowUpper, b)
            If gMoveWay(27) = 0 Then
                If .Item(lRowUpper, b) <> .Item(lRowUpper, c) Then
                    .Item(a, 1) = .Item(lRowUpper, c)
                Else
                    .Item(a, 1) = ""
                End If
            Else
                .Item(a, 1) = .Item(lRowUpper, c)
            End If

            ' When gMoveWay(12) is 0 and column 13 of the upper row has text, that text is
            ' appended on a new line to the upper cell only. This happens after the comparison
            ' above, so it does not affect whether the lower row is blanked. Example: "A" with
            ' column 13 "X" gives "A", a line break, then "X".
            If gMoveWay(12) = 0 Then
                If Len(.Item(lRowUpper, 13)) > 0 Then
                    '出力範囲記号
                    .Item(lRowUpper, 1) = .Item(lRowUpper, 1) & vbCrLf & .Item(lRowUpper, 13)
                End If
            End If
        End With

        If Err.Number Then Err.Clear()
    End Sub

    Private Sub SetDBPrice()
        On Error Resume Next

        ' The arrays are declared and passed without being filled, so every row index and price
        ' sent below is the element's default value.
        Dim cRowIndex(4, 3) As Decimal
        Dim cPriceN(3) As Decimal
        Dim cSPriceN(3) As Decimal
        Dim c() As Integer = {100, 200, 300, 400, 500, 501, 502, 503, 600, 601, 602, 603, 645, 646, 647, 648}

        ' All entries for the listed keys are removed first. Then only keys 100 to 400 are added
        ' back, one per price column of heading 2, and the other listed keys stay deleted.
        gclsDataPublic.DeleteTarget(c)
        '見出し２
        '         +価格１書き込み　１つ目
        '         +価格２書き込み　２つ目
        '         +価格３書き込み　３つ目
        '         +価格４書き込み　４つ目
        gclsDataPublic.Add(100, geExp, cRowIndex(0, 0), cPriceN(0), "-999999", "-999999", "-999999")
        gclsDataPublic.Add(200, geExp, cRowIndex(0, 1), cPriceN(1), "-999999", "-999999", "-999999")
        gclsDataPublic.Add(300, geExp, cRowIndex(0, 2), cPriceN(2), "-999999", "-999999", "-999999")
        gclsDataPublic.Add(400, geExp, cRowIndex(0, 3), cPriceN(3), "-999999", "-999999", "-999999")

        If Err.Number Then Err.Clear()
    End Sub

End Class
