' Loads correction amounts into the four m補正 entries, then adjusts their signs. Each gclsDataExp
' record found by FindFirst/FindNext writes its Result into one field of every entry. Mdl (80 to
' 83) picks the cost group and Sml picks the item within it. Rows of Exp_Marume for the same
' Mdl/Sml pairs then give a multiplier of 1, -1 or 0, which scales the matching field. The record
' pass must therefore finish before the multiplier pass.
Option Strict Off
Option Explicit On

Imports System.Windows.Forms

Partial Friend Class ClassExpKokudo
	
	Public Sub Get_補正金額の取得()
		
		Dim i As Integer
		Dim k As Integer
		Dim wWk() As String
		Dim wWk2() As String
		Dim typWK As Decimal
		Dim str As String
		Dim dtWk As DataTable
		
		' A failing statement is skipped rather than stopping the routine, so a bad record or
		' query leaves the fields as far as they got; the error is only reported at the end.
		On Error Resume Next
		
		gclsDataExp.FindFirst(-1, -999999, -999999, -999999, 0)
		
		Do Until gclsDataExp.NoMatch
			
			' The value is converted once per record and then copied into all four entries, so
			' entries 0 to 3 start out identical.
			typWK = CDec(gclsDataExp.Result)
			
			With gclsDataExp
				For k = 0 To 3
					' Mdl/Sml combinations not listed here are ignored without touching any field.
					Select Case .Mdl
						Case 80
							With m補正(k).共通仮設費
								Select Case gclsDataExp.Sml
									Case 1
										.支給品 = typWK
									Case 2
										.桁等購入 = typWK
									Case 3
										.事業損失防止費 = typWK
									Case 4
										.補正額 = typWK
									Case 7
										.機器単体費 = typWK
									Case 8
										.工場製作原価 = typWK
									Case 9
										.現場発生材 = typWK
									Case 10
										.管材費 = typWK
									Case 11
										.土壌調査等費 = typWK
								End Select
							End With
						Case 81
							With m補正(k).現場管理費
								Select Case gclsDataExp.Sml
									Case 1
										.支給品 = typWK
									Case 2
										.補正額 = typWK
									Case 4
										.機器単体費 = typWK
									Case 5
										.工場製作原価 = typWK
									Case 6
										.土壌調査等費 = typWK
									Case 7
										.現場発生材 = typWK
									Case 8
										.管材費 = typWK
								End Select
							End With
						Case 82
							With m補正(k).一般管理費
								Select Case gclsDataExp.Sml
									Case 1
										.補正額 = typWK
									Case 3
										.機器単体費 = typWK
									Case 4
										.土壌調査等費 = typWK
									Case 5
										.現場発生材 = typWK
								End Select
							End With
						Case 83
							With m補正(k).処分費
								Select Case gclsDataExp.Sml
									Case 0
										.直工内処分費 = typWK
									Case 1
										.共仮内処分費 = typWK
									Case 4
										.処分費共通直接入力 = typWK
									Case 5
										.処分費現場直接入力 = typWK
									Case 6
										.処分費一般直接入力 = typWK
								End Select
							End With
					End Select
				Next 
				
				' The next record must be fetched inside the loop, or NoMatch would never change
				' and the loop would not end.
				gclsDataExp.FindNext(-1, -999999, -999999, -999999)
			End With
		Loop 
		
		'仮設流用レートの取得
		
		str = "SELECT * FROM Exp_Marume " & "WHERE ([Mdl] BetWeen 80 And 83) " & "ORDER BY [Mdl], [Sml];"
		dtWk = gclsDbExp.DataTable(str)
		
		If Not dtWk Is Nothing Then
			
			If dtWk.Rows.Count > 0 Then
				
				For i = 0 To dtWk.Rows.Count - 1
					
					' The multiplier starts at 1 (keep as is) and becomes -1 when LclStr1 is 1.
					typWK = 1
					If ThatsNullNum(dtWk.Rows(i)("LclStr1"), 0) = 1 Then
						typWK = -1
					End If
					
					' LclStr4 holds comma-separated "NOT:n" or "ONLY:n" conditions compared with
					' geExp. Any failing condition sets the multiplier to 0, and nothing sets it
					' back. Example: LclStr1 = 1 and LclStr4 = "ONLY:2" gives -1 when geExp is 2
					' but 0 when geExp is 3.
					If Len(ThatsNull(dtWk.Rows(i)("LclStr4"))) > 0 Then
						
						wWk = Split(ThatsNull(dtWk.Rows(i)("LclStr4")), ",")
						For k = 0 To UBound(wWk)
							
							If Len(wWk(k)) > 0 Then
								
								wWk2 = Split(wWk(k), ":")
								' Padding to two elements lets wWk2(1) be read even when an entry
								' has no colon.
								ReDim Preserve wWk2(1)
								
								Select Case UCase(wWk2(0))
									Case "NOT"
										If geExp = ThatsNullNum(wWk2(1), 0) Then
											typWK = 0
										End If
									Case "ONLY"
										If geExp <> ThatsNullNum(wWk2(1), 0) Then
											typWK = 0
										End If
								End Select
								
							End If
							
						Next 
					End If
					
					' A multiplier of 1 would change nothing, so only -1 (sign flip) and 0 (clear)
					' rows touch the entries.
					If typWK <> 1 Then
						
						For k = 0 To 3
							
							Select Case ThatsNullInt(dtWk.Rows(i)("Mdl"))
									
								Case 80
									
									With m補正(k).共通仮設費
										Select Case ThatsNullInt(dtWk.Rows(i)("Sml"))
											Case 1
												.支給品 = .支給品 * typWK
											Case 2
												.桁等購入 = .桁等購入 * typWK
											Case 3
												.事業損失防止費 = .事業損失防止費 * typWK
											Case 4
												.補正額 = .補正額 * typWK
											Case 7
												.機器単体費 = .機器単体費 * typWK
											Case 8
												.工場製作原価 = .工場製作原価 * typWK
											Case 9
												.現場発生材 = .現場発生材 * typWK
											Case 10
												.管材費 = .管材費 * typWK
											Case 11
												.土壌調査等費 = .土壌調査等費 * typWK
										End Select
									End With
									
								Case 81
									
									With m補正(k).現場管理費
										Select Case ThatsNullInt(dtWk.Rows(i)("Sml"))
											Case 1
												.支給品 = .支給品 * typWK
											Case 2
												.補正額 = .補正額 * typWK
											Case 4
												.機器単体費 = .機器単体費 * typWK
											Case 5
												.工場製作原価 = .工場製作原価 * typWK
											Case 6
												.土壌調査等費 = .土壌調査等費 * typWK
											Case 7
												.現場発生材 = .現場発生材 * typWK
											Case 8
												.管材費 = .管材費 * typWK
										End Select
									End With
									
								Case 82
									
									With m補正(k).一般管理費
										Select Case ThatsNullInt(dtWk.Rows(i)("Sml"))
											Case 1
												.補正額 = .補正額 * typWK
											Case 3
												.機器単体費 = .機器単体費 * typWK
											Case 4
												.土壌調査等費 = .土壌調査等費 * typWK
											Case 5
												.現場発生材 = .現場発生材 * typWK
										End Select
									End With
									
								Case 83
									
									With m補正(k).処分費
										Select Case ThatsNullInt(dtWk.Rows(i)("Sml"))
											Case 0
												.直工内処分費 = .直工内処分費 * typWK
											Case 1
												.共仮内処分費 = .共仮内処分費 * typWK
											Case 4
												.処分費共通直接入力 = .処分費共通直接入力 * typWK
											Case 5
												.処分費現場直接入力 = .処分費現場直接入力 * typWK
											Case 6
												.処分費一般直接入力 = .処分費一般直接入力 * typWK
										End Select
									End With
									
							End Select
							
						Next 
					End If
					
				Next 
			End If
		End If
		
		' Err.Number holds only the last error raised, so several failures show as one message.
		If Err.Number <> 0 Then
			MsgBox("補正金額の取得に失敗しました" & vbCrLf & vbCrLf & Err.Number & " " & Err.Description, , "エラーメッセージ")
			Err.Clear()
		End If
		
		Exit Sub
		
	End Sub
End Class
