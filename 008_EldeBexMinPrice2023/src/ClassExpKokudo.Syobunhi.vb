' Applies per-estimate correction amounts and a disposal-cost adjustment to three cost tiers
' (direct cost, net construction cost, construction cost) for estimate index nMit. Each method
' first adds its tier's correction items onto the running total in mtTargetPriceGassan and
' rebuilds mtTargetPrice from mtExpPrice. Unless geExp is eOkugai, it then replaces the raw
' disposal sum with a limited amount: 3% of 対象額, rounded down, and at most 30,000,000, unless a
' nonzero direct input for the tier overrides it. 対象額 is assigned only in Get_処分費_共通仮設費, so the
' other two methods use whatever value that method last left. In eCalc or eAvg mode, each method
' saves the removed disposal amount and the tier's mtExpPrice value.
Option Strict Off
Option Explicit On

Imports C1.Win.C1FlexGrid
Imports VB = Microsoft.VisualBasic

Partial Friend Class ClassExpKokudo
	
	''------------------------------------------

	'''--------------------------------------------------------------------------------
	'''    機能      : 共通仮設費の処分費入力
	'''
	'''    返り値    : なし
	'''
	'''    機能説明  : 処分費入力を行う
	'''
	'''    備考      :
	'''--------------------------------------------------------------------------------
	
	Private Sub Get_処分費_共通仮設費(ByVal nMit As Integer)
		
		'エラー時
		On Error Resume Next
		
		' Amount taken out of the target price by the disposal adjustment; it is saved to the work
		' DB at the end.
		Dim curHi As Decimal
		
		' Under On Error Resume Next, a failing step is skipped and the later steps still run; the
		' error is cleared on exit.
		With m補正(nMit).共通仮設費
			
			' Adds onto the accumulated value, so each call adds these items again, while the next
			' line starts afresh from mtExpPrice.
			mtTargetPriceGassan(nMit).直接工事費 = mtTargetPriceGassan(nMit).直接工事費 + .桁等購入 + .支給品 + .事業損失防止費 + .補正額 + m補正(nMit).処分費.共仮内処分費 + .機器単体費 + .工場製作原価 + .土壌調査等費 + .現場発生材 + .管材費
			mtTargetPrice(nMit).直接工事費 = mtExpPrice(nMit).直接工事費 + .桁等購入 + .支給品 + .事業損失防止費 + .補正額 + m補正(nMit).処分費.共仮内処分費 + .機器単体費 + .工場製作原価 + .土壌調査等費 + .現場発生材 + .管材費
			
			'処分費共通に直接入力された場合
			If geExp <> GEnumExpCalcMode.eOkugai Then
				
				With m補正(nMit).処分費
					
					If .処分費共通直接入力 = 0 Then
						
						.処分費額 = .直工内処分費 + .共仮内処分費
						' Sets the 3% base to the running direct-cost total, which already
						' includes the full disposal sum added above; the later tiers reuse this
						' value.
						.対象額 = mtTargetPriceGassan(nMit).直接工事費
						
						If .処分費額 > 0 Then
							' Example: 直工内 2,000,000 plus 共仮内 1,500,000 gives 3,500,000; with 対象額
							' 100,000,000 the limit is 3,000,000, so 処分費額 becomes 3,000,000.
							If .処分費額 >= .対象額 * 0.03 Then
								.処分費額 = GW_RoundDown(.対象額 * 0.03D, 0)
							Else
								.処分費額 = .直工内処分費 + .共仮内処分費
							End If
						End If
						
						' Applied after the 3% limit, so a computed amount cannot exceed
						' 30,000,000; a direct input is taken as given.
						If .処分費額 > 30000000 Then
							.処分費額 = 30000000
						End If
						
					Else
						
						.処分費額 = .処分費共通直接入力
						
					End If
					
				End With
				
				' Swaps the raw disposal sum included above for the limited amount; in the
				' example, both totals drop by 500,000.
				mtTargetPriceGassan(nMit).直接工事費 = mtTargetPriceGassan(nMit).直接工事費 - (m補正(nMit).処分費.直工内処分費 + m補正(nMit).処分費.共仮内処分費) + m補正(nMit).処分費.処分費額
				mtTargetPrice(nMit).直接工事費 = mtTargetPrice(nMit).直接工事費 - (m補正(nMit).処分費.直工内処分費 + m補正(nMit).処分費.共仮内処分費) + m補正(nMit).処分費.処分費額
				
				' The reduction: 500,000 in the example, and zero when neither limit applies.
				curHi = m補正(nMit).処分費.直工内処分費 + m補正(nMit).処分費.共仮内処分費 - m補正(nMit).処分費.処分費額
				
			Else
				
				With m補正(nMit).処分費
					
					' In this mode no disposal cost is kept; the whole sum is removed from both
					' totals and reported as curHi.
					.処分費額 = 0
					
					mtTargetPriceGassan(nMit).直接工事費 = mtTargetPriceGassan(nMit).直接工事費 - (.直工内処分費 + .共仮内処分費)
					mtTargetPrice(nMit).直接工事費 = mtTargetPrice(nMit).直接工事費 - (.直工内処分費 + .共仮内処分費)
					
					curHi = .直工内処分費 + .共仮内処分費
					
				End With
				
			End If
			
			' Saves only in eCalc and eAvg modes; the second call stores the unadjusted mtExpPrice
			' value, not the corrected target.
			Select Case meSumFlg
				Case MdlExpCalc.GEnumExpSumFlg.eCalc, MdlExpCalc.GEnumExpSumFlg.eAvg
					Call MdlExpCalc.SaveWorkDbExpHoseiAPrice(gclsDataExp, 80, 5, nMit, curHi)
					Call MdlExpCalc.SaveWorkDbExpHoseiAPrice(gclsDataExp, 80, 0, nMit, mtExpPrice(nMit).直接工事費)
				Case Else
			End Select
			
		End With
		
		'エラートラップ解除
		If Err.Number Then Err.Clear()
		
	End Sub
	
	''''--------------------------------------------------------------------------------
	''''    機能      : 現場管理費の処分費入力
	''''
	''''    返り値    : なし
	''''
	''''    機能説明  : 処分費入力を行う
	''''
	''''    備考      :
	''''--------------------------------------------------------------------------------
	
	Private Sub Get_処分費_現場管理費(ByVal nMit As Integer)
		
		'エラー時
		On Error Resume Next
		
		Dim curHi As Decimal
		
		With m補正(nMit).現場管理費
			
			' Same pattern for the net construction tier, with fewer correction items than the
			' direct tier.
			mtTargetPriceGassan(nMit).純工事費 = mtTargetPriceGassan(nMit).純工事費 + .支給品 + .補正額 + .機器単体費 + .工場製作原価 + .土壌調査等費 + .現場発生材 + .管材費
			mtTargetPrice(nMit).純工事費 = mtExpPrice(nMit).純工事費 + .支給品 + .補正額 + .機器単体費 + .工場製作原価 + .土壌調査等費 + .現場発生材 + .管材費
			
			If geExp <> GEnumExpCalcMode.eOkugai Then
				
				With m補正(nMit).処分費
					
					' 対象額 is not reassigned here, so the 3% limit uses the value last set by
					' Get_処分費_共通仮設費.
					If .処分費現場直接入力 = 0 Then
						
						.処分費額 = .直工内処分費 + .共仮内処分費
						
						If .処分費額 > 0 Then
							If .処分費額 >= .対象額 * 0.03 Then
								.処分費額 = GW_RoundDown(.対象額 * 0.03D, 0)
							End If
						End If
						
						If .処分費額 > 30000000 Then
							.処分費額 = 30000000
						End If
						
					Else
						
						.処分費額 = .処分費現場直接入力
						
					End If
					
				End With
				
				mtTargetPriceGassan(nMit).純工事費 = mtTargetPriceGassan(nMit).純工事費 - (m補正(nMit).処分費.直工内処分費 + m補正(nMit).処分費.共仮内処分費) + m補正(nMit).処分費.処分費額
				mtTargetPrice(nMit).純工事費 = mtTargetPrice(nMit).純工事費 - (m補正(nMit).処分費.直工内処分費 + m補正(nMit).処分費.共仮内処分費) + m補正(nMit).処分費.処分費額
				
				curHi = m補正(nMit).処分費.直工内処分費 + m補正(nMit).処分費.共仮内処分費 - m補正(nMit).処分費.処分費額
				
			Else
				
				With m補正(nMit).処分費
					
					.処分費額 = 0
					
					mtTargetPriceGassan(nMit).純工事費 = mtTargetPriceGassan(nMit).純工事費 - (.直工内処分費 + .共仮内処分費)
					mtTargetPrice(nMit).純工事費 = mtTargetPrice(nMit).純工事費 - (.直工内処分費 + .共仮内処分費)
					
					curHi = .直工内処分費 + .共仮内処分費
					
				End With
				
			End If
			
			Select Case meSumFlg
				Case MdlExpCalc.GEnumExpSumFlg.eCalc, MdlExpCalc.GEnumExpSumFlg.eAvg
					Call MdlExpCalc.SaveWorkDbExpHoseiAPrice(gclsDataExp, 81, 3, nMit, curHi)
					Call MdlExpCalc.SaveWorkDbExpHoseiAPrice(gclsDataExp, 81, 0, nMit, mtExpPrice(nMit).純工事費)
				Case Else
			End Select
			
		End With
		
		'エラートラップ解除
		If Err.Number Then Err.Clear()
		
	End Sub
	
	'''--------------------------------------------------------------------------------
	'''    機能      : 一般管理費の処分費入力
	'''
	'''    返り値    : なし
	'''
	'''    機能説明  : 処分費入力を行う
	'''
	'''    備考      :
	'''--------------------------------------------------------------------------------
	
	Private Sub Get_処分費_一般管理費(ByVal nMit As Integer)
		
		'エラー時
		On Error Resume Next
		
		Dim curHi As Decimal
		
        With m補正(nMit).一般管理費

            ' Same pattern for the construction-cost tier, with its own smaller set of correction
            ' items.
            mtTargetPriceGassan(nMit).工事原価 = mtTargetPriceGassan(nMit).工事原価 + .補正額 + .機器単体費 + .土壌調査等費 + .現場発生材
            mtTargetPrice(nMit).工事原価 = mtExpPrice(nMit).工事原価 + .補正額 + .機器単体費 + .土壌調査等費 + .現場発生材

            If geExp <> GEnumExpCalcMode.eOkugai Then

                With m補正(nMit).処分費

                    ' As in the net tier, the limit reads 対象額 as left by Get_処分費_共通仮設費.
                    If .処分費一般直接入力 = 0 Then

                        .処分費額 = .直工内処分費 + .共仮内処分費

                        If .処分費額 > 0 Then
                            If .処分費額 >= .対象額 * 0.03 Then
                                .処分費額 = GW_RoundDown(.対象額 * 0.03D, 0)
                            End If
                        End If


                        If .処分費額 > 30000000 Then
                            .処分費額 = 30000000
                        End If
                    Else

                        .処分費額 = .処分費一般直接入力

                    End If

                End With

                mtTargetPriceGassan(nMit).工事原価 = mtTargetPriceGassan(nMit).工事原価 - (m補正(nMit).処分費.直工内処分費 + m補正(nMit).処分費.共仮内処分費) + m補正(nMit).処分費.処分費額
                mtTargetPrice(nMit).工事原価 = mtTargetPrice(nMit).工事原価 - (m補正(nMit).処分費.直工内処分費 + m補正(nMit).処分費.共仮内処分費) + m補正(nMit).処分費.処分費額

                curHi = m補正(nMit).処分費.直工内処分費 + m補正(nMit).処分費.共仮内処分費 - m補正(nMit).処分費.処分費額
            Else
                ' Unlike the two earlier tiers, eOkugai mode here keeps the full disposal sum as
                ' 処分費額 and leaves both totals unchanged, so curHi is zero.
                With m補正(nMit).処分費

                    .処分費額 = .直工内処分費 + .共仮内処分費

                    mtTargetPriceGassan(nMit).工事原価 = mtTargetPriceGassan(nMit).工事原価
                    mtTargetPrice(nMit).工事原価 = mtTargetPrice(nMit).工事原価

                    curHi = 0

                End With
            End If
        End With
		
		' Sits outside the With block but still runs under On Error Resume Next, so a failed save
		' is skipped and its error cleared below.
		Select Case meSumFlg
			Case MdlExpCalc.GEnumExpSumFlg.eCalc, MdlExpCalc.GEnumExpSumFlg.eAvg
				Call MdlExpCalc.SaveWorkDbExpHoseiAPrice(gclsDataExp, 82, 2, nMit, curHi)
				Call MdlExpCalc.SaveWorkDbExpHoseiAPrice(gclsDataExp, 82, 0, nMit, mtExpPrice(nMit).工事原価)
			Case Else
		End Select
		
		'エラートラップ解除
		If Err.Number Then Err.Clear()
		
	End Sub
End Class
