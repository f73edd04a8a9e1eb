' Sets up and lays out the heading grids of FormHead and keeps them sized with the window. The
' caption grids GridHead1 and GridHead2 are filled first, and GridHead2 copies GridHead1's row
' count, so GridHead1 must be set up before it. ReSizeGridHead places the grids with zero widths,
' and ResizeForm then sets their widths and places them side by side from the sums of their
' visible column widths. StartColWidthSet spreads GridFixed's column widths over gDispWidth. The
' Resize handler scales every control, updates gDispMagW, gDispMagH and gDispWidth, and runs the
' layout again. Every procedure uses On Error Resume Next, skips any statement that raises an
' error, and clears Err at the end.
Option Strict Off
Option Explicit On

Imports C1.Win.C1FlexGrid

Partial Friend Class FormHead
    Inherits System.Windows.Forms.Form

#Region "グリッドヘッド行情報設定"

    ''' <summary>
    ''' Each data item takes a pair of rows under the caption row: with gGridRows(enTaget) = 5,
    ''' Rows.Count is 9, made of row 0 for captions and rows 1–8 as four odd/even pairs.
    ''' </summary>
    Private Sub DispInitGridHead1(ByRef enTaget As GEnumOptMain, ByRef nIndex As Integer)

        ' A statement that raises an error is skipped and setup continues with the next one, so
        ' one failing cell or column assignment does not stop the remaining captions and styles.
        On Error Resume Next

        With GridHead1
            '行列初期設定
            .Rows.Count = gGridRows(enTaget) * 2 - 1

            'ﾍｯﾀﾞｰ表示
            .Item(0, 0) = "数 量"
            ' Later code reaches columns by these names, such as .Cols("ReQuant") and
            ' .Cols("Total") below, so each name must stay on the same index as its caption.
            .Cols(0).Name = "IntQuant"
            .Item(0, 1) = "数 量"
            .Cols(1).Name = "ReQuant"
            .Item(0, 2) = "単　価"
            .Cols(2).Name = "Price"
            .Item(0, 3) = "金　額"
            .Cols(3).Name = "Total"

            ' Columns 4–15 repeat the quantity, unit price and amount triple for four variants,
            ' with numbered names Quant1..4, Price1..4 and Total1..4.
            .Item(0, 4) = "(標準)数量"
            .Cols(4).Name = "Quant1"
            .Item(0, 5) = "(標準)単価"
            .Cols(5).Name = "Price1"
            .Item(0, 6) = "(標準)金額"
            .Cols(6).Name = "Total1"

            .Item(0, 7) = "(実行)数量"
            .Cols(7).Name = "Quant2"
            .Item(0, 8) = "(実行)単価"
            .Cols(8).Name = "Price2"
            .Item(0, 9) = "(実行)金額"
            .Cols(9).Name = "Total2"

            .Item(0, 10) = "(予備1)数量"
            .Cols(10).Name = "Quant3"
            .Item(0, 11) = "(予備1)単価"
            .Cols(11).Name = "Price3"
            .Item(0, 12) = "(予備1)金額"
            .Cols(12).Name = "Total3"

            .Item(0, 13) = "(予備2)数量"
            .Cols(13).Name = "Quant4"
            .Item(0, 14) = "(予備2)単価"
            .Cols(14).Name = "Price4"
            .Item(0, 15) = "(予備2)金額"
            .Cols(15).Name = "Total4"

            'ｵｲﾙｼｮｯｸ対応↑

            '行の高さ設定
            If gMoveWay(12) = 0 Then 'eGMoveRowOrColSet
                ' When gMoveWay(12) is 0, odd rows get double height and even rows are collapsed
                ' to height 0, so only the first row of each pair shows; otherwise every row gets
                ' gGridHeight.
                For nrcount As Integer = 1 To .Rows.Count - 1
                    Select Case nrcount Mod 2
                        Case 1
                            .Rows(nrcount).Height = gGridHeight * 2
                        Case Else
                            .Rows(nrcount).Height = 0
                    End Select
                Next
            Else
                SetGridAllRowHeight(.Rows, gGridHeight)
            End If

            '縦線削除
            SetGridAllColWidth(.Cols, 0)

            ' Set after both branches, so the caption row is double height in either mode.
            .Rows(0).Height = gGridHeight * 2

            .Styles.Fixed.TextAlign = TextAlignEnum.CenterCenter
            .Styles.Normal.TextAlign = TextAlignEnum.RightCenter

            .Cols("ReQuant").TextAlign = TextAlignEnum.LeftCenter
            ' "#,###" adds thousands separators, so 1234567 shows as "1,234,567", and a zero
            ' amount shows as empty text.
            .Cols("Total").Format = "#,###"
            '背景色付け
            For lngRow As Integer = 2 To .Rows.Count - 1 Step 2
                ' Only column 3 of the even rows, the second row of each pair, is tinted; for 9
                ' rows that is rows 2, 4, 6 and 8.
                SetGridBackColorOLE(GridHead1, lngRow, 3, gtColorValue.HeadLowerBack)
            Next
        End With

        If Err.Number <> 0 Then Err.Clear()
    End Sub

    ''' <summary>
    ''' Takes its row count from GridHead1, so DispInitGridHead1 must run first or the two grids'
    ''' rows will not line up.
    ''' </summary>
    Private Sub DispInitGridHead2(ByRef enTaget As GEnumOptMain, ByRef nIndex As Integer)

        On Error Resume Next

        With GridHead2

            '行数指定
            .Rows.Count = GridHead1.Rows.Count
            .Styles.Normal.WordWrap = False
            ' Text stays on one line and the last column stretches to fill whatever grid width
            ' remains.
            .ExtendLastCol = True
            'ﾍｯﾀﾞｰ表示
            .Item(0, 0) = "摘 要1" 'ｵｲﾙｼｮｯｸ対応
            .Cols(0).Name = "OutLine1"
            .Item(0, 1) = "摘 要2" 'ｵｲﾙｼｮｯｸ対応
            .Cols(1).Name = "OutLine2"

            .Item(0, 2) = "予備" 'ｵｲﾙｼｮｯｸ対応
            .Cols(2).Name = "Yobi"

            '（標準）摘要
            .Item(0, 3) = "(標準)摘要1" 'ｵｲﾙｼｮｯｸ対応
            .Cols(3).Name = "Out1"
            .Item(0, 4) = "(標準)摘要2" 'ｵｲﾙｼｮｯｸ対応
            .Cols(4).Name = "Out2"
            '（実行）摘要
            .Item(0, 5) = "(実行)摘要1" 'ｵｲﾙｼｮｯｸ対応
            .Cols(5).Name = "Out3"
            .Item(0, 6) = "(実行)摘要2" 'ｵｲﾙｼｮｯｸ対応
            .Cols(6).Name = "Out4"

            '（予備1）摘要
            .Item(0, 7) = "(予備1)摘要1" 'ｵｲﾙｼｮｯｸ対応
            .Cols(7).Name = "Out5"
            .Item(0, 8) = "(予備1)摘要2" 'ｵｲﾙｼｮｯｸ対応
            .Cols(8).Name = "Out6"

            '（予備2）摘要
            .Item(0, 9) = "(予備2)摘要1" 'ｵｲﾙｼｮｯｸ対応
            .Cols(9).Name = "Out7"
            .Item(0, 10) = "(予備2)摘要2" 'ｵｲﾙｼｮｯｸ対応
            .Cols(10).Name = "Out8"

            .Item(0, 11) = "規格1" 'ｵｲﾙｼｮｯｸ対応
            .Cols(11).Name = "Stand1"
            .Item(0, 12) = "規格2" 'ｵｲﾙｼｮｯｸ対応
            .Cols(12).Name = "Stand2"

            .Item(0, 13) = "ﾕｰｻﾞｰｺｰﾄﾞ" 'ｵｲﾙｼｮｯｸ対応
            .Cols(13).Name = "User"

            .Item(0, 14) = "参考文献" 'ｵｲﾙｼｮｯｸ対応
            .Cols(14).Name = "Book"

            .Item(0, 15) = "複合単価" 'ｵｲﾙｼｮｯｸ対応
            .Cols(15).Name = "FPrice"

            .Item(0, 16) = "更新日付" 'ｵｲﾙｼｮｯｸ対応
            .Cols(16).Name = "KDate"

            .Styles.Fixed.TextAlign = TextAlignEnum.CenterCenter
            .Styles.Normal.TextAlign = TextAlignEnum.LeftCenter

            'ｵｲﾙｼｮｯｸ対応↑

            '縦線削除
            SetGridAllColWidth(.Cols, 0)

            '行の高さ設定
            If gMoveWay(12) = 0 Then 'eGMoveRowOrColSet
                ' Same pairing rule as GridHead1, so rows in both grids keep equal heights and
                ' stay aligned.
                For nrcount As Integer = 1 To .Rows.Count - 1
                    Select Case nrcount Mod 2
                        Case 1
                            .Rows(nrcount).Height = gGridHeight * 2
                        Case Else
                            .Rows(nrcount).Height = 0
                    End Select
                Next
            Else
                SetGridAllRowHeight(.Rows, gGridHeight)
            End If

            ' The caption row is double height, matching GridHead1's caption row.
            .Rows(0).Height = gGridHeight * 2

            'GridHead1と同じ高さにする
            '背景色付け
            For lngRow As Integer = 2 To .Rows.Count - 1 Step 2
                ' Tints column 1 on the same even rows that GridHead1 tints.
                SetGridBackColorOLE(GridHead2, lngRow, 1, gtColorValue.HeadLowerBack)
            Next

        End With

        If Err.Number <> 0 Then Err.Clear()
    End Sub


    '------------------------------------------------------------------------------
    '　機能：数算出表の見出しグリッドのサイズ変更
    '------------------------------------------------------------------------------
    '　引数：（I/ )enTaget    - 処理対象識別子
    '　　　：（I/ )nIndex     - 処理対象行番号
    '　備考：
    '------------------------------------------------------------------------------
    Private Sub ReSizeGridHead(ByRef enTaget As GEnumOptMain, ByRef nIndex As Short)

        On Error Resume Next

        ' One rectangle is reused as scratch for the bounds of each grid in turn.
        Dim tRect As System.Drawing.Rectangle  '位置_大きさ

        ' GridHead0 runs the full height of GroupMain1 from its top at zero width; ResizeForm
        ' later gives GridHead0 and GridHead1 their real widths.
        tRect.X = 0
        tRect.Y = 0
        tRect.Width = 0
        tRect.Height = GroupMain1.Height - tRect.Y
        GridHead0.SetBounds(tRect.X, tRect.Y, tRect.Width, tRect.Height)

        tRect.X = 0
        tRect.Y = GridHead0.Top
        tRect.Width = 0
        tRect.Height = GridHead0.Height
        GridHead1.SetBounds(tRect.X, tRect.Y, tRect.Width, tRect.Height)

        ' GridHead2 starts at GridHead1's left edge and takes the rest of GroupMain1's width.
        tRect.X = GridHead1.Left
        tRect.Y = GridHead0.Top
        tRect.Width = GroupMain1.Width - GridHead1.Left
        tRect.Height = GridHead0.Height
        GridHead2.SetBounds(tRect.X, tRect.Y, tRect.Width, tRect.Height)

        tRect.X = 0
        tRect.Y = GridHead0.Top
        ' GridFixed spans the group width less one vertical scrollbar and is exactly one row high,
        ' the height of its row 0.
        tRect.Width = GroupMain1.Width - SystemInformation.VerticalScrollBarWidth
        tRect.Height = GridFixed.Rows(0).Height
        GridFixed.SetBounds(tRect.X, tRect.Y, tRect.Width, tRect.Height)

        ' Brought to front so the one-row GridFixed lies over the top edge of the heading grids.
        GridFixed.BringToFront()

        If Err.Number <> 0 Then Err.Clear()
    End Sub

    '------------------------------------------------------------------------------
    '　機能：見出し数算出表グリッドサイズ変更
    '------------------------------------------------------------------------------
    '　引数：（I/ )GetTaget  - 処理対象
    '　備考：
    '------------------------------------------------------------------------------
    Public Sub ResizeForm(ByRef GetTaget As GEnumOptMain)
        On Error Resume Next

        With Me

            Dim HeadGrdFix As C1FlexGrid 'ヘッダー部
            Dim HeadGrd1 As C1FlexGrid '見出し・数量（数量算出書のﾃﾞｰﾀｸﾞﾘｯﾄﾞ）
            Dim HeadGrd2 As C1FlexGrid 'ヘッダー部
            Dim lWidth As Integer, nCol As Short
            ' Only eKousyu is handled; any other value leaves every grid as it was.
            Select Case GetTaget
                Case GEnumOptMain.eKousyu  '工数 　　改廃による変更
                    HeadGrdFix = GridHead0
                    HeadGrd1 = GridHead1
                    HeadGrd2 = GridHead2

                    HeadGrdFix.ScrollBars = ScrollBars.Vertical
                    HeadGrd1.ScrollBars = ScrollBars.Vertical
                    '位置とサイズ変換
                    lWidth = 0
                    ' Visible widths 40 and 60 put GridHead1.Left at 100 and make GridHead0 100
                    ' plus one scrollbar width wide, so GridHead0 extends under GridHead1's left
                    ' edge by that strip.
                    For nCol = 0 To HeadGrdFix.Cols.Count - 1
                        If HeadGrdFix.Cols(nCol).Visible Then lWidth = lWidth + HeadGrdFix.Cols(nCol).WidthDisplay
                    Next
                    HeadGrd1.Left = lWidth
                    HeadGrdFix.Width = lWidth + SystemInformation.VerticalScrollBarWidth

                    lWidth = 0
                    ' The same sum over GridHead1 puts GridHead2 just after GridHead1's visible
                    ' columns, and gives GridHead1 one extra scrollbar width.
                    For nCol = 0 To HeadGrd1.Cols.Count - 1
                        If HeadGrd1.Cols(nCol).Visible Then lWidth = lWidth + HeadGrd1.Cols(nCol).WidthDisplay
                    Next
                    HeadGrd2.Left = HeadGrd1.Left + lWidth
                    HeadGrd1.Width = lWidth + SystemInformation.VerticalScrollBarWidth
                    '----
                    HeadGrdFix.Height = GroupMain1.Height - HeadGrdFix.Top
                    HeadGrd1.Height = HeadGrdFix.Height
                    HeadGrd2.Height = HeadGrdFix.Height
                    HeadGrd1.Visible = True

                    HeadGrdFix.ScrollBars = ScrollBars.Vertical
                    HeadGrd1.ScrollBars = ScrollBars.Vertical

            End Select

        End With

        If Err.Number <> 0 Then Err.Clear()
    End Sub

