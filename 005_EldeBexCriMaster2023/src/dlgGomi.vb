' Shows the price rows held in the Cri and Woody tables of the gclsDbBox database in a two-level
' tree grid, where the user can delete them for good or restore them into the gclsDbCri database.
' Load fills the grid one row per record, sorts the rows by kind and inserts a level-0 header row
' before each new kind. Delete and Undo walk the selected rows, write to the databases, and remove
' each row they handle from the grid. GetCodeStartEnd maps a code to its code range from Cri_ind;
' ReIndexMdb and ReIndexGrid use that range to close the [Index] gap that a deleted Cri row
' leaves. Delete and Undo both end by calling frmTop.RefreshList so the main form reflects the
' change.
Imports System.Windows.Forms

Friend Class dlgGomi
#Disable Warning IDE0044 ' 読み取り専用修飾子を追加する
    ''' <summary>
    ''' Cache of the StrtCode/EndCode pairs from Cri_ind. GetCodeStartEnd loads it on first use and
    ''' keeps it for the life of the dialog.
    ''' </summary>
    Private dtIndex As DataTable
#Enable Warning IDE0044 ' 読み取り専用修飾子を追加する
#Disable Warning IDE0044 ' 読み取り専用修飾子を追加する
    ''' <summary>
    ''' Cache of the Woody_Index IDs that GetCriKind treats as code prefixes for wooden items. It is
    ''' loaded only when geOyaType is eMit; otherwise it stays Nothing and no prefix test is made.
    ''' </summary>
    Private dtKind As DataTable
