' Four routines rebuild the option lists on this form, each filling one C1FlexGrid from the
' Expenses table and setting the caption of the group box that holds it. They share one pattern.
' Each resets the grid to five named columns and queries rows whose Big equals the form field
' meExpTemp and whose Mdl is a per-grid constant (2, 5, 7 or 10). The Sml = -1 row becomes the
' group caption and tooltip, and rows with Sml from 1 to 98 are appended as list items. The Opt
' column is then aligned, SetGridOpt is called and all columns are set to left-centre. Each
' routine discards runtime errors, so a failure can leave its grid partly filled without the
' caller knowing.
Imports C1.Win.C1FlexGrid
Partial Friend Class FormExpCalc
    Inherits System.Windows.Forms.Form


#Region "グリッド初期化"

    ''' <summary>
    ''' 工種一覧グリッドの初期化
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub DispInitGridKousyu()

        ' Any runtime error below jumps to ErrorHandler, which clears it and returns, so the grid
        ' may keep only the rows added before the failure.
        On Error GoTo ErrorHandler

        With GridKousyu
            ' Setting Rows.Count to 0 discards the items from any earlier call, so calling this
            ' again rebuilds the list instead of appending to it.
            .Rows.Count = 0
            .Rows.Fixed = 0
            .Cols.Count = 5
            ' The two fixed columns, Sml and Value, get width 0, so they hold per-row data while
            ' staying hidden; ToolTip is hidden too, leaving Opt and Name as the visible columns.
            .Cols.Fixed = 2
            .Styles.Normal.Border.Style = BorderStyleEnum.None

            '列の基本設定
            .Cols(0).Name = "Sml"
            ' Each column must be named before it is looked up by name; every later Cols("...")
            ' reference in this routine depends on these assignments.
            .Cols("Sml").Width = 0
            .Cols(1).Name = "Value"
            .Cols("Value").Width = 0
            .Cols(2).Name = "Opt"
            .Cols("Opt").Width = 20
            .Cols(3).Name = "Name"
            .Cols("Name").Width = 1
            .Cols(4).Name = "ToolTip"
            .Cols("ToolTip").Width = 0


            '工事原価と現場管理費の工事設定内容を読み込む
            Dim iModel As Integer = 2
            ' Rows come back in ID order, which becomes the order of the list and decides which
            ' Sml = -1 row is applied last.
            Dim strSQL As String = "SELECT Sml, 経費Name, 経費ToolTip " & _
                                   "FROM Expenses " & _
                                   "WHERE [Big] = " & meExpTemp & " And [Mdl] = " & iModel & " " & _
                                   "ORDER BY [ID] ;"
            ' The check below treats a result of Nothing the same as an empty table, leaving the
            ' grid with no rows and the group box untouched.
            Dim dtbTemp As DataTable = gclsDbExp.DataTable(strSQL)
            If dtbTemp Is Nothing OrElse dtbTemp.Rows.Count <= 0 Then
                'データが読込できない場合
            Else
                'データ数分繰り返してGridに読み込む
                Dim iRow As Integer
                For iRow = 0 To dtbTemp.Rows.Count - 1

                    ' ThatsNullNum is passed 0 as its fallback; a row whose code comes out as 0
                    ' matches neither branch below and is skipped.
                    Dim decSml As Decimal = ThatsNullNum(dtbTemp.Rows(iRow).Item("Sml"), 0)

                    ' The -1 row is a header, not an item. If several rows have -1, each one
                    ' overwrites the previous caption, so the row with the highest ID wins; if
                    ' none has it, the group box keeps its earlier text and visibility.
                    If decSml = -1 Then      '詳細コード=-1
                        'グループボックスの名称,ツールタイプヘッダー名を設定
                        GroupKousyu.Text = ThatsNull(dtbTemp.Rows(iRow).Item("経費Name"))
                        ToolTip1.SetToolTip(GroupKousyu, ThatsNull(dtbTemp.Rows(iRow).Item("経費ToolTip")))
                        GroupKousyu.Visible = True

                    ElseIf 1 <= decSml AndAlso decSml <= 98 Then
                        'コードがデータ範囲にある場合。(1～98以外はスキップする)

                        .Rows.Count += 1
                        ' Example: Sml values -1, 1, 2, 99 in ID order give the caption from the
                        ' first row and two grid rows, index 0 with Sml 1 and index 1 with Sml 2,
                        ' while 99 is dropped. Because the range test compares a Decimal, a
                        ' fractional code such as 1.5 also passes and is stored.
                        .Item(.Rows.Count - 1, .Cols("Sml").Index) = ThatsNullNum(dtbTemp.Rows(iRow).Item("Sml"), 0)    '詳細コード
                        .Item(.Rows.Count - 1, .Cols("Value").Index) = 0                                               '数値:常に0
                        ' Name is addressed by column name here, while the other cells use the
                        ' column index; both resolve to the columns named above.
                        .Item(.Rows.Count - 1, "Name") = ThatsNull(dtbTemp.Rows(iRow).Item("経費Name"))             '項目名
                        .Item(.Rows.Count - 1, .Cols("ToolTip").Index) = ThatsNull(dtbTemp.Rows(iRow).Item("経費ToolTip")) '説明
                    End If
                Next iRow
            End If

            'データが1行以上ある場合(固定行数より大きい場合)
            If .Rows.Count > .Rows.Fixed Then
                'Opt欄にCheckBoxを表示する
                SetGridImageAlign(GridKousyu, .Rows.Fixed, .Cols("Opt").Index, .Rows.Count - 1, .Cols("Opt").Index, ImageAlignEnum.CenterCenter)
                ' With no fixed rows, this branch runs exactly when at least one item was added;
                ' on an empty result, neither the Opt alignment nor SetGridOpt is applied.
                SetGridOpt(GridKousyu, 0)
            End If

            'すべての列の文字位置を左中央に設定
            SetGridAllColTextAlign(.Cols, TextAlignEnum.LeftCenter)

        End With

