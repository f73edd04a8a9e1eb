' Rebuilds the form's controls from saved state and re-evaluates them when their inputs change.
' SetHistory parses a separator-joined history string into the mcCtr condition/value table, the
' argument array and a few global flags, then pushes each record to its control through SetObject.
' SetBookAutoCalcCondition instead selects items by matching "title + item text" against a
' condition string. SetCtrProp recomputes one control property with ProcCalc and refreshes the
' control; RefreshRank calls it for properties that mention RANK or COEFFI when the harbor rank
' differs from the one stored in the history, and IsUsedRank reports whether any active entry
' mentions them. mnAlready, set by SetHistory, bounds the controls the last two scan.
Option Strict Off
Option Explicit On

Imports B011 = EldeBex.LpSpeProc.Bse011prt
Imports System.IO 'DirectoryNotFoundException,FileNotFoundException,Path
Imports ShtProperty = EldeBex.LpSpeInfo2023.ClassSheet.ShtProperty
Imports ShtSec = EldeBex.LpSpeInfo2023.ClassSheet.ShtProperty.SecInfoItem
Imports ShtSecItem = EldeBex.LpSpeInfo2023.ClassSheet.ShtProperty.SecInfoItem.SecItem
Imports doubleAutoCalcCriteria = EldeBex.LpSpeProc.doubleAutoCalcCriteria
Imports CommandButton = EldeBex.LpSpe2023b.LpCommandButton