#Enable Warning IDE0044 ' 読み取り専用修飾子を追加する

    ''' <summary>
    ''' Builds the grid, loads both tables into it, groups the rows under kind headers and then
    ''' sizes the columns. With On Error Resume Next, a failing step is skipped, and the last error
    ''' is shown at the end only in staff mode.
    ''' </summary>
    Private Sub dlgGomi_Load(sender As Object, eventArgs As EventArgs) Handles MyBase.Load
        On Error Resume Next
        Dim nRow As Integer, nCol As Integer, nAdd As Integer, lColor As Integer, nKind As Integer
        Dim nData As Integer
        Dim sql As String
        Dim dt As DataTable
        Dim kind As genumCriKind
        Dim rng As C1.Win.C1FlexGrid.CellRange
        Dim ii As Integer

        'ヘルプファイル名の設定※ヘルプファイルをプロジェクトに追加し、プロパティで出力ディレクトリにコピーする設定にしてください。
        hlp.HelpNamespace = gsAppPath & "Help\EditCri.chm"
        hlp.SetHelpNavigator(Me, HelpNavigator.TopicId)
        hlp.SetHelpKeyword(Me, ThatsNullNum(genumHelpId.eGomi).ToString)

        'グリッド作成
        With grid

            .BeginUpdate()
            ' Column names matter, not just captions: the load loop finds the target cell by
            ' database column caption, and the delete, undo and reindex code address "Code" and
            ' "Index" by name.
            .Cols.Count = 22
            .Cols(0).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.RightCenter
            .Item(0, 0) = "種別"
            .Cols(1).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.RightCenter
            .Item(0, 1) = "Code"
            .Cols(2).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.RightCenter
            .Item(0, 2) = "HC"
            .Cols(3).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
            .Item(0, 3) = "名称"
            .Cols(4).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
            .Item(0, 4) = "規格"
            .Cols(5).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
            .Item(0, 5) = "単位"
            .Cols(6).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.RightCenter
            .Item(0, 6) = "1"
            .Cols(7).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.RightCenter
            .Item(0, 7) = "2"
            .Cols(8).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.RightCenter
            .Item(0, 8) = "3"
            .Cols(9).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.RightCenter
            .Item(0, 9) = "4"
            .Cols(10).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.RightCenter
            .Item(0, 10) = "5"
            .Cols(11).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.RightCenter
            .Item(0, 11) = "6"
            .Cols(12).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.RightCenter
            .Item(0, 12) = "7"
            .Cols(13).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.RightCenter
            .Item(0, 13) = "8"
            .Cols(14).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.RightCenter
            .Item(0, 14) = "9"
            .Cols(15).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.RightCenter
            .Item(0, 15) = "10"
            .Cols(16).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
            .Item(0, 16) = "Extra1"
            .Cols(17).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
            .Item(0, 17) = "Extra2"
            .Cols(18).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.RightCenter
            .Item(0, 18) = "Index"
            .Cols(19).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
            .Item(0, 19) = "削除した日"
            .Cols(20).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.RightCenter
            .Item(0, 20) = "ランク"
            .Cols(21).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
            .Item(0, 21) = "PriceDay"
            .Rows(0).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
            .Cols(1).Name = "Code"
            .Cols(2).Name = "HC"
            .Cols(3).Name = "bName"
            .Cols(4).Name = "bStand"
            .Cols(5).Name = "bUnit"
            .Cols(6).Name = "Price1"
            .Cols(7).Name = "Price2"
            .Cols(8).Name = "Price3"
            .Cols(9).Name = "Price4"
            .Cols(10).Name = "Price5"
            .Cols(11).Name = "Price6"
            .Cols(12).Name = "Price7"
            .Cols(13).Name = "Price8"
            .Cols(14).Name = "Price9"
            .Cols(15).Name = "Price10"
            .Cols(16).Name = "Extra1"
            .Cols(17).Name = "Extra2"
            .Cols(18).Name = "Index"
            .Cols(19).Name = "DelDate"
            .Cols(20).Name = "ChangeCode"
            .Cols(21).Name = "PriceDay"

            ' Kind, Code, Index and PriceDay are visible only in staff mode. The ten price
            ' columns, HC, Extra1/2 and ChangeCode stay hidden but still carry values that Undo
            ' writes back.
            .Cols(0).Visible = gbStaffMode
            .Cols(1).Visible = gbStaffMode
            .Cols(2).Visible = False
            .Cols(6).Visible = False
            .Cols(7).Visible = False
            .Cols(8).Visible = False
            .Cols(9).Visible = False
            .Cols(10).Visible = False
            .Cols(11).Visible = False
            .Cols(12).Visible = False
            .Cols(13).Visible = False
            .Cols(14).Visible = False
            .Cols(15).Visible = False
            .Cols(16).Visible = False
            .Cols(17).Visible = False
            .Cols(18).Visible = gbStaffMode
            .Cols(19).Visible = True
            .Cols(20).Visible = False
            .Cols(21).Visible = gbStaffMode

            .Cols(0).Width = 33 ' 33
            .Cols(1).Width = 93 ' 15桁入る大きさ
            .Cols(5).Width = 33 ' 33
            .Cols(18).Width = 33 ' 33
            .Cols(19).Width = 80 ' 80
            .Cols(21).Width = 73 ' 73

            ' Column 3, the name column, draws the tree lines. Header rows are level 0 and data
            ' rows are level 1, so each kind can be collapsed as a group.
            .Tree.Style = C1.Win.C1FlexGrid.TreeStyleFlags.CompleteLeaf
            .Tree.Column = 3
            ' The grid is cut back to its fixed header row. nRow then serves as the write position
            ' for the next record across both tables.
            nRow = .Rows.Fixed
            .Rows.Count = nRow

            For nCol = 0 To .Cols.Count - 1
                .Cols(nCol).TextAlignFixed = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
            Next

            ' Pass 1 reads Cri and pass 2 reads Woody, both from gclsDbBox. Kind is taken from the
            ' code for Cri rows but is fixed to eWood for Woody rows.
            For ii = 1 To 2

                Select Case ii
                    Case 1 : sql = "SELECT * FROM Cri ORDER BY [Code]"
                    Case 2 : sql = "SELECT * FROM Woody ORDER BY [Code]"
                    Case Else : Continue For
                End Select

                dt = gclsDbBox.DataTable(sql)
                Using dt
                    If dt IsNot Nothing Then
                        If dt.Rows.Count > 0 Then

                            ' Rows are added in one block per table; nRow then fills them in
                            ' order.
                            .Rows.Count = .Rows.Count + dt.Rows.Count
                            For nData = 0 To dt.Rows.Count - 1
                                For nCol = 0 To dt.Columns.Count - 1
                                    ' Empty fields are skipped, so the cell stays blank. The
                                    ' target column is the one whose Name equals the table
                                    ' column's caption, for example a "Price3" caption lands in
                                    ' grid column 8.
                                    If ThatsNull(dt.Rows(nData).Item(nCol)).Length > 0 Then
                                        .Item(nRow, ThatsNull(dt.Columns(nCol).Caption)) = dt.Rows(nData).Item(nCol)
                                    End If
                                    ' Column 0 is rewritten inside the field loop. Once the Code
                                    ' field has been copied into column 1, it holds the kind
                                    ' derived from that code.
                                    If ii = 1 Then
                                        .Item(nRow, 0) = GetCriKind(ThatsNull(.Item(nRow, 1)))
                                    Else
                                        .Item(nRow, 0) = genumCriKind.eWood
                                    End If
                                    .Rows(nRow).IsNode = True
                                    .Rows(nRow).Node.Level = 1
                                Next
                                ' The row's text colour depends on the length of its code. For
                                ' example, an 11-character code whose spec contains "⇒" gets
                                ' glColorArrow, and a 12-character code gets glColorUser. Lengths
                                ' 10 and 15 keep the default colour.
                                Select Case Len(.Item(nRow, 1))
                                    Case 10, 15
                                        lColor = 0 ' 色はそのままに
                                    Case 11
                                        If InStr(ThatsNull(.Item(nRow, 4)), "⇒") > 0 Then
                                            lColor = glColorArrow ' 変更・・・単価表に登録されたCodeを規格に含む
                                        Else
                                            lColor = glColorLand ' 単価表に登録された
                                        End If
                                    Case 12
                                        lColor = glColorUser ' 空色・・・自分で作った単価
                                    Case 14
                                        lColor = glColorKen ' 寸法計算可能な単価
                                    Case Else
                                        lColor = 8421504  ' 灰色・・・単価表の単価
                                End Select
                                If lColor <> 0 Then
                                    ' The colour starts at column 2, so the kind and code columns
                                    ' always keep the default colour.
                                    rng = .GetCellRange(nRow, 2, nRow, .Cols.Count - 1)
                                    rng.StyleNew.ForeColor = ColorTranslator.FromOle(lColor)
                                End If
                                nRow = nRow + 1
                            Next
                        End If
                    End If
                End Using
            Next

            ' Sorting on column 0 makes the rows of each kind contiguous, which the header loop
            ' below relies on.
            .Col = 0
            .Sort(C1.Win.C1FlexGrid.SortFlags.Ascending, 0)
            .Col = 3
            nRow = .Rows.Fixed
            nAdd = 1
            kind = genumCriKind.eNon
            ' Walks the data rows and inserts a header row whenever the kind changes. AddItem at
            ' nRow pushes the current data row down to nRow+1, and the increment lands on it
            ' again. Its kind now equals kind, so no second header is added. Example: kinds 3,3,5
            ' become header,3,3,header,5. Because kind starts at eNon, leading rows whose kind
            ' equals eNon get no header.
            Do While nRow <= .Rows.Count - 1
                nKind = ThatsNullNum(.Item(nRow, 0))
                If nKind <> kind Then
                    kind = nKind
                    nAdd = nRow
                    ' A header row has an empty column 0. Delete's count check and the Case 0
                    ' branches of Delete and Undo use this to leave headers alone.
                    .AddItem("", nAdd)
                    .Item(nAdd, 3) = GetCriKindName(kind)
                    Select Case kind
                        Case genumCriKind.eWood, genumCriKind.eWoodKensetu, genumCriKind.eWoodStand
                            ' Headers of the three wooden kinds get image 2 from frmTop.ils;
                            ' headers of every other kind get image 1.
                            .SetCellImage(nAdd, 3, frmTop.ils.Images(2))
                        Case Else
                            .SetCellImage(nAdd, 3, frmTop.ils.Images(1))
                    End Select
                    .Rows(nAdd).IsNode = True
                    .Rows(nAdd).Node.Level = 0
                End If
                nRow = nRow + 1
            Loop

            .EndUpdate()

        End With
        ' Called once here so the name and spec columns get their widths after the columns are
        ' named and filled.
        dlgGomi_Resize(Me, New EventArgs()) ' グリッドサイズ調整

        If Err.Number <> 0 Then
            If gbStaffMode Then MsgBox(Err.Description, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Form_Load")
            Err.Clear()
        End If
    End Sub

    Private Sub cmdClose_Click(sender As Object, eventArgs As EventArgs) Handles cmdClose.Click
        On Error Resume Next
        Me.Close()
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Asks for confirmation, then deletes the selected rows from the gclsDbBox tables and from the
    ''' grid. Cri rows also close the [Index] gap in their code range.
    ''' </summary>
    Private Sub cmdDel_Click(sender As Object, eventArgs As EventArgs) Handles cmdDel.Click
        Dim nRow As Integer, nSEL As Integer, nKind As Integer, sSel As String, sMsg As String
        Dim nAns As Integer
        Dim kind As genumCriKind
        Dim sTable As String, sCode As String
        Dim lIndex As Integer, nAdd As Integer
        sSel = ""
        On Error Resume Next

        With grid
            nSEL = 0
            ' Only rows with a kind in column 0 are counted, so selected header rows do not count.
            ' sSel ends up holding the name of the last counted row, which the single-row prompt
            ' uses.
            For nRow = .Rows.Fixed To .Rows.Count - 1
                If .Rows(nRow).Selected And ThatsNull(.Item(nRow, 0)) <> "" Then
                    nSEL = nSEL + 1
                    sSel = ThatsNull(.Item(nRow, 3))
                End If
            Next

            ' If no data row is selected, nAns is set to No, so nothing is deleted and RefreshList
            ' is not called.
            Select Case nSEL
                Case 0
                    nAns = MsgBoxResult.No
                Case 1
                    nAns = MsgBox(sSel & "を削除しますか？", MsgBoxStyle.Critical + MsgBoxStyle.Question + MsgBoxStyle.YesNo, "確認メッセージ")
                Case Else
                    nAns = MsgBox("これらの " & nSEL & " 個の単価を削除しますか？", MsgBoxStyle.Critical + MsgBoxStyle.Question + MsgBoxStyle.YesNo, "確認メッセージ")
            End Select

            If nAns = MsgBoxResult.Yes Then
                nRow = .Rows.Fixed
                ' A Do loop is used because rows are removed while walking. After RemoveItem the
                ' next row moves up to nRow, so nRow is stepped back by one to avoid skipping it.
                Do While nRow <= .Rows.Count - 1
                    If .Rows(nRow).Selected Then
                        nKind = ThatsNullNum(.Item(nRow, 0))
                        Select Case nKind
                            Case 0
                                ' 項目間のブランク行の場合,0
                            Case genumCriKind.eWood
                                '木造・上   なら、Woodyから削除 2020.06.02
                                gclsDbBox.Execute("DELETE FROM Woody WHERE [Code]=" & AddSingleQuote(.Item(nRow, 1)))
                                .RemoveItem(nRow)
                                nRow -= 1
                            Case Else
                                'CriMasterから削除する場合は、インデックスの再設定をする
                                sCode = ThatsNull(.Item(nRow, "Code"))
                                lIndex = ThatsNullInt(.Item(nRow, "Index"))
                                nAdd = -1 ' 値が小さくなる方向
                                Call ReIndexMdb(sCode, lIndex, nAdd)

                                'グリッドのインデックスを再取得
                                sCode = ThatsNull(.Item(nRow, "Code"))
                                nAdd = ThatsNullInt(.Item(nRow, "Index"))
                                lIndex = -1
                                ' ReIndexGrid takes the start index second and the step third. The
                                ' reused variables are swapped here, so the row's Index is passed
                                ' as the start and -1 as the step.
                                Call ReIndexGrid(sCode, nAdd, lIndex)

                                ' The row itself is deleted only after reindexing. ReIndexGrid
                                ' changes only rows with a greater Index, so this row's own Code
                                ' and Index stay as read.
                                gclsDbBox.Execute("DELETE FROM Cri WHERE [Code]=" & AddSingleQuote(.Item(nRow, 1)))

                                .RemoveItem(nRow)
                                nRow -= 1
                        End Select
                    End If
                    nRow = nRow + 1
                Loop
                ' Set once if the user confirmed, even when every selected row was a header and
                ' nothing was removed.
                gbNeedSave = True
            End If

        End With

        If nAns = MsgBoxResult.Yes Then frmTop.RefreshList("", False)

        If Err.Number <> 0 Then
            If gbStaffMode Then MsgBox(Err.Description, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Del")
            Err.Clear()
        End If

    End Sub
    ''' <summary>
    ''' コードの範囲内にある単価のインデックスを増減する
    ''' </summary>
    ''' <param name="sCode">
    ''' 更新する範囲を定めるためのコード
    ''' </param>
    ''' <param name="lIndex">
    ''' インデックスの開始値（この値より大きいもののみが対象）
    ''' </param>
    ''' <param name="nAdd">増減量</param>
    Private Sub ReIndexMdb(ByRef sCode As String, ByRef lIndex As Integer, ByRef nAdd As Integer)
        ' Applies nAdd to [Index] for every Cri row whose code lies in the same Cri_ind range as
        ' sCode and whose Index is greater than lIndex. The same statement runs against both
        ' databases.
        Dim sqlIndex As String, sqlCommand As String, sStrt As String, sEnd As String
        sStrt = ""
        sEnd = ""
        On Error Resume Next
        ' 15-character codes leave the databases unchanged here. ReIndexGrid has no such check.
        If ThatsNull(sCode).Length = 15 Then Exit Sub
        Call GetCodeStartEnd(sStrt, sEnd, sCode)  'この基づき、更新すべき範囲を定める

        sqlIndex = ""
        sqlIndex &= "UPDATE Cri "
        sqlIndex &= "SET [Index]=[Index]+" & nAdd & " "
        ' Single quotes in the range bounds are doubled before they are placed into the SQL
        ' literal. The range is half-open: StrtCode is included and EndCode is excluded.
        sqlIndex &= "WHERE [Index]>" & lIndex & " AND [Code]>=" & "'" & Replace(sStrt, "'", "''") & "'" + " AND [Code]<" + "'" & Replace(sEnd, "'", "''") & "';"
        gclsDbBox.Execute(sqlIndex)
        gclsDbCri.Execute(sqlIndex)

        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Mirrors ReIndexMdb on the grid. Rows whose Code falls in sCode's range and whose Index is
    ''' greater than lIndex get nAdd added, using the same half-open string comparison.
    ''' </summary>
    Private Sub ReIndexGrid(ByRef sCode As String, ByRef lIndex As Integer, ByRef nAdd As Integer)
        Dim sStrt As String, sEND As String, nRow As Integer
        sStrt = ""
        sEND = ""
        On Error Resume Next
        Call GetCodeStartEnd(sStrt, sEND, sCode)

        With grid
            For nRow = .Rows.Fixed To .Rows.Count - 1
                If ThatsNull(.Item(nRow, "Code")) >= sStrt Then
                    If ThatsNull(.Item(nRow, "Code")) < sEND Then

                        If ThatsNullNum(.Item(nRow, "Index")) > lIndex Then
                            .Item(nRow, "Index") = ThatsNullNum(.Item(nRow, "Index")) + nAdd
                        End If

                    End If
                End If
            Next
        End With

        If Err.Number <> 0 Then
            Err.Clear()
        End If

    End Sub

    ''' <summary>
    ''' Restores each selected row into the gclsDbCri database, giving it a new code if the old one
    ''' is already taken. Only after the insert succeeds is the row deleted from gclsDbBox and
    ''' removed from the grid.
    ''' </summary>
    Private Sub cmdUndo_Click(sender As Object, eventArgs As EventArgs) Handles cmdUndo.Click

        Dim nRow As Integer, nKind As Integer, sSQL As String
        Dim sCou As String
        Dim sTable As String
        Dim sTab As String
        Dim lngIDX As String, sCode As String
        Dim sStrt As String, sEND As String

        sCou = ""
        sTab = ""
        sCode = ""
        sStrt = ""
        sEND = ""
        On Error Resume Next

        With grid

            nRow = .Rows.Fixed
            Do While nRow <= .Rows.Count - 1
                If .Rows(nRow).Selected = True Then

                    ' sCou is the row's stored code. Its length picks the target table, and it is
                    ' the value checked for a clash.
                    sCou = ThatsNull(.Item(nRow, 1))
                    nKind = ThatsNullNum(.Item(nRow, 0))

                    Select Case nKind
                        Case 0
                            ' 項目間のブランク行の場合,0
                        Case genumCriKind.eWood
                            '木造・上   なら、Woodyへ戻す,ダブりなら新しいコード 2020.06.02

                            If sCou.Length = 15 Then
                                ' 15-character codes go to the _KB variant of the table. All other
                                ' codes go to the plain table.
                                sTable = "Woody_KB"
                            Else
                                sTable = "Woody"
                            End If
                            ' Looks in gclsDbCri for a row with the same code; if one exists,
                            ' frmTop supplies a new wooden code instead.
                            sSQL = "SELECT Code FROM " & sTable & " WHERE Code='" & Replace(sCou, "'", "''") & "';"
                            Using cou = gclsDbCri.DataTable(sSQL)
                                If cou IsNot Nothing AndAlso cou.Rows.Count > 0 Then
                                    ' CriMasterにすでに同一Codeが存在したら、新しいコードにする
                                    sTab = frmTop.GetNewCodeWood(sCou)
                                Else
                                    ' このまま
                                    sTab = sCou
                                End If
                            End Using
                            If Len(sTab) > 0 Then
                                ' とにかく追加してから
                                Err.Clear()
                                ' Err is cleared just before this line, so the check that follows
                                ' reflects only this insert. Grid columns 3–5 map to cName, cStand
                                ' and cUnit, and column 21 maps to PriceDay.
                                gclsDbCri.Execute("INSERT INTO " & sTable & "(Code,HC,cName,cStand,cUnit,Price1,Price2,Price3,Price4,Price5," &
                                                  "Price6,Price7,Price8,Price9,Price10,Extra1,Extra2,PriceDay) VALUES(" &
                                                  AddSingleQuote(sTab) & "," & ToNullString(.Item(nRow, 2)) & "," & AddSingleQuote(.Item(nRow, 3)) & "," & AddSingleQuote(.Item(nRow, 4)) & "," & AddSingleQuote(.Item(nRow, 5)) & "," &
                                                  ToNullString(.Item(nRow, 6)) & "," & ToNullString(.Item(nRow, 7)) & "," & ToNullString(.Item(nRow, 8)) & "," & ToNullString(.Item(nRow, 9)) & "," & ToNullString(.Item(nRow, 10)) & "," &
                                                  ToNullString(.Item(nRow, 11)) & "," & ToNullString(.Item(nRow, 12)) & "," & ToNullString(.Item(nRow, 13)) & "," & ToNullString(.Item(nRow, 14)) & "," & ToNullString(.Item(nRow, 15)) & "," &
                                                  AddSingleQuote(.Item(nRow, 16)) & "," & AddSingleQuote(.Item(nRow, 17)) & "," & AddSingleQuote(.Item(nRow, 21)) & ");")
                                If Err.Number = 0 Then
                                    ' The source row is deleted by its old code, column 1, even
                                    ' when the row was inserted under a new code. The loop index
                                    ' then steps back, as in Delete.
                                    gclsDbBox.Execute("DELETE FROM Woody WHERE [Code]=" & AddSingleQuote(.Item(nRow, 1)))
                                    .RemoveItem(nRow)
                                    nRow = nRow - 1
                                    gbNeedSave = True
                                End If
                            End If

                        Case Else
                            ' Millのデータの場合 戻すが、ここも新しいコードが必要 2020.06.02
                            Dim sChangeCode As String
                            If sCou.Length = 15 Then
                                sTable = "Cri_KB"
                            Else
                                sTable = "Cri"
                            End If

                            sSQL = "SELECT Code FROM " & sTable & " WHERE Code='" & Replace(sCou, "'", "''") & "';"
                            Using cou = gclsDbCri.DataTable(sSQL)
                                If cou IsNot Nothing AndAlso cou.Rows.Count > 0 Then
                                    ' CriMasterにすでに同一Codeが存在したら、新しいコードにする
                                    Call GetCodeStartEnd(sStrt, sEND, sCou)
                                    ' If the code is taken, the new code is requested within the
                                    ' Cri_ind range that contains the old code, so the restored
                                    ' row stays in its range.
                                    sTab = frmTop.GetNewCodeCri(sStrt, sEND)
                                Else
                                    ' このまま
                                    sTab = sCou
                                End If
                            End Using

                            If Len(sTab) > 0 Then
                                sChangeCode = ThatsNull(.Item(nRow, 18))
                                Err.Clear()
                                ' Unlike the wooden insert, this insert writes no HC value but
                                ' does write [Index] and ChangeCode.
                                gclsDbCri.Execute("INSERT INTO " & sTable & "(Code,cName,cStand,cUnit,Price1,Price2,Price3,Price4,Price5," &
                                                  "Price6,Price7,Price8,Price9,Price10,[Index],ChangeCode,PriceDay) VALUES(" &
                                                  AddSingleQuote(sTab) & "," &
                                                  AddSingleQuote(.Item(nRow, 3)) & "," & AddSingleQuote(.Item(nRow, 4)) & "," & AddSingleQuote(.Item(nRow, 5)) & "," &
                                                  ToNullString(.Item(nRow, 6)) & "," & ToNullString(.Item(nRow, 7)) & "," & ToNullString(.Item(nRow, 8)) & "," & ToNullString(.Item(nRow, 9)) & "," & ToNullString(.Item(nRow, 10)) & "," &
                                                  ToNullString(.Item(nRow, 11)) & "," & ToNullString(.Item(nRow, 12)) & "," & ToNullString(.Item(nRow, 13)) & "," & ToNullString(.Item(nRow, 14)) & "," & ToNullString(.Item(nRow, 15)) & "," &
                                                  ToNullString(sChangeCode) & "," & AddSingleQuote(.Item(nRow, 20)) & "," & AddSingleQuote(.Item(nRow, 21)) & ");")
                                If Err.Number = 0 Then
                                    ' Runs only if the insert raised no error, so a failed insert
                                    ' leaves the row in gclsDbBox and in the grid.
                                    gclsDbBox.Execute("DELETE FROM Cri WHERE [Code]=" & AddSingleQuote(.Item(nRow, 1)))
                                    .RemoveItem(nRow)
                                    nRow = nRow - 1
                                    gbNeedSave = True
                                End If
                            End If

                    End Select

                End If
                nRow = nRow + 1
            Loop
        End With

        ' Called even if nothing was restored. sTab holds the code of the last row handled, or an
        ' empty string if none was.
        frmTop.RefreshList(sTab, False)

        If Err.Number <> 0 Then
            If gbStaffMode Then MsgBox(Err.Description, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "cmdUndo_Click")
            Err.Clear()
        End If

    End Sub

    ''' <summary>
    ''' Sets sStrt and sEND to the first Cri_ind range where StrtCode &lt;= sCode &lt; EndCode,
    ''' using string comparison. For example, a range "1100"–"1200" contains "11501". If no range
    ''' matches, both are cleared.
    ''' </summary>
    Private Sub GetCodeStartEnd(ByRef sStrt As String, ByRef sEND As String, ByRef sCode As String)
        On Error Resume Next
        If Err.Number <> 0 Then Err.Clear()
        ' The range table is read once and reused, so later changes to Cri_ind are not seen while
        ' the dialog is open.
        If dtIndex Is Nothing Then
            dtIndex = gclsDbCri.DataTable("SELECT StrtCode,EndCode FROM Cri_ind;")
        End If

        Dim ii As Integer
        For ii = 0 To dtIndex.Rows.Count - 1
            If ThatsNull(dtIndex.Rows(ii).Item(0)) <= sCode Then
                If ThatsNull(dtIndex.Rows(ii).Item(1)) > sCode Then
                    sStrt = ThatsNull(dtIndex.Rows(ii).Item(0))
                    sEND = ThatsNull(dtIndex.Rows(ii).Item(1))
                    Exit For
                End If
            End If
        Next
        ' When the loop ends without Exit For, ii is one past the last row, which is how a failed
        ' search is detected.
        If ii > dtIndex.Rows.Count - 1 Then
            sStrt = ""
            sEND = ""
        End If

        If Err.Number <> 0 Then Err.Clear()

    End Sub

    ''' <summary>
    ''' Places the grid below the Close button with 8-pixel margins and splits the remaining width
    ''' evenly between the name column and the spec column.
    ''' </summary>
    Private Sub dlgGomi_Resize(sender As Object, eventArgs As EventArgs) Handles MyBase.Resize
        On Error Resume Next
        Dim Y As Integer, w As Integer
        Y = cmdClose.Top + cmdClose.Height + 8

        With grid

            .SetBounds(8, Y, Me.ClientRectangle.Width - 16, Me.ClientRectangle.Height - Y - 8)
            ' Skips column sizing while column 1 has no name, which is the case before Load has
            ' set up the grid.
            If .Cols(1).Name <> "" Then
                If gbStaffMode Then
                    ' Subtracts the visible fixed-width columns and a scroll bar. Outside staff
                    ' mode only the unit and deleted-date columns are visible. Example: client
                    ' width 800, unit 33, date 80, scroll bar 17 gives 670, so each column is 335
                    ' wide.
                    w = .ClientSize.Width - .Cols(0).WidthDisplay - .Cols(1).WidthDisplay - .Cols(5).WidthDisplay - .Cols(19).Width - SystemInformation.VerticalScrollBarWidth
                Else
                    w = .ClientSize.Width - .Cols(5).WidthDisplay - .Cols(19).WidthDisplay - SystemInformation.VerticalScrollBarWidth
                End If
                w = CInt(w / 2)
                ' Stops a negative width when the form is narrower than the fixed columns.
                If w < 0 Then w = 0
                .Cols(3).Width = w
                .Cols(4).Width = w
            End If

        End With

        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Toggles the node under the mouse. On a header row this folds or unfolds its whole kind
    ''' group.
    ''' </summary>
    Private Sub grid_DoubleClick(sender As Object, e As EventArgs) Handles grid.DoubleClick

        On Error Resume Next

        Dim nRow As Integer, nCol As Integer
        With grid
            nRow = .MouseRow
            nCol = .MouseCol
            If nRow >= .Rows.Fixed And nRow <= .Rows.Count - 1 Then
                If .Rows(nRow).Node.Collapsed Then
                    .Rows(nRow).Node.Collapsed = False
                Else
                    .Rows(nRow).Node.Collapsed = True
                End If
            End If
        End With

        If Err.Number <> 0 Then
            If gbStaffMode Then MsgBox(Err.Description, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "grid_DblClick")
            Err.Clear()
        End If

    End Sub

    ''' <summary>
    ''' Delete runs the same confirmation and delete path as the Delete button. Ctrl+C copies the
    ''' current cell's text if it is not empty.
    ''' </summary>
    Private Sub grid_KeyDown(sender As Object, e As KeyEventArgs) Handles grid.KeyDown

        On Error Resume Next
        With grid
            ' Keys are handled only when the cursor is on a data or header row, not on the fixed
            ' header row.
            If .Row >= .Rows.Fixed And .Row <= .Rows.Count - 1 Then
                Select Case e.KeyCode
                    Case Keys.Delete
                        Call cmdDel_Click(cmdDel, New EventArgs())

                    Case Keys.C
                        If e.Control Then
                            If ThatsNull(.Item(.Row, .Col)) <> "" Then
                                My.Computer.Clipboard.SetText(ThatsNull(.Item(.Row, .Col)))
                            End If
                        End If
                End Select
            End If
        End With

        If Err.Number <> 0 Then
            If gbStaffMode Then MsgBox(Err.Description, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "grid_KeyDown")
            Err.Clear()
        End If

    End Sub

    ''' <summary>
    ''' Maps a code to a kind by checking the rules in order; the first match wins.
    ''' </summary>
    Private Function GetCriKind(sCode As String) As genumCriKind
        Dim index As Integer
        Dim sCri As String
        Dim Index28 As Boolean

        On Error Resume Next
        ' An empty code leaves the function before its result is set, so it returns the enum's
        ' zero value.
        If Len(sCode) = 0 Then Exit Function
        GetCriKind = genumCriKind.eNon 'リターンバリューの初期化

        If dtKind Is Nothing Then
            If geOyaType = genumOyaType.eMit Then
                dtKind = gclsDbCri.DataTable("SELECT [ID] FROM Woody_Index")
            End If
        End If

        ' Codes of up to four characters are their own kind number, so "3" gives kind 3.
        If Len(sCode) <= 4 Then
            'Code1-5はこれだけ
            GetCriKind = CInt(ThatsNullNum(sCode))
        ElseIf sCode.Substring(0, 2) = "81" Then
            '上記の例外 81xxxx=>労務単価
            GetCriKind = genumCriKind.eRoumu
        ElseIf sCode.Substring(0, 3) = "995" Then
            '上記の例外 995xxx=>DOBの種別7
            If geOyaType = genumOyaType.eDob Then
                ' A code starting "995" gives eSizaiSekisan under eDob and eExt otherwise.
                GetCriKind = genumCriKind.eSizaiSekisan
            Else
                '上記の例外 995xxx=>Ext(種別99)
                GetCriKind = genumCriKind.eExt
            End If
        ElseIf sCode >= "985" And sCode < "990" Then
            ' This is a string range test, so "98612" qualifies but "99012" does not.
            GetCriKind = genumCriKind.eUser
        ElseIf sCode.Substring(0, 4) = "1400" Then
            ' A code starting "1400" gives eWoodStand, ahead of the eDob and prefix rules below.
            GetCriKind = genumCriKind.eWoodStand
        Else
            If geOyaType = genumOyaType.eDob Then
                ' Under eDob, every code not caught above gives eSizaiSekisan.
                GetCriKind = genumCriKind.eSizaiSekisan
            Else

                '木造上はこのいずかれかに該当する
                If dtKind IsNot Nothing Then
                    ' A code is wooden if some Woody_Index ID is a prefix of it. Example: ID "28"
                    ' matches "2810533".
                    For index = 0 To dtKind.Rows.Count - 1
                        sCri = ThatsNull(dtKind.Rows(index).Item(0))
                        If sCri = sCode.Substring(0, Len(sCri)) Then
                            GetCriKind = genumCriKind.eWood
                            Index28 = True
                            Exit For
                        End If
                    Next
                End If

                ' No prefix matched, or dtKind was never loaded, so the code falls back to
                ' eSizaiSekisan.
                If Not Index28 Then
                    GetCriKind = genumCriKind.eSizaiSekisan
                End If
            End If
        End If

        ' Errors are shown only in staff mode. Whatever kind was set before the error is returned.
        If Err.Number <> 0 Then
            If gbStaffMode Then MsgBox(Err.Description, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "GetCriKind")
            Err.Clear()
        End If

    End Function
End Class
