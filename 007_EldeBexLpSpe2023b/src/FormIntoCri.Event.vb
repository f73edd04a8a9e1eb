' Drives a chain of C1FlexGrid selectors and detail lists from database tables. Row changes in
' gridCriGroup0–2 reach gridCriGroup_AfterRowColChange, which picks the next loader by grid index
' and by the kind in gridCriGroup0's current row. For the two wood kinds, LoadWoodBig fills big
' categories from Woody_Index, LoadWoodMiddle fills distinct names whose code starts with the
' chosen big ID, and LoadWoodSub fills gridCriList with that name's items. Column 2 of the kind
' row holds saved cursor rows as "big;middle;small", which the loaders use to restore selections.
' LoadMade separately fills gridMade from the in-memory gdtUsedCri table, colouring rows by code
' length.
Partial Friend Class FormIntoCri
	Inherits System.Windows.Forms.Form

	Private Sub LoadWoodBig()

		'******************************************
		' 　最上段(大分類)読込み
		'******************************************
		Dim iInsertIndex As Integer
		' With Resume Next, a failing query or grid call just moves on to the next statement; the
		' Err check at the end clears any leftover error so it does not reach the caller.
		On Error Resume Next
		With gridCriGroup1
			.BeginUpdate()
			' Cutting back to the fixed header rows makes each load replace the old rows instead
			' of appending to them.
			.Rows.Count = .Rows.Fixed

			Using dtIndex As DataTable = gclsDbCri.DataTable("SELECT * FROM Woody_Index ORDER BY [ID];")
				If dtIndex Is Nothing = False Then
					If dtIndex.Rows.Count > 0 Then
						' The grid grows once by the result count, and filling starts at the first
						' data row; e.g. with Fixed=1 and 5 results, Count becomes 6 and rows 1–5
						' are filled.
						.Rows.Count += dtIndex.Rows.Count
						iInsertIndex = .Rows.Fixed
						' 該当コード行にデータをコピー
						For i As Integer = 0 To dtIndex.Rows.Count - 1
							' Column 0 keeps the ID, which LoadWoodMiddle reads back as the code
							' prefix to filter on.
							.Item(iInsertIndex, 0) = dtIndex.Rows(i).Item("ID")
							.Item(iInsertIndex, 1) = ThatsNull(dtIndex.Rows(i).Item("BigIndex"))
							iInsertIndex += 1
						Next
					End If
				End If
			End Using

			'2008/01/24　工種が明示されていないと大項目変更の事象が発生するため追加
			' ｸﾞﾘｯﾄﾞｸﾘｱ
			gridCriGroup3.Rows.Count = gridCriGroup3.Rows.Fixed

			'　再描画
			.Row = 0
			' When rows exist, the saved big row is used only if it lies between 1 and
			' Rows.Count-1; e.g. a saved 7 with Count 5 falls back to Rows.Fixed. With no rows,
			' the grids below and the detail list are emptied.
			If .Rows.Count > .Rows.Fixed Then	' 該当目次

				' 目次行の最終ｶｰｿﾙ情報を取得
				' 2011/02/17 Stringから配列に変更
				If ThatsNull(gridCriGroup0.Item(gridCriGroup0.Row, 2)).Length > 0 Then
					' e.g. a stored value "3;2;5" restores big row 3 here, middle row 2 in
					' LoadWoodMiddle.
					Dim sCriLastCursor_Str() As String = ThatsNull(gridCriGroup0.Item(gridCriGroup0.Row, 2)).Split(";")	' 最終行(0:大,1:中,2:小)
					' Padding to three entries keeps indexes 0–2 in range even when the stored
					' text had fewer parts, such as "3".
					ReDim Preserve sCriLastCursor_Str(2)

					' 大項目セット
					If ThatsNullInt(sCriLastCursor_Str(0), 0) > 0 AndAlso ThatsNullInt(sCriLastCursor_Str(0), 0) <= (.Rows.Count - 1) Then
						' 該当があれば大項目カーソル設定
						.Row = ThatsNullInt(sCriLastCursor_Str(0), 0)
					Else
						' 該当がなければ大項目先頭行をセット
						.Row = .Rows.Fixed
					End If

				Else
					.Row = .Rows.Fixed

				End If
			Else
				Dim i As Integer

				For i = 1 To 3
					' Levels 1 to 3 are reset through GetGridCriGroup, so no stale lower-level
					' rows remain.
					GetGridCriGroup(i).Rows.Count = GetGridCriGroup(i).Rows.Fixed
				Next i

				' 明細表クリア
				gridCriList.Rows.Count = gridCriList.Rows.Fixed
			End If
			.EndUpdate()
			' ShowCell runs after EndUpdate so the restored row is scrolled into view.
			.ShowCell(.Row, 1)
		End With
		If Err.Number <> 0 Then Err.Clear()
	End Sub

	Private Sub LoadWoodMiddle(ByVal eCriKind As genumTabCriKindIndex)
		' 2010/03/04 89.0

		'******************************************
		'　中項目読込み
		'******************************************
		Dim iInsertIndex As Integer

		On Error Resume Next
		' A current row of 0 or less counts as no big selection, so the middle grid is emptied and
		' nothing is queried.
		If gridCriGroup1.Row <= 0 Then
			gridCriGroup2.Rows.Count = gridCriGroup2.Rows.Fixed
			Exit Sub
		End If

		Dim iBig As Integer = ThatsNullInt(gridCriGroup1.Item(gridCriGroup1.Row, 0), 0)

		With gridCriGroup2

			If iBig > 0 Then
				.BeginUpdate()
				.Rows.Count = .Rows.Fixed

				' データ取得

				' 2010/03/04 Woody_Indexに代わってWoodyより取得
				Dim sql As String
				' eWoodSekisan reads Woody; any other kind that reaches this method reads
				' Woody_KB.
				If eCriKind = genumTabCriKindIndex.eWoodSekisan Then
					sql = "SELECT DISTINCT cName FROM Woody "
				Else
					sql = "SELECT DISTINCT cName FROM Woody_KB "
				End If

				' The prefix length is the digit count of the ID; e.g. iBig=12 gives
				' LEFT([CODE],2)='12'.
				sql &= "WHERE LEFT([CODE]," & Len(CStr(iBig)) & ")='" & iBig & "' "
				sql &= "ORDER BY [cName];"

				Using dtIndex As System.Data.DataTable = gclsDbCri.DataTable(sql)

					If dtIndex Is Nothing = False Then
						If dtIndex.Rows.Count > 0 Then
							.Rows.Count += dtIndex.Rows.Count
							iInsertIndex = .Rows.Fixed
							' 該当コード行にデータをコピー
							For i As Integer = 0 To dtIndex.Rows.Count - 1
								' Every middle row carries the big ID in column 0 next to the
								' name.
								.Item(iInsertIndex, 0) = iBig
								.Item(iInsertIndex, 1) = ThatsNull(dtIndex.Rows(i).Item("cName"))
								iInsertIndex += 1
							Next
						End If
					End If
				End Using

				.EndUpdate()
				' The cursor is restored and the detail list reloaded only when names were found.
				If .Rows.Count > .Rows.Fixed Then	' 該当目次
					' 目次行の最終ｶｰｿﾙ情報を取得
					' 2011/02/17 Stringから配列に変更
					If ThatsNull(gridCriGroup0.Item(gridCriGroup0.Row, 2)).Length > 0 Then
						Dim sCriLastCursor_Str() As String = ThatsNull(gridCriGroup0.Item(gridCriGroup0.Row, 2)).Split(";")	' 最終行(0:大,1:中,2:小)
						ReDim Preserve sCriLastCursor_Str(2)

						' 中項目セット
						If ThatsNullInt(sCriLastCursor_Str(1), 0) > 0 AndAlso ThatsNullInt(sCriLastCursor_Str(1), 0) <= (.Rows.Count - 1) Then
							' 該当があれば中項目カーソル設定
							.Row = ThatsNullInt(sCriLastCursor_Str(1), 0)
							.ShowCell(.Row, 1)
						Else
							' 該当がなければ中項目先頭行をセット
							.Row = .Rows.Fixed
						End If

					Else
						.Row = .Rows.Fixed
					End If
					' Loading the details here keeps gridCriList in step with the middle row just
					' selected.
					LoadWoodSub(eCriKind)
				End If

			Else
				.Rows.Count = .Rows.Fixed
			End If

		End With
		If Err.Number <> 0 Then Err.Clear()
	End Sub

	Private Sub LoadWoodSub(ByVal eCriKind As genumTabCriKindIndex)

		'******************************************
		' 　目次明細読込み
		'******************************************

		Dim sql As String
		Dim iRow As Integer

		On Error Resume Next
		Dim sMiddle As String = ""
		' Without a middle selection the detail list is only cleared.
		If gridCriGroup2.Row <= 0 Then
			gridCriList.Rows.Count = gridCriList.Rows.Fixed
			Exit Sub
		End If

		sMiddle = ThatsNull(gridCriGroup2.Item(gridCriGroup2.Row, 1))

		With gridCriList
			.BeginUpdate()
			.Rows.Count = .Rows.Fixed

			If eCriKind = genumTabCriKindIndex.eWoodSekisan Then
				' Single quotes in the name are doubled to keep it inside the SQL literal; only
				' the Woody query drops codes ending in 0000.
				sql = "SELECT * FROM Woody WHERE [cName]='" & Replace(sMiddle, "'", "''") & "' AND RIGHT([CODE],4)<>'0000' ORDER BY [HC];"
			Else
				sql = "SELECT * FROM Woody_KB WHERE [cName]='" & Replace(sMiddle, "'", "''") & "' ORDER BY [HC];"
			End If

			Using dtIndex As System.Data.DataTable = gclsDbCri.DataTable(sql)
				' Rows are sized from the result count before the copy loop, which then fills them
				' from Rows.Fixed.
				.Rows.Count = .Rows.Fixed + dtIndex.Rows.Count

				If dtIndex Is Nothing = False Then
					If dtIndex.Rows.Count > 0 Then	' データｾｯﾄ

						' 該当コード行にデータをコピー

						iRow = .Rows.Fixed
						Dim sHikakaku As String
						Dim dOOchin As [Decimal]
						Dim dChuChin As [Decimal]
						Dim dKotat As [Decimal]
						Dim dUsedPrice1 As [Decimal]
						For i As Integer = 0 To dtIndex.Rows.Count - 1

							' 単価文字列の作成
							sHikakaku = ""
							' GetCriPrice fills the by-ref decimals and sHikakaku; only dOOchin is
							' shown, formatted by GetNumFormat.
							GetCriPrice(dtIndex.Rows(i), dOOchin, dChuChin, eCriKind = genumTabCriKindIndex.eWoodSekisan, sHikakaku, dKotat, dUsedPrice1)
							Dim sOoChin As String = ThatsNull(dOOchin)

							' 2005/09/15
							' データ1列追加に伴い、常に最新の見積単価をセット
							.Item(iRow, "ID") = ThatsNull(dtIndex.Rows(i).Item(1))
							.Item(iRow, "Code") = ThatsNull(dtIndex.Rows(i).Item(0))
							.Item(iRow, "Name") = ThatsNull(dtIndex.Rows(i).Item(2))
							.Item(iRow, "Stand") = ThatsNull(dtIndex.Rows(i).Item(3))
							.Item(iRow, "Unit") = ThatsNull(dtIndex.Rows(i).Item(4))
							.Item(iRow, "Price") = GetNumFormat(sOoChin)
							iRow = iRow + 1

						Next
					End If
				End If

			End Using

			If .Rows.Count > .Rows.Fixed Then
				.Row = .Rows.Fixed
			End If
			.EndUpdate()

		End With

		If Err.Number <> 0 Then Err.Clear()

	End Sub

	Private Sub gridCriGroup_AfterRowColChange(ByVal eventSender As Object, ByVal e As C1.Win.C1FlexGrid.RangeEventArgs) Handles gridCriGroup0.AfterRowColChange, gridCriGroup1.AfterRowColChange, gridCriGroup2.AfterRowColChange, gridCriGroup3.AfterRowColChange

		Dim iGridIndex As Integer
		Dim grid As C1.Win.C1FlexGrid.C1FlexGrid = TryCast(eventSender, C1.Win.C1FlexGrid.C1FlexGrid)

		' The same handler serves four grids; this index chooses which level to load next.
		iGridIndex = GetGridCriGroupIndex(grid)

		On Error GoTo L_EXIT
		If e.NewRange.r1 >= 0 Then
			' While mbCriIndexMaking is set, cursor moves trigger no reloads.
			If mbCriIndexMaking Then Exit Sub

			If eventSender Is gridCriGroup3 Then
				' 最下段(種類)のカーソルが変動した時

				' グリッドイベントによる目次読込み動作のストップフラグ設定時はストップ
				If mbLoadingNotShowCri = False Then
					' For a data row, columns 1 and 2 of the new row go to LoadCri; otherwise
					' LoadCri gets empty strings.
					If e.NewRange.r1 > 0 Then
						Dim sCsvCriRef As String = ThatsNull(gridCriGroup3.Item(e.NewRange.r1, 1))
						Dim sCsvCriCost As String = ThatsNull(gridCriGroup3.Item(e.NewRange.r1, 2))
						LoadCri(sCsvCriRef, sCsvCriCost)

					Else
						Dim sCsvCriRef As String = ""
						Dim sCsvCriCost As String = ""
						LoadCri(sCsvCriRef, sCsvCriCost)

					End If
				End If
			Else

				' 選択[種別の名称]の取得
				Dim eCriKind As genumTabCriKindIndex = genumTabCriKindIndex.eEnd
				' The kind stays eEnd when gridCriGroup0 has no data row, and the Select then does
				' nothing.
				If gridCriGroup0.Row >= gridCriGroup0.Rows.Fixed Then eCriKind = ThatsNullInt(gridCriGroup0.Item(gridCriGroup0.Row, 0), 0)

				Select Case eCriKind
					Case genumTabCriKindIndex.eWoodKensetu, genumTabCriKindIndex.eWoodSekisan
						' Index 0 reloads big categories, 1 the middle names, any other index the
						' detail list.
						If iGridIndex = 0 Then ' 各種項目別単価
							LoadWoodBig()

						ElseIf iGridIndex = 1 Then
							LoadWoodMiddle(eCriKind)

						Else
							LoadWoodSub(eCriKind)
						End If

					Case genumTabCriKindIndex.eEnd

					Case Else
						' Other kinds pass the group code from column 0 of the new row to
						' LoadCriGroup for the next level.
						Dim iGroupCode As Integer = ThatsNullInt(grid.Item(e.NewRange.r1, 0), 0)
						LoadCriGroup(iGridIndex + 1, iGroupCode)

				End Select

				If eventSender Is gridCriGroup0 Then
					' The related-index button is shown only for the two Sizai kinds, and only
					' when gbCriExistKensetu is set.
					If gbCriExistKensetu Then

						' 積算資料編種類選択時
						If eCriKind = genumTabCriKindIndex.eSizaiSekisan OrElse eCriKind = genumTabCriKindIndex.eSizaiKensetu Then
							' 関連目次先ボタン 表示
							cmdCriChangeViewKB.Visible = True

							If eCriKind = genumTabCriKindIndex.eSizaiSekisan Then
								' 積算資料編選択時
								cmdCriChangeViewKB.Text = "関連目次(→建設物価)"
							Else
								' 建設物価編選択時
								cmdCriChangeViewKB.Text = "関連目次(→積算資料)"
							End If
						Else
							' 関連目次先ボタン 非表示
							cmdCriChangeViewKB.Visible = False
						End If
					Else
						' 関連目次先ボタン 非表示
						cmdCriChangeViewKB.Visible = False
					End If

				End If

			End If
		End If