ErrorHandler:
        ' Normal completion also falls through to this label, where Err.Number is 0 and nothing
        ' happens.
        If Err.Number <> 0 Then
            ' Clearing the error ends the routine quietly, so callers cannot tell a failed load
            ' from an empty one.
            Err.Clear()                                                '引き続き処理続行
        End If

    End Sub

    ''' <summary>
    ''' 場所打杭一覧グリッドの初期化
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub DispInitGridBasyo()

        ' An error anywhere below skips the rest of the setup and is cleared at ErrorHandler,
        ' exactly as in DispInitGridKousyu.
        On Error GoTo ErrorHandler

        With GridBasyo
            .Rows.Count = 0
            .Rows.Fixed = 0
            .Cols.Count = 5
            .Cols.Fixed = 2
            .Styles.Normal.Border.Style = BorderStyleEnum.None

            '列の基本設定
            .Cols(0).Name = "Sml"
            .Cols("Sml").Width = 0
            .Cols(1).Name = "Value"
            .Cols("Value").Width = 0
            .Cols(2).Name = "Opt"
            .Cols("Opt").Width = 20
            .Cols(3).Name = "Name"
            .Cols("Name").Width = 1
            .Cols(4).Name = "ToolTip"
            .Cols("ToolTip").Width = 0


            '工事原価と現場管理費の場所打杭内容を読み込む
            Dim iModel As Integer = 5
            ' Mdl 5 selects this list's rows. Apart from that constant and the GridBasyo and
            ' GroupBasyo controls, this routine matches DispInitGridKousyu step for step, so a
            ' change to one usually has to be repeated in all four.
            Dim strSQL As String = "SELECT Sml, 経費Name, 経費ToolTip " & _
                                   "FROM Expenses " & _
                                   "WHERE [Big] = " & meExpTemp & " And [Mdl] = " & iModel & " " & _
                                   "ORDER BY [ID] ;"
            Dim dtbTemp As DataTable = gclsDbExp.DataTable(strSQL)
            If dtbTemp Is Nothing OrElse dtbTemp.Rows.Count <= 0 Then
                'データが読込できない場合
            Else
                'データ数分繰り返してGridに読み込む
                Dim iRow As Integer
                For iRow = 0 To dtbTemp.Rows.Count - 1

                    Dim decSml As Decimal = ThatsNullNum(dtbTemp.Rows(iRow).Item("Sml"), 0)

                    ' The Sml = -1 row sets GroupBasyo's caption and tooltip; without such a row,
                    ' the group box's visibility is left as it was before this call.
                    If decSml = -1 Then      '詳細コード=-1
                        'グループボックスの名称,ツールタイプヘッダー名を設定
                        GroupBasyo.Text = ThatsNull(dtbTemp.Rows(iRow).Item("経費Name"))
                        ToolTip1.SetToolTip(GroupBasyo, ThatsNull(dtbTemp.Rows(iRow).Item("経費ToolTip")))
                        GroupBasyo.Visible = True

                    ElseIf 1 <= decSml AndAlso decSml <= 98 Then
                        'コードがデータ範囲にある場合。(1～98以外はスキップする)

                        .Rows.Count += 1
                        .Item(.Rows.Count - 1, .Cols("Sml").Index) = ThatsNullNum(dtbTemp.Rows(iRow).Item("Sml"), 0)    '詳細コード
                        .Item(.Rows.Count - 1, .Cols("Value").Index) = 0                                               '数値:常に0
                        .Item(.Rows.Count - 1, "Name") = ThatsNull(dtbTemp.Rows(iRow).Item("経費Name"))             '項目名
                        .Item(.Rows.Count - 1, .Cols("ToolTip").Index) = ThatsNull(dtbTemp.Rows(iRow).Item("経費ToolTip")) '説明
                    End If
                Next iRow
            End If

            'データが1行以上ある場合(固定行数より大きい場合)
            If .Rows.Count > .Rows.Fixed Then
                'Opt欄にCheckBoxを表示する
                SetGridImageAlign(GridBasyo, .Rows.Fixed, .Cols("Opt").Index, .Rows.Count - 1, .Cols("Opt").Index, ImageAlignEnum.CenterCenter)
                ' Reached only when GridBasyo received at least one item with a code from 1 to 98.
                SetGridOpt(GridBasyo, 0)
            End If

            'すべての列の文字位置を左中央に設定
            SetGridAllColTextAlign(.Cols, TextAlignEnum.LeftCenter)

        End With

