' A print-settings dialog: it shows the current printer, paper size, orientation and page-number
' option, and builds a tree grid of classification rows from the Val<ID>_Ind table selected on
' frmMain. The user checks print targets in column 3. Checking or unchecking a row also applies to
' its child rows, and unchecking clears its parent rows. On Load the radio buttons are set from
' the fields, then LoadVal fills the grid and pre-checks the row matching frmMain's current
' selection. The print buttons are enabled only when some row is checked. cmdPrint_Click copies
' the controls back into the fields before passing this dialog to frmPrint.G_Print.
Option Strict Off
Option Explicit On

Friend Class dlgPrintSet
    Inherits System.Windows.Forms.Form
    '=========================================================
    '  Class Name : DlgPrintSet.FRM
    '  Outline    : 印刷設定画面
    '=========================================================

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' Module Level Declarations
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private mbAgain As Boolean

    ''' <summary>
    ''' Only A4 or B5 is ever stored here by cmdPrint_Click, and Load shows any value other than A4
    ''' as the B5 option.
    ''' </summary>
    Private mdPaperKind As System.Drawing.Printing.PaperKind    'プリンタの用紙サイズ
    Private mbPaperLandscape As Boolean       'True:横, False:縦
    Private mbPageNumber As Boolean           'ページ数設定
    Private mbColor As Boolean                'カラー設定
    ''' <summary>
    ''' True only when the last print was started from cmdPrint1, the preview button.
    ''' </summary>
    Private mbPreview As Boolean              'プレビュー

    '-----------------------------------
    'プリンタの用紙サイズ
    '   PRINTER.PaperSize
    Friend Property PaperKind() As System.Drawing.Printing.PaperKind
        Get
            ' Members use On Error Resume Next and clear Err, so failures are swallowed rather
            ' than raised to the caller.
            On Error Resume Next

            PaperKind = mdPaperKind
            If Err.Number <> 0 Then Err.Clear()

        End Get
        Set(ByVal Value As System.Drawing.Printing.PaperKind)
            On Error Resume Next

            mdPaperKind = Value
            If Err.Number <> 0 Then Err.Clear()

        End Set
    End Property

    '-----------------------------------
    '用紙の向き
    '   Printer.Orientation
    '   True = 横, False = 縦
    Friend Property PaperLandscape() As Boolean
        Get
            On Error Resume Next

            PaperLandscape = mbPaperLandscape
            If Err.Number <> 0 Then Err.Clear()

        End Get
        Set(ByVal Value As Boolean)
            On Error Resume Next

            mbPaperLandscape = Value
            If Err.Number <> 0 Then Err.Clear()

        End Set
    End Property

    '-----------------------------------
    'ページ数印刷
    '   True = ON, False = OFF
    Friend ReadOnly Property PageNumber() As Boolean
        Get
            On Error Resume Next

            PageNumber = mbPageNumber

        End Get
    End Property

    '-----------------------------------
    'カラー印刷
    '   True = ON, False = OFF
    Friend ReadOnly Property Color() As Boolean
        Get
            On Error Resume Next

            Color = mbColor
            If Err.Number <> 0 Then Err.Clear()

        End Get
    End Property

    '-----------------------------------
    'プレビュー
    '   True = 呼び出す, False = 印刷開始
    Friend ReadOnly Property Preview() As Boolean
        Get
            On Error Resume Next

            Preview = mbPreview
            If Err.Number <> 0 Then Err.Clear()

        End Get
    End Property

    '===================================
    '  Form イベントプロシージャ
    '===================================

    Private Sub InitializeForm()
        ' Sets defaults of A4, landscape and page numbers on; only these fields change, not the
        ' controls.
        On Error Resume Next

        '　共通の設定値の初期設定

        '用紙サイズ=A4
        '用紙向き  =横
        'カラー印刷=なし
        mdPaperKind = System.Drawing.Printing.PaperKind.A4
        mbPaperLandscape = True
        mbPageNumber = True
        mbColor = False

        If Err.Number <> 0 Then Err.Clear()

    End Sub

    '-----------------------------------
    'フォーム初期化
    Private Sub dlgPrintSet_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        On Error Resume Next

        '----- マウスポインタを砂時計 ----
        frmMain.Cursor = System.Windows.Forms.Cursors.WaitCursor

        '再印刷を禁止する
        mbAgain = False

        'プリンタ名
        lblPrinter.Text = frmPrint.PrinterName

        '用紙の向き
        If mbPaperLandscape Then
            optOrientationYoko.Checked = True
        Else
            optOrientationTate.Checked = True
        End If

        '用紙サイズ
        If mdPaperKind = System.Drawing.Printing.PaperKind.A4 Then
            optSizeA4.Checked = True
        Else
            optSizeB5.Checked = True
        End If

        'グリッドの初期化
        With grid
            ' Columns 0–2 hold the row's ID and start/end codes and are shown only in staff mode;
            ' column 3 is the check column and column 4 carries the tree names.
            .Cols.Count = 5
            .Item(0, 0) = "ID"
            .Item(0, 1) = "StrtCode"
            .Item(0, 2) = "EndCode"
            .Item(0, 3) = ""
            .Item(0, 4) = "分類名"

            .Cols(0).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
            .Cols(1).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
            .Cols(2).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
            .Cols(3).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
            .Cols(4).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter

            .Cols(0).Visible = gbStaffMode
            .Cols(1).Visible = gbStaffMode
            .Cols(2).Visible = gbStaffMode

            .Cols(0).Width = 6
            .Cols(1).Width = 6
            .Cols(2).Width = 6
            .Cols(3).Width = 20
            If gbStaffMode = True Then
                .Cols(-1).TextAlignFixed = C1.Win.C1FlexGrid.TextAlignEnum.CenterTop
            Else
                ' Outside staff mode the header row is hidden as well as the code columns.
                .Rows(0).Visible = False
            End If
        End With

        'ページ番号印刷
        If mbPageNumber Then
            chkPage.CheckState = System.Windows.Forms.CheckState.Checked
        Else
            chkPage.CheckState = System.Windows.Forms.CheckState.Unchecked
        End If

        ' Focus moves to Cancel first, so it keeps focus if the print button is disabled below and
        ' its Focus call has no effect.
        cmdCancel.Focus()

        ' LoadVal must run before MB_HaveTarget, because it is what checks the initial target row.
        LoadVal()

        '初期フォーカス=OKボタン
        cmdPrint0.Enabled = MB_HaveTarget()
        cmdPrint1.Enabled = cmdPrint0.Enabled
        cmdPrint0.Focus()

        ' ----- マウスポインタを戻す ----
        frmMain.Cursor = System.Windows.Forms.Cursors.Default
        ' Errors are shown only in staff mode; otherwise they are cleared silently.
        If Err.Number <> 0 Then
            If (gbStaffMode = True) Then
                MsgBox(Err.Description, MsgBoxStyle.Critical, "Form_Load")
            End If
            Err.Clear()
        End If

    End Sub

    '-----------------------------------
    'キャンセルボタン
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        On Error Resume Next

        DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    '-----------------------------------
    '印刷設定ボタン(プリンタダイアログボタン)
    Private Sub cmdPrintSetting_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdPrintSetting.Click
        On Error Resume Next

        ' After the printer dialog closes the label is refreshed, since the chosen printer may
        ' have changed.
        frmMain.mnuFilePrinter_Click(Nothing, New System.EventArgs())    'プリンタ設定ダイアログ

        lblPrinter.Text = frmPrint.PrinterName
        If Err.Number <> 0 Then Err.Clear()

    End Sub

    '-----------------------------------
    '印刷実行(印刷ボタン)
    Friend Sub cmdPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPrint0.Click, cmdPrint1.Click
        ' Both print buttons share this handler; which one was clicked decides between preview and
        ' direct printing.
        On Error Resume Next

        '各プリンタの設定を確保
        '   用紙サイズ
        If optSizeA4.Checked = True Then
            ' Any state other than A4 checked is read as B5.
            mdPaperKind = System.Drawing.Printing.PaperKind.A4
        Else
            mdPaperKind = System.Drawing.Printing.PaperKind.B5
        End If

        '   用紙の向き
        If optOrientationYoko.Checked = True Then
            mbPaperLandscape = True
        Else
            mbPaperLandscape = False
        End If

        '   ページ数
        mbPageNumber = (chkPage.CheckState = System.Windows.Forms.CheckState.Checked)     'ページ数設定

        'プレビュー
        mbPreview = (sender Is cmdPrint1)

        ' ----- マウスポインタを砂時計 ----
        frmMain.Cursor = System.Windows.Forms.Cursors.WaitCursor

        ' The result stays Cancel while printing and preview run and becomes OK only at the end.
        ' Because of On Error Resume Next, the end is reached even after an error.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        frmPrint.Hide()                                           'ダイアログが消えないうちは印刷してくれない
        '印刷処理
        frmPrint.G_Print(Me)

        If Not mbPreview Then
            '印刷で呼ばれた場合, プレビュー非表示
            frmPrint.Hide()
        Else
            '画面いっぱいに表示
            frmPrint.SetBounds(0, 0, frmMain.ClientRectangle.Width - 4, frmMain.ClientRectangle.Height - frmMain.mnuMain.Height - 4)
            ' ShowDialog blocks until the preview closes, so the cursor reset and the OK result
            ' wait for it.
            frmPrint.ShowDialog(frmMain)        '画面表示
        End If
        ' ----- マウスポインタを戻す ----
        frmMain.Cursor = System.Windows.Forms.Cursors.Default     'デフォルトのカーソル
        'キー押されコードへ
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        If Err.Number <> 0 Then
            If (gbStaffMode = True) Then
                MsgBox(Err.Description, MsgBoxStyle.Critical, "cmdPrint_Click")
            End If
            Err.Clear()
        End If

    End Sub

    '---------------------------------------------------------------------------
    'ダブルクリック時に発生するイベント
    Private Sub grid_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles grid.DoubleClick
        On Error Resume Next

        Dim Row As Integer
        Dim Col As Integer

        With grid 'マウスの位置を取得
            Row = .MouseRow
            Col = .MouseCol

            '印刷対象マーク列以外がクリックされた場合
            If (Col = 4) And (Row >= .Rows.Fixed) And (Row <= .Rows.Count - 1) Then
                If .Rows(Row).Node.Collapsed = True Then
                    .Rows(Row).Node.Collapsed = False
                Else
                    .Rows(Row).Node.Collapsed = True
                End If
            End If
        End With

        If Err.Number <> 0 Then
            If (gbStaffMode = True) Then
                MsgBox(Err.Description, MsgBoxStyle.Critical, "grid_DblClick")
            End If
            Err.Clear()
        End If

    End Sub

    Private Sub grid_MouseDownEvent(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles grid.MouseDown
        On Error Resume Next

        Dim Row As Integer
        Dim Col As Integer
        Dim Flg As C1.Win.C1FlexGrid.CheckEnum
        Dim Level As Integer
        Dim wLvl As Integer
        Dim wRow As Integer
        Dim CR As C1.Win.C1FlexGrid.CellRange

        'チェックのための処理行が青色(文字)になる問題の修正処理
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

        With grid 'マウスの位置を取得
            Row = .MouseRow
            Col = .MouseCol
            '印刷対象マーク列がクリックされた場合
            If (Col = 3) And (Row >= .Rows.Fixed) And (Row <= .Rows.Count - 1) Then
                'クリックされた行のノードのレベル
                Level = .Rows(Row).Node.Level
                'クリックされた行のフラグ状態をチェック
                Flg = .GetCellCheck(Row, 3)

                '無チェックのものだけチェック, それ以外は全部無チェック
                If Flg = C1.Win.C1FlexGrid.CheckEnum.Checked Then
                    Flg = C1.Win.C1FlexGrid.CheckEnum.Unchecked
                Else
                    Flg = C1.Win.C1FlexGrid.CheckEnum.Checked
                End If

                'クリックされた行のフラグを設定
                CR = .GetCellRange(Row, 3)
                CR.Checkbox = Flg

                ' Unchecking walks upward and clears each ancestor. A row counts as an ancestor
                ' when its level is lower than wLvl, which then drops by one. For example, from a
                ' level-3 row the nearest level-2 row is cleared, then the nearest level-1 row,
                ' then the level-0 root. Checking a row never checks its ancestors.
                If Flg = C1.Win.C1FlexGrid.CheckEnum.Unchecked Then                     '無効の時
                    '１つ上の行より上位ノードのフラグを無効にする
                    wLvl = Level
                    For wRow = Row - 1 To .Rows.Fixed Step -1
                        If wLvl > .Rows(wRow).Node.Level Then
                            CR = .GetCellRange(wRow, 3)
                            CR.Checkbox = C1.Win.C1FlexGrid.CheckEnum.Unchecked
                            wLvl = wLvl - 1
                        End If
                    Next
                End If

                '１つ下の行から, クリックされたノードよりレベルの高い行のフラグを変更
                For wRow = Row + 1 To .Rows.Count - 1
                    If Level >= .Rows(wRow).Node.Level Then Exit For
                    CR = .GetCellRange(wRow, 3)
                    CR.Checkbox = Flg
                Next

                '印刷ボタンの有効/無効
                cmdPrint0.Enabled = MB_HaveTarget()
                cmdPrint1.Enabled = cmdPrint0.Enabled
            End If
        End With

        Me.Cursor = System.Windows.Forms.Cursors.Default

        If Err.Number <> 0 Then
            If (gbStaffMode = True) Then
                MsgBox(Err.Description, MsgBoxStyle.Critical, "grid_MouseDown")
            End If
            Err.Clear()
        End If

    End Sub

    '-----------------------------------
    '印刷対象があるかどうかを調べる
    '   True  = 印刷対象があるとき
    '   False = 印刷対象がないとき
    Private Function MB_HaveTarget() As Boolean
        On Error Resume Next

        'ノードを順にチェックし, 有効なノードを見つかるまで続ける
        Dim Row As Integer
        Dim bFind As Boolean

        With grid
            ' Scans column 3 from the first data row and stops at the first checked cell. With no
            ' data rows it returns False.
            For Row = .Rows.Fixed To .Rows.Count - 1
                If .GetCellCheck(Row, 3) = C1.Win.C1FlexGrid.CheckEnum.Checked Then
                    bFind = True
                    Exit For
                End If
            Next
        End With
        MB_HaveTarget = bFind

        If Err.Number <> 0 Then
            If (gbStaffMode = True) Then
                MsgBox(Err.Description, MsgBoxStyle.Critical, "MB_HaveTarget")
            End If
            Err.Clear()
        End If

    End Function

    Private Sub LoadVal()
        On Error Resume Next

        Dim wID As Integer
        Dim wRow As Integer
        Dim i, j As Integer
        Dim sql As String
        Dim bFind As Boolean
        Dim myID As Integer
        Dim level As Short
        Dim CurRow As Integer
        Dim tlvl As Integer
        Dim CR As C1.Win.C1FlexGrid.CellRange

        ' myID is the ID in column 0 of the current row of frmMain's small-index grid, and wID is
        ' the table number kept in the top combo's Tag.
        myID = ThatsNullInt(frmMain.gridSmlValIndex.Item(frmMain.gridSmlValIndex.Row, 0))
        wID = CShort(frmMain.cboTopValIndex.Tag)

        lblWait0.Visible = True
        lblWait1.Visible = True
        grid.BeginUpdate()

        ' Sizes the grid before filling it. An ID with ID mod 10000 = 1 matches all three counts,
        ' and one with only ID mod 100 = 1 matches two. So each major ID adds 3 rows, each middle
        ' ID 2 and every other ID 1, plus 2. Example: IDs 10001, 10101 and 10102 give 2+1+2+3 = 8.
        sql = "SELECT COUNT([ID]) FROM Val" & CStr(wID) & "_Ind"
        i = 2
        j = i + System.Convert.ToInt32(gclsDbVal.ExecuteScalarNum(sql & " WHERE [ID] MOD 10000=1;"))
        j = j + System.Convert.ToInt32(gclsDbVal.ExecuteScalarNum(sql & " WHERE [ID] MOD 100=1;"))
        j = j + System.Convert.ToInt32(gclsDbVal.ExecuteScalarNum(sql))
        grid.Rows.Count = j
        wRow = grid.Rows.Fixed
        With grid
            ' The first data row is the level-0 root, carrying the combo's text and image 1.
            .Item(wRow, 4) = frmMain.cboTopValIndex.Text
            .SetCellImage(wRow, 4, Me.ils.Images(1))
            .Rows(wRow).IsNode = True
            .Rows(wRow).Node.Level = 0
        End With
        wRow = wRow + 1
        '最上位だけ代価選択
        sql = "SELECT * FROM Val" & CStr(wID) & "_Ind ORDER BY [ID];"
        Using rs As DataTable = gclsDbVal.DataTable(sql)

            '次の行へ
            If (rs IsNot Nothing) AndAlso (rs.Rows.Count > 0) Then
                Dim lastIndex As Int32 = rs.Rows.Count - 1
                For i = 0 To lastIndex
                    wID = ThatsNullInt(rs.Rows(i)(0))

                    ' Classification comes from the ID alone: 10001 is a major row, 10101 a middle
                    ' row and 10102 a pattern row.
                    If wID Mod 10000 = 1 Then   ' 大分類行
                        level = 1

                        lblWait1.Text = ThatsNull(rs.Rows(i)(3))
                        lblWait1.Refresh()

                    ElseIf wID Mod 100 = 1 Then     ' 中分類行
                        level = 2

                    Else                            ' 工種パターン行
                        level = 3
                    End If

                    ' Each record emits one node per level from its own level down to 3. The name
                    ' comes from column tlvl+2, so a major record emits levels 1, 2 and 3 named
                    ' from its columns 3, 4 and 5. All of them repeat the same ID and codes, and a
                    ' DBNull name leaves the cell empty.
                    For tlvl = level To 3
                        With grid
                            .Rows(wRow).IsNode = True
                            .Rows(wRow).Node.Level = tlvl
                            .Item(wRow, 0) = rs.Rows(i)(0)
                            .Item(wRow, 1) = rs.Rows(i)(1)
                            .Item(wRow, 2) = rs.Rows(i)(2)
                            If Not IsDBNull(rs.Rows(i)(tlvl + 2)) Then
                                .Item(wRow, 4) = rs.Rows(i)(tlvl + 2)
                            End If
                        End With
                        wRow = wRow + 1
                    Next
                Next i
            End If
        End Using

        '印刷対象を全て解除
        CR = grid.GetCellRange(grid.Rows.Fixed, 3, grid.Rows.Count - 1, 3)
        CR.Checkbox = C1.Win.C1FlexGrid.CheckEnum.Unchecked
        CurRow = 0
        ' Starts below the root row, so the root is never collapsed. Rows sharing the major,
        ' middle or exact ID of myID are expanded. Because rows follow ID order, CurRow ends on the
        ' most specific matching row.
        For wRow = grid.Rows.Fixed + 1 To grid.Rows.Count - 1
            bFind = False
            Select Case grid.Rows(wRow).Node.Level

                Case 1
                    ' Major rows match on ID\10000. For myID 10102, a row with ID 10001 matches
                    ' because Int(1.0001) = Int(1.0102) = 1.
                    If Int(ThatsNullNum(grid.Item(wRow, 0), 0) / 10000) = Int(CDbl(myID) / 10000) Then
                        bFind = True
                        CurRow = wRow
                    End If

                Case 2
                    ' Middle rows match on ID\100. For myID 10102, 10101 gives 101 on both sides.
                    If Int(ThatsNullNum(grid.Item(wRow, 0), 0) / 100) = Int(CDbl(myID) / 100) Then
                        bFind = True
                        CurRow = wRow
                    End If

                Case Else

                    ' Pattern rows become CurRow only on an exact ID match. Other patterns in the
                    ' same hundred group are expanded but not selected.
                    If ThatsNullInt(grid.Item(wRow, 0)) = myID Then
                        bFind = True
                        CurRow = wRow
                    Else
                        If Int(ThatsNullNum(grid.Item(wRow, 0), 0) / 100) = Int(CDbl(myID) / 100) Then bFind = True
                    End If
            End Select

            'カレントに近い分類に設定
            If bFind = True Then
                grid.Rows(wRow).Node.Collapsed = False
            Else
                grid.Rows(wRow).Node.Collapsed = True
            End If
        Next wRow

        'チェック列の画像を中央揃え
        If grid.Rows.Count > grid.Rows.Fixed Then
            CR = grid.GetCellRange(grid.Rows.Fixed, 3, grid.Rows.Count - 1, 3)
            CR.StyleNew.ImageAlign = C1.Win.C1FlexGrid.ImageAlignEnum.CenterCenter
        End If

        '更新モード解除
        grid.EndUpdate()
        ' The check is set after EndUpdate and applies only to CurRow, not to its child rows. The
        ' grid scrolls only when that row lies outside the visible range.
        If CurRow <> 0 Then
            CR = grid.GetCellRange(CurRow, 3)
            CR.Checkbox = C1.Win.C1FlexGrid.CheckEnum.Checked

            If Not ((CurRow >= grid.TopRow) And (CurRow <= grid.BottomRow)) Then
                grid.TopRow = CurRow
            End If
        End If

        lblWait0.Visible = False
        lblWait1.Visible = False

        If Err.Number <> 0 Then
            If (gbStaffMode = True) Then
                MsgBox(Err.Description, MsgBoxStyle.Critical, "LoadVal")
            End If
            Err.Clear()
        End If

    End Sub

    '-----------------------------------
    'ノードのグループ名を取得する
    '   In : 行
    '   Out: 表示するノードグループ
    Friend Function GetGroupName(ByRef Row As Integer) As String
        On Error Resume Next
        Dim i As Integer
        Dim j As Integer
        With grid
            ' Builds a path from the row up through its ancestors. Each earlier row with a lower
            ' level is prepended with " / ", and the walk stops at the level-0 root, whose text is
            ' left out. For example, pattern X under middle M under major L gives "L / M / X". Row
            ' is ByRef but never changed.
            j = .Rows(Row).Node.Level
            GetGroupName = ThatsNull(.Item(Row, 4))
            For i = Row - 1 To .Rows.Fixed Step -1
                'コード分類行の上に移動したら, 終了(それより上は分類行...)
                If .Rows(i).Node.Level = 0 Then Exit For
                If j > .Rows(i).Node.Level Then
                    GetGroupName = ThatsNull(.Item(i, 4)) & " / " & GetGroupName
                    j = .Rows(i).Node.Level
                End If

            Next
        End With
        If Err.Number <> 0 Then Err.Clear()

    End Function

End Class
