' Declares the value-type records that hold the working data of one cost estimate, plus a small
' class that binds a C1FlexGrid. The records cover per-category rate details, percentages,
' individual correction amounts, disposal costs, price totals, combined (合算) totals and display
' and welfare-cost settings. Each record is a Structure, so assigning one copies every field,
' nested records included. Decimal fields start at zero, Booleans at False and Strings at Nothing.
Partial Friend Class ClassExpKokudo
	''' <summary>
	''' No explicit values are given, so eCurrent, eTemp and eEnd are 0, 1 and 2 in declaration
	''' order.
	''' </summary>
	Friend Enum genumExpData
		eCurrent
		eTemp
		eEnd
	End Enum

	'一般管理費計算用変数
	Private Structure TypeExpIppan
		Dim 基本率 As TypeExpDetail
		Dim 前払金 As TypeExpDetail
		Dim 契約保証 As TypeExpDetail
		''' <summary>
		''' 契約保証費別記 has no counterpart in TypeExpPerIppan, which stops at 契約保証.
		''' </summary>
		Dim 契約保証費別記 As TypeExpDetail
	End Structure

	'共通仮設費計算数変数
	Private Structure TypeExpKyoutu
		Dim 工種区分 As TypeExpDetail
		Dim 工事場所区分 As TypeExpDetail
		Dim 海上輸送 As TypeExpDetail
		Dim 維持補正 As TypeExpDetail
		Dim 大都市補正 As TypeExpDetail
		Dim 被災地労働 As TypeExpDetail
		Dim 市街地特別 As TypeExpDetail
		Dim 週休２日 As TypeExpDetail
		Dim ICT As TypeExpDetail
	End Structure

	'現場管理費計算数変数
	Private Structure TypeExpGenba
		Dim 工種区分 As TypeExpDetail
		Dim 工事場所区分 As TypeExpDetail
		Dim 時期補正 As TypeExpDetail
		Dim 砂防補正 As TypeExpDetail
		Dim 大都市補正 As TypeExpDetail
		Dim 被災地労働 As TypeExpDetail
		Dim 市街地特別 As TypeExpDetail
		Dim 週休２日 As TypeExpDetail
		Dim ICT As TypeExpDetail
		''' <summary>
		''' TypeExpPerGenba has a Decimal of the same name, as it does for every factor here.
		''' </summary>
		Dim 週休２日種別 As TypeExpDetail
	End Structure

	'機器間接費計算数変数
	Private Structure TypeExpKikiKansetu
		Dim 機器間接費 As TypeExpDetail
		Dim 技術者間接費 As TypeExpDetail
		Dim 機器管理費 As TypeExpDetail
		Dim 機器管理補正 As TypeExpDetail
	End Structure

	'その他計算数変数
	Private Structure TypeExpImageUp
		Dim 基本率 As TypeExpDetail
		Dim 工事場所区分 As TypeExpDetail
	End Structure

	'以下個別補正用

	Private Structure TypeExpHosei
		Dim 共通仮設費 As TypeExpHoseiKyoutu
		Dim 現場管理費 As TypeExpHoseiGenba
		Dim 一般管理費 As TypeExpHoseiIppan
		Dim 処分費 As TypeExpHoseiSyobun
	End Structure

	Private Structure TypeExpHoseiKyoutu
		Dim 支給品 As Decimal
		Dim 桁等購入 As Decimal
		Dim 事業損失防止費 As Decimal
		Dim 機器単体費 As Decimal
		Dim 工場製作原価 As Decimal
		Dim 土壌調査等費 As Decimal
		Dim 現場発生材 As Decimal
		Dim 管材費 As Decimal
		Dim 補正額 As Decimal
	End Structure

	Private Structure TypeExpHoseiGenba
		Dim 支給品 As Decimal
		Dim 機器単体費 As Decimal
		Dim 工場製作原価 As Decimal
		Dim 土壌調査等費 As Decimal
		Dim 現場発生材 As Decimal
		Dim 管材費 As Decimal
		Dim 補正額 As Decimal
	End Structure

	Private Structure TypeExpHoseiIppan
		Dim 機器単体費 As Decimal
		Dim 土壌調査等費 As Decimal
		Dim 現場発生材 As Decimal
		Dim 補正額 As Decimal
	End Structure

	Private Structure TypeExpHoseiSyobun
		Dim 直工内処分費 As Decimal
		Dim 共仮内処分費 As Decimal
		Dim 処分費額 As Decimal
		Dim 対象額 As Decimal
		Dim 処分費共通直接入力 As Decimal
		Dim 処分費現場直接入力 As Decimal
		Dim 処分費一般直接入力 As Decimal
	End Structure

	''' <summary>
	''' These are six unnamed Decimal slots. TypeKeihiData reuses this one shape for all five
	''' expense categories, so the meaning of each FieldN is set by whatever fills it.
	''' </summary>
	Private Structure TypeKeihiDataDetail
		Dim Field1 As Decimal
		Dim Field2 As Decimal
		Dim Field3 As Decimal
		Dim Field4 As Decimal
		Dim Field5 As Decimal
		Dim Field6 As Decimal
	End Structure

	Private Structure TypeKeihiData
		Dim 共通仮設費 As TypeKeihiDataDetail
		Dim ImageUp As TypeKeihiDataDetail
		Dim 現場管理費 As TypeKeihiDataDetail
		Dim 一般管理費 As TypeKeihiDataDetail
		Dim 機器管理費 As TypeKeihiDataDetail
	End Structure

	Private Structure TypeExpTumiage
		Dim 共通仮設費 As Decimal
		Dim 現場管理費 As Decimal
		Dim 一般管理費 As Decimal
	End Structure

	''' <summary>
	''' The first four members mirror the rate records TypeExpKyoutu, TypeExpGenba, TypeExpIppan and
	''' TypeExpImageUp, factor for factor, each adding a 全体率. 機器間接費 has its own field set instead.
	''' </summary>
	Private Structure TypeExpPer
		Dim 共通仮設費 As TypeExpPerKyoutu
		Dim 現場管理費 As TypeExpPerGenba
		Dim 一般管理費 As TypeExpPerIppan
		Dim ImageUp As TypeExpPerImageUp
		Dim 機器間接費 As TypeExpPerKikiKansetu
		Dim 法定福利費 As TypeExpPerFukuri
	End Structure

	Private Structure TypeExpPerKyoutu
		Dim 全体率 As Decimal
		Dim 工種区分 As Decimal
		Dim 工事場所区分 As Decimal
		Dim 海上輸送 As Decimal
		Dim 維持補正 As Decimal
		Dim 大都市補正 As Decimal
		Dim 被災地労働 As Decimal
		Dim 市街地特別 As Decimal
		Dim 週休２日 As Decimal
		Dim ICT As Decimal
	End Structure

	Private Structure TypeExpPerGenba
		Dim 全体率 As Decimal
		Dim 工種区分 As Decimal
		Dim 工事場所区分 As Decimal
		Dim 時期補正 As Decimal
		Dim 砂防補正 As Decimal
		Dim 大都市補正 As Decimal
		Dim 被災地労働 As Decimal
		Dim 市街地特別 As Decimal
		Dim 週休２日 As Decimal
		Dim ICT As Decimal
		Dim 週休２日種別 As Decimal
	End Structure

	Private Structure TypeExpPerIppan
		Dim 全体率 As Decimal
		Dim 基本率 As Decimal
		Dim 前払金 As Decimal
		Dim 契約保証 As Decimal
	End Structure

	Private Structure TypeExpPerImageUp
		Dim 全体率 As Decimal
		Dim 基本率 As Decimal
		Dim 工事場所区分 As Decimal
	End Structure

	Private Structure TypeExpPerKikiKansetu
		Dim 技術者間接費 As Decimal
		Dim 技術者間接費SI As Decimal
		Dim 機器管理費基本 As Decimal
		Dim 機器管理費全体 As Decimal
		Dim 機器管理補正 As Decimal
	End Structure

	Private Structure TypeExpPerFukuri
		Dim Price As Decimal
		Dim PriceOutline As Decimal
		Dim PriceMoto As Decimal
	End Structure

	Private Structure TypeExpPrice
		Dim 直接工事費 As Decimal
		Dim 共通仮設費 As Decimal
		Dim ImageUp As Decimal
		Dim 純工事費 As Decimal
		Dim 現場管理費 As Decimal
		Dim 機器間接費 As Decimal
		Dim 技術者間接費 As Decimal
		Dim 機器管理費 As Decimal
		Dim 工事原価 As Decimal
		Dim 一般管理費 As Decimal
		Dim 契約保証費 As Decimal
		Dim 法定福利費 As Decimal
		Dim 一般管理費調整 As Decimal
		Dim 一般管理費合算用調整前 As Decimal
		Dim 工事価格 As Decimal
		Dim 消費税 As Decimal
		Dim 工事費 As Decimal
	End Structure

	Private Structure TypeExpTargetPrice
		Dim 直接工事費 As Decimal
		Dim ImageUp As Decimal
		Dim 純工事費 As Decimal
		Dim 工事原価 As Decimal
		Dim 機器単体費 As Decimal
	End Structure

	''' <summary>
	''' Holds the 合算 flag with a subset of the TypeExpPrice amounts, without 法定福利費, 一般管理費合算用調整前, 消費税
	''' or 工事費.
	''' </summary>
	Private Structure TypeExpGassan
		Dim 合算 As Boolean
		Dim 直接工事費 As Decimal
		Dim 共通仮設費 As Decimal
		Dim ImageUp As Decimal
		Dim 純工事費 As Decimal
		Dim 現場管理費 As Decimal
		Dim 機器間接費 As Decimal
		Dim 技術者間接費 As Decimal
		Dim 機器管理費 As Decimal
		Dim 工事原価 As Decimal
		Dim 一般管理費 As Decimal
		Dim 契約保証費 As Decimal
		Dim 一般管理費調整 As Decimal
		Dim 工事価格 As Decimal
	End Structure

	Private Structure TypeMethodChangePrice
		''' <summary>
		''' Used defaults to False, so a newly declared record reads as not in use until it is set.
		''' </summary>
		Dim Used As Boolean

		Dim 金額 As Decimal
		Dim 工事価格 As Decimal

		Dim 調整方法  As MdlExpCalc.GEnumExpAutoCorrectAdjustMode
	End Structure

	Private Structure TypemDispDetail
		Dim Value As Boolean
		Dim Name1 As String
		Dim Name2 As String
	End Structure

	Private Structure TypeExpHouteiFukuri
		Dim Used As Boolean
		Dim Location As Integer
		Dim TotalRoumu As Integer
		Dim TextOutline1 As String
		Dim TextOutline2 As String
	End Structure

End Class

#Region " ClassHandleGrid "

Friend Class ClassHandleGrid
	Private WithEvents grid As C1.Win.C1FlexGrid.C1FlexGrid

	''' <summary>
	''' Stores the caller's grid in the WithEvents field, which moves any Handles-bound handlers of
	''' this class onto that control. It then opens and closes an edit. On Error Resume Next lets
	''' each step run even if an earlier one fails, such as with a Nothing gridTarget, and the error
	''' is cleared before returning, so callers never see a failure.
	''' </summary>
	Public Sub InitGrid(ByRef gridTarget As C1.Win.C1FlexGrid.C1FlexGrid)
		On Error Resume Next

		'初期化

		' (必要)グリッドコントロールを設定。
		grid = gridTarget
		'(必要)再描画を維持
		grid.StartEditing()
		' Ending the edit straight after starting it leaves the grid out of edit mode when
		' InitGrid returns.
		grid.FinishEditing(True)

		If Err.Number <> 0 Then
			Err.Clear()
		End If

	End Sub

	''' <summary>
	''' Until InitGrid runs, grid stays Nothing, so a new instance is bound to no control.
	''' </summary>
	Public Sub New()
		grid = Nothing
	End Sub
End Class

#End Region