Imports C1.Win.C1FlexGrid
Partial Friend Class FormSpe
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Works in three passes over the records: parse and type-convert, store into mcCtr and the
	''' globals, then apply to the controls. mbEventPass stays True from here until the end of the
	''' method.
	''' </summary>
	Private Sub SetHistory(ByRef sHistory As String)

		Dim asHistory() As String
		Dim nPKey() As Integer
		Dim nLen() As Integer
		Dim vProperty() As genmProperty
		Dim vValue() As Object
		Dim bCondition() As Boolean
		Dim nVals As Integer
		Dim i As Integer
		Dim j As Integer

		Dim bFirst As Boolean
		Dim ePrevProperty As genmProperty
		Dim vCol As Object '各コントロールの配列添字（MSHFlexGridの場合）
		Dim objCtrl As Object 'コントロール用オブジェクト
		Dim eCtr As genmControl

		gsProcName = "formSpe.SetHistory"
		gClsSpe.RaiseEventProgress(gsSpeCode, "履歴からコントロールをロード中...")

		mbEventPass = True

		'1個ずつに分ける
		asHistory = Split(sHistory, gsSep)

		' The five arrays run parallel, with one slot per history record.
		ReDim nPKey(UBound(asHistory))
		ReDim nLen(UBound(asHistory))
		ReDim bCondition(UBound(asHistory))
		ReDim vProperty(UBound(asHistory))
		ReDim vValue(UBound(asHistory))

		'0.前準備 Formの入力値へ代入
		For i = 0 To UBound(asHistory)
			' Fixed prefix layout: 3-char key, 3-char property, 1-char condition, 5-char index,
			' then the value. For example "001005100002abc" gives key 1, property 5, condition
			' True, index 2 and value "abc".
			nPKey(i) = CInt(Strings.Left(asHistory(i), 3))
			vProperty(i) = CInt(Mid(asHistory(i), 4, 3))
			bCondition(i) = CBool(Mid(asHistory(i), 7, 1))
			nLen(i) = CInt(Mid(asHistory(i), 8, 5)) '値の長さ99.3.9
			' The value is whatever follows the 12-character prefix (3+3+1+5), so it may be empty.
			vValue(i) = Strings.Right(asHistory(i), Len(asHistory(i)) - 3 - 3 - 1 - 5)
			Select Case vProperty(i)
				' Numeric properties become integers, with 0 as the default; flag properties
				' become Booleans; all others stay strings.
				Case genmProperty.eType, genmProperty.eNo, genmProperty.eListIndex, genmProperty.eValue, genmProperty.eMaxBytes, genmProperty.eLines '数字変換が必要なもの  99.1.30
					vValue(i) = ThatsNullInt(vValue(i), 0)
				Case genmProperty.eNumOnly, genmProperty.eVisible, genmProperty.eTitleBold, genmProperty.eEnabled, genmProperty.eLimit, genmProperty.eLocked
					vValue(i) = GetToBln(vValue(i))
				Case Else
					'何もしない
			End Select
		Next

		'お祓い（引数の設定 .Argv）
		nVals = 0
		' Negative keys carry form-level data rather than control entries. Keys -1 and -2 are read
		' but ignored.
		For i = 0 To UBound(asHistory)
			Select Case nPKey(i)
				Case -1
					'何もしない
				Case -2
					'何もしない
				Case -3 '継承元保存（99.01.29 gsParentCode）
					gsParentCode = CStr(vValue(i))
				Case -4 '引数の保存
					' Arguments fill mvArgv in the order their -4 records appear in the history.
					mvArgv(nVals) = vValue(i)
					nVals += 1
				Case -5 '一つでも引数を持ったテンプレートから呼ばれたフォーム
					gbMakeVals = CBool(vValue(i))
				Case -6 '構造条件に港湾深さを使っていたか（一つでも使っていたらおしまいまで True ）
					mbUsedHarborLevel = CBool(vValue(i)) '9.3.25
				Case Is >= 0
					' The 5-char field is used here as the element index within the control
					' property's entry list.
					mcCtr(nPKey(i), vProperty(i)).RealCondition(nLen(i)) = bCondition(i)
					mcCtr(nPKey(i), vProperty(i)).RealValue(nLen(i)) = vValue(i)
			End Select
		Next

		'あまり引数は初期化
		For i = nVals To UBound(mvArgv)
			' Clears slots not filled by this history so earlier arguments do not linger.
			mvArgv(i) = ""
		Next

		' Later scans (RefreshRank, IsUsedRank) treat every mcCtr row up to this bound as loaded.
		mnAlready = UBound(mcCtr)

		'1.Formへ反映   （Getは，今はThroughでおこなっている）
		'99.6.23
		For i = 0 To UBound(asHistory) 'リストが発生した際，最後に表示する項目を決定する
			' Only control records (key >= 0) reach the form.
			If nPKey(i) >= 0 Then
				If vProperty(i) = genmProperty.eType Then
					' eCtr keeps the type from the most recent eType record, so it applies to the
					' records that follow until the next eType record.
					eCtr = vValue(i)
					' A control type of 13 or above stops this pass entirely, so no later record
					' is applied to the form.
					If eCtr >= 13 Then
						Exit For
					End If
				End If

				objCtrl = GetCtrNo2Object(nPKey(i), vProperty(i)) '99.7.15 追加

				If Not objCtrl Is Nothing Then    '99.7.15 追加
					' Option-box items are rebuilt from the whole mcCtr item list on each eItem
					' record. Inactive entries are shown with their calculated text but disabled,
					' and ItemData holds the entry index.
					If eCtr = genmControl.eOptionBox And vProperty(i) = genmProperty.eItem Then
						objCtrl.Clear()
						For j = 0 To mcCtr(nPKey(i), genmProperty.eItem).Count
							If mcCtr(nPKey(i), genmProperty.eItem).RealCondition(j) Then
								objCtrl.AddItem(mcCtr(nPKey(i), genmProperty.eItem).RealValue(j))
							Else
								objCtrl.AddItem(ProcCalc(mcCtr(nPKey(i), genmProperty.eItem)(j)))
								objCtrl.ItemEnabled(j) = False
							End If
							objCtrl.ItemData(j) = j
						Next
					Else
						Select Case vProperty(i)
							Case genmProperty.eItem, genmProperty.eValue
								' bFirst is True only when the property differs from the previous
								' record's, so the first record of a run of eItem/eValue records
								' starts fresh. For other properties bFirst keeps its last value.
								If ePrevProperty = vProperty(i) Then
									bFirst = False
								Else
									bFirst = True
								End If
						End Select
						SetObject(nPKey(i), objCtrl, vProperty(i), nLen(i), bFirst, vValue(i), vCol)
					End If
				End If
			End If
			' Updated for every record, including negative keys, so any intervening record breaks
			' a run.
			ePrevProperty = vProperty(i)
		Next

		ResizeMe()

		' Kept so later calls such as RefreshRank can compare against the loaded history.
		gsHistory = sHistory

		mbEventPass = False
		gClsSpe.RaiseEventProgress(gsSpeCode, "")

	End Sub

	'書誌データのAutoCalcConditionを処理し，各コントロールに反映する（反映できない場合は gbBookAutoCalcError を立てる）
	'
	'引数: sAutoCalcCondition = データ一覧のAutoCalcCondition（見出し＋項目）
	Private Sub SetBookAutoCalcCondition(ByVal sAutoCalcCondition As String)

		Dim vTitle As Object
		Dim vCtr As Object
		Dim sTitle As String

		gsProcName = "formSpe.SetBookAutoCalcCondition"
		gClsSpe.RaiseEventProgress(gsSpeCode, "AutoCalcConditionからコントロールをロード中...")


		Dim j As Integer
		' When a control has no title label, sTitle stays empty and only the item text is
		' searched. An empty label text becomes "条件".
		For j = 0 To mcCtr.GetUpperBound(0)
			sTitle = ""
			vTitle = Me.GetCtrNo2Object(j, genmProperty.eTitle)
			If vTitle Is Nothing = False Then
				sTitle = ThatsNull(CType(vTitle, System.Windows.Forms.Label).Text)

				If sTitle = "" Then
					sTitle = "条件"
				End If
			End If

			vCtr = Me.GetCtrNo2Object(j, genmProperty.eValue)
			If vCtr Is Nothing = False Then
				Select Case mcCtr(j, genmProperty.eType)(0)
					Case genmControl.elabelCombo
						Dim elabelCombo As System.Windows.Forms.ComboBox = vCtr
						Dim ii As Integer
						For ii = 0 To elabelCombo.Items.Count - 1
							' Plain substring match, and the first item that matches wins: with
							' title "形式" and item "A", the text "形式AB" also matches.
							If sAutoCalcCondition.IndexOf(sTitle & (CType(elabelCombo.Items(ii), ClassComboBoxItem)).Name) > -1 Then
								elabelCombo.SelectedIndex = ii '1999.01.26追加
								ComboText_SelectedIndexChanged(elabelCombo, Nothing)
								Exit For
							End If
						Next
						' The loop leaves ii one past the last item only when nothing matched.
						If ii > elabelCombo.Items.Count - 1 Then
							gbBookAutoCalcError = True
							Exit Sub
						End If

					' Each failing case sets the flag and leaves at once, so later controls,
					' ResizeMe and the progress reset are skipped.
					Case genmControl.ELABELHIKISU 'elabelhikisu
						'処理なし
						gbBookAutoCalcError = True
						Exit Sub

					Case genmControl.eOptionBox
						Dim eOptionBox As userOptionBox = vCtr
						Dim jj As Integer
						For jj = 0 To eOptionBox.ListCount - 1
							If sAutoCalcCondition.IndexOf(sTitle & eOptionBox.ItemText(jj)) > -1 Then
								eOptionBox.ListIndex = jj '1999.01.26追加
								UserOpt_Click(eOptionBox, Nothing)
								Exit For
							End If
						Next

						If jj > eOptionBox.ListCount - 1 Then
							gbBookAutoCalcError = True
							Exit Sub
						End If

					Case genmControl.eFilebox
						'処理が複雑なため無視
						gbBookAutoCalcError = True
						Exit Sub

					Case genmControl.eCheck
						Dim jj_check As System.Windows.Forms.CheckBox = vCtr
						' An explicit negated form "title！text" leaves the box as it is. Without
						' this check it would fall into the error branch.
						If sAutoCalcCondition.IndexOf(sTitle & "！" & jj_check.Text) <= -1 Then
							If sAutoCalcCondition.IndexOf(sTitle & jj_check.Text) > -1 Then
								jj_check.Checked = True
								Check_CheckStateChanged(jj_check, Nothing)
							Else
								gbBookAutoCalcError = True
								Exit Sub
							End If
						End If

					Case genmControl.eDateText 'eDateText
						'処理が複雑なため無視
						gbBookAutoCalcError = True
						Exit Sub

					Case genmControl.eGrid    'グリッド 1999.01.12追加
						Dim jj_grid As C1FlexGrid = vCtr
						Dim jj As Integer
						For jj = 0 To jj_grid.Rows.Count - 1
							If sAutoCalcCondition.IndexOf(sTitle & ThatsNull(jj_grid(jj, "STAND"))) > -1 Then
								Dim oldRange As CellRange
								' The ranges are captured before and after the row move so the
								' handler receives the same arguments a user row change would
								' give.
								oldRange = jj_grid.GetCellRange(jj_grid.Row, jj_grid.Col)

								jj_grid.Row = jj
								Dim newRange As CellRange
								newRange = jj_grid.GetCellRange(jj_grid.Row, jj_grid.Col)
								GridCri_AfterRowColChange(jj_grid, New RangeEventArgs(oldRange, newRange))

								Exit For
							End If
						Next
						If jj > jj_grid.Rows.Count - 1 Then
							gbBookAutoCalcError = True
							Exit Sub
						End If

				End Select

			End If


		Next j

		ResizeMe()

		gClsSpe.RaiseEventProgress(gsSpeCode, "")

	End Sub

	''' <summary>
	''' Evaluates each entry from 0 through Count inclusive. Conditions come from FancyCondition and
	''' values from the entry expression, both through ProcCalc. Results are stored in
	''' RealCondition/RealValue, and only entries with a non-empty expression are written to the
	''' control.
	''' </summary>
	Private Sub SetCtrProp(ByRef nCtrNo As Integer, ByRef eProperty As genmProperty)

		Dim i As Integer
		Dim bCondition As Boolean
		Dim bHistory As Boolean
		Dim bSetCtr As Boolean
		Dim vValue As Object
		Dim vTrueVal As Object 'コントロールと一致する格納値
		Dim bFirst As Boolean

		Dim objCtrl As Object 'コントロール用オブジェクト

		gsProcName = "formSpe.SetCtrProp"
		If gbStaffMode Then
			gClsSpe.RaiseEventProgress(gsSpeCode, "コントロール" & nCtrNo & "の" & GetPropertyIdToName(eProperty) & "を設定中...")
		Else
			gClsSpe.RaiseEventProgress(gsSpeCode, "コントロール" & nCtrNo & "を設定中...")
		End If

		bFirst = True

		objCtrl = GetCtrNo2Object(nCtrNo, eProperty)  '99.7.15 追加  ★☆
		' Passed to SetObject for matching, and used as the fallback value when no condition
		' holds.
		vTrueVal = mcCtr(nCtrNo, eProperty).TrueValue

		'速度低下が心配だけど，ここで全ての条件を調べておき，リストの初期化に対処する  99.6.23
		For i = 0 To mcCtr(nCtrNo, eProperty).Count
			vValue = ProcCalc(mcCtr(nCtrNo, eProperty).FancyCondition(i))
			bCondition = GetToBln(vValue)
			' bHistory records whether any entry's condition was true.
			bHistory = bHistory Or bCondition
			mcCtr(nCtrNo, eProperty).RealCondition(i) = bCondition

			If bCondition Then
				vValue = ProcCalc(mcCtr(nCtrNo, eProperty)(i))
				''99.9.14　値を計算する
				''99.9.27　ただし，設定データ（iTRUE）が無い場合.(FANCY 99.11.4)は初期値AS iFIXの値を入れる
				If Not (Len(mcCtr(nCtrNo, eProperty)(i)) = 0 And Len(mcCtr(nCtrNo, eProperty).RealValue(i)) > 0) Then
					' Skipped when the expression is empty but a RealValue already exists, so an
					' initial value loaded earlier is kept.
					mcCtr(nCtrNo, eProperty).RealValue(i) = vValue
				End If
			End If

			If Len(mcCtr(nCtrNo, eProperty)(i)) > 0 Then
				If bCondition Then
					If Not objCtrl Is Nothing Then '99.7.15  あったら
						SetObject(nCtrNo, objCtrl, eProperty, i, bFirst, vValue, vTrueVal)
						bFirst = False
					End If
					bSetCtr = True
				Else
					If Not objCtrl Is Nothing Then '99.7.15  あったら
						' Inactive option-box items are still listed, greyed out, so item
						' positions follow entry indices.
						If TypeOf objCtrl Is userOptionBox And eProperty = genmProperty.eItem Then
							If bFirst Then objCtrl.Clear()
							objCtrl.AddItem(ProcCalc(mcCtr(nCtrNo, genmProperty.eItem)(i)))
							objCtrl.ItemEnabled(i) = False
							objCtrl.ItemData(i) = i
							bFirst = False
							bSetCtr = True
						End If
					End If
				End If
			End If
		Next i

		'99.9.13 追加（以下）
		If bHistory = False Then
			' With every condition false, entry 0 falls back to the stored TrueValue.
			mcCtr(nCtrNo, eProperty).RealValue(0) = vTrueVal
		End If
		If bSetCtr Then
			Select Case eProperty
				Case genmProperty.eItem 'userOptionBox *F でラジオボタンにする場合は必要
					If TypeOf objCtrl Is userOptionBox Then
						' Selects the first enabled option, i.e. the first item whose condition
						' held.
						For i = 0 To objCtrl.ListCount - 1
							If objCtrl.ItemEnabled(i) Then
								objCtrl.ListIndex = i 'iTRUEを最初に選択する
								Exit For
							End If
						Next
					ElseIf TypeOf objCtrl Is C1FlexGrid Then
						Dim grid As C1FlexGrid = objCtrl
						' For a grid, the cell in the first non-fixed row, column 0, is set to
						' True.
						grid(grid.Rows.Fixed, 0) = True
					Else
						If objCtrl.Items.Count > 0 Then objCtrl.SelectedIndex = 0
					End If

				Case genmProperty.eGridItem
					' Row 0 is used when the grid has only a header row; otherwise the first data
					' row is selected.
					objCtrl.Row = 0
					If objCtrl.Rows.Count > 1 Then objCtrl.Row = 1
				Case Else
					RefreshCtr(nCtrNo, eProperty)
			End Select

		End If

		gClsSpe.RaiseEventProgress(gsSpeCode, "")

	End Sub

	''' <summary>
	''' Does nothing unless the history has a -06 record and its stored rank is non-zero and differs
	''' from GetHarborLevel().
	''' </summary>
	Public Sub RefreshRank(ByRef sHistory As String)

		Dim i As Integer
		Dim j As Integer
		Dim sCondition As String
		Dim eProperty As genmProperty
		Dim bYest As Boolean
		Dim vVal As Object
		Dim nVal As Integer '港湾ランク

		gsProcName = "formSpe.M_RefreshRank"
		gClsSpe.RaiseEventProgress(gsSpeCode, "港湾ランクを更新中...")

		'一度も保存していないならば，港湾ランクは変化しない

		'履歴から変更前の港湾ランクを取得
		j = InStr(sHistory, gsSep & "-06")

		'変更前のランクを捜し，変わっていれば第２ステージ
		If j Then
			' Skips the separator and the 12-char prefix and reads one character. If j is 5 and
			' the separator is one character, the record starts at 6 and the rank digit is at 18.
			nVal = CInt(Mid(sHistory, j + 3 + 3 + 1 + 5 + 1, 1)) '港湾ランク
		End If

		If nVal Then
			If nVal <> GetHarborLevel() Then
				bYest = True
			End If
		End If

		If bYest Then

			'設定条件から，
			For j = 0 To mnAlready
				' Types 12 and 13 are skipped here, whereas IsUsedRank stops at the first such
				' control.
				If mcCtr(j, genmProperty.eType)(0) <> CStr(12) And mcCtr(j, genmProperty.eType)(0) <> CStr(13) Then '書誌データとグラフは除く 99.3.23

					For eProperty = genmProperty.eType To genmProperty.eCoeffi
						' Walks entries from the last down to 0, and bYest is reset for each
						' entry.
						For i = mcCtr(j, gePropertyOrder(eProperty)).Count To 0 Step -1
							bYest = False

							' A RANK or COEFFI condition whose re-evaluated result differs from
							' the stored RealCondition marks the property for recalculation.
							If (Not bYest) And InStr(mcCtr(j, gePropertyOrder(eProperty)).FancyCondition(i), "RANK") Then
								sCondition = mcCtr(j, gePropertyOrder(eProperty)).FancyCondition(i)
								vVal = ProcCalc(sCondition)
								mcCtr(j, gePropertyOrder(eProperty)).FancyCondition(i) = sCondition
								If Not vVal = mcCtr(j, gePropertyOrder(eProperty)).RealCondition(i) Then
									bYest = True
								End If
							End If

							If (Not bYest) And InStr(mcCtr(j, gePropertyOrder(eProperty)).FancyCondition(i), "COEFFI") Then
								sCondition = mcCtr(j, gePropertyOrder(eProperty)).FancyCondition(i)
								vVal = ProcCalc(sCondition)
								mcCtr(j, gePropertyOrder(eProperty)).FancyCondition(i) = sCondition
								If Not vVal = mcCtr(j, gePropertyOrder(eProperty)).RealCondition(i) Then
									bYest = True
								End If
							End If

							' An active entry whose value expression mentions RANK or COEFFI is
							' also recalculated, even when its condition is unchanged.
							If (Not bYest) And mcCtr(j, gePropertyOrder(eProperty)).RealCondition(i) Then
								If InStr(mcCtr(j, gePropertyOrder(eProperty))(i), "RANK") Then bYest = True
							End If

							If (Not bYest) And mcCtr(j, gePropertyOrder(eProperty)).RealCondition(i) Then
								If InStr(mcCtr(j, gePropertyOrder(eProperty))(i), "COEFFI") Then bYest = True
							End If

							If bYest Then
								' SetCtrProp recomputes every entry of the property, so one hit
								' per property is enough.
								SetCtrProp(j, gePropertyOrder(eProperty))
								Exit For
							End If

						Next i
					Next eProperty
				End If
			Next j

		End If

		gClsSpe.RaiseEventProgress(gsSpeCode, "")

	End Sub

	''' <summary>
	''' Returns True on the first active entry whose condition or value contains RANK or COEFFI, and
	''' the default False otherwise.
	''' </summary>
	Private Function IsUsedRank() As Boolean

		Dim i As Integer
		Dim j As Integer
		Dim eProperty As genmProperty

		For i = 0 To mnAlready
			' Exit For ends the whole scan at the first type-12 or type-13 control, so controls
			' after it are never checked.
			If mcCtr(i, genmProperty.eType)(0) = CStr(12) Or mcCtr(i, genmProperty.eType)(0) = CStr(13) Then Exit For

			For eProperty = genmProperty.eType To genmProperty.eCoeffi
				For j = 0 To mcCtr(i, gePropertyOrder(eProperty)).Count
					If mcCtr(i, gePropertyOrder(eProperty)).RealCondition(j) Then
						If InStr(mcCtr(i, gePropertyOrder(eProperty)).FancyCondition(j), "RANK") Then
							IsUsedRank = True
							Exit Function
						End If
						If InStr(mcCtr(i, gePropertyOrder(eProperty)).FancyCondition(j), "COEFFI") Then
							IsUsedRank = True
							Exit Function
						End If
						If InStr(mcCtr(i, gePropertyOrder(eProperty))(j), "RANK") Then
							IsUsedRank = True
							Exit Function
						End If
						If InStr(mcCtr(i, gePropertyOrder(eProperty))(j), "COEFFI") Then
							IsUsedRank = True
							Exit Function
						End If
					End If
				Next j
			Next eProperty
		Next i

	End Function
End Class
