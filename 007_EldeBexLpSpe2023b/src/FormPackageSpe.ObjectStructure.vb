' Holds the per-element record for the special-spec input form, its element-kind enum, and a
' routine that counts favorite use of grid criteria. Init gives a record its defaults, several of
' which are neither zero nor empty. SaveCriFavoriteSpecial reads the shared mudObjects array
' (bounded by mnObjectCount) and msSpeCode. It takes the current row of the first element that has
' a favorite checkbox and adds one to that row's usage count in the FavoriteSpecial table through
' gclsDbSet.
Option Strict Off
Option Explicit On

Partial Public Class FormPackageSpe
	Inherits System.Windows.Forms.Form

	'--------- メンバー変数 ------------------------------------------------------------------

	'専用入力スペック情報構造体
	Private Structure mudObject
		Public sLabelText As String '要素名称

		'DBからの答え
		Public sAnswerText As String '現在の答え(イベントではAxisのplainテキストへセットするする形に変換されている)

		''' <summary>
		''' Init sets eComboBox as the default kind, not eNone.
		''' </summary>
		Public eKind As menumObjectKind 'オブジェクト種類
		Public objLabel As System.Windows.Forms.Label 'オブジェクト要素名称ラベル
		Public objSelf As Object 'オブジェクトそのものへの参照
		Public objCheckCri As System.Windows.Forms.CheckBox

		'開発前の名残 2014/07/10 流用元からコピー
		'hosei用単位ラベル。他の単位(kgf/m2やkgf/cm2等)も考慮して敢えて追加作成しない。使用する場合は欄外に標準SPECの合成単位(^)で表示
		Public objLabelUnit As System.Windows.Forms.Label 'hosei用単位ラベル

		Public objCheckFavotite As System.Windows.Forms.CheckBox '2014/02/04追加 objectに項目登録解除ボタンを追加(お気に入りボタンに変更)

		''' <summary>
		''' Init uses -1 as the unset value.
		''' </summary>
		Public nLinkParent As Integer '+2 2014/03/31 新設　リンク親要素index

		Public sCriList As String '要素内容がeCriGrid2,eCriGridHoseiで有る場合のCriList定義,未設定で0リストとなる(要素内容が様々な場合が存在する)
		''' <summary>
		''' Init defaults this to 5 rows.
		''' </summary>
		Public nCriRows As Integer 'gridType: eCriGrid2の場合のグリッド行数

		'要素内容がeCriGrid2,eCriGridHoseiで有る場合のCriList定義
		Public bCriShowCheckAdd As Boolean '+4 2014/06/26 追加 新設　CriListにappend, CriAddからのデータ参照,有り無しは但しの判定に使用するため、コンストラクタで設定
		Public bCriShowCheckAddValue As Boolean '+5 2014/06/26 追加 新設　CriList_CRIコードに対する返し値

		''' <summary>
		''' Init sets every column index below to -1 as its unset value.
		''' </summary>
		Public sCriListAnswerText As String '要素内容がeCriGrid2, eCriGridHoseiで有る場合のcriListを訪問する度に常に更新するanswerText
		Public nCriListAnswerTextCol As Integer '要素内容がeCriGrid2,eCriGridHoseiで有る場合の常に更新するanswerTextのcol

		'要素内容がeCriGrid2,eCriGridHoseiで有る場合の算出条件INPUT相当
		Public sCriListTargetCode As String '要素内容がeCriGridHoseiで有る場合の補正用対象(判定)用コード、初回sCriListTargetColが未設定sCriList定義にて取得
		Public nCriListTargetCodeCol As Integer '要素内容がeCriGridHoseiで有る場合の補正用対象(判定)用コードColumn

		Public nCriListAnswerStandCol As Integer '要素内容がeCriGrid2,eCriGridHoseiで有る場合の常に更新する単価情報(単に変更)、CriListで更新するanswerStandのcol
		Public nCriListNewStandardCodeCol As Integer '要素内容がeCriGrid2,eCriGridHoseiで有る場合の6列目には標準マスタ参照用コード,標準コードに該当データが無い場合、単価に新たなコードを登録(費用、施工パッケージ組込での判定にて追加)
		Public bCriListNotAddStand As Boolean '要素内容がeCriGrid2,eCriGridHoseiで有る場合のnewStandardCodeを登録するか否か(未設定時、デフォルトはFalse)

		'現在の要素に連動する値(標準分である事に注意してください)
		Public sTargetStandardCode As String
		Public sUnitText As String '2014/07/11 流用元からコピー

		'幅定義
		Public cWidth As Decimal

		'入力範囲チェック のみ
		Public bInputNumOnly As Boolean '+9
		''' <summary>
		''' Init's defaults are numbers only, a rounding of 4, and a range of 0 to 10000.
		''' </summary>
		Public nInputNumRound As Integer '+10
		Public nInputNumMin As Decimal '+11
		Public nInputNumMax As Decimal '+12

		'明細計算式

		Public sTargetStandFormula As String '現在の要素が使用されている場合の明細行の「単価種別」がZなら'''Z{標準単価計算式(1til)}'''式、Eなら'''{環境対策コンボリスト(3til)[変数1:今行のコンボINDEX(0til)]}'''式、Nなら直接入力nInputValueの値
		Public sTargetUnitFormula As String '現在の要素が使用されている場合の明細行の単位へのセット必要時(Nの時)、若しくはsTargetStandardPriceFormulaが有る(Z以外の単価種別コード)場合に要素から取得した単位をセットしたい場合

		Public sTargetPriceFormula As String '明細行の単価へセットを必要とする場合
		Public sTargetOutlineFormula As String '明細行の摘要へセットを必要とする場合

		'標準DB計算式
		Public sTargetStandardPriceFormula As String '標準の単価情報に存在する単価項目があるか、CriListに存在する単価項目があるかの場合の単価変数定義
		Public sTargetNewStandardCode As String '標準の単価情報に単価が存在しない場合、CmdEntの時点でCriList行のクライテリアコードと、objectのsAnswerTextを元に動的(同形式かつ1つ)に発行するnewStandardCode,CriListの6列目、そこにある標準マスタでは使用されない遊びを利用している
		Public sAddStandWord As String '追加語句

		'内部使用 補正要素が標準に無い場合
		Public nTargetCriJ As Integer '基本情報要素の場合0から。ただし再入力時の追加用file(ny***.sfx)の場合は99.9999

		''' <summary>
		''' [属性]初期化
		''' </summary>
		''' <remarks></remarks>
		Friend Sub Init()
			' Sets every field to its default. A new structure would leave bCriShowCheckAddValue
			' False, bInputNumOnly False and nInputNumMax 0, so Init must run before the record is
			' used.
			sLabelText = ""
			sAnswerText = ""
			eKind = menumObjectKind.eComboBox
			objLabel = Nothing
			objSelf = Nothing
			objCheckCri = Nothing
			objLabelUnit = Nothing
			objCheckFavotite = Nothing
			nLinkParent = -1 '+2/2014/03/31
			sCriList = ""
			nCriRows = 5
			bCriShowCheckAdd = False '+4/2014/06/26
			bCriShowCheckAddValue = True '+5/2014/06/26
			sCriListAnswerText = ""
			nCriListAnswerTextCol = -1
			sCriListTargetCode = ""
			nCriListTargetCodeCol = -1
			nCriListAnswerStandCol = -1
			nCriListNewStandardCodeCol = -1
			bCriListNotAddStand = False '+7
			sTargetStandardCode = ""
			sUnitText = ""
			cWidth = 0
			bInputNumOnly = True '+9
			nInputNumRound = 4 '+10
			nInputNumMin = 0 '+11
			nInputNumMax = 10000 '+12
			sTargetStandFormula = ""
			sTargetUnitFormula = ""
			sTargetPriceFormula = ""
			sTargetOutlineFormula = ""
			sTargetStandardPriceFormula = ""
			sTargetNewStandardCode = ""
			sAddStandWord = ""
			nTargetCriJ = 0
		End Sub
	End Structure

	'専用入力スペック情報要素種類用Enum
	Private Enum menumObjectKind
		eNone
		eComboBox
		eOptionButton
		eInputBox
		eCriGrid 'Enumの表現力が不足しているため'2014/04/09
		eCriGrid2 'Enumの表現力が不足しているため'2014/04/09
		eCriGridHosei 'Enumの表現力が不足しているため'2014/04/09
		eLabel 'Enumの表現力が不足しているため'2014/04/09
		eLabelHelp 'Enumの表現力が不足しているため'2014/04/09
		''' <summary>
		''' These aliases share values with earlier members: eSelectBox is 1 like eComboBox, eGrid
		''' is 4 like eCriGrid, and eDataGrid is 5 like eCriGrid2. A comparison cannot tell them
		''' apart.
		''' </summary>
		eSelectBox = eComboBox
		eGrid = eCriGrid
		eDataGrid = eCriGrid2

		'2014(取消) 流用元からコピー
		ePropCriCode = 25
		ePropCriName
		ePropCriStand
		ePropCriUnit
		ePropCriPrice
	End Enum

	'--------- 変数定義 ----------------------------------------------------------------------

	Private Sub SaveCriFavoriteSpecial()
		' Any runtime error, from the grid conversion or from the database, skips that statement
		' and carries on.
		On Error Resume Next

		Dim j As Integer
		Dim bClear As Boolean
		Dim grid As C1.Win.C1FlexGrid.C1FlexGrid

		' Finds the first element with a favorite checkbox. If there is none, j ends equal to
		' mnObjectCount and the routine exits.
		For j = 0 To mnObjectCount - 1
			If mudObjects(j).objCheckFavotite IsNot Nothing Then
				Exit For
			End If
		Next
		If j >= mnObjectCount Then Exit Sub

		bClear = True
		' Option Strict Off lets the Object reference convert to the grid type at run time.
		grid = mudObjects(j).objSelf
		' Only a data row below the fixed rows can qualify, and rows whose INDEX is 9998 or 9999
		' are excluded.
		If grid.Row >= grid.Rows.Fixed Then
			Dim key As String
			key = ThatsNull(grid(grid.Row, "INDEX"))
			If key = "9998" OrElse key = "9999" Then
				bClear = False
			End If
		Else
			bClear = False
		End If
		If bClear Then
			' Bit 2 of EDIT blocks the count. For example, EDIT 3 gives 3 And 2 = 2, so nothing is
			' saved, while EDIT 1 gives 0, so the count is saved. An empty value falls back to 0.
			If (ThatsNullInt(grid(grid.Row, "EDIT"), 0) And 2) = 2 Then
				bClear = False
			End If
		End If
		If bClear Then
			Dim key As String
			key = ThatsNull(grid(grid.Row, "CODE"))
			' Only codes that begin with one of these three prefixes are counted.
			If key.StartsWith("1103") OrElse key.StartsWith("0303") OrElse key.StartsWith("9840") Then
				Dim nSpeCode As Integer
				Dim nCount As Integer
				' Drops the first character of msSpeCode and parses the rest as the integer key.
				nSpeCode = ThatsNullInt(msSpeCode.Substring(1), 0)
				' Single quotes are doubled so the code stays inside the SQL string literal.
				nCount = gclsDbSet.ExecuteScalarInteger("SELECT UsedCount FROM FavoriteSpecial WHERE SpecialCode=" & nSpeCode.ToString() & " AND CriCode='" & key.Replace("'", "''") & "'")
				' A result of 0 means no row was found, so a new row starts at 1.
				If nCount = 0 Then
					gclsDbSet.Execute("INSERT INTO FavoriteSpecial(SpecialCode,CriCode,UsedCount) VALUES(" & nSpeCode.ToString() & ",'" & key.Replace("'", "''") & "',1)")
				Else
					' The cap keeps the stored count at 10000 or below. For example, 12000 is
					' clamped to 9999 and written as 10000.
					If nCount > 9999 Then nCount = 9999
					gclsDbSet.Execute("UPDATE FavoriteSpecial SET UsedCount=" & (nCount + 1).ToString() & " WHERE SpecialCode=" & nSpeCode.ToString() & " AND CriCode='" & key.Replace("'", "''") & "'")
				End If
			End If
		End If

		' Leaves Err cleared so callers that inspect Err see no leftover error.
		If Err.Number Then Err.Clear()
	End Sub

End Class
