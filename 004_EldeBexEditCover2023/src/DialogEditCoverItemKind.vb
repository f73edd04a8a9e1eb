' Builds a selection grid for choosing which cover item, and in which form (title, value, or title
' plus value), goes onto the printed cover, and reports the picked cell back to the caller. On
' load, the grid is filled from the CoverItem table, optional lower-tier copies are appended, rows
' with CoverID 100 or more are moved to the end, and each cell is colored: gray for cells that
' cannot be chosen, green for data in use, red for the current selection. Nidan and NewObject have
' to be set before the dialog is shown, because loading reads mbNidan. Kind and Flg are meant to
' be read after OK, and both read the grid's current cell. The BeforeRowColChange handler stops
' the cursor from landing on gray cells, so the cell Kind and Flg read is never one of those.
Imports C1.Win.C1FlexGrid

Friend Class DialogEditCoverItemKind
    '----------------------------------------------------------------------------------------------------------
    '   作成するレポートオブジェクトの種別を選択するダイアログ
    '
    '       引数：　なし
    '       戻値：　なし
    '
    '----------------------------------------------------------------------------------------------------------
    ' 21/11/07  メニュー「表紙の作成」によって新規作成オブジェクトか旧オブジェクトを追加するかをレポート
    '               に書き込む処理が、このダイアログからする方法から外部から書き込む処理に変更されました。
    '               このため、メニューからタイトルを伝えるパラメータは不要になったので、設定時のエラー処理も
    '               不要になったので、エラー処理も削除しました。

    Const mlNotSelectColor As Integer = 13421772     ' 選択不可セルの色 = background-color:&HCCCCCC
    Const mlNowSelectItemColor As Integer = 14540287 ' 選択済みセルの色(赤)  = background-color:&HDDDDFF
    Const mlUsedItemColor As Integer = 14548957      ' 選択済みセルの色(緑)  = background-color:&HDDFFDD

    ''' <summary>
    ''' Read only by InitGrid during Load, so it must be assigned before the form loads to get the
    ''' "(下段)" copy rows.
    ''' </summary>
    Private mbNidan As Boolean = False         ' True:タイトルは２段に配置されている

    ''' <summary>
    ''' Changes only the header wording: a new object has no current selection, so its legend leaves
    ''' out the red color.
    ''' </summary>
    Friend WriteOnly Property NewObject() As Boolean
        Set(ByVal Value As Boolean)
            On Error Resume Next

            If Value Then
                lblHeader.Text = gsOyaTitleY & "の表紙画面に表示される項目の中で、どのデータを印刷物に表示するかを選択してください。" & vbCrLf & "緑色：使用中のデータです。　灰色：選択できないデータです。"
            Else
                lblHeader.Text = gsOyaTitleY & "の表紙画面に表示される項目の中で、どのデータを印刷物に表示するかを選択してください。" & vbCrLf & "赤色：現在選択中のデータです。　緑色：使用中のデータです。　灰色：選択できないデータです。"
            End If
            If Err.Number Then Err.Clear()
        End Set
    End Property
    Friend WriteOnly Property Nidan() As Boolean
        Set(ByVal Value As Boolean)
            mbNidan = Value
        End Set
    End Property
    ''' <summary>
    ''' Returns the CoverID shown in the current row, which may already be the number mapped by
    ''' ChangeID2PrintID or a lower-tier ID set by InitGrid. If the grid columns are not yet named,
    ''' nothing is assigned and the Integer default 0 is returned.
    ''' </summary>
    Friend ReadOnly Property Kind() As Integer
        Get
            On Error Resume Next

            If grid.Cols("CoverID") IsNot Nothing Then
                Kind = ThatsNullInt(grid(grid.Row, "CoverID")) ' 選択されるSQL Tableのrecord番号（=CoverItem Table ID)
            End If
            If Err.Number Then Err.Clear()
        End Get
    End Property
    ''' <summary>
    ''' Turns the current column into the flag code that gcIsCover.Value and CheckUsedData also use:
    ''' T gives 1, D gives 0, TD gives 4.
    ''' </summary>
    Friend ReadOnly Property Flg() As Integer
        Get
            On Error Resume Next

            If grid.Cols("T") IsNot Nothing Then
                ' 選択されるSQL Tableの要素（タイトル、データ、タイトル+データのいづれなのか）
                Select Case grid.Cols.Item(grid.Col).Name
                    Case "T" : Flg = 1
                    Case "D" : Flg = 0
                    Case "TD" : Flg = 4
                    ' The fixed CoverID and Name columns give -1, so the caller can tell that no
                    ' display form was chosen.
                    Case Else : Flg = -1
                End Select
            End If
            If Err.Number Then Err.Clear()
        End Get
    End Property
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        On Error Resume Next

        DialogResult = Windows.Forms.DialogResult.Cancel
        If Err.Number Then Err.Clear()
    End Sub
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        On Error Resume Next

        DialogResult = Windows.Forms.DialogResult.OK
        If Err.Number Then Err.Clear()
    End Sub
    Private Sub dlgEditCoverItemKind_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error Resume Next

        ' ヘルププロバイダー 共通設定
        hlp.HelpNamespace = gsAppPath & "Help\EditCover.chm"
        hlp.SetHelpNavigator(Me, Windows.Forms.HelpNavigator.TopicId)
        ' The help topic is picked by TopicId, using the numeric help ID of this dialog as the
        ' keyword.
        hlp.SetHelpKeyword(Me, ThatsNullNum(genumHelpId.eEditCoverItemKind).ToString)

        Call InitGrid()
        If Err.Number Then Err.Clear()
    End Sub
    ''' <summary>
    ''' Fills the grid in a set order: header rows, then database rows, then lower-tier copies, then
    ''' moving IDs of 100 or more to the end, then cell texts, then coloring of used cells. The copy
    ''' and move steps search or sort on the CoverID column, so they depend on that column being
    ''' filled first.
    ''' </summary>
    Private Sub InitGrid()
        On Error Resume Next

        Dim fCol As Integer             ' 繰り返し変数
        Dim fRow As Integer             ' Rows繰り返し変数
        Dim srcRow As Integer           ' 複写元の行
        Dim lastRow As Integer          ' 最終行のRows繰り返し変数
        Dim itemKind As Integer         ' 選択されるCoverItem Table　PrimaryKey番号
        Dim Aused(,) As Integer         ' 使用中の時 = Aused(x,0)= CoverItem Table　PrimaryKey番号
        Dim fColumn As Integer          ' 選択されるGridの列番号

        With grid
            ' Rows setting
            .Rows.Count = 2                             ' 全ての行を設定
            ' Two fixed rows hold a merged two-level header: "表示種別" over the three form columns,
            ' with 【題】/【値】/【題＋値】 below.
            .Rows.Fixed = 2

            ' Columns Setting
            .Cols.Count = 5                             ' 全ての列を設定
            .Cols.Fixed = 2                             ' 最初の２列は固定する

            ' Rows(0〜1) = title
            .Cols.Item(0).Name = "CoverID"              ' Table=CoverItemのPrimrayKey  0
            .Cols.Item(1).Name = "Name"                 ' 項目の名称                   1
            .Cols.Item(2).Name = "T"                    ' フラグ = Title              2
            .Cols.Item(3).Name = "D"                    ' フラグ = Data               3
            .Cols.Item(4).Name = "TD"                   ' フラグ = Title + Data       4

            .Item(0, "CoverID") = "CoverID"
            .Item(0, "Name") = "表示項目"
            .Item(0, "T") = "表示種別"
            .Item(0, "D") = "表示種別"
            .Item(0, "TD") = "表示種別"

            .Item(1, "Name") = "表示項目"
            .Item(1, "T") = "【題】"                      ' T
            .Item(1, "D") = "【値】"                      ' D
            .Item(1, "TD") = "【題＋値】"                 ' TD

            Call SetGridAllColTextAlignFixed(.Cols, TextAlignEnum.CenterCenter) ' 全ての項目見出しセンタリング
            Call SetGridAllColTextAlign(.Cols, TextAlignEnum.LeftCenter)        ' 全ての項目データ左詰め

            .AllowMerging = AllowMergingEnum.Fixed                     ' 固定セルを結合する
            .Cols("Name").AllowMerging = True
            .Rows.Item(0).AllowMerging = True

            ' The ID column is shown only in developer mode, but it stays in the grid because Kind
            ' reads from it.
            .Cols("CoverID").Visible = (geUserMode = genumUserMode.eModeDev)          ' 開発者モードの時は表示する

            ' The width left after reserving 100 for Name is split over the three non-fixed
            ' columns. For example, a client width of 700 gives (700-100)/3 = 200 each.
            Call SetGridAllColWidth(.Cols, CInt((.ClientSize.Width - 100) / (.Cols.Count - 2)))
            .Cols.Item("Name").Width = 100
            .Cols.Item(.Cols.Count - 1).Width = 6
            ' Clears every data row left from the header setup before the rows from the table are
            ' written.
            .Rows.Count = .Rows.Fixed

            fRow = .Rows.Fixed                       ' fRow = データ行の先頭からの繰り返し変数
            Using tbl As DataTable = gclsDbCover.DataTable("SELECT * FROM CoverItem WHERE (EditableTitle=-1 OR EditableLines=-1) ORDER BY CoverOrder;")
                .Rows.Count = tbl.Rows.Count + .Rows.Fixed      ' FixedLine + データ行数分を設定する

                For fCol = 0 To tbl.Rows.Count - 1         ' CoverItem Tableの先頭レコードからの繰り返し
                    ' A CoverID of 0 counts as False, so those records are skipped and fRow does
                    ' not advance.
                    If ThatsNullInt(tbl.Rows.Item(fCol).Item("CoverID")) Then                        ' CoverID = 0 があります
                        If ThatsNullInt(tbl.Rows.Item(fCol).Item("CoverID")) < 100 Then
                            .Item(fRow, "CoverID") = gclsCover.ChangeID2PrintID(ThatsNullInt(tbl.Rows.Item(fCol).Item("CoverID")))
                        Else
                            .Item(fRow, "CoverID") = ThatsNullInt(tbl.Rows.Item(fCol).Item("CoverID"))
                        End If

                        .Item(fRow, "Name") = ThatsNull(tbl.Rows.Item(fCol).Item("Name"))
                        ' Items with no value can only be shown as a title. Their D and TD cells
                        ' get "-" and the gray color, so the later fill leaves them alone and the
                        ' cursor cannot move onto them.
                        If ThatsNullInt(tbl.Rows.Item(fCol).Item("NoValue")) Then
                            .Item(fRow, "D") = "-"
                            .Item(fRow, "TD") = "-"

                            Call SetGridBackColor(grid, fRow, .Cols("D").Index, ColorTranslator.FromOle(mlNotSelectColor))
                            Call SetGridBackColor(grid, fRow, .Cols("TD").Index, ColorTranslator.FromOle(mlNotSelectColor))
                            With grid.GetCellRange(fRow, .Cols("D").Index)
                                .StyleNew.TextAlign = TextAlignEnum.CenterCenter
                            End With
                            With grid.GetCellRange(fRow, .Cols("TD").Index)
                                .StyleNew.TextAlign = TextAlignEnum.CenterCenter
                            End With
                        End If

                        fRow = fRow + 1
                    End If
                Next
            End Using

            .Rows.Count = fRow                                  ' Gridの設定件数を設定

            ' Each case pairs a CoverID to search for (fColumn) with the ID given to its
            ' lower-tier copy (itemKind). A copy is added only when the source row is found.
            If mbNidan Then
                For fCol = 1 To 9                               ' 下段の項目が存在する時は複写する
                    Select Case fCol
                        Case 1
                            fColumn = 1
                            itemKind = 23
                        Case 2
                            fColumn = 3
                            itemKind = 27
                        Case 3
                            fColumn = 4
                            itemKind = 28
                        Case 4
                            fColumn = 5
                            itemKind = 29
                        Case 5
                            fColumn = 19
                            itemKind = 30
                        Case 6
                            fColumn = 81
                            itemKind = 82
                        Case 7
                            fColumn = 86
                            itemKind = 87
                        Case 8
                            fColumn = 83
                            itemKind = 84
                        Case Else
                            fColumn = 88
                            itemKind = 89
                    End Select

                    ' The search uses the stored CoverID values, which are already mapped, and
                    ' returns -1 when no row matches, so that pair adds nothing.
                    srcRow = .FindRow(fColumn, 0, .Cols("CoverID").Index, False)
                    If srcRow > -1 Then
                        .Rows.Count += 1
                        fRow = .Rows.Count - 1
                        ' fColumn is reused here as the column counter. This is harmless because
                        ' the search value was used on the line above.
                        For fColumn = 0 To .Cols.Count - 1 ' 全ての列を設定
                            .Item(fRow, fColumn) = .Item(srcRow, fColumn)
                            If GetGridCellBackColor(grid, srcRow, fColumn) = ColorTranslator.FromOle(mlNotSelectColor) Then
                                Call SetGridBackColor(grid, fRow, fColumn, ColorTranslator.FromOle(mlNotSelectColor))
                                .GetCellRange(fRow, fColumn).StyleNew.TextAlign = TextAlignEnum.CenterCenter
                            End If
                        Next
                        ' Overwrites the copied ID, so the T/D/TD texts filled later are taken for
                        ' the lower-tier item rather than the source.
                        .Item(fRow, "CoverID") = itemKind
                        .Item(fRow, "Name") = ThatsNull(.Item(fRow, "Name")) & "(下段)"
                    End If
                Next
            End If

            ' CoverIDが100以上の行を最後に移動する
            lastRow = .Rows.Count - 1
            ' Walks upward and moves each high-ID row to the lowest free slot at the end. Rows
            ' that were already checked are the only ones shifted up, and the relative order is
            ' kept. For example, IDs [150,10,120,20] become [10,20,150,120].
            For fRow = .Rows.Count - 1 To .Rows.Fixed Step -1
                If ThatsNullNum(.Item(fRow, "CoverID")) >= 100 Then
                    .Rows.Item(fRow).Move(lastRow)
                    lastRow = lastRow - 1
                End If
            Next

            ' T is always filled from gcIsCover.Value with flag 1. D (flag 0) and TD (flag 4) are
            ' filled only when empty, which keeps the "-" markers of no-value rows.
            For fRow = .Rows.Fixed To .Rows.Count - 1
                itemKind = CInt(.Item(fRow, "CoverID"))

                .Item(fRow, "T") = gclsCover.Value(itemKind, 1, 0, 0, genumCoverSyoruiType.eNothing, genumHeadSyoruiType.eNothing)
                If Len(.Item(fRow, "D")) = 0 Then .Item(fRow, "D") = gclsCover.Value(itemKind, 0, 0, 0, genumCoverSyoruiType.eNothing, genumHeadSyoruiType.eNothing)
                If Len(.Item(fRow, "TD")) = 0 Then .Item(fRow, "TD") = gclsCover.Value(itemKind, 4, 0, 0, genumCoverSyoruiType.eNothing, genumHeadSyoruiType.eNothing)
            Next

            ' Each entry in Aused holds an ID in column 0, a flag code (1, 0 or 4) in column 1,
            ' and a current-selection marker in column 2. An entry with no matching row or with
            ' another flag is skipped.
            Call frmTop.CheckUsedData(Aused)
            For fCol = 0 To UBound(Aused)                   ' 使用中データをSearch 0行目からの検索
                fRow = .FindRow(Aused(fCol, 0).ToString, 0, .Cols("CoverID").Index, True, True, False)
                Select Case Aused(fCol, 1)
                    Case 1
                        fColumn = .Cols("T").Index
                    Case 0
                        fColumn = .Cols("D").Index
                    Case 4
                        fColumn = .Cols("TD").Index
                    Case Else
                        fColumn = -1
                End Select
                If (fRow >= 0) And (fColumn >= 0) Then
                    ' The current selection is colored red and becomes the grid's current cell, so
                    ' pressing OK without moving returns it through Kind and Flg. Other used data
                    ' is only colored green.
                    If Aused(fCol, 2) Then
                        With grid
                            Call SetGridBackColor(grid, fRow, fColumn, ColorTranslator.FromOle(mlNowSelectItemColor))
                            .Select(fRow, fColumn)
                        End With
                    Else
                        With grid
                            Call SetGridBackColor(grid, fRow, fColumn, ColorTranslator.FromOle(mlUsedItemColor))
                        End With
                    End If
                End If
            Next

            ' All rows get 1.2 times the height of the first header row. For example, a height of
            ' 20 becomes 24.
            Call SetGridAllRowHeight(.Rows, CInt(grid.Rows.Item(0).Height * 1.2))   ' Rowの高さは、元の高さの1.2倍に設定

            .EndUpdate()
        End With
        If Err.Number Then Err.Clear()
    End Sub
    ''' <summary>
    ''' Cancels any move onto a gray cell, judged only by the cell's back color. Red and green cells
    ''' can still be selected.
    ''' </summary>
    Private Sub grid_BeforeRowColChange(ByVal sender As Object, ByVal e As RangeEventArgs) Handles grid.BeforeRowColChange
        On Error Resume Next

        Dim flex As C1FlexGrid = TryCast(sender, C1FlexGrid)
        If GetGridCellBackColor(flex, e.NewRange.r1, e.NewRange.c1) = ColorTranslator.FromOle(mlNotSelectColor) Then
            e.Cancel = True
        End If
        If Err.Number Then Err.Clear()
    End Sub

End Class
