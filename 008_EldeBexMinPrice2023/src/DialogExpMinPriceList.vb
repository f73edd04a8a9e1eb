''' <summary>
''' Lists the top-level MinPrice entries (rows with Mdl=0 and Sml=0) in a two-column grid, a hidden
''' Big key and the Text1 title, and hands the chosen Big back through BigIndex after OK. Add, copy,
''' delete, reorder and edit act on the grid and write each change straight to the database through
''' gclsDbExp. Reorders and deletes then renumber SortOrder from grid row positions via
''' SetSortOrder. New Big values come from GetMaxBigIndex, which keeps a running counter in a row
''' with Big=-1. Setting BigIndex preselects a row, and InitGrid repeats that search on Load.
''' </summary>
Friend Class DialogExpMinPriceList
    Inherits System.Windows.Forms.Form
    '■■■ 基準価格算出データ呼び出し画面 ■■■

    '初期処理
    Private mlBigIndex As Integer
    Public Property BigIndex() As Integer
        Get
            On Error Resume Next

            BigIndex = mlBigIndex

        End Get
        Set(ByVal Value As Integer)
            On Error Resume Next

            Dim i As Integer

            mlBigIndex = Value

            ' -1 means no selection, which Cancel sets. The loop never exits early, so if several
            ' rows match, the last one is selected.
            If mlBigIndex > -1 Then
                With grid
                    For i = .Rows.Fixed To .Rows.Count - 1

                        If ThatsNullNum(.Item(i, 0)) = mlBigIndex Then .Row = i

                    Next
                End With
            End If

        End Set
    End Property

    '追加ボタン
    Private Sub ButtonAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdAdd.Click

        On Error Resume Next

        Dim lBigIndex As Integer
        Dim strBigTitle As String

        strBigTitle = "（新しい基準）"
        ' Passing False makes GetMaxBigIndex store the new value in the counter row, so the index
        ' is reserved before the insert runs.
        lBigIndex = GetMaxBigIndex(False)

        With grid
            ' The grid row is added first so its index can serve as SortOrder. With the header
            ' plus 3 rows, Count becomes 5 and the new row gets index 4 and SortOrder 4.
            .Rows.Count = .Rows.Count + 1
            .Item(.Rows.Count - 1, 0) = lBigIndex
            .Item(.Rows.Count - 1, 1) = strBigTitle
            .Row = .Rows.Count - 1
        End With

        gclsDbExp.ClearErr()
        gclsDbExp.Execute("INSERT INTO MinPrice" & _
                        " (Big, Mdl, Sml, Text1, SortOrder)" & _
                        " VALUES" & _
                        " (" & lBigIndex & ", 0, 0, '" & strBigTitle & "', " & CStr(grid.Rows.Count - 1) & ")")

        ' Execute keeps a failed statement's error for GetLastErrNumber and leaves Err clear.
        If Err.Number <> 0 OrElse gclsDbExp.GetLastErrNumber <> 0 Then
            Err.Clear()
            ' Only the grid row is rolled back. The counter has already moved on, so the unused
            ' Big is not handed out again.
            grid.RemoveItem(grid.Rows.Count - 1)
        End If


    End Sub

    'コピーボタン
    Private Sub ButtonCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCopy.Click

        On Error Resume Next

        Dim lBigIndex As Integer
        Dim strBigTitle As String
        Dim lNewBigIndex As Integer
        Dim lMsgRtn As Integer

        Dim strNewBigTitle As String
        Dim strSql As String

        With grid
            ' Row is below Rows.Fixed when no data row is selected, so there is nothing to copy.
            If .Row < .Rows.Fixed Then Exit Sub

            lBigIndex = .Item(.Row, 0)
            strBigTitle = .Item(.Row, 1)
            lNewBigIndex = GetMaxBigIndex(False)

            strNewBigTitle = CarefulLeftB(strBigTitle & "のコピー", 255)

            lMsgRtn = MsgBox(strBigTitle & "のコピーを作成します。よろしいですか？", vbYesNo, "確認メッセージ")

            If lMsgRtn = vbYes Then
                .Rows.Count = .Rows.Count + 1
                .Item(.Rows.Count - 1, 0) = lNewBigIndex
                .Item(.Rows.Count - 1, 1) = strNewBigTitle

                ' The new header row is inserted on its own here, with single quotes in the title
                ' doubled for the SQL literal.
                gclsDbExp.Execute("INSERT INTO MinPrice" & _
                                        " (Big,Mdl,Sml,Text1,SortOrder) " & _
                                        "VALUES " & _
                                        "(" & lNewBigIndex & ",0,0,'" & Replace(strNewBigTitle, "'", "''") & "', " & CStr(.Rows.Count - 1) & ")")

                '中味のコピー
                strSql = ""
                ' Copies every child row of the source Big under the new Big, keeping Mdl, Sml,
                ' texts and SortOrder but resetting MakedLand and NewItem to FALSE. The WHERE
                ' clause skips the source header row so it is not duplicated.
                strSql = strSql & "INSERT INTO MinPrice "
                strSql = strSql & "(Big, Mdl, Sml, Text1, Memo1, Explain, SortOrder, MakedLand, [NewItem]) "
                strSql = strSql & "SELECT " & lNewBigIndex & ", Mdl, Sml, Text1, Memo1, Explain, SortOrder, FALSE, FALSE "
                strSql = strSql & "FROM MinPrice "
                strSql = strSql & "WHERE Big=" & lBigIndex & " AND NOT(Mdl=0 AND Sml=0);"

                gclsDbExp.Execute(strSql)

            End If
        End With

    End Sub

    '削除ボタン
    Private Sub ButtonDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDel.Click

        On Error Resume Next

        Dim lMsgRtn As Integer
        Dim strTitle As String
        Dim lBigIndex As Integer

        With grid
            If .Row < .Rows.Fixed Then Exit Sub

            lBigIndex = .Item(.Row, 0)
            strTitle = .Item(.Row, 1)

            lMsgRtn = MsgBox(strTitle & "を削除してもよろしいですか？", vbYesNo, "確認メッセージ")

            If lMsgRtn = vbYes Then
                .RemoveItem(.Row)
                ' The DELETE has no Mdl/Sml condition, so the header and all of its child rows for
                ' that Big are removed together.
                gclsDbExp.Execute("DELETE FROM MinPrice WHERE Big=" & CStr(lBigIndex) & ";")

                ' Renumbering closes the gap left in SortOrder by the removed row.
                Call SetSortOrder()

            End If
        End With

    End Sub

    '編集ボタン
    Private Sub ButtonEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEdit.Click

        Dim strTemp As String

        With grid
            If .Row < .Rows.Fixed Then Exit Sub

            Using clsForm As New DialogExpMinPriceEdit()

                ' ShowForm returns the edited title, or an empty string, which leaves the grid
                ' cell unchanged. This handler has no On Error, so exceptions from the edit dialog
                ' propagate.
                strTemp = clsForm.ShowForm(CInt(ThatsNullNum(.Item(.Row, 0))))

                If strTemp <> "" Then
                    .Item(.Row, 1) = strTemp
                End If

            End Using
        End With

    End Sub

    '並替下に
    Private Sub ButtonLower_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLower.Click

        On Error Resume Next

        With grid
            ' The last row cannot move down. After Move the selected row follows its content, and
            ' SetSortOrder writes the new order.
            If .Row >= .Rows.Fixed And .Row < .Rows.Count - 1 Then

                .Rows(.Row).Move(.Row + 1)

                Call SetSortOrder()

            End If
        End With

    End Sub

    'OK
    Private Sub ButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click

        On Error Resume Next

        With grid
            ' With no row selected, OK does nothing and the dialog stays open.
            If .Row < .Rows.Fixed Then Exit Sub

            ' Saved so the BigIndex getter can report the choice to the caller after the dialog
            ' closes.
            mlBigIndex = CInt(ThatsNullNum(.Item(.Row, 0)))
            Me.DialogResult = System.Windows.Forms.DialogResult.OK

            If Err.Number <> 0 Then

                Err.Clear()
            End If
        End With
    End Sub

    'キャンセル
    Private Sub ButtonCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click

        On Error Resume Next

        ' Makes BigIndex read -1 after Cancel, meaning no selection.
        mlBigIndex = -1
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel

        If Err.Number <> 0 Then

            Err.Clear()
        End If

    End Sub

    '並替上に
    Private Sub ButtonUpper_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdUpper.Click

        On Error Resume Next

        With grid
            ' The first data row, at index Rows.Fixed, cannot move up.
            If .Row < .Rows.Fixed + 1 Then Exit Sub

            .Rows(.Row).Move(.Row - 1)

            Call SetSortOrder()

        End With

    End Sub

    'フォームロード
    Private Sub DialogExpMinPriceList_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        On Error Resume Next

        HelpProv.HelpNamespace = gsAppPath & "Help\MinPrice.chm"         'ヘルプファイルを指定する
        HelpProv.SetHelpNavigator(Me, HelpNavigator.TopicId)        'ヘルプナビゲータとトピックIDを指定する
        HelpProv.SetHelpKeyword(Me, 51)        'キーワード検索で表示するキーワードを指定する

        Call InitGrid()

        If Err.Number <> 0 Then

            Err.Clear()
        End If

    End Sub

    '初期表示
    Private Sub InitGrid()

        On Error Resume Next

        Dim lIndex As Integer
        Dim strSql As String

        With grid
            ' Resetting to the header row alone clears any earlier content before reloading.
            .Rows.Count = 1
            .Cols.Count = 2

            .Rows.Fixed = 1
            .Cols.Fixed = 0
            .HighLight = C1.Win.C1FlexGrid.HighLightEnum.Always
            .FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.None

            .Item(0, 0) = "Big"
            .Item(0, 1) = "名　称"

            ' Column 0 holds the Big key used by every handler but stays hidden from the user.
            .Cols(0).Visible = False

            SetGridAllColTextAlignFixed(.Cols, C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter)

            .Cols(1).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter

            ' Big>=0 keeps the -1 counter row out of the list, and ordering by SortOrder restores
            ' the saved grid order.
            strSql = "SELECT * FROM MinPrice WHERE Big>=0 AND Mdl=0 AND Sml=0 ORDER BY SortOrder"
            Using rep As DataTable = gclsDbExp.DataTable(strSql)

                If rep IsNot Nothing Then
                    If rep.Rows.Count > 0 Then
                        For lIndex = 0 To rep.Rows.Count - 1
                            .Rows.Count = .Rows.Count + 1
                            .Item(.Rows.Count - 1, 0) = ThatsNullNum(rep.Rows(lIndex).Item("Big"))
                            .Item(.Rows.Count - 1, 1) = ThatsNull(rep.Rows(lIndex).Item("Text1"))
                        Next
                    End If
                End If

            End Using

            ' Selection rule. On a match, Exit For leaves lIndex inside the grid. Otherwise lIndex
            ' ends at Rows.Count, either after the loop or through the Else branch. For example,
            ' with 3 data rows (Count 4) and no match, lIndex is 4, which is greater than 3, so
            ' the first data row is selected.
            If mlBigIndex > -1 Then
                For lIndex = .Rows.Fixed To .Rows.Count - 1

                    If ThatsNullNum(.Item(lIndex, 0)) = CDec(mlBigIndex) Then
                        .Row = lIndex
                        Exit For
                    End If

                Next
            Else
                lIndex = .Rows.Count
            End If

            If lIndex > .Rows.Count - 1 Then
                If .Rows.Count > .Rows.Fixed Then
                    .Row = .Rows.Fixed
                End If
            End If

        End With

        If Err.Number <> 0 Then

            Err.Clear()
        End If

    End Sub

    '基準Index取得
    Private Function GetMaxBigIndex(ByVal bCheckOnly As Boolean) As Integer

        On Error Resume Next

        Dim lIndex As Integer
        Dim rep As DataTable

        ' Next candidate is one above the highest header Big.
        lIndex = gclsDbExp.ExecuteScalarInteger("SELECT MAX(Big) FROM MinPrice WHERE Mdl=0 AND Sml=0") + 1

        rep = gclsDbExp.DataTable("SELECT * FROM MinPrice WHERE Big=-1 AND Mdl=0 AND Sml=0")

        If rep IsNot Nothing Then
            If rep.Rows.Count > 0 Then
                ' Text1 of the counter row holds the last issued Big. Taking the larger value
                ' stops indexes freed by deletes from being reused. With max Big 5 and counter 8,
                ' the result is 9.
                If lIndex < ThatsNullNum(rep.Rows(0).Item("Text1")) + 1 Then
                    lIndex = CInt(ThatsNullNum(rep.Rows(0).Item("Text1")) + 1)
                End If
                ' With bCheckOnly True the value is only computed and nothing is stored.
                If bCheckOnly = False Then
                    gclsDbExp.Execute("UPDATE MinPrice SET Text1='" & lIndex & "' WHERE Big=-1 AND Mdl=0 AND Sml=0")
                End If
            Else
                If bCheckOnly = False Then
                    ' Creates the counter row the first time an index is issued.
                    gclsDbExp.Execute("INSERT INTO MinPrice (Big,Mdl,Sml,Text1) VALUES (-1,0,0,'" & lIndex & "')")
                End If
            End If

            rep.Dispose()
        End If

        GetMaxBigIndex = lIndex

        If Err.Number <> 0 Then
            Err.Clear()
        End If

    End Function

    'SortOrder設定
    Private Sub SetSortOrder()

        Dim lIndex As Integer

        With grid
            For lIndex = .Rows.Fixed To .Rows.Count - 1
                ' SortOrder becomes the grid row index, starting at 1 because Rows.Fixed is 1. No
                ' On Error here, so a failing update raises an error to the caller.
                gclsDbExp.Execute("UPDATE MinPrice SET SortOrder=" & lIndex & " WHERE Big=" & .Item(lIndex, 0) & " AND Mdl=0 AND Sml=0")
            Next
        End With

    End Sub
End Class