#End Region

#Region "イベント"

    Private Sub StartColWidthSet(enTaget As GEnumOptMain)
        On Error Resume Next

        With GridFixed
            'ｵｲﾙｼｮｯｸ対応↑

            SetGridAllColWidth(.Cols, 0)
            Select Case enTaget
                ' eVal and eSVal hide columns 1–4 and 19; other targets keep columns 1–4 at 13
                ' pixels each.
                Case GEnumOptMain.eVal, GEnumOptMain.eSVal
                    '各ｸﾞﾘｯﾄﾞの初期設定（工事率表)　ｵｲﾙｼｮｯｸ対応
                    .Cols(0).Width = 17.6 * gDispMagW '種目
                    .Cols(1).Visible = False
                    .Cols(2).Visible = False
                    .Cols(3).Visible = False
                    .Cols(4).Visible = False
                    .Cols(5).Width = 133.3 * gDispMagW '名称
                    .Cols(6).Visible = False
                    .Cols(7).Visible = False
                    .Cols(19).Visible = False
                Case Else
                    '各ｸﾞﾘｯﾄﾞの初期設定 ｵｲﾙｼｮｯｸ対応
                    .Cols(0).Width = 21.6 * gDispMagW '種目
                    .Cols(1).Width = 13 '　項目
                    .Cols(2).Width = 13 '　リソース
                    .Cols(3).Width = 13 '　費目
                    .Cols(4).Width = 13 '種　別
                    .Cols(5).Width = 110 * gDispMagW '　名　称
                    .Cols(6).Visible = False
                    .Cols(7).Visible = False
            End Select


            ' Runs before the widths are summed, and the sums count only visible columns, so
            ' visibility changes it makes are reflected in them.
            Call SetGridColHiddenUnitPrice(True)

            .Cols(8).Visible = False
            .Cols(9).Visible = False
            .Cols(10).Visible = False
            .Cols(11).Width = 60 * gDispMagW '　単位
            Dim lSubWidth As Integer = 0
            For nCol As Integer = 0 To .Cols.Count - 1
                If .Cols(nCol).Visible Then lSubWidth = lSubWidth + .Cols(nCol).WidthDisplay
            Next nCol
            .Cols(17).Visible = False
            ' Half of the width left after the visible columns and a scrollbar goes to column 18;
            ' with gDispWidth 1000, a sum of 400 and a scrollbar of 20, it gets 290.
            .Cols(18).Width = (gDispWidth - lSubWidth - SystemInformation.VerticalScrollBarWidth) / 2 '摘　要
            ' What is still left over is split in thirds among columns 5, 11 and 18; in the
            ' example 310 remains, adding about 103 to each.
            lSubWidth = gDispWidth - lSubWidth - .Cols(18).WidthDisplay
            .Cols(5).Width = .Cols(5).WidthDisplay + (lSubWidth / 3)
            .Cols(11).Width = .Cols(11).WidthDisplay + (lSubWidth / 3)
            .Cols(18).Width = .Cols(18).WidthDisplay + (lSubWidth / 3)
            lSubWidth = 0
            For nCol As Integer = 0 To .Cols.Count - 1
                If .Cols(nCol).Visible Then lSubWidth = lSubWidth + .Cols(nCol).WidthDisplay
            Next nCol
            ' Rounding in the thirds can leave a gap or an overrun; re-summing and adding the
            ' difference to column 18 makes the visible total gDispWidth minus 2.
            .Cols(18).Width = .Cols(18).WidthDisplay + gDispWidth - lSubWidth - 2

        End With

        If Err.Number <> 0 Then Err.Clear()
    End Sub
    Private Sub StartColSizeSet(enTaget As GEnumOptMain)
        On Error Resume Next
        With GridFixed
            Select Case enTaget
                Case GEnumOptMain.eKousyu
                    ' Records GridFixed's displayed widths for eKousyu; hidden columns 6–10 and 17
                    ' are stored as 0, and indexes 12–16 are not written.
                    mnColSizeKHead(0) = .Cols(0).WidthDisplay
                    mnColSizeKHead(1) = .Cols(1).WidthDisplay
                    mnColSizeKHead(2) = .Cols(2).WidthDisplay
                    mnColSizeKHead(3) = .Cols(3).WidthDisplay
                    mnColSizeKHead(4) = .Cols(4).WidthDisplay
                    mnColSizeKHead(5) = .Cols(5).WidthDisplay
                    mnColSizeKHead(6) = 0
                    mnColSizeKHead(7) = 0
                    mnColSizeKHead(8) = 0
                    mnColSizeKHead(9) = 0
                    mnColSizeKHead(10) = 0
                    mnColSizeKHead(11) = .Cols(11).WidthDisplay
                    mnColSizeKHead(17) = 0
                    mnColSizeKHead(18) = .Cols(18).WidthDisplay
            End Select
        End With

        If Err.Number <> 0 Then Err.Clear()
    End Sub

    Private Sub FormHead_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        On Error Resume Next
        '内部処理

        '編集中なら確認
        If mbEdited Then
            Dim nAns As Integer
            nAns = MsgBox("入力した情報を破棄してもよろしいですか？", MsgBoxStyle.YesNo, "確認メッセージ")
            If nAns = vbNo Then
                ' Answering No keeps the form open and returns before the database instances are
                ' disposed.
                e.Cancel = True
                Exit Sub
            End If
        End If

        'テーブルインスタンスクラス破棄
        MdlDatabase.DisposeInstanceClassDB()
        MdlDatabase.DisposeInstanceClassWork()

        If Err.Number <> 0 Then Err.Clear()
    End Sub
    Private Sub FormHead_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Resize
        On Error Resume Next

        Select Case Me.WindowState
            Case FormWindowState.Normal
                ' In the normal window state the form cannot be smaller than 800 by 600.
                If Me.Height < 600 Then
                    Me.Height = 600
                End If
                If Me.Width < 800 Then
                    Me.Width = 800
                End If

            Case FormWindowState.Maximized
                'なし
            Case FormWindowState.Minimized 'アイコン表示のときは、以降のコードを実行しない
                Exit Sub
        End Select

        ' A zero mlFormWidth means no baseline size has been recorded, so scaling is skipped; this
        ' also avoids dividing by zero.
        If mlFormWidth = 0 Then Exit Sub

        Dim yk As Double 'フォームの上下比率
        Dim xk As Double 'フォームの左右比率

        xk = Me.ClientRectangle.Width / mlFormWidth
        yk = Me.ClientRectangle.Height / mlFormHeight


        ' Controls are scaled from the stored rectangles in mtControlRect by index, so that array
        ' must match Me.Controls in count and order; with a baseline width of 800 and a client
        ' width of 1000, xk is 1.25 and X 40 becomes 50.
        For I As Integer = 0 To Me.Controls.Count - 1
            Me.Controls(I).Left = mtControlRect(I).X * xk
            Me.Controls(I).Top = mtControlRect(I).Y * yk
            Me.Controls(I).Width = mtControlRect(I).Width * xk
            Me.Controls(I).Height = mtControlRect(I).Height * yk
        Next

        ' After scaling, the five side buttons are kept at least 73 wide; when they are too
        ' narrow, all five are set to 73 and centred in LabelConstInfoBackB.
        If ButtonExpHosei.Width < 73 Then
            Dim lLeft As Integer
            ' A label 120 wide gives (120 − 73) / 2 = 23.5, stored as 24 in the Integer.
            lLeft = (LabelConstInfoBackB.Width - 73) / 2
            ButtonConstInfo.SetBounds(lLeft, ButtonConstInfo.Top, 73, ButtonConstInfo.Height)
            ButtonExpMain.SetBounds(lLeft, ButtonExpMain.Top, 73, ButtonExpMain.Height)
            ButtonExpTumiage.SetBounds(lLeft, ButtonExpTumiage.Top, 73, ButtonExpTumiage.Height)
            ButtonExpHosei.SetBounds(lLeft, ButtonExpHosei.Top, 73, ButtonExpHosei.Height)
            ButtonMinPrice.SetBounds(lLeft, ButtonMinPrice.Top, 73, ButtonMinPrice.Height)
        Else
            ' Otherwise the buttons keep their scaled width and share ButtonConstInfo's centred
            ' left edge.
            ButtonConstInfo.Left = (LabelConstInfoBackB.Width - ButtonConstInfo.Width) / 2
            ButtonExpMain.Left = ButtonConstInfo.Left
            ButtonExpTumiage.Left = ButtonConstInfo.Left
            ButtonExpHosei.Left = ButtonConstInfo.Left
            ButtonMinPrice.Left = ButtonConstInfo.Left
        End If
        ' The scale factors are measured against a 646 by 460 design size of GroupMain1;
        ' StartColWidthSet multiplies its column widths by gDispMagW.
        gDispMagH = GroupMain1.Height / 460
        gDispMagW = GroupMain1.Width / 646
        gDispWidth = GroupMain1.Width
        Call ResizeForm(GEnumOptMain.eKousyu)
        Dim lWidth As Integer

        GridFixed.Height = GridFixed.Rows(0).Height
        lWidth = 0
        For nCol As Integer = 0 To GridFixed.Cols.Count - 1
            ' Each column is scaled by GridFixed's width after the control loop over its width at
            ' the last resize: going from 600 to 750 gives 1.25, so a width of 40 becomes 50. If
            ' mnGridFixedWidthBefore is 0 the ratio is not finite, and the failing assignment is
            ' skipped by On Error Resume Next.
            GridFixed.Cols(nCol).Width = GridFixed.Cols(nCol).WidthDisplay * (GridFixed.Width / mnGridFixedWidthBefore)
            lWidth = lWidth + GridFixed.Cols(nCol).WidthDisplay
        Next
        GridFixed.Width = GroupMain1.Width - SystemInformation.VerticalScrollBarWidth
        ' Column 18 gets the new grid width minus the summed scaled widths of all columns, hidden
        ' ones included.
        GridFixed.Cols(18).Width = GridFixed.Width - lWidth
        ' Calls GridFixed_AfterUserResize directly, passing row 0 and column 18, as after a user
        ' resize of that column.
        GridFixed_AfterUserResize(GridFixed, New C1.Win.C1FlexGrid.RowColEventArgs(0, 18))
        ' Stored as the baseline for the ratio at the next resize.
        mnGridFixedWidthBefore = GridFixed.Width

        If Err.Number <> 0 Then Err.Clear()
    End Sub


#End Region

End Class
