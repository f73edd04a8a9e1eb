' Rewrites rows of the shared gdtHead DataTable for particular report layouts. Each routine
' selects the rows of one ReportId and edits, moves or deletes them in place. Within a ReportNo
' group, the LineNo 0 row is the heading and rows with LineNo above 0 are detail lines. Most loops
' carry state from one row to the next, so they depend on the sort order given to Select. One
' routine moves whole groups under erepMeisai with new ReportNo values, and another tags matching
' lines using the class counter mnValNumberTemp.
Option Strict Off
Option Explicit On

Imports System.Drawing.Printing

Imports EldeBex.LpPdf2023.ModuleProc
Imports EldeBex.LpPdf2023.ModulePdfProc
Imports EldeBex.LpPdf2023.ModuleProcMekko
Imports EldeBex.LpPdf2023.ModuleProcLandKanri
Imports EldeBex.LpPdf2023.ModuleDataBase
Imports EldeBex.LpPdf2023.ModuleExcelProc

Partial Friend Class ClassPdfDef
	
	''' <summary>
	''' 土木見積ストリーム変換
	''' </summary>
	Private Sub SetMdbStreamHeadSpecialMiyazakikenNouValUnit(ByVal eTargetReport As EnumReport)
		Dim drResults() As DataRow
		
		'鉛筆部単位数量なし
		Dim strTabaSu As String = ""
		Dim strTabaItem As String = ""
		' Starts at -999 so the first row always opens a new ReportNo group.
		Dim nNumberPre As Integer = -999
		
		' LineNo descending puts each group's last line first and its heading (LineNo 0) last, so
		' a total row found at the start of a group can feed the heading that follows it.
		drResults = gdtHead.Select("ReportId=" & eTargetReport & " AND ReportNo > 0 AND LineNo >= 0", "ReportNo,LineNo DESC")    '見出し行を含める
		If Not (drResults Is Nothing) Then
			If drResults.Length > 0 Then
				For nLD = 0 To drResults.Length - 1
					Dim nNumber As Integer = ThatsNullInt(drResults(nLD).Item("ReportNo"), 0)
					If nNumberPre <> nNumber Then
						strTabaSu = ""
						If ATrim(ThatsNull(drResults(nLD).Item("hStand"))) = "合計" Then
							Dim strSText As String = ThatsNull(drResults(nLD).Item("Outline1"))
							If strSText.StartsWith("算出数量") Then
								' Drops the four characters of "算出数量" and keeps the rest for the
								' number and unit; for example "算出数量12.500m3" leaves "12.500m3".
								strSText = strSText.Substring(4, strSText.Length - 4)
								strTabaSu = CStr(GetNumInText(strSText))
								' 符丁の場所、内容を取り出し
								If strSText.IndexOf(".") >= 0 Then
									' The unit is taken from four characters past the decimal
									' point, which assumes three decimals; "12.500m3" has its dot
									' at index 2, so the text from index 6 gives "m3".
									strTabaItem = strSText.Substring(strSText.IndexOf(".") + 4, strSText.Length - (strSText.IndexOf(".") + 4))
								Else
									' Without a decimal point, the unit is sought with RegFind
									' using digits, a tab, then the rest of the text.
									strTabaItem = RegFind(strSText, "\d+" & vbTab & ".*", 2) 'タブがある場合 (.タブ)
								End If
								' Flags the total row with Musi = 1.
								drResults(nLD).Item("Musi") = 1            ' 単位数量ない物件
							End If
						End If
						' strTabaSu is reset for every group but strTabaItem is not; only
						' strTabaSu decides whether the heading receives a quantity.
						nNumberPre = ThatsNullInt(drResults(nLD).Item("ReportNo"), 0)
					Else
						' Only the heading row gets the quantity, and only if its group's total
						' row supplied one; every branch below writes the same number.
						If ThatsNullInt(drResults(nLD).Item("LineNo"), 0) = 0 Then
							If strTabaSu.Length > 0 Then
								If strTabaItem = "[各単位]" Then
									drResults(nLD).Item("Quantity1") = ThatsNullNum(strTabaSu)
								Else
									If strTabaItem = ThatsNull(drResults(nLD).Item("hUnit")) Then
										drResults(nLD).Item("Quantity1") = ThatsNullNum(strTabaSu)
									Else
										drResults(nLD).Item("Quantity1") = ThatsNullNum(strTabaSu)
									End If
								End If
							End If
						End If
					End If
				Next nLD
			End If
		End If
		
		If Err.Number Then Err.Clear()
	End Sub
	
	''' <summary>
	''' 東京設計展開
	''' </summary>
	Private Sub SetMdbStreamHeadSpecialToukyouSyubetuName(ByVal eTargetReport As EnumReport)
		Dim drResults() As DataRow
		Dim strKind As String = ""
		
		'明細書名を内訳レベル２へ追加
		drResults = gdtHead.Select("ReportId=" & eTargetReport & " AND ReportNo > 0 AND (LineNo = 0 OR LineNo = 1)", "ReportNo,LineNo DESC")
		If Not (drResults Is Nothing) Then
			If drResults.Length > 0 Then
				For nLD = 0 To drResults.Length - 1
					If ThatsNullInt(drResults(nLD).Item("LineNo"), 0) = 1 Then
						strKind = ThatsNull(drResults(nLD).Item("Level2"))
					Else
						drResults(nLD).Item("hName") = strKind
						strKind = ""
					End If
				Next nLD
			End If
		End If
		
		If Err.Number Then Err.Clear()
	End Sub
	
	''' <summary>
	''' 東京設計品名優先
	''' </summary>
	Private Sub SetMdbStreamHeadSpecialToukyouSankouYusen(ByVal eTargetReport As EnumReport)
		
		Dim drResults() As DataRow

		'明細に綴じ込める
		drResults = gdtHead.Select("ReportId=" & eTargetReport & " AND ReportNo > 0 AND LineNo=0", "ReportNo").Clone
		If Not drResults Is Nothing AndAlso drResults.Length > 0 Then
			
			Dim drResults1() As DataRow
			
			For nLD As Integer = 0 To drResults.Length - 1
				Dim nReportNo As Integer = ThatsNullInt(drResults(nLD).Item("ReportNo"), 0)
				Dim nUserCode As Integer = ThatsNullInt(drResults(nLD).Item("UserCode"), 0)
				Dim nReportNoNew As Integer
				
				'見出し部
				'20110915　見出し部削除
				drResults1 = gdtHead.Select("ReportId=" & EnumReport.erepMeisai & " AND ReportNo > 0 AND LineNo=0 AND UserCode=" & nUserCode.ToString)
				' If one exists, its ReportNo is reused and all of its erepMeisai rows are
				' deleted, so the moved group takes their place.
				If drResults1.Length > 0 Then
					'見積書に有り
					'ReportNo再設定
					nReportNoNew = ThatsNullInt(drResults1(0).Item("ReportNo"), 0)
					'見積書の書込み行を削除
					drResults1 = gdtHead.Select("ReportId=" & EnumReport.erepMeisai & " AND ReportNo=" & nReportNoNew.ToString)
					For nLD1 As Integer = drResults1.Length - 1 To 0 Step -1
						drResults1(nLD1).Delete()
					Next nLD1
				Else
					' Otherwise the new number is one past the highest erepMeisai heading, for
					' example 7 becomes 8; it is 1 when there are no erepMeisai headings.
					drResults1 = gdtHead.Select("ReportId=" & EnumReport.erepMeisai & " AND LineNo=0", "ReportNo DESC")
					If drResults1.Length > 0 Then
						'見積書に無し
						'見積書の最大値ReportNoより新規ReportNoを設定
						nReportNoNew = ThatsNullInt(drResults1(0).Item("ReportNo"), 0) + 1
					Else
						nReportNoNew = 1
					End If
				End If
				
				'明細部
				drResults1 = gdtHead.Select("ReportId=" & eTargetReport & " AND ReportNo=" & nReportNo.ToString)
				For nLD1 As Integer = 0 To drResults1.Length - 1
					drResults1(nLD1).Item("ReportID") = EnumReport.erepMeisai
					drResults1(nLD1).Item("ReportNo") = nReportNoNew
					If ThatsNullInt(drResults1(nLD1).Item("LineNo"), 0) = 0 Then
						drResults1(nLD1).Item("UserCodeType") = EnumReport.erepMeisai 'UserCodeType書換
					End If
				Next nLD1
			Next nLD
		End If
		
		If Err.Number Then Err.Clear()
	End Sub
	''' <summary>
	''' 東京設計品名無しSの歩掛
	''' </summary>
	Private Sub SetMdbStreamHeadSpecialToukyouSankouSMakeVal(ByVal eTargetReport As EnumReport)
		Dim drResults() As DataRow
		Dim strOutline As String
		
		drResults = gdtHead.Select("ReportId=" & eTargetReport & " AND ReportNo > 0 AND LineNo>0", "ReportNo").Clone
		If Not drResults Is Nothing AndAlso drResults.Length > 0 Then
			For nLD As Integer = 0 To drResults.Length - 1
				' Only detail lines whose UserCodeType is 0 are considered.
				If drResults(nLD).Item("UserCodeType") = 0 Then
					strOutline = ThatsNull(drResults(nLD).Item("Outline1"))
					If strOutline.StartsWith("S") Then
						Dim blnTarget As Boolean = False
						' Outline1 qualifies if its first eight characters are "SP" plus six
						' numeric characters or "S" plus seven. "S1234567" passes, while
						' "SPX12345" fails because it takes the SP branch.
						If strOutline.Length >= 8 Then
							If strOutline.StartsWith("SP") Then
								blnTarget = IsNumeric(strOutline.Substring(2, 6))
							ElseIf strOutline.StartsWith("S") Then
								blnTarget = IsNumeric(strOutline.Substring(1, 7))
							End If
						End If
						If blnTarget Then
							' Searches the whole table, not just this report, and doubles single
							' quotes so the filter expression stays valid.
							Dim drFvals() As DataRow = gdtHead.Select("Outline1='" & strOutline.Replace("'", "''") & "'")
							For nFv As Integer = 0 To drFvals.Length - 1
								If ThatsNullInt(drFvals(nFv).Item("LineNo"), 0) > 0 Then
									If ThatsNull(drFvals(nFv).Item("hName")) = ThatsNull(drResults(nLD).Item("hName")) Then
										'名称一致
										If ThatsNull(drFvals(nFv).Item("hStand")) = ThatsNull(drResults(nLD).Item("hStand")) Then
											'規格一致
											If ThatsNull(drFvals(nFv).Item("hUnit")) = ThatsNull(drResults(nLD).Item("hUnit")) Then
												'単位一致
												drFvals(nFv).Item("UserCodeType") = EnumReport.erepDaika3     'UserCodeType書換
												' A row with the same outline, name, standard and
												' unit is retagged as erepDaika3 and given the
												' current counter as its UserCode.
												drFvals(nFv).Item("UserCode") = mnValNumberTemp
											End If
										End If
									End If
									
								End If
							Next nFv
							' The counter advances once for each qualifying row, whether or not
							' any row matched.
							mnValNumberTemp += 1
						End If
					End If
				End If
			Next nLD
		End If
		
		If Err.Number Then Err.Clear()
	End Sub
	''' <summary>
	''' 東京設計使い方
	''' </summary>
	Private Sub SetMdbStreamHeadSpecialUsikuValOutline(ByVal eTargetReport As EnumReport)
		
		On Error Resume Next
		
		Dim drResults() As DataRow
		
		'見出し行を含め：LineNo >= 0
		drResults = gdtHead.Select("ReportId=" & eTargetReport & " AND ReportNo > 0 AND LineNo >= 0 AND UserCodeType<>0", "ReportNo,LineNo DESC")
		If Not (drResults Is Nothing) Then
			If drResults.Length > 0 Then
				
				For nLD = 0 To drResults.Length - 1
					Dim strOutLine As String = ThatsNull(drResults(nLD).Item("Outline1"))
					
					If strOutLine.Length > 0 Then
						' Appends Outline1 to hStand with a space and trims the result, then
						' empties Outline1; for example hStand "A" and Outline1 "B" give "A B".
						drResults(nLD).Item("hStand") = Trim(ThatsNull(drResults(nLD).Item("hStand")) & " " & ThatsNull(drResults(nLD).Item("Outline1")))
						drResults(nLD).Item("Outline1") = ""
					End If
				Next nLD
			End If
		End If
		
		If Err.Number Then Err.Clear()
	End Sub
	''' <summary>
	''' 熊山数量異常
	''' </summary>
	Private Sub SetMdbStreamHeadSpecialKumiyamaQuant(ByVal eTargetReport As EnumReport)
		On Error Resume Next
		Dim drResults() As DataRow
		
		Dim drResults1() As DataRow
		
		drResults = gdtHead.Select("ReportId=" & eTargetReport & " AND ReportNo>0 AND LineNo >0", "ReportNo,LineNo")
		If Not (drResults Is Nothing) Then
			If drResults.Length > 0 Then
				For nLD = 0 To drResults.Length - 1
					' Temp1 holds text checked against Quantity1; rows with an empty Temp1 are
					' skipped and only have Temp1 cleared.
					If ThatsNull(drResults(nLD).Item("Temp1")).Length > 0 Then
						If ThatsNullNum(drResults(nLD).Item("Quantity1")) <> ThatsNullNum(drResults(nLD).Item("Temp1")) Then
							'Quantity1<>Val(Temp1) のとき計算式の抽出
							drResults1 = gdtHead.Select("UserCode=" & ThatsNullInt(drResults(nLD).Item("UserCode"), 0).ToString & " AND UserCodeType=" & ThatsNullInt(drResults(nLD).Item("UserCodeType"), 0).ToString & " AND LineNo= 0")
							If drResults1.Length > 0 Then
								Dim strBuf As String
								Dim strKa As String
								Dim strBuf1 As String
								Dim nLen As Integer
								Dim nPos As Integer
								Dim new_Digit As String
								Dim pos_Digit As Integer
								Dim nKara As Integer
								Dim blnIsDigit As Boolean
								blnIsDigit = False
								
								strBuf = ThatsNull(drResults(nLD).Item("Temp1"))
								strKa = ThatsNull(drResults1(0).Item("hStand"))
								' Each place in hStand where Temp1's first character appears is
								' tried as a starting point.
								pos_Digit = strKa.IndexOf(strBuf.Substring(0, 1)) '先頭の数字を先頭から探す
								Do While pos_Digit > -1
									new_Digit = ""
									nPos = 1: nLen = pos_Digit + 1
									nKara = 0
									blnIsDigit = False
									' Walks Temp1 from its second character against hStand.
									' Matching characters advance both strings, and mismatching
									' ones are collected into new_Digit. Reaching the end of
									' hStand takes the rest of Temp1 after nPos instead.
									For nLD1 = 1 To strBuf.Length - 1
										strBuf1 = strBuf.Substring(nLD1, 1)
										If strBuf1 = strKa.Substring(nLen, 1) Then
											nPos = nPos + 1
											nLen = nLen + 1
											nKara = 0
											If nLen >= strKa.Length Then
												If nPos > 0 Then
													new_Digit = strBuf.Substring(nPos)
													blnIsDigit = False
													Exit For
												End If
											End If
										Else
											new_Digit = new_Digit & strBuf1
											nKara = nKara + 1
											' More than five mismatches in a row abandon this
											' starting point, and the next occurrence is tried.
											If nKara > 5 Then
												blnIsDigit = True
												Exit For
											End If
										End If
									Next nLD1
									If blnIsDigit Then
										pos_Digit = strKa.IndexOf(strBuf.Substring(0, 1), pos_Digit + 1)
									Else
										' When the walk ends without giving up, any collected text
										' replaces Quantity1.
										If new_Digit.Length > 0 Then drResults(nLD).Item("Quantity1") = ThatsNullNum(new_Digit)
										pos_Digit = -1
									End If
								Loop 
							End If
						End If
					End If
					' Temp1 is emptied on every row, whether or not it was used.
					drResults(nLD).Item("Temp1") = ""
				Next nLD
			End If
		End If
		
		If Err.Number Then Err.Clear()
	End Sub
	''' <summary>
	''' 山形単価取得
	''' </summary>
	''' <param name="eTargetReport"></param>
	''' <remarks>SetMdbStreamHead</remarks>
	Private Sub SetMdbStreamHeadSpecialYamagataVal(ByVal eTargetReport As EnumReport)
		On Error Resume Next
		
		Dim nNewReportNo As Integer = 0
		Dim nNewLineNo As Integer
		Dim nUserCodeType As Integer
		' Starts False, so rows before the first "単価表" line are deleted.
		Dim blnIsHead As Boolean
		
		Dim drResults() As DataRow = gdtHead.Select("ReportId=" & eTargetReport & " AND ReportNo > 0", "ReportNo,LineNo")
		If Not (drResults Is Nothing) Then
			If drResults.Length > 0 Then
				For nLD As Integer = 0 To drResults.Length - 1
					
					' Original headings are deleted, but their UserCodeType is kept and given to
					' the headings built below.
					If ThatsNullNum(drResults(nLD).Item("LineNo")) = 0 Then
						nUserCodeType = System.Convert.ToInt32(ThatsNullNum(drResults(nLD).Item("UserCodeType")))
						drResults(nLD).Delete()
					Else
						Dim strLevel1 As String = ThatsNull(drResults(nLD).Item("Level0"))
						Dim strLevel2 As String
						' A "単価表" row in Level0 starts a new ReportNo, counted from 1, and
						' restarts LineNo at 0.
						If strLevel1.Trim = "単価表" Then    'レベル１
							nNewReportNo = nNewReportNo + 1
							nNewLineNo = 0
							blnIsHead = True
						Else
							strLevel2 = ThatsNull(drResults(nLD).Item("hStand"))
							' A total or per-unit row ends the block, so it and the rows after it
							' are deleted until the next "単価表" row.
							If strLevel2.Trim = "＊＊合計＊＊" Then
								blnIsHead = False
							ElseIf ThatsNull(drResults(nLD).Item("hStand")).Trim = "＊単位当り＊" Then
								blnIsHead = False
							End If
						End If
						If blnIsHead Then
							' The first row of each block becomes the new heading: name and
							' standard come from Level1 and Level2, the unit from Temp2, the
							' quantity from Temp1 and the UserCode from Level3.
							If nNewLineNo = 0 Then
								drResults(nLD).Item("hName") = ThatsNull(drResults(nLD).Item("Level1"))
								drResults(nLD).Item("hStand") = ThatsNull(drResults(nLD).Item("Level2"))
								drResults(nLD).Item("hUnit") = ThatsNull(drResults(nLD).Item("Temp2"))
								drResults(nLD).Item("Quantity1") = ThatsNullNum(drResults(nLD).Item("Temp1"))   '見積数量
								drResults(nLD).Item("UserCode") = ThatsNullNum(drResults(nLD).Item("Level3"))
								drResults(nLD).Item("UserCodeType") = nUserCodeType
								drResults(nLD).Item("Outline1") = ""
							End If
							drResults(nLD).Item("ReportNo") = nNewReportNo
							drResults(nLD).Item("LineNo") = nNewLineNo
							' The source columns are emptied once their values have been moved
							' into the output columns.
							drResults(nLD).Item("Level0") = ""
							drResults(nLD).Item("Level1") = ""
							drResults(nLD).Item("Level2") = ""
							drResults(nLD).Item("Level3") = ""     'UserCode
							drResults(nLD).Item("Temp1") = ""
							drResults(nLD).Item("Temp2") = ""
							drResults(nLD).Item("Temp3") = ""
							nNewLineNo = nNewLineNo + 1
						Else
							drResults(nLD).Delete()
						End If
					End If
					
				Next nLD
				
			End If
			
			
		End If
		
		If Err.Number Then Err.Clear()
	End Sub
End Class
