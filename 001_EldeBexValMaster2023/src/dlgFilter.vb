' Searches every category listed in an index table for rows matching one or two search texts, and
' shows the hits as a two-level tree in a C1FlexGrid. cmdFind_Click locks the inputs and runs
' FindVal. FindVal takes each category from GetTableValInd, queries its tables with the WHERE
' clause from GetSql, keeps rows whose code falls in the category's ranges, and places a merged
' header row above them. mbStop links the search loop to cmdCancel: the loop yields with DoEvents,
' so a click on the relabelled button can stop it after the current category. Double-clicking a
' detail row sends its category and code to frmMain.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Friend Class dlgFilter
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Set True by cmdCancel_Click while a search runs. FindVal and FindValOld check it after each
	''' category and leave their loop. ShowForm and cmdFind_Click reset it to False.
	''' </summary>
	Private mbStop As Boolean
	
	Private Const msSepCombo As String = vbCrLf
	Private Const msSepWord As String = vbTab
	
	Friend Overloads  Sub ShowForm()
		On Error Resume Next
		
		' Cleared before the modal show, so a stop request left from an earlier showing cannot end
		' the first search at once.
		mbStop = False
		
		ShowDialog()
		
		If Err.Number Then Err.Clear()
		
	End Sub
	
	'同費を検索する
	Private Function GetTableValInd() As DataTable
		On Error Resume Next
		
		Dim sSql As String
		
		' Column 0 of each returned row is spliced into table names such as "Val" & code & "_Ind",
		' and column 1 is the label shown in the grid. ORDER BY ID fixes the order in which
		' categories appear.
		If geOyaType <> genmOyaType.geMit Then
			sSql = "SELECT [Code],[Index] FROM Val_IndD ORDER BY ID;"
		Else
			sSql = "SELECT [Code],[Index] FROM Val_Ind ORDER BY ID;"
		End If
		
		If Err.Number Then Err.Clear()
		
		Return gclsDbVal.DataTable(sSql)
		
	End Function
	
	'代価を検索する
	Private Sub FindVal()
		On Error Resume Next
		
		Dim lYES As Boolean
		Dim lIdx, llGCount As Integer
		Dim lTotalCount As Integer
		Dim lHitCount, lNextRow As Integer
		Dim lRow, lGrp, lTable, lItem As Integer
		Dim iForeColor As Integer
		Dim lForeColorNumberFive As Integer
		Dim lForeColorNumberOver As Integer
		Dim lForeColorNumberPoint As Integer
		
		' These are OLE colours in BGR byte order: &H800000 is navy, &H808080 is grey, and
		' &HFF0000 is blue. FindValOld gets the same blue from ColorTranslator.ToOle(Color.Blue).
		lForeColorNumberFive = &H800000 '5件以下
		lForeColorNumberOver = &H808080 '6件以上
		lForeColorNumberPoint = &HFF0000 '小数点
		
		Dim uRange As C1.Win.C1FlexGrid.CellRange
		
		With grid
			
			'-- 20200224 グリッドのAllowMerging設定順序を変更
			.Rows.Count = .Rows.Fixed
			.MergedRanges.Clear()
			.AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.Custom
			
			Dim dtIdx As DataTable = GetTableValInd()
			
			For llGCount = 0 To dtIdx.Rows.Count - 1
				lblHelp.Text = ThatsNull(dtIdx.Rows(llGCount).Item(1)) & "を検索中..."
				lblHelp.Refresh()
				
				Dim dicGroup As New Dictionary(Of String, Integer)
				Dim lstTable As New List(Of DataTable)
				' Index start codes are grouped by their first three characters. Each prefix names
				' a table "Val"+prefix that is queried once with GetSql's filter. dicGroup maps
				' the prefix to its slot in lstTable, so every range with that prefix reuses the
				' one result instead of querying again.
				Dim dtGroup As DataTable = gclsDbVal.DataTable("SELECT MID([StrtCode],1,3) AS VALNNN FROM Val" & ThatsNull(dtIdx.Rows(llGCount).Item(0)) & "_Ind GROUP BY MID([StrtCode],1,3);")
				
				For lGrp = 0 To dtGroup.Rows.Count - 1
					dicGroup.Add(ThatsNull(dtGroup.Rows(lGrp).Item(0)), lGrp)
					lstTable.Add(gclsDbVal.DataTable(GetSql("Val" & ThatsNull(dtGroup.Rows(lGrp).Item(0)))))
				Next lGrp
				
				lHitCount = 0
				' Remembers where this category's header row will later be inserted, above the
				' detail rows appended after it.
				lNextRow = .Rows.Count
				lYES = False
				
				' Lets the grid repaint and queued clicks, including the stop button, run between
				' categories. BeginUpdate then suspends painting again while rows are added.
				.EndUpdate()
				System.Windows.Forms.Application.DoEvents()
				.BeginUpdate()
				
				Dim dtInd As DataTable = gclsDbVal.DataTable("SELECT StrtCode,EndCode FROM Val" & CStr(dtIdx.Rows(llGCount).Item(0)) & "_Ind")
				
				For lIdx = 0 To dtInd.Rows.Count - 1
					' A range is skipped when its start code is empty or when no table was found
					' for its three-character prefix.
					If ThatsNull(dtInd.Rows(lIdx).Item(0)).Length > 0 AndAlso dicGroup.ContainsKey(ThatsNull(dtInd.Rows(lIdx).Item(0)).Substring(0, 3)) Then
						lTable = dicGroup(ThatsNull(dtInd.Rows(lIdx).Item(0)).Substring(0, 3))
						For lItem = 0 To lstTable(lTable).Rows.Count - 1
							' A row is kept when StrtCode <= code < EndCode under string
							' comparison, so a code equal to EndCode is left out. Every range
							' scans the whole table, so a row inside two ranges is added once for
							' each.
							If ThatsNull(lstTable(lTable).Rows(lItem).Item(0)) >= ThatsNull(dtInd.Rows(lIdx).Item(0)) AndAlso ThatsNull(lstTable(lTable).Rows(lItem).Item(0)) < ThatsNull(dtInd.Rows(lIdx).Item(1)) Then
								lRow = .Rows.Count
								.Rows.Count = .Rows.Count + 1
								
								' Column 0 holds the raw code and is visible only in staff mode.
								' Column 2 shows vStand with vStand2 appended in brackets when
								' present, for example "A" and "B" give "A[B]".
								.Item(lRow, 0) = lstTable(lTable).Rows(lItem).Item(0)
								.Item(lRow, 1) = ThatsNull(lstTable(lTable).Rows(lItem).Item(1))
								
								If Len(ThatsNull(lstTable(lTable).Rows(lItem).Item(5))) > 0 Then
									.Item(lRow, 2) = ThatsNull(lstTable(lTable).Rows(lItem).Item(2)) & "[" & ThatsNull(lstTable(lTable).Rows(lItem).Item(5)) & "]"
								Else
									.Item(lRow, 2) = ThatsNull(lstTable(lTable).Rows(lItem).Item(2))
								End If
								
								.Item(lRow, 3) = ThatsNull(lstTable(lTable).Rows(lItem).Item(3))
								.Item(lRow, 4) = ThatsNull(lstTable(lTable).Rows(lItem).Item(4))
								
								.Rows(lRow).AllowMerging = True
								
								.Rows(lRow).IsNode = True
								.Rows(lRow).Node.Level = 1
								
								' The colour is picked by code length. A 17-character code is grey
								' when vStand contains a full-width ⇒ and navy otherwise; an
								' 18-character code is blue. Any other length gives 0, which tests
								' False, so the default colour stays.
								Select Case Len(lstTable(lTable).Rows(lItem).Item(0))
									Case 17
										If InStr(ThatsNull(lstTable(lTable).Rows(lItem).Item(2)), "⇒") > 0 Then
											iForeColor = lForeColorNumberOver '組合せは、全角「⇒」が含まれている。
										Else
											iForeColor = lForeColorNumberFive
										End If
									Case 18
										iForeColor = lForeColorNumberPoint
									Case Else
										iForeColor = 0
								End Select
								
								If iForeColor Then
									SetGridForeColorOLE(grid, lRow, 1, lRow, 4, iForeColor)
								End If
								
								lHitCount = lHitCount + 1 '合計
								lYES = True
								
								lTotalCount = lTotalCount + 1
								' lTotalCount counts hits across all categories; the label is
								' refreshed only every 10th hit to limit repaint cost.
								If (lTotalCount Mod 10) = 0 Then
									lblCount.Text = CStr(lTotalCount) & "件"
									lblCount.Refresh()
								End If
							End If
						Next lItem
					End If
				Next lIdx
				dtInd.Dispose()
				' Only a category with at least one hit gets a header. It is inserted at lNextRow,
				' above its details, with the label and hit count in columns 1–4 merged into one
				' cell (e.g. 3 hits gives "label (3件)"). The category code in column 0 is read
				' back by grid_DoubleClick.
				If lYES = True Then
					.AddItem("", lNextRow) '空行追加
					
					.Item(lNextRow, 1) = ThatsNull((dtIdx.Rows(llGCount).Item(1))) & " (" & lHitCount.ToString & "件)"
					.Item(lNextRow, 2) = ThatsNull((dtIdx.Rows(llGCount).Item(1))) & " (" & lHitCount.ToString & "件)"
					.Item(lNextRow, 3) = ThatsNull((dtIdx.Rows(llGCount).Item(1))) & " (" & lHitCount.ToString & "件)"
					.Item(lNextRow, 4) = ThatsNull((dtIdx.Rows(llGCount).Item(1))) & " (" & lHitCount.ToString & "件)"
					
					uRange = .GetCellRange(lNextRow, 1, lNextRow, 4)
					.MergedRanges.Add(uRange)
					
					.Rows(lNextRow).IsNode = True
					.Rows(lNextRow).Node.Level = 0
					
					.Item(lNextRow, 0) = dtIdx.Rows(llGCount).Item(0)
					
					.SetCellImage(lNextRow, 1, ilsFind.Images(1)) '画像設定
					
					Application.DoEvents()
					If mbStop Then Exit For
				End If
				
				' Result tables are disposed whether or not the category had hits.
				For Each dtTable As DataTable In lstTable
					dtTable.Dispose()
				Next
				
				Application.DoEvents()
				If mbStop Then Exit For
				
			Next llGCount
			
			dtIdx.Dispose()
			'中止されたときにlblCount.Textは-1を表示してしまう
			'件数を表示させる
			lblCount.Text = CStr(lTotalCount) & "件"
			lblCount.Refresh()
			
			' A nonzero total selects and scrolls to row 1, the first category header.
			If lTotalCount Then
				.Row = 1
				.TopRow = 1
			End If
			
			lblHelp.Text = ""
			lblHelp.Refresh()
			
			.EndUpdate()
			
		End With
		
		If Err.Number Then Err.Clear()
		
	End Sub
	
	'代価を検索する（旧方式）
	Private Sub FindValOld()
		On Error Resume Next
		
		' Same grid layout as FindVal, but each category is queried as one table "Val"+code, and
		' each row is tested against the ranges one by one until the first match. That way a row
		' is added at most once.
		Dim llGCount, lIdx, lRow, lTotalCount, lHitCount, lNextRow As Integer
		Dim lYES As Boolean
		Dim sSql As String
		Dim iForeColor As Integer
		Dim dtIdx As DataTable
		Dim bYES As Boolean
		Dim lForeColorNumberPoint As Integer = System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.Blue)
		
		Dim uRange As C1.Win.C1FlexGrid.CellRange
		
		With grid
			
			.Rows.Count = .Rows.Fixed
			.MergedRanges.Clear()
			.AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.Custom
			
			dtIdx = GetTableValInd()
			
			For llGCount = 0 To dtIdx.Rows.Count - 1
				lblHelp.Text = ThatsNull(dtIdx.Rows(llGCount).Item(1)) & "を検索中..."
				lblHelp.Refresh()
				sSql = GetSql("Val" & CStr(dtIdx.Rows(llGCount).Item(0)))
				Using dt As DataTable = gclsDbVal.DataTable(sSql)
					If (Not dt Is Nothing) AndAlso (dt.Rows.Count > 0) Then
						lHitCount = 0
						lNextRow = .Rows.Count
						lYES = False
						
						.EndUpdate()
						System.Windows.Forms.Application.DoEvents()
						.BeginUpdate()
						
						Using dtInd As DataTable = gclsDbVal.DataTable("SELECT StrtCode,EndCode FROM Val" & CStr(dtIdx.Rows(llGCount).Item(0)) & "_Ind")
							For lIdx = 0 To dt.Rows.Count - 1
								bYES = False
								For i As Integer = 0 To dtInd.Rows.Count - 1
									' Same half-open range test as FindVal: start inclusive, end
									' exclusive, by string comparison.
									If (ThatsNull((dt.Rows(lIdx).Item(0))) >= ThatsNull((dtInd.Rows(i).Item(0)))) AndAlso (ThatsNull((dt.Rows(lIdx).Item(0))) < ThatsNull((dtInd.Rows(i).Item(1)))) Then
										bYES = True
										Exit For
									End If
								Next
								If bYES = True Then
									lRow = .Rows.Count
									.Rows.Count = .Rows.Count + 1
									
									.Item(lRow, 0) = dt.Rows(lIdx).Item(0)
									.Item(lRow, 1) = ThatsNull((dt.Rows(lIdx).Item(1)))
									
									If Len((ThatsNull((dt.Rows(lIdx).Item(5))))) > 0 Then
										.Item(lRow, 2) = ThatsNull((dt.Rows(lIdx).Item(2))) & "[" & ThatsNull((dt.Rows(lIdx).Item(5))) & "]"
									Else
										.Item(lRow, 2) = ThatsNull((dt.Rows(lIdx).Item(2)))
									End If
									
									.Item(lRow, 3) = ThatsNull((dt.Rows(lIdx).Item(3)))
									.Item(lRow, 4) = ThatsNull((dt.Rows(lIdx).Item(4)))
									
									.Rows(lRow).AllowMerging = True
									
									.Rows(lRow).IsNode = True
									.Rows(lRow).Node.Level = 1
									
									Select Case Len(dt.Rows(lIdx).Item(0))
										Case 17
											If InStr(ThatsNull((dt.Rows(lIdx).Item(2))), "⇒") > 0 Then
												iForeColor = &H808080 '組合せは、全角「⇒」が含まれている。
											Else
												iForeColor = &H800000
											End If
										Case 18
											iForeColor = lForeColorNumberPoint
										Case Else
											iForeColor = 0
									End Select
									
									If iForeColor Then
										SetGridForeColorOLE(grid, lRow, 1, lRow, 4, iForeColor)
									End If
									
									lHitCount = lHitCount + 1
									lYES = True
									
									lTotalCount = lTotalCount + 1
									If (lTotalCount Mod 10) = 0 Then
										lblCount.Text = CStr(lTotalCount) & "件"
										lblCount.Refresh()
									End If
								End If
							Next lIdx
							dtInd.Dispose()
						End Using
						If lYES = True Then
							.AddItem("", lNextRow) '空行追加
							
							' Unlike FindVal, the count in the header is dt.Rows.Count: every row
							' the query returned, not only those inside a range. It can therefore
							' be larger than the rows listed beneath it.
							.Item(lNextRow, 1) = ThatsNull((dtIdx.Rows(llGCount).Item(1))) & " (" & dt.Rows.Count.ToString & "件)"
							.Item(lNextRow, 2) = ThatsNull((dtIdx.Rows(llGCount).Item(1))) & " (" & dt.Rows.Count.ToString & "件)"
							.Item(lNextRow, 3) = ThatsNull((dtIdx.Rows(llGCount).Item(1))) & " (" & dt.Rows.Count.ToString & "件)"
							.Item(lNextRow, 4) = ThatsNull((dtIdx.Rows(llGCount).Item(1))) & " (" & dt.Rows.Count.ToString & "件)"
							
							uRange = .GetCellRange(lNextRow, 1, lNextRow, 4)
							.MergedRanges.Add(uRange)
							
							.Rows(lNextRow).IsNode = True
							.Rows(lNextRow).Node.Level = 0
							
							.Item(lNextRow, 0) = dtIdx.Rows(llGCount).Item(0)
							
							.SetCellImage(lNextRow, 1, ilsFind.Images(1)) '画像設定
							
							Application.DoEvents()
							If mbStop Then Exit For
						End If
					End If
					dt.Dispose()
				End Using
				
				Application.DoEvents()
				If mbStop Then Exit For
				
			Next llGCount
			
			dtIdx.Dispose()
			'件数を表示させる
			lblCount.Text = CStr(lTotalCount) & "件"
			lblCount.Refresh()
			
			If lTotalCount Then
				.Row = 1
				.TopRow = 1
			End If
			
			lblHelp.Text = ""
			lblHelp.Refresh()
			
			.EndUpdate()
			
		End With
		
		If Err.Number Then Err.Clear()
		
	End Sub
	
	'同費を検索するSQLを返す
	Private Function GetSql(ByRef sTable As String) As String
		On Error Resume Next
		
		Dim sSql, sFields, sWhere As String
		
		Dim sFind1 As String = _cbo_0.Text
		Dim sFind2 As String = _cbo_1.Text
		
		' Both texts empty means no query: an empty string is returned.
		If sFind1 = "" And sFind2 = "" Then Return ""
		
		sFields = "SELECT [Code],[vName],[vStand],[vUnit],[Outline],[vStand2] "
		sSql = "FROM " & sTable & " "
		
		Dim sHideCombi As String
		' In staff mode the hide clause is the constant 1, which is true in Access SQL, so nothing
		' is hidden. Otherwise rows whose vStand contains ⇒, or whose Outline is 基本形, are left
		' out. IIF/ISNULL turn NULL into '' so INSTR and <> still compare.
		If gbStaffMode Then
			sHideCombi = "1"
		Else
			sHideCombi = "(INSTR(IIF(ISNULL([vStand]),'',[vStand]),'⇒')=0) AND IIF(ISNULL([Outline]),'',[Outline])<>'基本形' "
		End If
		
		' A text of only spaces counts as empty. Otherwise single quotes are doubled so the text
		' stays inside the SQL literal (O'K becomes 'O''K'). The term matches when INSTR finds the
		' text in any of seven columns, since a nonzero position is true.
		If Len(RTrim(sFind1)) > 0 Then
			sFind1 = Replace(sFind1, "'", "''")
			sFind1 = "(INSTR([vName],'" & sFind1 & "') OR INSTR([vStand],'" & sFind1 & "') OR INSTR([vStand2],'" & sFind1 & "') OR INSTR([KanriCode],'" & sFind1 & "') OR INSTR([UserCode],'" & sFind1 & "') OR INSTR([Search1],'" & sFind1 & "') OR INSTR([Search2],'" & sFind1 & "')) "
		Else
			sFind1 = ""
		End If
		If Len(RTrim(sFind2)) > 0 Then
			sFind2 = Replace(sFind2, "'", "''")
			sFind2 = "(INSTR([vName],'" & sFind2 & "') OR INSTR([vStand],'" & sFind2 & "') OR INSTR([vStand2],'" & sFind2 & "') OR INSTR([KanriCode],'" & sFind2 & "') OR INSTR([UserCode],'" & sFind2 & "') OR INSTR([Search1],'" & sFind2 & "') OR INSTR([Search2],'" & sFind2 & "')) "
		Else
			sFind2 = ""
		End If
		
		' Reached when both texts were only spaces.
		If sFind1 = "" And sFind2 = "" Then Return ""
		
		' With a single term the clause is the hide clause AND that term. For example sFind1 "X"
		' and sFind2 empty gives WHERE hide AND (INSTR([vName],'X') OR …) ORDER BY [Code].
		If Len(sFind1) = 0 Then
			sWhere = "WHERE " & sHideCombi & " AND " & sFind2
		Else
			If Len(sFind2) = 0 Then
				sWhere = "WHERE " & sHideCombi & " AND " & sFind1
			Else
				' With both terms, cboJoken "AND" requires both to match, and any other text joins
				' them with OR.
				If cboJoken.Text = "AND" Then
					sWhere = "WHERE " & sHideCombi & " AND (" & sFind1 & " AND " & sFind2 & ") "
				Else
					sWhere = "WHERE " & sHideCombi & " AND (" & sFind1 & " OR " & sFind2 & ") "
				End If
			End If
		End If
		
		Return sFields & sSql & sWhere & " ORDER BY [Code];"
		
		If Err.Number Then
			If gbStaffMode Then
				MsgBox(Err.Description, MsgBoxStyle.Critical, "GetSql")
			End If
			Err.Clear()
		End If
		
	End Function
	
	Private Sub cmdFind_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdFind.Click
		
		Dim firstFLG As Boolean
		Dim comboCntr As Integer
		Dim Index As Short
		Dim arrFind(1) As String
		
		On Error GoTo PROC_ERR
		
		' Trailing spaces are ignored, so blank-looking input does nothing.
		If RTrim(_cbo_0.Text) = "" And RTrim(_cbo_1.Text) = "" Then
			Exit Sub
		End If
		
		Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
		_cbo_0.Enabled = False
		cboJoken.Enabled = False
		_cbo_1.Enabled = False
		
		grid.Enabled = False
		cmdFind.Enabled = False
		
		' Relabelling the button makes cmdCancel_Click treat the next click as a stop request
		' instead of closing the dialog. Focus is moved there so the click can reach it during the
		' search.
		cmdCancel.Text = "検索中止"
		
		cmdCancel.Focus()
		
		mbStop = False
		
		lblHelp.Text = "検索中です。しばらくお待ちください..."
		lblHelp.Refresh()
		
		FindVal()
		
		' More than one row means FindVal added at least one category header below the fixed row.
		If grid.Rows.Count > 1 Then
			lblHelp.Text = "行をダブルクリックすると移動します"
			grid.Row = 1
		Else
			Beep()
			lblHelp.Text = "見つかりませんでした"
		End If
		
		' Each search text goes into its combo's history unless already there. Choose maps Index 0
		' to _cbo_0 and 1 to _cbo_1. When no item matches, the For ends with comboCntr equal to
		' Items.Count, and that value triggers the Add.
		arrFind(0) = _cbo_0.Text
		arrFind(1) = _cbo_1.Text
		
		Index = 0
		Dim objCombo As System.Windows.Forms.ComboBox
		Dim loopCnt As Integer
		Do 
			
			objCombo = TryCast(Choose(Index + 1, _cbo_0, _cbo_1), System.Windows.Forms.ComboBox)
			
			loopCnt = objCombo.Items.Count - 1
			
			For comboCntr = 0 To loopCnt
				If ThatsNull((objCombo.Items.Item(comboCntr))) = arrFind(Index) Then Exit For
			Next comboCntr
			
			If comboCntr > objCombo.Items.Count - 1 Then
				objCombo.Items.Add(arrFind(Index))
			End If
			
			Index = Index + 1
			
		Loop While Index <= 1
		
		mbStop = False
		
		_cbo_0.Enabled = True
		_cbo_1.Enabled = True
		cboJoken.Enabled = True
		
		grid.Enabled = True
		cmdFind.Enabled = True
		
		' The original label is restored so the button closes the dialog again.
		cmdCancel.Text = "ｷｬﾝｾﾙ"
		
		Me.Cursor = System.Windows.Forms.Cursors.Default
		If firstFLG Then
			MsgBox("検索結果が200件を越えました", MsgBoxStyle.OkOnly, "確認メッセージ")
		End If
		
		Exit Sub
		