' The label is reached both after an error and after normal completion; only the error case has
' anything to clear.
ErrorHandler:
        If Err.Number <> 0 Then
            Err.Clear()                                                '引き続き処理続行
        End If

    End Sub

    ''' <summary>
    ''' 前仮設一覧グリッドの初期化
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub DispInitGridMaebarai()

        On Error GoTo ErrorHandler

        With GridMaebarai
            .Rows.Count = 0
            .Rows.Fixed = 0
            .Cols.Count = 5
            .Cols.Fixed = 2
            .Styles.Normal.Border.Style = BorderStyleEnum.None

            '列の基本設定
            .Cols(0).Name = "Sml"
            .Cols("Sml").Width = 0
            .Cols(1).Name = "Value"
            .Cols("Value").Width = 0
            .Cols(2).Name = "Opt"
            .Cols("Opt").Width = 20
            .Cols(3).Name = "Name"
            .Cols("Name").Width = 1
            .Cols(4).Name = "ToolTip"
            .Cols("ToolTip").Width = 0


            '工事原価と現場管理費の前仮設内容を読み込む
            Dim iModel As Integer = 7
            ' Mdl 7 picks this list. The same Big filter from meExpTemp applies, so all four grids
            ' read the same group of expense settings but different Mdl subsets.
            Dim strSQL As String = "SELECT Sml, 経費Name, 経費ToolTip " & _
                                   "FROM Expenses " & _
                                   "WHERE [Big] = " & meExpTemp & " And [Mdl] = " & iModel & " " & _
                                   "ORDER BY [ID] ;"
            Dim dtbTemp As DataTable = gclsDbExp.DataTable(strSQL)
            If dtbTemp Is Nothing OrElse dtbTemp.Rows.Count <= 0 Then
                'データが読込できない場合
            Else
                'データ数分繰り返してGridに読み込む
                Dim iRow As Integer
                For iRow = 0 To dtbTemp.Rows.Count - 1

                    ' Codes 0 and 99, and values below -1 or above 98, are neither header nor item
                    ' and leave no trace in the grid.
                    Dim decSml As Decimal = ThatsNullNum(dtbTemp.Rows(iRow).Item("Sml"), 0)

                    If decSml = -1 Then      '詳細コード=-1
                        'グループボックスの名称,ツールタイプヘッダー名を設定
                        GroupMaebarai.Text = ThatsNull(dtbTemp.Rows(iRow).Item("経費Name"))
                        ToolTip1.SetToolTip(GroupMaebarai, ThatsNull(dtbTemp.Rows(iRow).Item("経費ToolTip")))
                        ' The group box becomes visible only here, so GroupMaebarai shows only
                        ' when the query returns a -1 header row.
                        GroupMaebarai.Visible = True

                    ElseIf 1 <= decSml AndAlso decSml <= 98 Then
                        'コードがデータ範囲にある場合。(1～98以外はスキップする)

                        .Rows.Count += 1
                        .Item(.Rows.Count - 1, .Cols("Sml").Index) = ThatsNullNum(dtbTemp.Rows(iRow).Item("Sml"), 0)    '詳細コード
                        .Item(.Rows.Count - 1, .Cols("Value").Index) = 0                                               '数値:常に0
                        .Item(.Rows.Count - 1, "Name") = ThatsNull(dtbTemp.Rows(iRow).Item("経費Name"))             '項目名
                        .Item(.Rows.Count - 1, .Cols("ToolTip").Index) = ThatsNull(dtbTemp.Rows(iRow).Item("経費ToolTip")) '説明
                    End If
                Next iRow
            End If

            'データが1行以上ある場合(固定行数より大きい場合)
            If .Rows.Count > .Rows.Fixed Then
                'Opt欄にCheckBoxを表示する
                SetGridImageAlign(GridMaebarai, .Rows.Fixed, .Cols("Opt").Index, .Rows.Count - 1, .Cols("Opt").Index, ImageAlignEnum.CenterCenter)
                ' Runs only when at least one item was added, so an empty GridMaebarai never gets
                ' this call.
                SetGridOpt(GridMaebarai, 0)
            End If

            'すべての列の文字位置を左中央に設定
            SetGridAllColTextAlign(.Cols, TextAlignEnum.LeftCenter)

        End With