L_EXIT:
		If Err.Number <> 0 Then Err.Clear()
	End Sub

	Private Sub LoadMade()

		'******************************************
		'   最新化設定後の採用目次読込み
		'******************************************
		On Error GoTo L_EXIT
		Dim iGridInsert As Integer
		Dim iRow As Integer
		Dim iBKCol As Integer
		Dim sCode As String
		Dim sStand As String
		Dim sqlWhere As String

		With gridMade
			.BeginUpdate()
			.Rows.Count = .Rows.Fixed

			If gbStaffMode Then
				' Staff mode keeps 11-character codes whose cStand contains "⇒"; the other filter
				' drops them.
				sqlWhere = "LEN([Code])>=9 AND LEN([Code])<=14 AND NOT([Code]>='1405' AND [Code]<='1425')"
			Else
				sqlWhere = "LEN([Code])>=9 AND LEN([Code])<=14 AND NOT([Code]>='1405' AND [Code]<='1425') AND (ISNULL([cStand]) OR NOT(LEN([Code])=11 AND INSTR([cStand],'⇒')>0))"
			End If
			' The filter runs on gdtUsedCri in memory, sorted by Code.
			Dim dr() As DataRow = gdtUsedCri.Select(sqlWhere, "Code")
			If dr Is Nothing = False Then
				If dr.Length > 0 Then


					.Rows.Count = .Rows.Count + dr.Length
					iGridInsert = .Rows.Fixed
					iRow = 0
					' 該当コード行にデータをコピー
					Dim iColor As Integer
					For i As Integer = 0 To dr.Length - 1
						' At most 10000 rows are filled; the grid was already grown by dr.Length.
						If iRow >= 10000 Then Exit For
						sCode = ThatsNull(dr(i).Item("Code"))
						sStand = ThatsNull(dr(i).Item("cStand"))
						' Colour follows code length; e.g. length 14 gives glColorKen, and length
						' 10 keeps the default colour.
						Select Case Len(sCode)
							Case 10
								iColor = 0
							Case 11
								If InStr(sStand, "⇒") > 0 Then iColor = glColorArrow Else iColor = glColorLand
							Case 12
								iColor = glColorUser
							Case 9, 13
								iColor = glColorAuto
							Case 14
								iColor = glColorKen
							Case Else
								iColor = glColorArrow
						End Select
						If iColor <> 0 Then SetGridForeColorOLE(gridMade, iGridInsert, 0, iGridInsert, .Cols.Count - 1, iColor)

						' The grid row whose code equals msCode is remembered so it can be
						' selected after loading.
						If msCode = sCode Then iBKCol = iGridInsert
						.Item(iGridInsert, "CODE") = sCode
						.Item(iGridInsert, "NAME") = ThatsNull(dr(i).Item("cName"))
						.Item(iGridInsert, "STAND") = sStand
						.Item(iGridInsert, "UNIT") = ThatsNull(dr(i).Item("cUnit"))
						.Item(iGridInsert, "PRICE") = GetNumFormat(dr(i).Item("UsedPrice1"))
						iRow += 1
						iGridInsert = iGridInsert + 1
					Next
				End If

			End If

			.EndUpdate()

			' iBKCol 0 means no match, so the first data row is selected; a match scrolls only
			' when it lies outside TopRow..BottomRow.
			If iBKCol <> 0 Then
				.Row = iBKCol
				If iBKCol >= .TopRow And iBKCol <= .BottomRow Then
				Else
					.TopRow = iBKCol
				End If
			Else
				If .Rows.Count > .Rows.Fixed Then
					.Row = .Rows.Fixed
				End If
			End If
		End With

		Exit Sub

L_EXIT:
		' On error the update is still ended, so the grid does not stay suspended.
		gridMade.EndUpdate()
		Err.Clear()
	End Sub

End Class
