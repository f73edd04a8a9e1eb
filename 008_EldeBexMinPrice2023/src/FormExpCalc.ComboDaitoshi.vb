' Event handlers and helpers for the expense calculation form fill and enable ComboHoseiHoliday
' and ComboDaitoshi from Expenses rows chosen by meExpTemp and fixed Mdl codes, and show each
' row's 経費ToolTip in TextToolTip. A selection change is compared with the stored
' mnComboHoseiHolidayTypeIndex or mnComboDaitoshiIndex, and only a real change enables
' ButtonRenewal and records the new index. SetComboDaitoshiData rebuilds the 大都市 list while
' keeping the previous choice, and SetComboDaitoshiEnabled decides from the GridKousyu and
' GridBasyo rows whether that combo may be used. ButtonKeiyaku packs two guarantee settings into
' one integer for a dialog and unpacks its result. Each procedure runs under On Error Resume Next,
' so a failing statement is skipped and the error is cleared at the end instead of reaching the
' caller.
Imports C1.Win.C1FlexGrid
Partial Friend Class FormExpCalc
	Inherits System.Windows.Forms.Form
	
	Private Sub ComboHoseiHolidayType_SelectedIndexChanged(eventSender As System.Object, eventArgs As System.EventArgs) Handles ComboHoseiHolidayType.SelectedIndexChanged

		On Error Resume Next

		'変更が無いか？
		If mnComboHoseiHolidayTypeIndex = ComboHoseiHolidayType.SelectedIndex Then Exit Sub
		
		'作業期間テキスト有効
		If ThatsNull(ComboHoseiHoliday.Tag) = "1" Then
			'コンボボックスをクリア
			ComboHoseiHoliday.Items.Clear()
			
			'経費項目コンボボックスに追加
			Dim strSQL As String
            ' ItemData 0 or 1 loads the Mdl 46 rows and any other value loads the Mdl 1105 rows,
            ' so switching between 0 and 1 yields the same list.
            Select Case (CType(ComboHoseiHolidayType.Items(ComboHoseiHolidayType.SelectedIndex), ClassComboBoxItem)).ItemData
                Case 0, 1
                    strSQL = "SELECT 経費ToolTip,Sml FROM Expenses WHERE [Big]=" & meExpTemp & " AND [Mdl]=46 AND [Sml]>0 ORDER BY [ID] ;"
                Case Else
                    strSQL = "SELECT 経費ToolTip,Sml FROM Expenses WHERE [Big]=" & meExpTemp & " AND [Mdl]=1105 AND [Sml]>0 ORDER BY [ID] ;"
            End Select

            'コンボボックスに項目を入れる
            Dim objTable As DataTable = gclsDbExp.DataTable(strSQL)
			' Each row becomes one item showing 経費ToolTip with Sml as ItemData, in ID order.
			For i As Integer = 0 To (objTable.Rows.Count - 1)
				With ComboHoseiHoliday
					.Items.Add(New ClassComboBoxItem(ThatsNull(objTable.Rows(i).Item("経費ToolTip")), ThatsNullInt(objTable.Rows(i).Item("Sml"))))
				End With
			Next 
			
			'コンボボックス選択初期化
			If ComboHoseiHoliday.Items.Count > 0 Then
				' Setting SelectedIndex raises ComboHoseiHoliday's SelectedIndexChanged, so the
				' first item's handlers run during the refill.
				ComboHoseiHoliday.SelectedIndex = 0
			End If
		End If
		
		'区分変更により再集計要求有効
		ButtonRenewal.Enabled = True
		
		'変更後の選択項目を記録する
		mnComboHoseiHolidayTypeIndex = ComboHoseiHolidayType.SelectedIndex
		
		' Err.Number is nonzero only if some statement above failed and was skipped.
		If Err.Number Then
			
			Err.Clear()
		End If
	End Sub
	
    ''' <summary>
    ''' The tooltip text comes from the single Mdl 1101 row with Sml -1, whatever item is selected.
    ''' </summary>
    Private Sub ComboHoseiHolidayType_Enter(eventSender As System.Object, eventArgs As System.EventArgs) Handles ComboHoseiHolidayType.Enter

		On Error Resume Next
		
		'経費ToolTipを表示する
		TextToolTip.Text = gclsDbExp.ExecuteScalarString("SELECT [経費ToolTip] FROM Expenses WHERE [Big] = " & meExpTemp & " And [Mdl] = 1101 And [Sml] = -1;")
		
		If Err.Number Then
			
			Err.Clear()
		End If
	End Sub
	
	'2012 契約保証(C)設定
	Private Sub ButtonKeiyaku_Click(eventSender As System.Object, eventArgs As System.EventArgs) Handles ButtonKeiyaku.Click

		On Error Resume Next
		
		' One integer carries both settings: -10 when mbHosyoSeparateLine is set, plus
		' mbHosyoRoundPos; for example the flag set with position 2 gives -8.
		Dim tagData As Integer
		Using fset = New DialogExpSettingKeiyaku()
			If mbHosyoSeparateLine Then
				tagData = -&HA
			End If
			tagData += mbHosyoRoundPos

			fset.OtherDataInt = tagData
			fset.ShowDialog(Me)
			' DialogResult is read after ShowDialog returns; the Using block disposes the dialog
			' afterwards.
			If fset.DialogResult = System.Windows.Forms.DialogResult.OK Then
				tagData = fset.Result
				' Any result of -10 or below sets the flag, and VB Mod keeps the dividend's sign,
				' so a result of -13 gives flag True and position -3, while 4 gives flag False and
				' position 4.
				mbHosyoSeparateLine = -&HA >= tagData
				mbHosyoRoundPos = tagData Mod 10
			End If
		End Using

		If Err.Number Then

			Err.Clear()
		End If
	End Sub


	Private Sub ComboDaitoshi_SelectedIndexChanged(eventSender As Object, eventArgs As EventArgs) Handles ComboDaitoshi.SelectedIndexChanged

		On Error Resume Next

		' The tooltip refresh comes before the unchanged-index exit, so it also runs when the same
		' index is reported again.
		If ComboDaitoshi.SelectedIndex > -1 Then
			Dim itemdata = CType(ComboDaitoshi.Items(ComboDaitoshi.SelectedIndex), ClassComboBoxItem).ItemData

			'経費ToolTipを表示する
			TextToolTip.Text = gclsDbExp.ExecuteScalarString("SELECT [経費ToolTip] FROM Expenses WHERE [Big] = " & meExpTemp & " And [Mdl] = 27 And [Sml] = " & itemdata.ToString() & ";")
			' Falls back to the generic Mdl 27 row with Sml -1 when the selected value has no text
			' of its own.
			If TextToolTip.Text = "" Then TextToolTip.Text = gclsDbExp.ExecuteScalarString("SELECT [経費ToolTip] FROM Expenses WHERE [Big] = " & meExpTemp & " And [Mdl] = 27 And [Sml] = -1;")
		End If

		' Only a different index marks the totals stale, so reselecting the same item leaves
		' ButtonRenewal as it is.
		If mnComboDaitoshiIndex = ComboDaitoshi.SelectedIndex Then Exit Sub

		'区分変更により再集計要求有効
		ButtonRenewal.Enabled = True

		'変更後の選択項目を記録する
		mnComboDaitoshiIndex = ComboDaitoshi.SelectedIndex

		If Err.Number Then

			Err.Clear()
		End If
	End Sub

	''' <summary>
	''' Same lookup as the selection handler, so entering the control shows the current item's
	''' tooltip.
	''' </summary>
	Private Sub ComboDaitoshi_Enter(eventSender As Object, eventArgs As EventArgs) Handles ComboDaitoshi.Enter

		On Error Resume Next

		If ComboDaitoshi.SelectedIndex > -1 Then
			Dim itemdata = CType(ComboDaitoshi.Items(ComboDaitoshi.SelectedIndex), ClassComboBoxItem).ItemData

			'経費ToolTipを表示する
			TextToolTip.Text = gclsDbExp.ExecuteScalarString("SELECT [経費ToolTip] FROM Expenses WHERE [Big] = " & meExpTemp & " And [Mdl] = 27 And [Sml] = " & itemdata.ToString() & ";")
			If TextToolTip.Text = "" Then TextToolTip.Text = gclsDbExp.ExecuteScalarString("SELECT [経費ToolTip] FROM Expenses WHERE [Big] = " & meExpTemp & " And [Mdl] = 27 And [Sml] = -1;")
		End If

		If Err.Number Then

			Err.Clear()
		End If
	End Sub
	'大都市
	''' <summary>
	''' コンボボックスに大都市の項目
	''' </summary>
	''' <param name="nValue"></param>
	''' <remarks>nValue=mdlMe.GEnumMyoujoDaitoshi列挙型</remarks>
	Private Sub SetComboDaitoshiData(nValue As Integer)
		Dim strSQL As String
		Dim objTable As DataTable
		
		On Error Resume Next
		
		' A local variable keeps the selected ItemData before the list is cleared, so that value
		' can be reselected after the rebuild; -1 means nothing was selected.
		Dim mnComboDaitoshiPlaceType As Integer = -1
        If ComboDaitoshi.SelectedIndex > -1 Then
            mnComboDaitoshiPlaceType = CType(ComboDaitoshi.Items(ComboDaitoshi.SelectedIndex), ClassComboBoxItem).ItemData
        End If
		
		'コンボボックスをクリア
		ComboDaitoshi.Items.Clear()
		
		'経費項目コンボボックスに追加
		strSQL = "SELECT Mdl, 経費Name, 経費ToolTip, Sml FROM Expenses WHERE [Big] = " & meExpTemp & " And [Mdl] = 27 And [Sml] > -1 ORDER BY [ID] ;"
		objTable = gclsDbExp.DataTable(strSQL)

        If objTable IsNot Nothing AndAlso objTable.Rows.Count > 0 Then
            For i As Integer = 0 To (objTable.Rows.Count - 1)
                Dim value As Integer = ThatsNullInt(objTable.Rows(i).Item("Sml"))
                ' nValue is a bit mask: a row is kept when Sml is 0 or all its bits are in nValue.
                ' With nValue 6, Sml 2 is kept (6 And 2 = 2), while Sml 1 (6 And 1 = 0) and Sml 3
                ' (6 And 3 = 2) are dropped.
                If value = 0 OrElse (nValue And value) = value Then
                    Dim name As String = ThatsNull(objTable.Rows(i).Item("経費Name"))
                    ' Only the display text is renamed; ItemData still holds Sml.
                    If name = "あり" Then
                        name = "大都市"
                    ElseIf name = "なし" Then
                        name = "大都市以外"
                    End If
                    ComboDaitoshi.Items.Add(New ClassComboBoxItem(name, ThatsNullInt(objTable.Rows(i).Item("Sml"))))
                    ' Matching is by Sml value, not position, so the previous choice survives when
                    ' filtering shifts item positions.
                    If mnComboDaitoshiPlaceType > -1 And value = mnComboDaitoshiPlaceType Then
                        ComboDaitoshi.SelectedIndex = ComboDaitoshi.Items.Count - 1
                    End If
                End If
            Next
        End If

        'コンボボックス選択初期化
		If ComboDaitoshi.Items.Count > 0 AndAlso ComboDaitoshi.SelectedIndex = -1 Then
            ' Runs only when the previous value was absent or nothing was selected before the
            ' rebuild; index 0 is then forced if SelectComboIndex left no selection.
            SelectComboIndex(ComboDaitoshi, 0)

            If ComboDaitoshi.SelectedIndex = -1 Then
				ComboDaitoshi.SelectedIndex = 0
			End If
		End If
		
		If Err.Number Then
			
			Err.Clear()
		End If
	End Sub

	''' <summary>
	''' bDaitoshiEnabled starts False, so any path that does not set it leaves ComboDaitoshi
	''' disabled.
	''' </summary>
	Private Sub SetComboDaitoshiEnabled()
		Dim bDaitoshiEnabled As Boolean
		Dim nDaitoshiValue As Integer
		
		On Error Resume Next
		
        ' A Tag other than "1", or no GridKousyu row, keeps the combo disabled.
        If ThatsNull(ComboDaitoshi.Tag) = "1" Then
				
			If GridKousyu.Row > -1 Then
			
				'工種区分
				nDaitoshiValue = ThatsNullInt(GridKousyu.Item(GridKousyu.Row, "Sml"))
				Select Case meExpTemp
					Case mdlMe.GEnumExpCalcMode.eKokudo
						'国土交通省土木工事、営繕工事、機械設置工事
						Select Case nDaitoshiValue
							' With mnPlaceHoseiType 2017, GridBasyo Sml 1, 3 or 5 enables the
							' combo; otherwise only Sml 1 does. Example: Sml 3 enables it under
							' 2017 and disables it under any other type.
							Case 5, 7, 10, 11
								'直轄 国土交通省の「道路」機器の場所を見て判断する
								If GridBasyo.Row > -1 Then
	                                If mnPlaceHoseiType = 2017 Then
	                                    Select Case ThatsNullInt(GridBasyo.Item(GridBasyo.Row, "Sml"))
	                                        Case 1, 3, 5
	                                            '直轄 要素 = 大都市
	                                            bDaitoshiEnabled = True
	                                        Case Else
	                                            '直轄 要素 ≠ 1大都市
	                                            '補正なし
	                                            bDaitoshiEnabled = False
	                                    End Select
	                                Else
	                                    bDaitoshiEnabled = (ThatsNullInt(GridBasyo.Item(GridBasyo.Row, "Sml")) = 1)
	                                End If
	                            End If
							' Kinds 6, 8 and 9 set nothing, so the combo stays disabled for them.
							Case 6, 8, 9
							' Kinds 16 and 17 enable the combo only when mbDaitoshiAddGesui is set
							' and GridBasyo Sml is 1, 3 or 5; mnPlaceHoseiType is not checked
							' here.
							Case 16, 17
								If GridBasyo.Row > -1 Then
									If mbDaitoshiAddGesui Then
										Select Case ThatsNullInt(GridBasyo.Item(GridBasyo.Row, "Sml"))
											Case 1, 3, 5
												'直轄 要素 = 大都市
												bDaitoshiEnabled = True
											Case Else
												'直轄 要素 ≠ 1大都市
												'補正なし
												bDaitoshiEnabled = False
										End Select
									End If
								End If
						End Select
					
					' Kinds 8, 10 and 12 use the same place rule as kinds 5, 7, 10 and 11 in the
					' eKokudo branch; any other mode leaves the combo disabled.
					Case mdlMe.GEnumExpCalcMode.eRindou
						'林野庁区分「設置工事」
						Select Case nDaitoshiValue
							Case 8, 10, 12
								'林野庁区分「設置工事」機器の場所 で大都市補正の有無を決める
								If GridBasyo.Row > -1 Then
	                                If mnPlaceHoseiType = 2017 Then
	                                    Select Case ThatsNullInt(GridBasyo.Item(GridBasyo.Row, "Sml"))
	                                        Case 1, 3, 5
	                                            '直轄 要素 = 大都市
	                                            bDaitoshiEnabled = True
	                                        Case Else
	                                            '直轄 要素 ≠ 1大都市
	                                            '補正なし
	                                            bDaitoshiEnabled = False
	                                    End Select
	                                Else
	                                    bDaitoshiEnabled = (ThatsNullInt(GridBasyo.Item(GridBasyo.Row, "Sml")) = 1)
	                                End If
	                            End If
						End Select
				End Select
			End If

		End If

		ComboDaitoshi.Enabled = bDaitoshiEnabled
		
		If Err.Number Then
			
			Err.Clear()
		End If
	End Sub
	
	''' <summary>
	''' Array fields declared without bounds stay Nothing until each one is sized.
	''' </summary>
	Private Structure TypeKiki
		Dim lSetubiIndex As Integer
		Dim lKikiIndex As Integer

		Dim sCode() As String
		Dim sCodeSI() As String
		Dim cKikiHosei As Decimal
        Dim cQuantA() As Decimal
        Dim cQuantSIA() As Decimal
        Dim cQuantB() As Decimal
        Dim cQuantSIB() As Decimal
        Dim bInit As Boolean
    End Structure


    '季節労務補正
	Private Structure TypeSekouJiki
        ''' <summary>
        ''' Holds the period dates, day counts and correction rates and texts for the 季節労務補正
        ''' calculation as one value.
        ''' </summary>
        Dim cboTiiki_ItemData As Integer
        Dim cboHosei_ItemData As Integer
        Dim DTPic0 As Date
        Dim DTPic1 As Date
		Dim SummerDays As Integer
		Dim WorkDays As Integer
		Dim HoseiTitle As String
		Dim HoseiText As String
		Dim HoseiIndex As Integer
        Dim WinterHosei As Decimal
        Dim SummerHosei As Decimal
        Dim HoseiPer As Decimal
	End Structure


    'DBより取得した金額表示の対象
    Private Structure TypemValue
        ''' <summary>
        ''' Each field pairs a display target with its own names and integer value, through
        ''' TypemValue_Detail.
        ''' </summary>
        Dim 工種区分 As TypemValue_Detail
        Dim 工事場所 As TypemValue_Detail
        Dim 前払割合 As TypemValue_Detail
		Dim 契約保証 As TypemValue_Detail
		Dim ImageUp As TypemValue_Detail
		Dim 砂防補正 As TypemValue_Detail
		Dim 大都市補正 As TypemValue_Detail
		Dim 機器間接費 As TypemValue_Detail
        Dim 海上輸送 As TypemValue_Detail
        Dim 消費税 As TypemValue_Detail
        Dim 一般管理費率 As TypemValue_Detail
		Dim 維持補正 As TypemValue_Detail
        Dim 被災地労働 As TypemValue_Detail
        Dim 市街地特別 As TypemValue_Detail
        Dim 法定福利費 As TypemValue_Detail
        Dim GridAnything As TypemValue_Detail
		Dim 週休２日 As TypemValue_Detail
		Dim ICT As TypemValue_Detail
		Dim 週休２日種別 As TypemValue_Detail
		Dim CheckAnything1 As TypemValue_Detail
        Dim CheckAnything2 As TypemValue_Detail
    End Structure

    ''' <summary>
    ''' Three name strings and one integer value make up each entry of TypemValue.
    ''' </summary>
    Private Structure TypemValue_Detail
        Dim Name1 As String
        Dim Name2 As String
        Dim Name3 As String
        Dim Value As Integer
    End Structure

End Class
