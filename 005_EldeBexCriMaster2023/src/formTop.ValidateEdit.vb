' Validates edits in gridList, handles Delete and Ctrl+C/V/X on it, and drives the four cascading
' classification grids gridGroup0 to gridGroup3. Choosing a row in one group grid loads the next
' level, then calls the same handler for the next grid, so a change in grid 0 can ripple through
' grids 1, 2 and 3 down to gridList. ValidateEdit compares the editor text with msBeforeEdit and
' uses geCriKind to pick table names and rules per column. Every handler runs under On Error
' Resume Next and shows the error only when gbStaffMode is True. mlImeGridIndex carries state
' across successive row changes to choose which group grid gets its IME switched on.
Imports C1.Win.C1FlexGrid	'for C1.Win.C1FlexGrid
Imports LpHandleDao

Partial Friend Class formTop
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Index of the group grid whose ImeMode is switched on when grid 3 changes row in eUser mode.
    ''' It is 0 until the first row change and is reset to 3 after each use.
    ''' </summary>
    Private mlImeGridIndex As Integer

    Private Sub gridList_ValidateEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.ValidateEditEventArgs) Handles gridList.ValidateEdit
        ' A failing statement is skipped and execution continues. Err is checked once at the end
        ' of the handler.
        On Error Resume Next
        Dim sMessage As String = ""
        Dim sWork As String = gridList.Editor.Text

        ' An unchanged value skips every check, so confirming an existing code does not find its
        ' own record as a duplicate.
        If msBeforeEdit = sWork Then
            Exit Sub
        End If

        Dim sTableName As String
        Dim i As Integer
        ' Each column branch leaves sMessage empty on success or sets an error text. Some branches
        ' also rewrite Editor.Text, and that normalised text is what gets committed.
        Select Case gridList.Cols(e.Col).Name
            Case "Code"
                '記号(コード）が空白なし、すでに存在する場合エラー。
                Select Case geCriKind
                    Case genumCriKind.eWood
                        sTableName = "Woody"
                    Case genumCriKind.eWoodKensetu
                        sTableName = "Woody_KB"
                    Case genumCriKind.eWoodStand
                        sTableName = "WoodySub"
                    Case genumCriKind.eSizaiKensetu
                        sTableName = "Cri_KB"
                    Case Else
                        sTableName = "Cri"
                End Select
                ' Any non-empty result means the code already exists. Single quotes in the input
                ' are doubled, so O'K is sent as 'O''K' inside the SQL literal.
                If gclsDbCri.ExecuteScalarStr("SELECT Code FROM " & sTableName & " WHERE Code='" & Replace(sWork, "'", "''") & "'") <> "" Then
                    sMessage = "コード番号が重複禁止です。"
                End If

                '2010/5/19INDEXとコード(記号
            Case "Index", "IndexUser"
                'インデックスが空白なし(エラーチェックは入れない）
                '2010/5/19もし木材ならコード(記号)をIndexをもとに作成する
                Select Case geCriKind
                    ' Wood kinds get no check here. Other kinds go through CheckIndexError, and a
                    ' valid entry is stored as Int(CDbl(...)): "12.7" becomes 12, and "-1.5"
                    ' becomes -2 because Int rounds down.
                    Case genumCriKind.eWood, genumCriKind.eWoodStand, genumCriKind.eWoodKensetu
                    Case Else
                        sMessage = CheckIndexError(sWork)
                        If sMessage = "" Then
                            gridList.Editor.Text = Int(CDbl(sWork))
                        End If
                End Select

            Case "HCDisplay"
                'H.C.2010/5/19 コードごと木材は入力除外なので、エラーなし
                Select Case geCriKind
                    ' For wood kinds the display text is narrowed and then checked in the form
                    ' returned by GetPlantHCWord2Num. Note that the unnarrowed sWork is what gets
                    ' passed in.
                    Case genumCriKind.eWood, genumCriKind.eWoodKensetu
                        '2010/5/19すべて半角に変換した表示
                        gridList.Editor.Text = StrConv(sWork, VbStrConv.Narrow)
                        sMessage = CheckHcwError(GetPlantHCWord2Num(sWork))
                    Case genumCriKind.eWoodStand
                        gridList.Editor.Text = StrConv(sWork, VbStrConv.Narrow)
                        sMessage = CheckHcwError(GetPlantHCWord2Num(sWork))

                        '-----------------------------------------------------------------------------------------------
                        '2009/03/19立木
                        'すでに同じH.C.が入力されている場合はH.C.二重登録禁止(選択行以外でH.C.が同じだったらエラー）
                        '-----------------------------------------------------------------------------------------------
                        If sMessage = "" Then
                            With gridList
                                ' Scans from the first data row to the second-to-last row, so the
                                ' last row and the current row are never compared.
                                For i = .Rows.Fixed To .Rows.Count - 2
                                    ' The stored HC column of each other row is compared with the
                                    ' HCDisplay input after the same conversion. The i <> .Row
                                    ' test keeps the edited row from matching itself.
                                    If i <> .Row And ThatsNull(.Item(i, "HC")) = GetPlantHCWord2Num(StrConv(sWork, VbStrConv.Narrow)) Then
                                        sMessage = "すでに同じH.C.のデータが存在します。H.C.の値を確認してください。"
                                        Exit For
                                    End If
                                Next
                            End With
                        End If
                End Select

            Case "HC"
                'H.C.2010/5/19 コードごと木材は入力除外なので、エラーなし
                Select Case geCriKind
                    Case genumCriKind.eWood, genumCriKind.eWoodKensetu
                        '2010/5/19すべて半角に変換した表示
                        gridList.Editor.Text = StrConv(sWork, VbStrConv.Narrow)
                        sMessage = CheckHcwError(sWork)
                    Case genumCriKind.eWoodStand
                        gridList.Editor.Text = StrConv(sWork, VbStrConv.Narrow)
                        sMessage = CheckHcwError(sWork)

                        '-----------------------------------------------------------------------------------------------
                        '2009/03/19立木
                        'すでに同じH.C.が入力されている場合はH.C.二重登録禁止(選択行以外でH.C.が同じだったらエラー）
                        '-----------------------------------------------------------------------------------------------
                        If sMessage = "" Then
                            With gridList
                                For i = .Rows.Fixed To .Rows.Count - 2
                                    ' Same scan as for HCDisplay, but here the HC column is
                                    ' compared directly with the narrowed input text.
                                    If i <> .Row And ThatsNull(.Item(i, "HC")) = StrConv(sWork, VbStrConv.Narrow) Then
                                        sMessage = "すでに同じH.C.のデータが存在します。H.C.の値を確認してください。"
                                        Exit For
                                    End If
                                Next
                            End With
                        End If
                End Select

            Case "cName"
                '名称が空白なし

                '2010/7/16 入力なしでも許容するように（コードごと立木と同じ）
                If gridList.Row = gridList.Rows.Count - 1 Then
                    sMessage = CheckNameError(sWork, True, 128)
                Else
                    sMessage = CheckNameError(sWork, False, 128)
                End If
            Case "cStand"
                '単位は空白有り
                sMessage = CheckNameError(sWork, True, 128)
            ' Unit text is limited to 12 characters. Whatever the check result, text that is empty
            ' or only half-width spaces is replaced by one full-width space.
            Case "cUnit"
                '単位は空白有り
                sMessage = CheckNameError(sWork, True, 12)
                '2009/02/27文字が半角スペースのみなら全角スペースに直す処理を加える
                If Len(RTrim(sWork)) = 0 Then
                    'スペース統一
                    gridList.Editor.Text = "　"
                End If

            ' Same CheckNameError call as the other text columns, with a 64-character limit and
            ' True.
            Case "県Code"
                'IDが空白なし
                '2010/7/16 入力なしでも許容するように（コードごと立木と同じ）
                sMessage = CheckNameError(sWork, True, 64)

            Case "Memo"
                'メモは空白有り
                sMessage = CheckNameError(sWork, True, 255)

            ' Any column not named above is treated as a price only when its name matches the rule
            ' below.
            Case Else
                '単価
                If Strings.Left(gridList.Cols(e.Col).Name, 6) Like "Price#" Then
                    sMessage = CheckPriceError(sWork)
                    If sMessage = "" Then
                        gridList.Editor.Text = FormatNumComma(sWork)
                    End If
                End If
        End Select

        ' On error, HC and HCDisplay edits in wood kinds show only an OK-style box. Any other
        ' error briefly writes the rejected text into the cell, shows a critical box, then
        ' restores msBeforeEdit. Both paths set e.Cancel to reject the edit.
        If Len(sMessage) > 0 Then
            '2010/5/19 単価は入力のみチェックをかけるので作成日を入力することもあり・・・
            If (e.Col = gridList.Cols("HC").Index Or e.Col = gridList.Cols("HCDisplay").Index) And (geCriKind = genumCriKind.eWood Or geCriKind = genumCriKind.eWoodKensetu Or geCriKind = genumCriKind.eWood) Then
                MsgBox(sMessage, MsgBoxStyle.OkOnly, "入力エラー")
            Else
                gridList.Item(e.Row, e.Col) = sWork
                MsgBox(sMessage, MsgBoxStyle.Critical, "入力エラー")
                gridList.Item(e.Row, e.Col) = msBeforeEdit
            End If
            e.Cancel = True
        End If

        ' Errors skipped by On Error Resume Next are reported here only in staff mode, then
        ' cleared so they do not leak into later code.
        If Err.Number <> 0 Then
            If gbStaffMode = True Then
                MsgBox(Err.Description, MsgBoxStyle.Critical, "gridList_ValidateEdit")
            End If
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Clipboard shortcuts and Delete for gridList. Delete and paste go through StartEditing and
    ''' the editor, so their values still pass through gridList_ValidateEdit.
    ''' </summary>
    Private Sub gridList_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles gridList.KeyDown
        On Error Resume Next

        Dim sText As String

        With gridList
            ' Keys act only when the current row is at or below the fixed rows, so header rows are
            ' ignored.
            If .Row >= .Rows.Fixed And .Row <= .Rows.Count - 1 Then
                Select Case e.KeyCode
                    Case Keys.Delete
                        ' Delete opens the editor with empty text instead of clearing the cell
                        ' directly. This leaves the edit to the validation rules above.
                        .StartEditing()
                        .Editor.Text = ""
                    Case Keys.C
                        If e.Control = True Then
                            ' Only non-empty cells are copied. Copying an empty cell leaves the
                            ' clipboard as it was.
                            If ThatsNull(.Item(.Row, .Col)) <> "" Then
                                My.Computer.Clipboard.SetText(ThatsNull(.Item(.Row, .Col)))
                            End If
                        End If
                    Case Keys.V
                        If e.Control = True Then
                            sText = My.Computer.Clipboard.GetText()
                            ' Keeps the text before the first tab: "abc<Tab>def" has
                            ' the tab at 4, so 4 − 1 = 3 leaves "abc". With no tab, InStr returns
                            ' 0 and the whole text is kept. An empty clipboard gives "" and
                            ' nothing is pasted.
                            If InStr(1, sText, vbTab) > 0 Then sText = Strings.Left(sText, InStr(1, sText, vbTab) - 1)
                            '2010/7/21 最後のタブを削除Left([string], Len([string]) - InStr(1, [string], vbTab))
                            If sText <> "" Then
                                .StartEditing()
                                .Editor.Text = sText
                            End If
                        End If
                    Case Keys.X
                        If e.Control = True Then
                            ' Cut is done by calling this handler twice with synthetic key events:
                            ' first Ctrl+C, then Delete.
                            gridList_KeyDown(gridList, New System.Windows.Forms.KeyEventArgs(Keys.C Or Keys.Control))
                            gridList_KeyDown(gridList, New System.Windows.Forms.KeyEventArgs(Keys.Delete))
                        End If
                End Select
            End If
        End With

        If Err.Number <> 0 Then
            If gbStaffMode = True Then
                MsgBox(Err.Description, MsgBoxStyle.Critical, "gridList_KeyDown")
            End If
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Handles row changes on all four group grids. GetGridGroupIndex turns the sender into 0 to 3,
    ''' and gridGroups lets the code address the grids by that index.
    ''' </summary>
    Private Sub gridGroup_AfterRowColChange(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RangeEventArgs) Handles gridGroup0.AfterRowColChange, gridGroup1.AfterRowColChange, gridGroup2.AfterRowColChange, gridGroup3.AfterRowColChange
        On Error Resume Next
        ' Either suppression flag ends the handler before any loading. mbNoneRowColChange is also
        ' set around the programmatic row restore further down.
        If mbNoneGroupRowColChange = True Then
            Exit Sub
        End If

        '2012/1/12 カーソルのらく方向による日本語入力制御を使いたいので処理追加）
        Dim iSender As Integer = GetGridGroupIndex(sender)
        Dim i As Integer
        Dim gridGroups(3) As C1FlexGrid
        Dim eKind As genumCriKind

        gridGroups(0) = gridGroup0
        gridGroups(1) = gridGroup1
        gridGroups(2) = gridGroup2
        gridGroups(3) = gridGroup3

        If mbNoneRowColChange = True Then
            '2018/3/1 処理中はチェックしない
            Exit Sub
        End If

        ' Row 0 or below is ignored. The cascading calls below always pass row 1 as the new range,
        ' so they always get past this test.
        If e.NewRange.r1 <= 0 Then
            '初期化時にこけるのを防ぐ
            Exit Sub
        End If


        ' A grid with no data rows clears every grid after it and gridList. For example, an empty
        ' grid 1 empties grids 2 and 3 and the list, then the handler stops.
        If gridGroups(iSender).Rows.Count <= gridGroups(iSender).Rows.Fixed Then
            '単位なしの場合後ろを消去
            For i = iSender + 1 To 3
                gridGroups(i).Rows.Count = gridGroups(i).Rows.Fixed
            Next
            gridList.Rows.Count = gridList.Rows.Fixed
            Exit Sub
        End If

        Me.Cursor = Cursors.WaitCursor

        ' mlImeGridIndex holds the lowest group index above 0 that raised this event since it was
        ' last set to 3; 0 means not yet set. Events from grids 2 then 1 leave mlImeGridIndex = 1.
        If mlImeGridIndex = 0 Then
            mlImeGridIndex = 3
        End If

        ' Grid 0 never lowers the index, because of iSender > 0. Events from grid 2 and then grid
        ' 1 leave the value at 1.
        If mlImeGridIndex > iSender And iSender > 0 Then
            mlImeGridIndex = iSender
        End If

        '-----------------------------------------------------------------------------------------------
        '現在の行によってそれより後のグリッドを入力するシンプルな構成
        Select Case iSender
            Case 0 '大分類
                ' The kind comes from the selected row's UserData. eNon does nothing, and the
                ' other kinds switch kind, load the top level, and cascade into grid 1 at row 1.
                eKind = ThatsNullInt(gridGroup0.Rows(e.NewRange.r1).UserData)

                Select Case eKind
                    Case genumCriKind.eNon
                    Case genumCriKind.eSizaiSekisan, genumCriKind.eRoumu, genumCriKind.eExt, genumCriKind.eUser, genumCriKind.eSizaiKensetu, genumCriKind.eKikai, genumCriKind.eOther
                        ChangeKind(eKind)
                        LoadCriBig(eKind)
                        gridGroup_AfterRowColChange(gridGroup1, New C1.Win.C1FlexGrid.RangeEventArgs(gridGroup1.GetCellRange(0, 0), gridGroup1.GetCellRange(1, 1)))
                    Case genumCriKind.eWoodKensetu, genumCriKind.eWood
                        ChangeKind(eKind) '伐採等原木の時
                        LoadWoodBig()
                        gridGroup_AfterRowColChange(gridGroup1, New C1.Win.C1FlexGrid.RangeEventArgs(gridGroup1.GetCellRange(0, 0), gridGroup1.GetCellRange(1, 1)))
                    Case genumCriKind.eWoodStand
                        ChangeKind(eKind) '立木の時
                        LoadWoodSubBig()
                        gridGroup_AfterRowColChange(gridGroup1, New C1.Win.C1FlexGrid.RangeEventArgs(gridGroup1.GetCellRange(0, 0), gridGroup1.GetCellRange(1, 1)))
                    Case genumCriKind.ePref
                        ChangeKind(eKind) '特殊条件の時
                        LoadCriBaseBig()
                        gridGroup_AfterRowColChange(gridGroup1, New C1.Win.C1FlexGrid.RangeEventArgs(gridGroup1.GetCellRange(0, 0), gridGroup1.GetCellRange(1, 1)))
                    ' The packaging kind loads its top level but does not cascade into grid 1.
                    Case genumCriKind.ePack
                        ChangeKind(eKind) '梱包用の時
                        LoadCriPackageBig()
                    Case genumCriKind.eGomi
                        ' For eGomi a dialog is shown instead of loading data. The grid-0
                        ' selection is then put back to the old row.
                        Using dlg As New dlgGomi 'フォーム インスタンスの作成()

                            dlg.ShowDialog()

                            dlg.Dispose()
                        End Using


                        ' The flag makes the event raised by the row restore exit early, so the
                        ' dialog is not opened again.
                        mbNoneRowColChange = True
                        gridGroup0.Row = e.OldRange.r1
                        mbNoneRowColChange = False
                End Select
                ' Runs after every grid-0 branch, including eNon and the dialog case.
                frmTop_Resize(Me, New EventArgs())
            Case 1 '中分類
                ' Level 1 uses column 0 of the new row as the key. eWoodStand and ePack pass it as
                ' text and stop there, eGomi does nothing, and the others cascade to grid 2.
                Select Case geCriKind
                    Case genumCriKind.eWood, genumCriKind.eWoodKensetu
                        LoadWoodMiddle(ThatsNullInt(gridGroup1.Item(e.NewRange.r1, 0)))
                        gridGroup_AfterRowColChange(gridGroup2, New C1.Win.C1FlexGrid.RangeEventArgs(gridGroup2.GetCellRange(0, 0), gridGroup2.GetCellRange(1, 1)))
                    Case genumCriKind.ePref
                        LoadCriBaseMiddle(ThatsNullInt(gridGroup1.Item(e.NewRange.r1, 0)))
                        gridGroup_AfterRowColChange(gridGroup2, New C1.Win.C1FlexGrid.RangeEventArgs(gridGroup2.GetCellRange(0, 0), gridGroup2.GetCellRange(1, 1)))
                    Case genumCriKind.eWoodStand
                        LoadWoodSub(ThatsNull(gridGroups(iSender).Item(e.NewRange.r1, 0)))
                    Case genumCriKind.eGomi
                    Case genumCriKind.ePack
                        LoadCriPackage(ThatsNull(gridGroups(iSender).Item(e.NewRange.r1, 0)))
                    Case genumCriKind.eSizaiSekisan, genumCriKind.eRoumu, genumCriKind.eExt, genumCriKind.eUser, genumCriKind.eSizaiKensetu, genumCriKind.eKikai, genumCriKind.eOther
                        LoadCriMiddle(ThatsNullInt(gridGroup1.Item(e.NewRange.r1, 0)))
                        gridGroup_AfterRowColChange(gridGroup2, New C1.Win.C1FlexGrid.RangeEventArgs(gridGroup2.GetCellRange(0, 0), gridGroup2.GetCellRange(1, 1)))
                End Select
            Case 2 '小分類
                Select Case geCriKind
                    Case genumCriKind.eWoodKensetu, genumCriKind.eWood
                        ' Guards against a row past the end of grid 2. In that case LoadWood(0,
                        ' "") is called. Wood kinds stop at this level.
                        If gridGroups(iSender).Rows.Count > e.NewRange.r1 Then
                            LoadWood(ThatsNullInt(gridGroups(iSender).Item(e.NewRange.r1, 0)), ThatsNull(gridGroups(iSender).Item(e.NewRange.r1, 1)))
                        Else
                            LoadWood(0, "")
                        End If
                    Case genumCriKind.ePref
                        ' The special-condition kind also reads grid 1's current row. Its cascade
                        ' into grid 3 passes column 3 in the new range.
                        LoadCriBaseSmall(ThatsNullInt(gridGroup1.Item(gridGroup1.Row, 0)), ThatsNull(gridGroup2.Item(e.NewRange.r1, 1)))
                        gridGroup_AfterRowColChange(gridGroup3, New C1.Win.C1FlexGrid.RangeEventArgs(gridGroup3.GetCellRange(0, 0), gridGroup3.GetCellRange(1, 3)))
                    Case Else
                        ' The cascade sets NewRange.c1 to 3. In eUser mode that makes the grid-3
                        ' branch turn editing on.
                        LoadCriSmall(ThatsNullInt(gridGroups(iSender).Item(e.NewRange.r1, 0)))
                        gridGroup_AfterRowColChange(gridGroup3, New C1.Win.C1FlexGrid.RangeEventArgs(gridGroup3.GetCellRange(0, 0), gridGroup3.GetCellRange(1, 3)))
                End Select
            Case 3 '条件あり or なし品名の時
                Select Case geCriKind
                    Case genumCriKind.ePref
                        '条件対象名称があらかじめない場合の対応
                        LoadCriBase(gridGroup3.Item(e.NewRange.r1, 0), gridGroup3.Item(e.NewRange.r1, 1), ThatsNull(gridGroup3.Item(e.NewRange.r1, 2)))
                        ' For the special-condition kind, grid 3 becomes editable with ComboList
                        ' "..." only when the row has non-empty UserData. Otherwise editing is off
                        ' and the ComboList is cleared.
                        If Len(gridGroup3.Rows(e.NewRange.r1).UserData) > 0 Then
                            gridGroup3.AllowEditing = True
                            gridGroup3.ComboList = "..."
                        Else
                            gridGroup3.AllowEditing = False
                            gridGroup3.ComboList = ""
                        End If
                    Case Else
                        LoadCri(ThatsNull(gridGroup3.Item(e.NewRange.r1, 1)), ThatsNull(gridGroup3.Item(e.NewRange.r1, 2)))
                        ' In eUser mode, grid 3 is editable only when the new column is 3, as in
                        ' the cascaded call. Every other kind keeps it read-only.
                        If geCriKind = genumCriKind.eUser Then
                            If e.NewRange.c1 = 3 Then
                                gridGroup3.AllowEditing = True
                            Else
                                gridGroup3.AllowEditing = False
                            End If
                        Else
                            gridGroup3.AllowEditing = False
                        End If
                        gridGroup3.ComboList = ""
                End Select
                ' Trace: a click in grid 1 first sets the index to 3, then 1 because 3 > 1. The
                ' cascades from grids 2 and 3 leave it at 1, so grid 1 gets IME on, and the index
                ' is then reset to 3.
                If geCriKind = genumCriKind.eUser Then
                    '2012/1/12 カーソルのらく方向による日本語入力制御を使いたいので処理追加）
                    gridGroups(mlImeGridIndex).ImeMode = ImeMode.On
                    mlImeGridIndex = 3
                End If
        End Select

        ' Nested cascaded calls also reach this line, so the cursor can return to default before
        ' the outermost call has finished.
        Me.Cursor = Cursors.Default

        If Err.Number <> 0 Then
            If gbStaffMode = True Then
                MsgBox(Err.Description, MsgBoxStyle.Critical, "gridGroup_AfterRowColChange")
            End If
            Err.Clear()
        End If
    End Sub

End Class
