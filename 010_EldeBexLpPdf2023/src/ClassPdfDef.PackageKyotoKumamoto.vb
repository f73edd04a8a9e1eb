' Rewrites the rows of ModuleDataBase.gdtHead for one report so that each work-type header row
' (LineNo 0) carries a summary of the detail rows beneath it, in three variants that differ in
' which rows they recognise and how they fold them. Each variant selects the report's rows ordered
' by ReportNo then LineNo, remembers the latest header's index in nLine0, and folds later detail
' rows into that header's Outline1 or TEMP2 before blanking or deleting them.
' DeletePackageStandardPriceComma tidies the outline built by the Kumamoto variant. All four
' routines run under On Error Resume Next and clear any pending error before returning.
Option Strict Off
Option Explicit On

Partial Class ClassPdfDef

	''' <summary>
	''' Builds the header's Outline1 as a list of category shares ("K:", "R:", "Z:", "S:" plus
	''' numbered items) and moves keyword text from rows after a 【端数調整】 row into the header's Temp2.
	''' </summary>
	Private Sub SetMdbStreamHeadSpecialPackageKyoto2019(ByVal eTargetReport As EnumReport)

		On Error Resume Next

		Dim i As Integer
		Dim j As Integer
		Dim sOutline As String = ""

		Dim rowh() As DataRow
		' Sorting by ReportNo then LineNo puts each header (LineNo 0) ahead of its detail rows,
		' which the nLine0 bookkeeping relies on.
		rowh = ModuleDataBase.gdtHead.Select("ReportId=" & eTargetReport, "ReportNo,LineNo")
		Dim bIsPackage As Boolean

		'工種ヘッダ[1]
		If rowh IsNot Nothing AndAlso rowh.Length > 0 Then
			Dim nLine0 As Integer = -1
			For i = 0 To rowh.Length - 1
				If rowh(i)("ReportNo") > 0 Then
					' Declared without an initializer inside the loop, so by VB rules it keeps its
					' value from one iteration to the next; the numbering continues until the next
					' category heading resets it to 1.
					Dim nIndexInPackage As Integer
					Dim nCount As Double
					If rowh(i)("LineNo") = 0 Then
						nLine0 = i
						bIsPackage = True

						nCount = 1
						Dim hUnit As String = ""
						' Example: Quantity1 10 and hUnit "千m" give nCount 10 × 1000 = 10000 and
						' hUnit "m". With Quantity1 10 and no prefix, the unit comes from the Unit
						' column instead.
						If ThatsNullNum(rowh(i)("Quantity1")) <> 1 Then
							nCount *= ThatsNullNum(rowh(i)("Quantity1"))
							hUnit = ThatsNull(rowh(i)("Unit"))
						End If
						If ThatsNull(rowh(i)("hUnit")).StartsWith("千") Then
							nCount *= 1000
							hUnit = ThatsNull(rowh(i)("hUnit")).Substring(1)
						ElseIf ThatsNull(rowh(i)("hUnit")).StartsWith("百") Then
							nCount *= 100
							hUnit = ThatsNull(rowh(i)("hUnit")).Substring(1)
						End If
						If nCount <> 1 Then
							rowh(i)("hUnit") = hUnit
							' The rows of any report that point to this header by UserCode and UserCodeType get
							' scaled; a header without a code (0) points to none.
							Dim rowa() As DataRow = ModuleDataBase.gdtHead.Select("UserCode=" & ThatsNull(rowh(i)("UserCode")) & " AND UserCode>0 AND UserCodeType=" & ThatsNull(rowh(i)("UserCodeType")) & " AND LineNo>0", "")
							For j = 0 To rowa.Length - 1
								rowa(j)("Quantity1") = ThatsNullNum(rowa(j)("Quantity1")) * nCount
								rowa(j)("hUnit") = hUnit
							Next
						End If
					Else
						'見出し行か？
						Select Case ThatsNull(rowh(i)("hName"))
							' The fraction-adjustment row is dropped and ends package mode, so
							' every later row of this header goes to the keyword branch below.
							Case "【端数調整】"
								rowh(i).Delete()
								bIsPackage = False
							Case Else
								If bIsPackage Then
									If nLine0 > -1 Then
										Select Case ThatsNull(rowh(i)("hName"))
											Case "【機械】"
												sOutline = "K"
												nIndexInPackage = 1
												' Example: a 【機械】 heading with Quantity1 30 appends
												' "K:30,", and the next two plain rows append
												' "K1:…," and "K2:…,".
												rowh(nLine0)("Outline1") &= sOutline & ":" & ThatsNull(rowh(i)("Quantity1")) & ","
											Case "【労務】"
												sOutline = "R"
												nIndexInPackage = 1
												rowh(nLine0)("Outline1") &= sOutline & ":" & ThatsNull(rowh(i)("Quantity1")) & ","
											Case "【材料】"
												sOutline = "Z"
												nIndexInPackage = 1
												rowh(nLine0)("Outline1") &= sOutline & ":" & ThatsNull(rowh(i)("Quantity1")) & ","
											Case "【市場単価】"
												sOutline = "S"
												nIndexInPackage = 1
												rowh(nLine0)("Outline1") &= sOutline & ":" & ThatsNull(rowh(i)("Quantity1")) & ","
											' These rows add nothing to Outline1 but still have
											' their Level and Temp columns blanked below.
											Case "その他(機械)"   '意味がわからないがそのまま・・・
											Case "その他(労務)"   '意味がわからないがそのまま・・・
											Case "その他(材料)"   '意味がわからないがそのまま・・・
											Case "その他(市場単価)" '意味がわからないがそのまま・・・
											Case Else
												rowh(nLine0)("Outline1") &= sOutline & nIndexInPackage.ToString & ":" & ThatsNull(rowh(i)("Quantity1")) & ","
												nIndexInPackage += 1
										End Select
									End If
									rowh(i)("Level0") = ""
									rowh(i)("Level1") = ""
									rowh(i)("Level2") = ""
									rowh(i)("Temp1") = ""
									rowh(i)("Temp2") = ""
								Else
									' Keyword branch: Level0–Level2 text, except text starting
									' with [条件], is reflowed and appended to the header's Temp2,
									' and the row is removed.
									Dim KeywordLines0() As String = ThatsNull(rowh(i)("Temp1")).Split(Chr(13))
									Dim KeywordLines1() As String = ThatsNull(rowh(i)("Temp2")).Split(Chr(13))
									Dim sKeywords() As String = {"Level0", "Level1", "Level2"}
									Dim sAdd As String = ""
									Dim k As Integer
									For k = 0 To 2
										Dim sKeyword As String = ""
										sKeyword = ThatsNull(rowh(i)(sKeywords(k)))
										If Not sKeyword.StartsWith("[条件]") AndAlso sKeyword.Length > 0 Then
											' Each "[" starts a new line, and every non-empty
											' Temp1/Temp2 line found in the text gets a trailing
											' space.
											sKeyword = sKeyword.Replace("[", Chr(13) & Chr(10) & "[")
											For l As Integer = 0 To KeywordLines0.Length - 1
												If KeywordLines0(l).Length > 0 Then
													sKeyword = sKeyword.Replace(KeywordLines0(l), KeywordLines0(l) & " ")
												End If
											Next
											For l As Integer = 0 To KeywordLines1.Length - 1
												If KeywordLines1(l).Length > 0 Then
													sKeyword = sKeyword.Replace(KeywordLines1(l), KeywordLines1(l) & " ")
												End If
											Next
											If sKeyword <> "" Then
												sAdd &= sKeyword
											End If
										End If
									Next k
									Dim sCombine As String = ThatsNull(rowh(nLine0)("Temp2")) & sAdd
									' The first keyword usually starts with the CRLF inserted
									' before its "[", which would leave a blank first line.
									If sCombine.StartsWith(Chr(13) & Chr(10)) Then
										sCombine = sCombine.Substring(2)
									End If
									rowh(nLine0)("Temp2") = sCombine
									rowh(i).Delete()
								End If
						End Select
					End If
				End If
			Next
		End If
		' Clearing keeps an error skipped by On Error Resume Next from reaching the caller's Err
		' object.
		If Err.Number Then Err.Clear()
	End Sub

	''' <summary>
	''' Turns a header's "［構成比］" outline into the same "K:…,R:…," form, appends coded detail shares,
	''' and collects standard-price lines from the Level columns into the header's TEMP2.
	''' </summary>
	Private Sub SetMdbStreamHeadSpecialPackageKumamotoH28(ByVal eTargetReport As EnumReport)

		On Error Resume Next

		Dim i As Integer
		Dim nLine0 As Integer
		Dim sOutline As String = ""

		Dim rowh() As DataRow
		rowh = ModuleDataBase.gdtHead.Select("ReportId=" & eTargetReport, "ReportNo,LineNo")

		'工種ヘッダ[1]
		If rowh IsNot Nothing AndAlso rowh.Length > 0 Then
			nLine0 = -1
			For i = 0 To rowh.Length - 1
				If rowh(i)("ReportNo") > 0 Then
					If rowh(i)("LineNo") = 0 Then
						'前の工種ヘッダのTEMP2の最初に\r\nがあると改行になるので削除
						If nLine0 > -1 Then
							If ThatsNull(rowh(nLine0)("TEMP2")).StartsWith(Chr(13) & Chr(10)) Then
								rowh(nLine0)("TEMP2") = rowh(nLine0)("TEMP2").Substring(2)
							End If
						End If
						nLine0 = i
						sOutline = ThatsNull(rowh(i)("Outline1"))
						If sOutline.StartsWith("［構成比］") Then
							' Example: "［構成比］機械：10%労務：20" becomes "K:10,R:20,".
							sOutline = sOutline.Replace("［構成比］機械：", "K:").Replace("%労務：", ",R:").Replace("%材料：", ",Z:").Replace("%市場単価：", ",S:").Replace("%標準単価：", ",PRICE:").Replace("%", ",") & ","
							sOutline = DeletePackageStandardPriceComma(sOutline)
						Else
							' A header without a composition outline switches off collection, so
							' its detail rows are left untouched.
							nLine0 = -1
							sOutline = ""
						End If
						rowh(i)("Outline1") = sOutline
					Else
						If nLine0 > -1 Then
							' The narrowed text is used both for the match and for what gets
							' appended.
							Select Case StrConv(ThatsNull(rowh(i)("Outline1")), VbStrConv.Narrow)
								' StrConv Narrow makes full-width codes such as "Ｋ１" match here as
								' "K1".
								Case "K1", "K2", "K3", "K4", _
									 "R1", "R2", "R3", "R4", _
									 "Z1", "Z2", "Z3", "Z4", _
									 "S1", "S2", "S3", "S4"
									rowh(nLine0)("Outline1") &= StrConv(ThatsNull(rowh(i)("Outline1")), VbStrConv.Narrow) & ":" & ThatsNull(rowh(i)("Quantity1")) & ","
								Case ""
									Dim level0(), level1(), level2(), level3() As String
									level0 = Split(ThatsNull(rowh(i)("Level0")), Chr(13) & Chr(10))   '機械
									level1 = Split(ThatsNull(rowh(i)("Level1")), Chr(13) & Chr(10))   '労務
									level2 = Split(ThatsNull(rowh(i)("Level2")), Chr(13) & Chr(10))   '材料
									level3 = Split(ThatsNull(rowh(i)("Level3")), Chr(13) & Chr(10))   '市場単価
									If level0.Length > 0 Then
										Dim bIsStandardPrice As Boolean = False
										For j As Integer = 0 To 9
											' Chr(Asc("A") + j) for j 0 to 9 tests the prefixes
											' "A=" through "J=".
											If level0(0).StartsWith(Chr(Asc("A") + j) & "=") Then   '"A="
												bIsStandardPrice = True
												Exit For
											End If
										Next
										If bIsStandardPrice Then
											Dim sAdd As String = ""
											For j As Integer = 0 To level0.Length - 1
												' Level0 and Level1 lines are paired by position, as
												' are Level2 and Level3; a missing partner yields an
												' empty string.
												sAdd &= Chr(13) & Chr(10) & level0(j) & " " & If(level1.Length > j, level1(j), "")
												If level2.Length > j AndAlso level2(j).Length > 0 Then
													sAdd &= Chr(13) & Chr(10) & level2(j) & " " & If(level3.Length > j, level3(j), "")
												End If
											Next
											rowh(nLine0)("TEMP2") &= sAdd
										End If
									End If
							End Select
							rowh(i)("Level0") = ""
							rowh(i)("Level1") = ""
							rowh(i)("Level2") = ""
							rowh(i)("Level3") = ""
						End If
					End If
				End If
			Next
		End If
		' The loop strips only a header that is followed by another header, so the last header is
		' handled here.
		If nLine0 > -1 Then
			If ThatsNull(rowh(nLine0)("TEMP2")).StartsWith(Chr(13) & Chr(10)) Then
				rowh(nLine0)("TEMP2") = rowh(nLine0)("TEMP2").Substring(2)
			End If
		End If
		If Err.Number Then Err.Clear()
	End Sub

	''' <summary>
	''' Removes thousands separators from the number after "PRICE:" by dropping each comma there
	''' until one is followed by K, R, Z or S. Example: "PRICE:1,234,R:5," becomes
	''' "PRICE:1234,R:5,". A comma that is the last character is kept.
	''' </summary>
	Private Function DeletePackageStandardPriceComma(ByVal sOutline As String) As String
		On Error Resume Next
		Dim sWork As String = sOutline
		Dim nIndex As Integer = sWork.IndexOf("PRICE:")
		If nIndex > -1 Then
			Dim i As Integer = nIndex + "PRICE:".Length
			Do Until i > sWork.Length - 1
				If sWork.Substring(i, 1) = "," Then
					If i + 1 <= sWork.Length - 1 Then
						Select Case sWork.Substring(i + 1, 1)
							Case "K", "R", "Z", "S"
								Exit Do
							Case Else
								sWork = sWork.Substring(0, i) & sWork.Substring(i + 1)
						End Select
					End If
				End If
				i += 1
			Loop
		End If
		If Err.Number Then Err.Clear()
		Return sWork
	End Function

	''' <summary>
	''' Deletes 積算単価 rows, and from a 単位当り row onward folds each detail row's TEMP1/TEMP2 lines into
	''' its header's TEMP2, deleting those rows.
	''' </summary>
	Private Sub SetMdbStreamHeadSpecialPackageNaganoH28(ByVal eTargetReport As EnumReport)

		On Error Resume Next

		Dim i As Integer
		Dim nLine0 As Integer
		Dim sOutline As String = ""
		Dim bIsPackage As Boolean

		Dim rowh() As DataRow
		rowh = ModuleDataBase.gdtHead.Select("ReportId=" & eTargetReport, "ReportNo,LineNo")

		'工種ヘッダ[1]
		If rowh IsNot Nothing AndAlso rowh.Length > 0 Then
			nLine0 = -1
			sOutline = ""
			For i = 0 To rowh.Length - 1
				If rowh(i)("ReportNo") > 0 Then
					If rowh(i)("LineNo") = 0 Then
						nLine0 = i
						' Package mode restarts with every header, but sOutline is reset only at a
						' 単位当り row.
						bIsPackage = False
					Else
						If nLine0 > -1 Then
							If ThatsNull(rowh(i)("hName")).IndexOf("積算単価") > -1 Then
								rowh(i).Delete()
							Else
								If ThatsNull(rowh(i)("hStand")).IndexOf("単位当り") > -1 Then
									bIsPackage = True
									sOutline = ""
									rowh(i).Delete()
								ElseIf bIsPackage Then
									Dim sKeywords1(), sKeywords2() As String
									sKeywords1 = Split(ThatsNull(rowh(i)("TEMP1")), Chr(13) & Chr(10))
									sKeywords2 = Split(ThatsNull(rowh(i)("TEMP2")), Chr(13) & Chr(10))
									For j As Integer = 0 To sKeywords1.Length - 1
										' Lines are interleaved, each followed by CRLF: TEMP1
										' "a\r\nb" and TEMP2 "x" give "a\r\nx\r\nb\r\n".
										sOutline &= sKeywords1(j) & Chr(13) & Chr(10)
										If j <= sKeywords2.Length - 1 Then
											sOutline &= sKeywords2(j) & Chr(13) & Chr(10)
										End If
									Next
									' The header's TEMP2 is overwritten with the text accumulated
									' since the 単位当り row, not appended to.
									rowh(nLine0)("TEMP2") = sOutline
									rowh(i).Delete()
								End If
							End If
						End If
						rowh(i)("TEMP1") = ""
						rowh(i)("TEMP2") = ""
					End If
				End If
			Next
		End If
		If Err.Number Then Err.Clear()
	End Sub

End Class
