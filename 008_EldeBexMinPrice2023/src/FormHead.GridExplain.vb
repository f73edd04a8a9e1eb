' Handles the expense-detail grid and the header labels and settings around it. An edit on a grid
' row whose UserData holds an "x,y" key writes the new value into both mclsMinPrice and
' mclsMinPriceLower at that index pair. Both are then recalculated and SetResultMinPrice is
' called. The focus, mouse, cell-change and after-edit handlers call SetEnabledGrid, which turns
' AllowEditing on only for rows carrying UserData; GridExplain_KeyDown checks that flag before it
' handles Delete and clipboard keys. The file also builds the information labels from form fields,
' the LpExp_Book table and gclsDataExp records, and finds the expense database folder (setting
' gsKeihiNendo). It merges GridHead0 price cells, draws group separator lines, and copies the
' Setting table between gclsDbWork and the gdsWork dataset.
Imports C1.Win.C1FlexGrid

Partial Friend Class FormHead
    Inherits System.Windows.Forms.Form

    '***************************************************************
    '* 制限価格クラス(経費基づく)                                  *
    '***************************************************************

    '***************************************************************
    '* 制限価格クラス(全ての経費)                                  *
    '***************************************************************

    '***************************************************************
    '* 選択された「最低制限価格」の複合番号                        *
    '***************************************************************

    '***************************************************************
    '* 工事情報                                                    *
    '***************************************************************

    '***************************************************************
    '* 摘要価格                                                    *
    '***************************************************************

    '' <summary>
    '' グリッド「経費明細」データ変更後処理
    '' </summary>
    Private Sub GridExplain_AfterEdit(sender As System.Object, e As C1.Win.C1FlexGrid.RowColEventArgs) Handles GridExplain.AfterEdit
        ' Every handler here ignores runtime errors, clears Err at the end and keeps running past
        ' a failing statement, so a bad index or conversion quietly skips that step instead of
        ' stopping the edit.
        On Error Resume Next

        Dim lCR As Integer, lTR As Integer
        Dim sDir As String
        Dim asDir As String()

        With Me.GridExplain


            ' UserData is the comma-separated index pair that ties a grid row to a cell of the
            ' price classes; rows with empty UserData are not written back.
            sDir = .Rows(e.Row).UserData
            If sDir <> "" Then

                lCR = e.Row
                ' The current row and scroll position are saved before recalculation so the edited
                ' cell can be restored to view, selected and focused afterward.
                lTR = .TopRow

                asDir = Split(sDir, ",")
                ' Resizing to two elements keeps asDir(1) valid even for a one-part key: "3"
                ' becomes {"3", Nothing}, and a key such as "3,4,5" is cut to {"3","4"}.
                ReDim Preserve asDir(1)

                ' The same value goes into both classes at the same indices, and both are
                ' recalculated before SetResultMinPrice reads them; e.g. UserData "2,5" with 120
                ' in column 1 sets (2,5)=120 in each.
                Me.mclsMinPrice(CInt(mdlProc.ThatsNullNum(asDir(0), 0)), CInt(mdlProc.ThatsNullNum(asDir(1), 0))) = .Item(e.Row, 1)
                Me.mclsMinPriceLower(CInt(mdlProc.ThatsNullNum(asDir(0), 0)), CInt(mdlProc.ThatsNullNum(asDir(1), 0))) = .Item(e.Row, 1)
                Call Me.mclsMinPrice.Calc()
                Call Me.mclsMinPriceLower.Calc()

                Call Me.SetResultMinPrice()

                .TopRow = lTR
                .Select(lCR, 1)
                .Focus()


            End If

        End With

        '経費明細全入力モード：OFF
        Me.GridExplain.ImeMode = Windows.Forms.ImeMode.Off

        ' The editable state is re-evaluated for whatever cell is current once the edit and
        ' reselection have finished.
        Call Me.SetEnabledGrid()
        If Err.Number <> 0 Then Call Err.Clear()
    End Sub

    '' <summary>
    '' グリッド「経費明細」入力前処理
    '' </summary>
    Private Sub GridExplain_Enter(sender As Object, e As System.EventArgs) Handles GridExplain.Enter
        On Error Resume Next

        '経費明細全入力モード：OFF
        Me.GridExplain.ImeMode = Windows.Forms.ImeMode.Off

        Call Me.SetEnabledGrid()
        If Err.Number <> 0 Then Call Err.Clear()
    End Sub

    '' <summary>
    '' グリッド「経費明細」キー押下処理
    '' </summary>
    Private Sub GridExplain_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles GridExplain.KeyDown
        On Error Resume Next

        With GridExplain

            '入力可能
            If .AllowEditing Then
                'DELETEキー押下
                If e.KeyCode = Keys.Delete And (e.Shift = False) Then

                    ' The editor is opened with empty text rather than the cell being cleared
                    ' directly, so the change runs through ValidateEdit and AfterEdit like a typed
                    ' edit.
                    .StartEditing()
                    .Editor.Text = ""

                    'CTRL + Cキー押下
                ElseIf (e.KeyCode = Keys.C And e.Control = True) Then

                    ' Copying is limited to non-fixed cells so header text never reaches the
                    ' clipboard; the clipboard is cleared before the cell text is put on it.
                    If .Row >= .Rows.Fixed AndAlso .Col >= .Cols.Fixed Then

                        My.Computer.Clipboard.Clear()
                        My.Computer.Clipboard.SetText(ThatsNull(.Item(.Row, .Col)))

                    End If

                    'CTRL + Vキー押下
                ElseIf (e.KeyCode = Keys.V And e.Control = True) Then

                    Dim sData As String = ThatsNull(My.Computer.Clipboard.GetText)

                    ' Only the text before the first tab is pasted, so a multi-cell copy from a
                    ' spreadsheet gives just its first cell: "120<tab>300" becomes "120".
                    If sData.IndexOf(vbTab) > -1 Then sData = sData.Substring(0, sData.IndexOf(vbTab))

                    ' An empty clipboard leaves the cell untouched instead of starting an edit.
                    If sData.Length > 0 Then

                        .StartEditing()
                        .Editor.Text = sData

                    End If

                    'CTRL + Xキー押下
                ElseIf (e.KeyCode = Keys.X And e.Control = True) Then

                    ' Cut copies the cell text and then clears it through the editor, exactly as
                    ' Copy followed by Delete would.
                    If .Row >= .Rows.Fixed AndAlso .Col >= .Cols.Fixed Then

                        My.Computer.Clipboard.Clear()
                        My.Computer.Clipboard.SetText(ThatsNull(.Item(.Row, .Col)))

                        .StartEditing()
                        .Editor.Text = ""

                    End If

                End If

            End If

        End With
        If Err.Number <> 0 Then Call Err.Clear()
    End Sub

    '' <summary>
    '' グリッド「経費明細」マウスボタン押下処理
    '' </summary>
    Private Sub GridExplain_MouseDownEvent(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles GridExplain.MouseDown
        On Error Resume Next

        '経費明細全入力モード：OFF
        Me.GridExplain.ImeMode = Windows.Forms.ImeMode.Off

        Call Me.SetEnabledGrid()
        If Err.Number <> 0 Then Call Err.Clear()
    End Sub

    '' <summary>
    '' グリッド「経費明細」カレントセル変更処理
    '' </summary>
    Private Sub GridExplain_RowColChange(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GridExplain.RowColChange
        On Error Resume Next

        '経費明細全入力モード：OFF
        Me.GridExplain.ImeMode = Windows.Forms.ImeMode.Off

        Call Me.SetEnabledGrid()
        If Err.Number <> 0 Then Call Err.Clear()
    End Sub

    '' <summary>
    '' グリッド「経費明細」入力値検証処理
    '' </summary>
    Private Sub GridExplain_ValidateEdit(ByVal sender As System.Object, ByVal e As C1.Win.C1FlexGrid.ValidateEditEventArgs) Handles GridExplain.ValidateEdit
        On Error Resume Next

        With GridExplain

            ' Non-numeric input is refused with a beep, and cancelling keeps the editor open, so
            ' AfterEdit never sees a non-numeric value.
            If Not IsNumeric(.Editor.Text) Then
                Beep()
                e.Cancel = True
            End If

        End With
        If Err.Number <> 0 Then Call Err.Clear()
    End Sub

    '' <summary>
    '' グリッド「経費明細」使用可能不可能設定
    '' </summary>
    Private Sub SetEnabledGrid()
        On Error Resume Next

        With Me.GridExplain

            ' Without a current cell (Row or Col is -1, e.g. on an empty grid) the editable state
            ' is left unchanged.
            If .Row < 0 Or .Row > .Rows.Count - 1 Then Exit Sub
            If .Col < 0 Or .Col > .Cols.Count - 1 Then Exit Sub

            '入力可能
            If ThatsNull(.Rows(.Row).UserData) <> "" Then
                .AllowEditing = True
            Else
                .AllowEditing = False
            End If

        End With
        If Err.Number <> 0 Then Call Err.Clear()
    End Sub


    '' <summary>
    '' ボタン「内訳書」使用可能不可能設定
    '' </summary>
    Private Sub SetEnabledButton()
        On Error Resume Next

        ' The breakdown button needs a construction price; a price of 0 disables it.
        Me.ButtonExpMain.Enabled = (Me.mcConstPrice <> 0)

        '計算モード：経費
        ' 2020/05/29 「経費のみ」も対象とする
        Me.ButtonExpTumiage.Enabled = (geExp <> GEnumExpCalcMode.eNone)

        '計算モード：経費
        ' 2020/05/29 「経費のみ」も対象とする
        Me.ButtonExpHosei.Enabled = (geExp <> GEnumExpCalcMode.eNone)

        ' The remaining buttons depend only on the global calculation mode and are disabled when
        ' it is eNone.
        Me.ButtonMinPrice.Enabled = (geExp <> GEnumExpCalcMode.eNone)

        '計算モード：経費
        ' 2020/05/29 「経費のみ」も対象とする
        Me.ButtonExpItiran.Enabled = (geExp <> GEnumExpCalcMode.eNone)

        If Err.Number <> 0 Then Call Err.Clear()
    End Sub

    '' <summary>
    '' 工事名、工事価格、経費補正ラベルテキスト設定
    '' </summary>
    Private Sub SetLabelInfomation()
        On Error Resume Next

        ' Flags 0, 1 and 2 record corrections found for Mdl codes 80, 81 and 82 respectively.
        Dim itemHosei() As Boolean
        ReDim itemHosei(2)

        '発注者、工事名、工事価格
        If Me.mcConstPrice = 0 Then
            Me.LabelConstInfo.Text = "（未設定）"
        Else
            Me.LabelConstInfo.Text = "発注者：" + Me.msConstOrder + vbNewLine + _
                "工事名：" + Me.msConstName + vbNewLine
            ' A calculation method matching none of the three cases leaves only the orderer and
            ' name lines in the label.
            Select Case Me.meConstCalcMethod
                Case genumConstCalcMethod.e直接工事費
                    Me.LabelConstInfo.Text += "直接工事費：" + mdlProc.TenChaun(Me.mcConstPrice) + "円"
                Case genumConstCalcMethod.e予定価格税抜
                    Me.LabelConstInfo.Text += "予定価格：" + mdlProc.TenChaun(Me.mcConstPrice) + "円（税抜）"
                Case genumConstCalcMethod.e予定価格税込
                    Me.LabelConstInfo.Text += "予定価格：" + mdlProc.TenChaun(Me.mcConstPrice) + "円（税込）"
            End Select
        End If

        '内訳書
        Me.LabelExpMain.Text = ""
        ' Each LpExp_Book row with ID above -1 adds a line "LclStr1：LclStr2" in ID order; no rows
        ' or no table shows the unset text.
        Using bookExp As DataTable = gclsDbWork.DataTable("SELECT * FROM LpExp_Book WHERE [ID] > -1 ORDER BY [ID];")
            If Not bookExp Is Nothing AndAlso bookExp.Rows.Count > 0 Then
                'あり
                Dim lIndexExp As Integer
                For lIndexExp = 0 To bookExp.Rows.Count - 1
                    Me.LabelExpMain.Text += _
                        ThatsNull(bookExp.Rows(lIndexExp).Item("LclStr1")) + "：" + _
                        ThatsNull(bookExp.Rows(lIndexExp).Item("LclStr2")) + vbNewLine
                Next
            Else
                'なし
                Me.LabelExpMain.Text = "（未設定）"
            End If
        End Using

        '摘要価格計上の内訳
        If Me.mcTumiageKPrice = 0 And Me.mcTumiageGPrice = 0 And Me.mcTumiageIPrice = 0 Then
            ' The unposted text appears only when all three posted amounts are zero; otherwise
            ' each nonzero amount adds its own line.
            Me.LabelExpTumiage.Text = "（未計上）"
        Else
            Me.LabelExpTumiage.Text = ""
            If Me.mcTumiageKPrice <> 0 Then
                Me.LabelExpTumiage.Text += "共通仮設費分：" + mdlProc.TenChaun(Me.mcTumiageKPrice) + "円" + vbNewLine
            End If
            If Me.mcTumiageGPrice <> 0 Then
                Me.LabelExpTumiage.Text += "現場管理費分：" + mdlProc.TenChaun(Me.mcTumiageGPrice) + "円" + vbNewLine
            End If
            If Me.mcTumiageIPrice <> 0 Then
                Me.LabelExpTumiage.Text += "一般管理費分：" + mdlProc.TenChaun(Me.mcTumiageIPrice) + "円" + vbNewLine
            End If
        End If


        '経費補正(摘要価格計上)の内訳
        gclsDataExp.FindFirst(-1, -999999, -999999, -999999, 0)
        ' FindFirst and FindNext take the same filter values, and the loop walks every matching
        ' record until NoMatch. A record counts only with Mdl 80–82, Sml above 0 and a nonzero
        ' Result; e.g. Mdl 81, Sml 3, Result 5 sets flag 1.
        Do Until gclsDataExp.NoMatch

            If gclsDataExp.Mdl >= 80 And gclsDataExp.Mdl <= 82 Then
                If gclsDataExp.Sml > 0 Then
                    If gclsDataExp.Result <> 0 Then

                        Select Case ThatsNullNum(gclsDataExp.Mdl, 0)
                            Case 80
                                itemHosei(0) = True
                            Case 81
                                itemHosei(1) = True
                            Case 82
                                itemHosei(2) = True
                        End Select


                    End If
                End If
            End If

            '次のデータを検索します.
            Call gclsDataExp.FindNext(-1, -999999, -999999, -999999)
        Loop

        ' With no flag set a single no-correction line is shown; otherwise one line per corrected
        ' category.
        If Not itemHosei(0) And Not itemHosei(1) And Not itemHosei(2) Then

            Me.LabelExpHosei.Text = "（補正なし）"

        Else

            Me.LabelExpHosei.Text = ""
            If itemHosei(0) Then Me.LabelExpHosei.Text += "共通仮設費：補正あり" + vbNewLine
            If itemHosei(1) Then Me.LabelExpHosei.Text += "現場管理費：補正あり" + vbNewLine
            If itemHosei(2) Then Me.LabelExpHosei.Text += "一般管理費：補正あり" + vbNewLine

        End If


        '選択中の最低制限価格
        If Me.mlMinPriceBigIndex = -1 Then
            ' An index of -1 means no minimum price has been chosen; otherwise the label shows the
            ' MainName entry at (0,0) of mclsMinPrice.
            Me.LabelMinPrice.Text = "（未選択）"
        Else
            Me.LabelMinPrice.Text = Me.mclsMinPrice.GetData("MainName", 0, 0)
        End If

        '単位
        '--------------------------------------
        'ヘッダー(グリッドメソッド設定)
        Call NumberSet(Me.GridHead0)
        '--------------------------------------

        If Err.Number <> 0 Then Call Err.Clear()
    End Sub

    '' <summary>
    '' 経費のパス設定取得
    '' </summary>
    '' <returns>パス</returns>    
    Private Function GetDbPath2() As String
        On Error Resume Next

        Dim sMdbNameWork As String = ""
        ' The user setting stores only a folder name under gsAppPath\File\, which is used when
        ' that folder contains LpExp.mdb; if not, both the path and gsKeihiNendo are cleared and
        ' the folders are scanned.
        Dim sPathWork As String = GetDBSettingStrValue(GEnumSettingType.eUser, "制限価格DbPath2", False, "")

        If sPathWork <> "" Then

            gsKeihiNendo = sPathWork

            sPathWork = gsAppPath + "File\" + sPathWork + "\"

            If Dir(sPathWork + "LpExp.mdb") = "" Then
                sPathWork = ""
                gsKeihiNendo = ""
            End If

        End If

        If sPathWork = "" Then

            ' Each subfolder holding LpExp.mdb is counted, and the path keeps the last match. One
            ' match is used directly, several open a selection dialog, and none leaves the path
            ' empty.
            Dim asDirWork As String() = System.IO.Directory.GetDirectories(gsAppPath + "File\")
            Dim lCount As Integer = 0

            Dim lIndex As Integer
            For lIndex = 0 To asDirWork.Length - 1

                If System.IO.File.Exists(AddYenMark(asDirWork(lIndex)) + "LpExp.mdb") Then
                    sPathWork = AddYenMark(asDirWork(lIndex))
                    ' The folder name is the last segment after splitting on either slash:
                    ' "X\File\Data1" gives "Data1".
                    Dim sListWork As String() = asDirWork(lIndex).Split("\"c, "/"c)
                    sMdbNameWork = sListWork(sListWork.Length - 1)
                    lCount += 1
                End If

            Next

            If lCount > 1 Then
                Using dialog As New DialogFileOpen
                    dialog.Cancel = False
                    dialog.Explain = "使用する経費データを選択してください。"
                    dialog.ShowDialog()
                    ' A cancelled dialog returns an empty path, so nothing is saved.
                    If dialog.Cancel = False Then
                        sPathWork = gsAppPath + "File\" + dialog.MdbDir + "\"
                        sMdbNameWork = dialog.MdbDir
                    Else
                        sPathWork = ""
                    End If
                    dialog.Close()
                End Using
            End If


            If sPathWork <> "" Then
                ' Saving the chosen folder name lets the next call use it directly without
                ' scanning or asking again.
                Call SaveDBSetting(GEnumSettingType.eUser, "制限価格DbPath2", sMdbNameWork, -999999999, False)
                gsKeihiNendo = sMdbNameWork
            End If

        End If


        If Err.Number <> 0 Then Call Err.Clear()

        ' The result ends with a backslash, or is empty when no expense database was found or
        ' chosen.
        Return sPathWork
    End Function

    ''' <summary>
    ''' 本体価格グリッドセル結合処理
    ''' </summary>
    Friend Sub SetGridHead1KousyuMerge(gridHead1 As C1.Win.C1FlexGrid.C1FlexGrid)

        ' Only GridHead0 is merged; any other grid passed in is left as it is.
        If gridHead1 Is Me.GridHead0 Then

            'セル結合解除
            gridHead1.MergedRanges.Clear()

            Dim lRow As Integer
            For lRow = gridHead1.Rows.Fixed To gridHead1.Rows.Count - 1

                ' Clip joins columns 4–8 with four tabs, so a row whose five cells are all empty
                ' equals four tabs and gets no merge.
                If gridHead1.GetCellRange(lRow, 4, lRow, 8).Clip = New String(vbTab, 4) Then Continue For

                ' The first column (checked from 4 rightward) whose text equals column 8 starts
                ' the merge through column 8. For "A","B","B","B","B", column 4 differs, so
                ' columns 5–8 merge; only the end cells are compared.
                If ThatsNull(gridHead1.Item(lRow, 4)) = ThatsNull(gridHead1.Item(lRow, 8)) Then
                    Call gridHead1.MergedRanges.Add(gridHead1.GetCellRange(lRow, 4, lRow, 8))
                ElseIf ThatsNull(gridHead1.Item(lRow, 5)) = ThatsNull(gridHead1.Item(lRow, 8)) Then
                    Call gridHead1.MergedRanges.Add(gridHead1.GetCellRange(lRow, 5, lRow, 8))
                ElseIf ThatsNull(gridHead1.Item(lRow, 6)) = ThatsNull(gridHead1.Item(lRow, 8)) Then
                    Call gridHead1.MergedRanges.Add(gridHead1.GetCellRange(lRow, 6, lRow, 8))
                ElseIf ThatsNull(gridHead1.Item(lRow, 7)) = ThatsNull(gridHead1.Item(lRow, 8)) Then
                    Call gridHead1.MergedRanges.Add(gridHead1.GetCellRange(lRow, 7, lRow, 8))
                End If

            Next

        End If

    End Sub

    Private Sub GridExplain_OwnerDrawCell(sender As System.Object, e As C1.Win.C1FlexGrid.OwnerDrawCellEventArgs) Handles GridExplain.OwnerDrawCell
        On Error Resume Next

        Dim g As C1FlexGrid = CType(sender, C1FlexGrid)

        With g

            ' A black line is drawn on a cell whose next row begins with "基準名", separating groups;
            ' the bounds check keeps the last row from reading past the grid.
            If e.Row + 1 < g.Rows.Count _
                AndAlso ThatsNull(.Item(e.Row + 1, 0)) = "基準名" Then
                DrawGridLine(g, e, Color.Black, 0, 0, 1, 0)

            End If

        End With

        If Err.Number <> 0 Then Call Err.Clear()
    End Sub

    ''' <summary>
    ''' Db->Work tSetting(一般設定値)
    ''' </summary>
    Private Sub LoadSettingDbToWork()
        On Error Resume Next

        ' The work table is emptied first so that reloading does not duplicate rows.
        gdsWork.Tables("Setting").Clear()     ' ワーク消去

        ' ニーズから設定値取得
        Using tblSetting As DataTable = gclsDbWork.DataTable("SELECT * FROM Setting")
            If Not tblSetting Is Nothing AndAlso tblSetting.Rows.Count > 0 Then
                ' テーブル有り
                For lngCnt As Integer = 0 To tblSetting.Rows.Count - 1

                    Dim rowSetting As DataRow = gdsWork.Tables("Setting").NewRow
                    ' Null Name and StrValue become strings and a null NumValue becomes 0, so the
                    ' work rows never hold DBNull in those columns.
                    rowSetting.Item("Type") = tblSetting.Rows(lngCnt).Item("Type")
                    rowSetting.Item("Name") = ThatsNull(tblSetting.Rows(lngCnt).Item("Name"))
                    rowSetting.Item("StrValue") = ThatsNull(tblSetting.Rows(lngCnt).Item("StrValue"))
                    rowSetting.Item("NumValue") = ThatsNullNum(tblSetting.Rows(lngCnt).Item("NumValue"), 0)
                    gdsWork.Tables("Setting").Rows.Add(rowSetting)
                Next
            End If
        End Using

        If Err.Number <> 0 Then Call Err.Clear()
    End Sub
    ''' <summary>
    ''' Work->Db tSetting(一般設定値)
    ''' </summary>
    Private Sub SaveSettingWorkToDb()
        On Error Resume Next

        ' ニーズクリア
        gclsDbWork.Execute("DELETE FROM Setting WHERE -1")
        ' ニーズに設定値保存
        Dim strSql As String    ' SQL文

        ' One INSERT per work-table row, in work-table order; Type and NumValue default to 0 when
        ' null.
        For lngCnt As Integer = 0 To gdsWork.Tables("Setting").Rows.Count - 1
            ' SQL分編集
            strSql = "INSERT INTO Setting (Type,Name,StrValue,NumValue) VALUES "
            strSql += "(" + CStr(ThatsNullNum(gdsWork.Tables("Setting").Rows(lngCnt).Item("Type"), 0))
            ' Single quotes are doubled so the text stays inside its SQL literal: a'b is written
            ' as 'a''b'.
            strSql += ",'" + Replace(ThatsNull(gdsWork.Tables("Setting").Rows(lngCnt).Item("Name")), "'", "''") + "'"
            strSql += ",'" + Replace(ThatsNull(gdsWork.Tables("Setting").Rows(lngCnt).Item("StrValue")), "'", "''") + "'"
            strSql += "," + CStr(ThatsNullNum(gdsWork.Tables("Setting").Rows(lngCnt).Item("NumValue"), 0)) + ")"
            ' SQL発行
            gclsDbWork.Execute(strSql)
        Next

        If Err.Number <> 0 Then Call Err.Clear()
    End Sub

End Class