ErrorHandler:
        ' Errors from the query or from any grid call end up here and are dropped.
        If Err.Number <> 0 Then
            Err.Clear()                                                '引き続き処理続行
        End If

    End Sub

    ''' <summary>
    ''' 契約変更一覧グリッドの初期化
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub DispInitGridKeiyaku()

        On Error GoTo ErrorHandler

        With GridKeiyaku
            .Rows.Count = 0
            .Rows.Fixed = 0
            .Cols.Count = 5
            .Cols.Fixed = 2
            .Styles.Normal.Border.Style = BorderStyleEnum.None

            '列の基本設定
            .Cols(0).Name = "Sml"
            .Cols("Sml").Width = 0
            .Cols(1).Name = "Value"
            .Cols("Value").Width = 0
            .Cols(2).Name = "Opt"
            .Cols("Opt").Width = 20
            .Cols(3).Name = "Name"
            .Cols("Name").Width = 1
            .Cols(4).Name = "ToolTip"
            .Cols("ToolTip").Width = 0


            '工事原価と現場管理費の契約変更項目を読み込む
            Dim iModel As Integer = 10
            ' Mdl 10 selects the rows for GridKeiyaku; the query text is otherwise the same as in
            ' the other three routines.
            Dim strSQL As String = "SELECT Sml, 経費Name, 経費ToolTip " & _
                                   "FROM Expenses " & _
                                   "WHERE [Big] = " & meExpTemp & " And [Mdl] = " & iModel & " " & _
                                   "ORDER BY [ID] ;"
            Dim dtbTemp As DataTable = gclsDbExp.DataTable(strSQL)
            If dtbTemp Is Nothing OrElse dtbTemp.Rows.Count <= 0 Then
                'データが読込できない場合
            Else
                'データ数分繰り返してGridに読み込む
                Dim iRow As Integer
                For iRow = 0 To dtbTemp.Rows.Count - 1

                    Dim decSml As Decimal = ThatsNullNum(dtbTemp.Rows(iRow).Item("Sml"), 0)

                    ' As in the other lists, a later -1 row replaces the caption and tooltip set
                    ' by an earlier one.
                    If decSml = -1 Then      '詳細コード=-1
                        'グループボックスの名称,ツールタイプヘッダー名を設定
                        GroupKeiyaku.Text = ThatsNull(dtbTemp.Rows(iRow).Item("経費Name"))
                        ToolTip1.SetToolTip(GroupKeiyaku, ThatsNull(dtbTemp.Rows(iRow).Item("経費ToolTip")))
                        GroupKeiyaku.Visible = True

                    ElseIf 1 <= decSml AndAlso decSml <= 98 Then
                        'コードがデータ範囲にある場合。(1～98以外はスキップする)

                        .Rows.Count += 1
                        ' Each accepted row raises Rows.Count by one before its cells are written,
                        ' so Rows.Count - 1 always addresses the row just added.
                        .Item(.Rows.Count - 1, .Cols("Sml").Index) = ThatsNullNum(dtbTemp.Rows(iRow).Item("Sml"), 0)    '詳細コード
                        .Item(.Rows.Count - 1, .Cols("Value").Index) = 0                                               '数値:常に0
                        .Item(.Rows.Count - 1, "Name") = ThatsNull(dtbTemp.Rows(iRow).Item("経費Name"))             '項目名
                        .Item(.Rows.Count - 1, .Cols("ToolTip").Index) = ThatsNull(dtbTemp.Rows(iRow).Item("経費ToolTip")) '説明
                    End If
                Next iRow
            End If

            'データが1行以上ある場合(固定行数より大きい場合)
            If .Rows.Count > .Rows.Fixed Then
                'Opt欄にCheckBoxを表示する
                SetGridImageAlign(GridKeiyaku, .Rows.Fixed, .Cols("Opt").Index, .Rows.Count - 1, .Cols("Opt").Index, ImageAlignEnum.CenterCenter)
                ' SetGridOpt is called with 0 for this grid, the same argument the other three
                ' routines pass.
                SetGridOpt(GridKeiyaku, 0)
            End If

            'すべての列の文字位置を左中央に設定
            SetGridAllColTextAlign(.Cols, TextAlignEnum.LeftCenter)

        End With

ErrorHandler:
        If Err.Number <> 0 Then
            ' After clearing, the routine returns normally, and GridKeiyaku keeps whatever rows
            ' were added before any failure.
            Err.Clear()                                                '引き続き処理続行
        End If

    End Sub

#End Region


End Class