PROC_ERR: 
		
		' Error 94 (invalid use of Null) resumes at the next statement. Any other error is shown,
		' and the controls and cursor are restored so the dialog stays usable.
		Select Case Err.Number
			Case 94
				Resume Next
		End Select
		
		Me.Cursor = System.Windows.Forms.Cursors.Default
		MsgBox(Err.Description, MsgBoxStyle.Critical, "エラー")
		Err.Clear()
		
		_cbo_0.Enabled = True
		_cbo_1.Enabled = True
		cboJoken.Enabled = True
		
		grid.Enabled = True
		cmdFind.Enabled = True
		
		cmdCancel.Text = "ｷｬﾝｾﾙ"
		
		Me.Cursor = System.Windows.Forms.Cursors.Default
		
	End Sub
	
	'文字列(sName,sStand)の中で得られた文字(sFind1,sJoken,sFind2)を
	'、論理演算と返す。演算子は"AND"と"OR"のみ
	Private Function CompareData(ByVal sName As String, ByVal sStand As String, ByRef sFind1 As String, ByRef sFind2 As String, ByRef sJoken As String) As Boolean
		' An empty find text counts as matched, for both name and stand. So with "AND" and one
		' text empty, the result is the other test alone; with "OR" and one text empty, the result
		' is always True.
		On Error Resume Next
		
		Dim b1, b2 As Boolean
		Dim b As Boolean
		
		b = False
		
		If sFind1 = "" Then
			b1 = True
		Else
			b1 = InStr(sName, sFind1) > 0
			
			If b1 = False Then
				If InStr(sStand, sFind1) > 0 Then
					b1 = True
				End If
			End If
		End If
		
		If sFind2 = "" Then
			b2 = True
		Else
			b2 = InStr(sName, sFind2) > 0
			
			If b2 = False Then
				If InStr(sStand, sFind2) > 0 Then
					b2 = True
				End If
			End If
		End If
		
		
		' Any sJoken other than "AND" is treated as OR.
		If sJoken = "AND" Then
			If b1 And b2 Then b = True
		Else
			If b1 Or b2 Then b = True
		End If
		
		If Err.Number Then Err.Clear()
		Return b
		
	End Function
	
	Private Sub dlgFilter_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		On Error Resume Next
		
		cboJoken.Items.Clear()
		cboJoken.Items.Add("AND")
		cboJoken.Items.Add("OR")
		' AND is the default condition.
		cboJoken.SelectedIndex = 0
		
		With grid
			
			.Cols.Count = 5
			
			.Item(0, 0) = "Code"
			.Item(0, 1) = "名称"
			.Item(0, 2) = "規格"
			.Item(0, 3) = "単位"
			.Item(0, 4) = "摘要"
			
			.Cols(0).TextAlignFixed = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
			.Cols(1).TextAlignFixed = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
			.Cols(2).TextAlignFixed = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
			.Cols(3).TextAlignFixed = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
			.Cols(4).TextAlignFixed = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
			
			.Cols(0).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
			.Cols(1).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
			.Cols(2).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
			.Cols(3).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
			.Cols(4).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
			
			' The code column is shown only in staff mode; detail rows still store codes there for
			' double-click.
			.Cols(0).Visible = gbStaffMode
			.Cols(0).Width = 20
			.Cols(1).Width = 173
			.Cols(2).Width = 173
			.Cols(3).Width = 40
			.Cols(4).Width = 53
			
		End With
		
		If Err.Number Then Err.Clear()
		
	End Sub
	
	
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		On Error Resume Next
		
		'-- コマンドボタンをキャンセルでなく、中止にした対応
		If cmdCancel.Text = "ｷｬﾝｾﾙ" Then
			_cbo_0.Focus()
			Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Else
			mbStop = True
			Me.DialogResult = System.Windows.Forms.DialogResult.None
		End If
		
		If Err.Number Then Err.Clear()
		
	End Sub
	
	Private Sub grid_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles grid.DoubleClick
		On Error Resume Next
		
		Dim llGID As Integer
		Dim sCode As String
		Dim llR As Integer
		
		With grid
			
			llR = .MouseRow
			
			' A level-0 row is a category header, and double-clicking it toggles its collapse
			' state.
			If .Rows(llR).Node.Level = 0 Then
				If Not .Rows(llR).Node.Collapsed Then
					.Rows(llR).Node.Collapsed = True
				Else
					.Rows(llR).Node.Collapsed = False
				End If
			Else
				If llR >= 1 And llR <= .Rows.Count - 1 Then
					' For a detail row, the code is read first. The loop then walks upward to the
					' nearest level-0 header to get the category code from column 0. If no header
					' is found, llGID stays 0.
					sCode = ThatsNull(.Item(llR, 0))
					
					For llR = llR To 1 Step -1
						If .Rows(llR).Node.Level = 0 Then
							llGID = ThatsNullInt(.Item(llR, 0))
							Exit For
						End If
					Next llR
					
					frmMain.SetGridRowSearchCode(llGID, sCode)
				End If
			End If
			
		End With
		
		If Err.Number Then Err.Clear()
		
	End Sub
	
	Private Sub dlgFilter_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Resize
		On Error Resume Next
		
		cmdFind.Left = Me.ClientRectangle.Width - cmdFind.Width - 6
		cmdCancel.Left = Me.ClientRectangle.Width - cmdCancel.Width - 6
		' The two search combos share equally the width between the input label and the buttons,
		' less cboJoken and margins. For example, cmdFind.Left 500, label right edge 100 and
		' cboJoken width 60 give (500−104−68−6)\2 = 161.
		Dim llW As Integer = (cmdFind.Left - (lblInput.Left + lblInput.Width + 4) - (cboJoken.Width + 8) - 6) \ 2
		_cbo_0.Width = llW
		cboJoken.Left = _cbo_0.Left + _cbo_0.Width + 4
		_cbo_1.SetBounds((cboJoken.Left + cboJoken.Width) + 4, 0, llW, 0, System.Windows.Forms.BoundsSpecified.X Or System.Windows.Forms.BoundsSpecified.Width)
		lblHelp.SetBounds(4, Me.ClientSize.Height - lblHelp.Height - 4, cmdFind.Left - 4, 0, System.Windows.Forms.BoundsSpecified.X Or System.Windows.Forms.BoundsSpecified.Y Or System.Windows.Forms.BoundsSpecified.Width)
		lblCount.SetBounds(cmdFind.Left, lblHelp.Top, 0, 0, System.Windows.Forms.BoundsSpecified.Location)
		' The grid fills the space between the bottom of the buttons and the help label, with a
		' 4-pixel side margin.
		grid.SetBounds(4, cmdCancel.Top + cmdCancel.Height + 10, Me.ClientSize.Width - 8, lblHelp.Top - (cmdCancel.Top + cmdCancel.Height + 10) - 4, System.Windows.Forms.BoundsSpecified.All)
		
		If Err.Number Then Err.Clear()
		
	End Sub
End Class
