' Runs a modal dialog that adds or edits one price record: an H.C. value, name, 規格, unit, ten
' prices and a memo in a grid, plus a user-settings tab and a basic-settings tab of combos,
' checkboxes, text boxes and flag labels. Callers reset the record with Clear, fill it through the
' properties, then call ShowAdd or ShowEdit. The Load handler builds the tab controls from Environ
' table rows, lays out the grid and decodes the stored user and basic code strings into the
' controls. On OK the input is validated, the grid is copied back into msText and msMemo, and the
' controls are re-encoded into code strings; Cancel tells the caller whether that happened. Grid
' cells painted with the shaded style cannot be edited, and the grid handlers move the cursor past
' them.
Imports EldeBex.CriMaster2023.mdlMain
Imports EldeBex.CriMaster2023.mdlProc
Imports EldeBex.CriMaster2023.mdlGrid
Imports System.Text

Friend Class dlgEditWood

	''' <summary>
	''' Private numbering of the kind. genumCriKind gives callers the same numbers, so a
	''' genumCriKind value passed as an Integer to CriKind casts back to the matching member.
	''' </summary>
	Private Enum menumCriKind
		eNormal = 1
		eKensetu = 4
	End Enum
	Friend Enum genumCriKind
		eWoodBig = menumCriKind.eNormal
		eSizaiKensetu = menumCriKind.eKensetu
	End Enum

	Private meCriKind As menumCriKind

	''' <summary>
	''' Flower season names (8) and flower colour names (10), filled by InitializeBasic from Environ
	''' IDs 1601 and 1701 upward. Index k names the flag at position k + 1 of the matching label's
	''' Tag string.
	''' </summary>
	Private msFlowerSeason(7) As String
	Private msFlowerColor(9) As String

	Private msCode As String
	''' <summary>
	''' Index 0 is the H.C. text, 1 the name, 2 the 規格, 3 the unit, and 4 to 13 the ten prices.
	''' InitGrid shows these values and cmdOK_Click writes them back.
	''' </summary>
	Private msText(14) As String
	''' <summary>
	''' Encoded state of the user tab and the basic tab; see GetUserCode and GetBasicCode for the
	''' layouts.
	''' </summary>
	Private msUserCode As String
	Private msBasicCode As String
	Private msMemo As String
	''' <summary>
	''' True when the dialog ends through Cancel or a title-bar close; cmdOK_Click sets it back to
	''' False.
	''' </summary>
	Private mbCancel As Boolean
	''' <summary>
	''' 1 for add, 2 for edit; only the Load handler reads it, to choose the window title.
	''' </summary>
	Private mnStyle As Integer

	'グリッドの背景色（網かけ状態）
	Private mlColorButtonShadow As Integer

	''' <summary>
	''' mnStyle must be set before ShowDialog because Load reads it. Values set through the
	''' properties beforehand are what Load puts into the grid and the tabs.
	''' </summary>
	Friend Sub ShowAdd()
		On Error Resume Next

		mnStyle = 1

		Call ShowDialog()

		If Err.Number <> 0 Then
			Err.Clear()
		End If
	End Sub

	Friend Sub ShowEdit()
		On Error Resume Next

		mnStyle = 2

		Call ShowDialog()

		If Err.Number <> 0 Then
			Err.Clear()
		End If
	End Sub

	''' <summary>
	''' Held and returned unchanged; the dialog never shows or alters it.
	''' </summary>
	Friend Property Code() As String
		Get
			On Error Resume Next

			Code = msCode

			If Err.Number <> 0 Then
				Err.Clear()
			End If
		End Get
		Set(ByVal Value As String)
			On Error Resume Next

			msCode = Value

			If Err.Number <> 0 Then
				Err.Clear()
			End If
		End Set
	End Property

	''' <summary>
	''' msText(0) keeps the word form that the grid shows and edits. The setter converts the number
	''' with GetPlantHCNum2Word, and the getter strips CR/LF and tabs and converts back to a number.
	''' </summary>
	Friend Property HC() As String
		Get
			On Error Resume Next

			HC = mdlProc.GetPlantHCWord2Num(EraseNoNeedWord(msText(0)))

			If Err.Number <> 0 Then
				Err.Clear()
			End If
		End Get
		Set(ByVal value As String)
			On Error Resume Next

			msText(0) = mdlProc.GetPlantHCNum2Word(value)

			If Err.Number <> 0 Then
				Err.Clear()
			End If
		End Set
	End Property

	Friend Property cName() As String
		Get
			On Error Resume Next

			cName = EraseNoNeedWord(msText(1))

			If Err.Number <> 0 Then
				Err.Clear()
			End If
		End Get
		Set(ByVal Value As String)
			On Error Resume Next

			msText(1) = Value

			If Err.Number <> 0 Then
				Err.Clear()
			End If
		End Set
	End Property

	Friend Property cStand() As String
		Get
			On Error Resume Next

			cStand = EraseNoNeedWord(msText(2))

			If Err.Number <> 0 Then
				Err.Clear()
			End If
		End Get
		Set(ByVal Value As String)
			On Error Resume Next

			msText(2) = Value

			If Err.Number <> 0 Then
				Err.Clear()
			End If
		End Set
	End Property

	Friend Property cUnit() As String
		Get
			On Error Resume Next

			cUnit = EraseNoNeedWord(msText(3))

			If Err.Number <> 0 Then
				Err.Clear()
			End If
		End Get
		Set(ByVal Value As String)
			On Error Resume Next

			msText(3) = Value

			If Err.Number <> 0 Then
				Err.Clear()
			End If
		End Set
	End Property

	''' <summary>
	''' Default property. Index 0 to 9 maps onto msText(4) to msText(13). An out-of-range Index
	''' raises an error that is swallowed, so Get returns Nothing and Set changes nothing.
	''' </summary>
	Default Friend Property Price(ByVal Index As Integer) As String
		Get
			On Error Resume Next

			Price = EraseNoNeedWord(msText(Index + 4))

			If Err.Number <> 0 Then
				Err.Clear()
			End If
		End Get
		Set(ByVal Value As String)
			On Error Resume Next

			msText(Index + 4) = Value

			If Err.Number <> 0 Then
				Err.Clear()
			End If
		End Set
	End Property

	Friend Property UserCode() As String
		Get
			On Error Resume Next

			UserCode = msUserCode

			If Err.Number <> 0 Then
				Err.Clear()
			End If
		End Get
		Set(ByVal Value As String)
			On Error Resume Next

			msUserCode = Value

			If Err.Number <> 0 Then
				Err.Clear()
			End If
		End Set
	End Property

	Friend Property BasicCode() As String
		Get
			On Error Resume Next

			BasicCode = msBasicCode

			If Err.Number <> 0 Then
				Err.Clear()
			End If
		End Get
		Set(ByVal Value As String)
			On Error Resume Next

			msBasicCode = Value

			If Err.Number <> 0 Then
				Err.Clear()
			End If
		End Set
	End Property

	''' <summary>
	''' The integer is cast to the enum without a range check, so values other than 1 and 4 are
	''' stored as given.
	''' </summary>
	Friend WriteOnly Property CriKind() As Integer
		Set(ByVal value As Integer)
			On Error Resume Next

			meCriKind = CType(value, menumCriKind)

			If Err.Number <> 0 Then
				Err.Clear()
			End If
		End Set
	End Property

	Friend Property Memo() As String
		Get
			On Error Resume Next

			Memo = EraseNoNeedWord(msMemo)

			If Err.Number <> 0 Then
				Err.Clear()
			End If
		End Get
		Set(ByVal Value As String)
			On Error Resume Next

			msMemo = Value

			If Err.Number <> 0 Then
				Err.Clear()
			End If
		End Set
	End Property

	Friend ReadOnly Property Cancel() As Boolean
		Get
			On Error Resume Next

			Cancel = mbCancel

			If Err.Number <> 0 Then
				Err.Clear()
			End If
		End Get
	End Property

	''' <summary>
	''' Text fields become empty and prices become "0". The user code becomes ten zeros, which
	''' LoadUser decodes to unchecked boxes and first combo items. The five-zero basic code is
	''' shorter than the 50 characters LoadBasic needs, so the basic tab keeps its initial state.
	''' </summary>
	Friend Sub Clear()
		On Error Resume Next
		Dim i As Integer

		msCode = ""
		msText(0) = ""
		msText(1) = ""
		msText(2) = ""
		msText(3) = ""
		For i = 4 To 13
			msText(i) = "0"
		Next
		msUserCode = New String("0"c, 10)
		msBasicCode = New String("0"c, 5)
		msMemo = ""
		mbCancel = False

		If Err.Number <> 0 Then
			Err.Clear()
		End If
	End Sub

	''' <summary>
	''' Order matters here: the combo slots are filled, then names come from Environ, then the grid
	''' is built, and only then are the stored codes decoded into selections.
	''' </summary>
	Private Sub dlgEditWood_Load(ByVal sender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		On Error Resume Next
		Dim cboUser(4) As ComboBox
		Dim i As Integer

		cboUser(0) = _cboUser_0
		cboUser(1) = _cboUser_1
		cboUser(2) = _cboUser_2
		cboUser(3) = _cboUser_3
		cboUser(4) = _cboUser_4

		Select Case mnStyle
			Case 1
				Me.Text = "単価の追加"
			Case 2
				Me.Text = "単価の編集"
		End Select

		'背景色の生成　必ずInitGridより先に行う
		mlColorButtonShadow = System.Drawing.ColorTranslator.ToOle(grid.Styles.Fixed.BackColor)

		'イニシャライズが先
		For i = 0 To 4
			' Each user combo gets ten blank items first because InitializeUser writes names by
			' item index. Writing to a slot that does not exist would raise an error, which is
			' swallowed, and the name would be lost.
			cboUser(i).Items.Clear()
			For j As Integer = 0 To 9

				cboUser(i).Items.Add("")

			Next
		Next

		' The combos must hold their items before LoadUser and LoadBasic set SelectedIndex; an
		' index beyond the item count fails.
		Call InitializeUser()
		Call InitializeBasic()
		Call InitGrid()
		Call LoadUser(msUserCode)
		Call LoadBasic(msBasicCode)

		If Err.Number <> 0 Then
			If gbStaffMode Then
				MsgBox(Err.Description, MsgBoxStyle.Critical, "Form_Load")
			End If
			Err.Clear()
		End If

		If Err.Number <> 0 Then
			Err.Clear()
		End If
	End Sub

	''' <summary>
	''' When the user-setting dialog returns True, InitializeUser rereads the names from Environ
	''' into the existing checkbox captions, labels and combo slots.
	''' </summary>
	Private Sub cmdUserSetting_Click(ByVal sender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdUserSetting.Click
		On Error Resume Next
		Dim bRet As Boolean

		Using uf As dlgEditWoodUser = New dlgEditWoodUser()
			bRet = uf.ShowUserSetting()
			uf.Dispose()
		End Using

		If bRet Then
			Call InitializeUser()
		End If

		If Err.Number <> 0 Then
			Err.Clear()
		End If
	End Sub

	''' <summary>
	''' Returns the first error message, or "" when every check passes. Checks run in the order
	''' H.C., name, memo, then the three numeric boxes, and each later check runs only while strRet
	''' is still empty. A runtime error after On Error GoTo L1 jumps to L1 and returns whatever
	''' message was gathered so far.
	''' </summary>
	Private Function CheckInputError() As String
		On Error Resume Next
		Dim box(2) As TextBox
		Dim strRet As String
		Dim i As Integer

		strRet = ""

		box(0) = _txtBasic_0
		box(1) = _txtBasic_1
		box(2) = _txtBasic_2

		On Error GoTo L1

		With grid

			strRet = mdlProc.CheckHcwError(mdlProc.GetPlantHCWord2Num(mdlProc.ThatsNull(.Item(0, 1))))
			If Len(strRet) > 0 Then
				strRet = "H.C.:" & strRet
			End If

			If Len(strRet) = 0 Then
				strRet = mdlProc.CheckNameError(mdlProc.ThatsNull(.Item(1, 1)), False, 128)
			End If

			If Len(strRet) = 0 Then
				strRet = mdlProc.CheckNameError(mdlProc.ThatsNull(.Item(.Rows.Count - 1, 1)), True, 255)
			End If

			If Len(strRet) = 0 Then
				For i = 0 To 2
					' The box text is narrowed to half-width in place, so GetBasicCode later
					' encodes the narrowed text.
					box(i).Text = StrConv(box(i).Text, VbStrConv.Narrow, 0)
					If Len(box(i).Text) > 0 Then
						strRet = mdlProc.CheckHcwError(box(i).Text)
						If strRet = "" Then
							' The 1000 limit keeps value × 100 within the five digits GetBasicCode
							' gives each box. 999.99 becomes 99999, while 1000 would need six
							' digits and shift every later field of the basic code.
							If mdlProc.ThatsNullNum(box(i).Text) >= 1000 Then
								strRet = "1000未満の数値を入力してください"
							End If
						End If
						If strRet <> "" Then
							' A failing box switches to tab page 2, takes focus and leaves the
							' loop through L1 with its message.
							vst.SelectTab(2)
							box(i).Focus()
							GoTo L1
						End If
					End If
				Next
			End If

		End With

L1:
		CheckInputError = strRet

		If Err.Number <> 0 Then
			Err.Clear()
		End If
	End Function

	Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		On Error Resume Next

		mbCancel = True

		Me.DialogResult = System.Windows.Forms.DialogResult.Cancel

		If Err.Number <> 0 Then
			Err.Clear()
		End If
	End Sub

	''' <summary>
	''' A title-bar close leaves DialogResult at None, so it counts as a cancel. Closing after cmdOK
	''' or cmdCancel has already set DialogResult, so those closes are left alone.
	''' </summary>
	Private Sub dlgEditWood_FormClosing(ByVal sender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
		On Error Resume Next

		If eventArgs.CloseReason = CloseReason.UserClosing AndAlso DialogResult = DialogResult.None Then
			'[閉じる]ボタンをクリックしたため
			'フォームを閉じようとしている

			mbCancel = True
		End If

		If Err.Number <> 0 Then
			Err.Clear()
		End If
	End Sub

	Private Sub InitializeUser()
		On Error Resume Next
		Dim cboUser(4) As ComboBox
		Dim chkUser(4) As CheckBox
		Dim lblUser(4) As Label
		Dim nID As Integer
		Dim strSQL As String
		Dim tbl As DataTable
		Dim i As Integer

		cboUser(0) = _cboUser_0
		cboUser(1) = _cboUser_1
		cboUser(2) = _cboUser_2
		cboUser(3) = _cboUser_3
		cboUser(4) = _cboUser_4

		chkUser(0) = _chkUser_0
		chkUser(1) = _chkUser_1
		chkUser(2) = _chkUser_2
		chkUser(3) = _chkUser_3
		chkUser(4) = _chkUser_4

		lblUser(0) = _lblUser_0
		lblUser(1) = _lblUser_1
		lblUser(2) = _lblUser_2
		lblUser(3) = _lblUser_3
		lblUser(4) = _lblUser_4

		' The ID range decides which control each row feeds and at what index.
		strSQL = "SELECT * FROM Environ WHERE [ID] BETWEEN 100100 AND 101109 ORDER BY [ID];"
		tbl = gclsDbSet.DataTable(strSQL)
		'Try
			If tbl IsNot Nothing Then
				If tbl.Rows.Count > 0 Then
					For i = 0 To tbl.Rows.Count - 1
						nID = mdlProc.ThatsNullInt(tbl.Rows(i).Item("ID"))
						' IDs 100100 to 100500 in steps of 100 set the captions of checkboxes 0 to
						' 4; for example, 100300 gives Int(200 / 100) = 2.
						If nID >= 100100 AndAlso nID <= 100500 Then
							chkUser(Int((nID - 100100) / 100)).Text = mdlProc.ThatsNull(tbl.Rows(i).Item("SetName"))
						ElseIf nID >= 100601 AndAlso nID <= 100605 Then
							' IDs 100601 to 100605 map directly onto labels 0 to 4.
							lblUser(nID - 100601).Text = mdlProc.ThatsNull(tbl.Rows(i).Item("SetName"))
						ElseIf nID >= 100701 AndAlso nID <= 101109 Then
							' The combo is chosen by the hundreds step above 100701 and the item
							' by the last digit. For example, 100805 gives Int(104 / 100) = 1 and
							' item 5, and 101109 gives combo 4, item 9.
							cboUser(Int((nID - 100701) / 100)).Items(nID Mod 10) = mdlProc.ThatsNull(tbl.Rows(i).Item("SetName"))
						End If
					Next i
				End If
			End If
		'Finally
			If tbl IsNot Nothing Then CType(tbl, IDisposable).Dispose()
		'End Try

		If Err.Number <> 0 Then
			If gbStaffMode Then
				MsgBox(Err.Description, MsgBoxStyle.Critical, "InitializeUser")
			End If
			Err.Clear()
		End If

		If Err.Number <> 0 Then
			Err.Clear()
		End If
	End Sub

	''' <summary>
	''' Resets each basic combo to a single blank item and gives the two flag labels zero strings of
	''' 8 and 10 characters. It then routes Environ rows 1101 to 2901 by ID.
	''' </summary>
	Private Sub InitializeBasic()
		On Error Resume Next
		Dim cboBasic(7) As ComboBox
		Dim chkBasic(8) As CheckBox
		Dim lblBasic(1) As Label
		Dim nID As Integer
		Dim strSQL As String
		Dim tbl As DataTable
		Dim i As Integer

		cboBasic(0) = _cboBasic_0
		cboBasic(1) = _cboBasic_1
		cboBasic(2) = _cboBasic_2
		cboBasic(3) = _cboBasic_3
		cboBasic(4) = _cboBasic_4
		cboBasic(5) = _cboBasic_5
		cboBasic(6) = _cboBasic_6
		cboBasic(7) = _cboBasic_7

		chkBasic(0) = _chkBasic_0
		chkBasic(1) = _chkBasic_1
		chkBasic(2) = _chkBasic_2
		chkBasic(3) = _chkBasic_3
		chkBasic(4) = _chkBasic_4
		chkBasic(5) = _chkBasic_5
		chkBasic(6) = _chkBasic_6
		chkBasic(7) = _chkBasic_7
		chkBasic(8) = _chkBasic_8

		lblBasic(0) = _lblBasic_0
		lblBasic(1) = _lblBasic_1

		For i = 0 To 7
			cboBasic(i).Items.Clear()
			' The blank item takes index 0, so Environ names start at index 1 and selecting index
			' 0 shows a blank.
			cboBasic(i).Items.Add("")
		Next
		lblBasic(0).Tag = "00000000"
		lblBasic(1).Tag = "0000000000"

		'基本設定のイニシャライズ
		strSQL = "SELECT * FROM Environ WHERE [ID] BETWEEN 1101 AND 2901 ORDER BY [ID];"
		tbl = gclsDbSet.DataTable(strSQL)
		'Try
			If tbl IsNot Nothing Then
				If tbl.Rows.Count > 0 Then
					For i = 0 To tbl.Rows.Count - 1
						nID = mdlProc.ThatsNullInt(tbl.Rows(i).Item("ID"))
						Select Case nID
							' Combos 0, 1, 3 and 4 take every ID in their hundred. For example,
							' 1150 gives Int(49 / 100) = 0, and 1450 gives 3.
							Case 1101 To 1299, 1401 To 1599
								cboBasic(Int((nID - 1101) / 100)).Items.Add(tbl.Rows(i).Item("SetName"))
							Case 1301 To 1399
								' Combo 2 takes only IDs 1301 to 1310, so it holds at most ten
								' names after the blank.
								If nID Mod 100 <= 10 Then
									cboBasic(Int((nID - 1101) / 100)).Items.Add(tbl.Rows(i).Item("SetName"))
								End If
							Case 1601 To 1699
								msFlowerSeason(nID - 1601) = mdlProc.ThatsNull(tbl.Rows(i).Item("SetName"))
							Case 1701 To 1799
								msFlowerColor(nID - 1701) = mdlProc.ThatsNull(tbl.Rows(i).Item("SetName"))
							Case 1801 To 2099
								' The 1301 offset moves these hundreds onto combos 5 to 7: 1801
								' gives Int(500 / 100) = 5, and 2099 gives Int(798 / 100) = 7.
								cboBasic(Int((nID - 1301) / 100)).Items.Add(tbl.Rows(i).Item("SetName"))
							Case 2101 To 2901
								' IDs 2101, 2201 … 2901 set the captions of checkboxes 0 to 8.
								chkBasic(Int((nID - 2101) / 100)).Text = mdlProc.ThatsNull(tbl.Rows(i).Item("SetName"))
						End Select
					Next i
				End If
			End If
		'Finally
			If tbl IsNot Nothing Then CType(tbl, IDisposable).Dispose()
		'End Try

		If Err.Number <> 0 Then
			If gbStaffMode Then
				MsgBox(Err.Description, MsgBoxStyle.Critical, "InitializeBasic")
			End If
			Err.Clear()
		End If

		If Err.Number <> 0 Then
			Err.Clear()
		End If
	End Sub

	Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
		On Error Resume Next
		Dim Ret As String
		Dim row As Integer

		Ret = ""

		Ret = CheckInputError()

		' On a validation failure the message is shown and nothing is copied, so the fields keep
		' their earlier values.
		If Ret <> "" Then
			MsgBox(Ret)
			' cmdOK carries no DialogResult (Mono starts closing the moment one is set), so
			' the dialog stays open and the entry can be corrected.
			Me.DialogResult = System.Windows.Forms.DialogResult.None
		Else
			mbCancel = False

			'ユーザーコード取得
			msUserCode = GetUserCode()

			'基本コード取得
			msBasicCode = GetBasicCode()

			With grid
				msText(0) = mdlProc.ThatsNull(.Item(0, 1))
				msText(1) = mdlProc.ThatsNull(.Item(1, 1))
				msText(2) = mdlProc.ThatsNull(.Item(2, 1))
				msText(3) = mdlProc.ThatsNull(.Item(3, 1))
				' Price rows run from 4 to Rows.Count - 2, because the memo is the last row. Each
				' row has a left and a right price cell, and the UserData set by InitGrid gives
				' the msText index for each cell, so this loop does not depend on how prices were
				' split between columns.
				For row = 4 To .Rows.Count - 2
					msText(mdlProc.ThatsNullInt(.GetCellRange(row, 1).UserData)) = mdlProc.FormatNumComma(.Item(row, 1))
					msText(mdlProc.ThatsNullInt(.GetCellRange(row, 3).UserData)) = mdlProc.FormatNumComma(.Item(row, 3))
				Next
				msMemo = mdlProc.ThatsNull(.Item(.Rows.Count - 1, 1))
			End With

			Me.DialogResult = System.Windows.Forms.DialogResult.OK
		End If

		If Err.Number <> 0 Then
			If gbStaffMode Then
				MsgBox(Err.Description, MsgBoxStyle.Critical, "cmdOK_Click")
			End If
			Err.Clear()
		End If
	End Sub

	''' <summary>
	''' Builds the 10-character user code. The first five characters are CheckState digits (0, 1 or
	''' 2), and the next five are combo indexes, each a single digit because each combo holds ten
	''' items. An unselected combo is written as "0", the same as the first item. For example,
	''' checkbox 2 checked and combo 0 at item 3 gives "0010030000".
	''' </summary>
	Private Function GetUserCode() As String
		On Error Resume Next
		Dim cboUser(4) As ComboBox
		Dim chkUser(4) As CheckBox
		Dim ret As String
		Dim i As Integer

		cboUser(0) = _cboUser_0
		cboUser(1) = _cboUser_1
		cboUser(2) = _cboUser_2
		cboUser(3) = _cboUser_3
		cboUser(4) = _cboUser_4

		chkUser(0) = _chkUser_0
		chkUser(1) = _chkUser_1
		chkUser(2) = _chkUser_2
		chkUser(3) = _chkUser_3
		chkUser(4) = _chkUser_4

		ret = ""

		For i = 0 To 4
			ret = ret & chkUser(i).CheckState
		Next

		For i = 0 To 4
			If cboUser(i).SelectedIndex = -1 Then
				ret = ret & "0"
			Else
				ret = ret & cboUser(i).SelectedIndex
			End If
		Next

		GetUserCode = ret

		If Err.Number <> 0 Then
			Err.Clear()
		End If
	End Function

	''' <summary>
	''' Builds the 50-character code that LoadBasic reads back. Positions 1–15 hold the three boxes
	''' × 100 as five digits each (1.5 becomes "00150"). Positions 16–20 hold combos 0–4 as one hex
	''' digit each, so combo 2's index 10 is written "A". Positions 21–28 hold the season flags,
	''' 29–38 the colour flags, 39–41 combos 5–7 in decimal, and 42–50 the nine CheckState digits.
	''' </summary>
	Private Function GetBasicCode() As String
		On Error Resume Next
		Dim cboBasic(7) As ComboBox
		Dim chkBasic(8) As CheckBox
		Dim txtBasic(2) As TextBox
		Dim lblBasic(1) As Label
		Dim ret As String
		Dim i As Integer

		cboBasic(0) = _cboBasic_0
		cboBasic(1) = _cboBasic_1
		cboBasic(2) = _cboBasic_2
		cboBasic(3) = _cboBasic_3
		cboBasic(4) = _cboBasic_4
		cboBasic(5) = _cboBasic_5
		cboBasic(6) = _cboBasic_6
		cboBasic(7) = _cboBasic_7

		chkBasic(0) = _chkBasic_0
		chkBasic(1) = _chkBasic_1
		chkBasic(2) = _chkBasic_2
		chkBasic(3) = _chkBasic_3
		chkBasic(4) = _chkBasic_4
		chkBasic(5) = _chkBasic_5
		chkBasic(6) = _chkBasic_6
		chkBasic(7) = _chkBasic_7
		chkBasic(7) = _chkBasic_7
		chkBasic(8) = _chkBasic_8
		txtBasic(0) = _txtBasic_0
		txtBasic(1) = _txtBasic_1
		txtBasic(2) = _txtBasic_2

		lblBasic(0) = _lblBasic_0
		lblBasic(1) = _lblBasic_1

		ret = ""

		'樹木特有の項目(規格,W,H,C)
		For i = 0 To 2
			' Format rounds the scaled value to a whole number, so any third decimal place is
			' lost.
			ret = ret & Format(mdlProc.ThatsNullNum(txtBasic(i).Text) * 100, "00000")
		Next

		'基本設定 コンボ(0...4)
		For i = 0 To 4
			If cboBasic(i).SelectedIndex = -1 Then
				ret = ret & "0"
			Else
				ret = ret & Hex(cboBasic(i).SelectedIndex)
			End If
		Next
		'基本設定 文字(0...1)
		If mdlProc.ThatsNull(lblBasic(0).Tag) = "" Then
			lblBasic(0).Tag = "00000000"
		End If
		ret = ret & mdlProc.ThatsNull(lblBasic(0).Tag)
		If mdlProc.ThatsNull(lblBasic(1).Tag) = "" Then
			lblBasic(1).Tag = "0000000000"
		End If
		ret = ret & mdlProc.ThatsNull(lblBasic(1).Tag)

		'基本設定 コンボ(5...7)
		For i = 5 To 7
			If cboBasic(i).SelectedIndex = -1 Then
				ret = ret & "0"
			Else
				ret = ret & cboBasic(i).SelectedIndex
			End If
		Next
		'基本設定 チェック
		For i = 0 To 8
			ret = ret & chkBasic(i).CheckState
		Next

		GetBasicCode = ret

		If Err.Number <> 0 Then
			If gbStaffMode Then
				MsgBox(Err.Description, MsgBoxStyle.Critical, "GetBasicCode")
			End If
			Err.Clear()
		End If

		If Err.Number <> 0 Then
			Err.Clear()
		End If
	End Function

	Private Sub LoadUser(ByVal sCode As String)
		' GetUserCode の逆：チェック状態５桁＋コンボ位置５桁
		On Error Resume Next
		' There is no length check: Mid past the end returns "" and Val("") is 0, so a short code
		' gives unchecked boxes and index 0.
		Dim chkUser() As CheckBox = {_chkUser_0, _chkUser_1, _chkUser_2, _chkUser_3, _chkUser_4}
		Dim cboUser() As ComboBox = {_cboUser_0, _cboUser_1, _cboUser_2, _cboUser_3, _cboUser_4}
		Dim i As Integer

		For i = 0 To 4
			chkUser(i).CheckState = CType(Val(Mid(sCode, i + 1, 1)), CheckState)
			cboUser(i).SelectedIndex = CInt(Val(Mid(sCode, i + 6, 1)))
		Next
		If Err.Number <> 0 Then Err.Clear()
	End Sub

	Private Sub LoadBasic(ByVal sCode As String)
		' GetBasicCode の逆：数値3×5桁、コンボ(0..4)16進、花時期8、花色10、コンボ(5..7)、チェック9
		On Error Resume Next
		Dim cboBasic() As ComboBox = {_cboBasic_0, _cboBasic_1, _cboBasic_2, _cboBasic_3, _cboBasic_4, _cboBasic_5, _cboBasic_6, _cboBasic_7}
		Dim chkBasic() As CheckBox = {_chkBasic_0, _chkBasic_1, _chkBasic_2, _chkBasic_3, _chkBasic_4, _chkBasic_5, _chkBasic_6, _chkBasic_7, _chkBasic_8}
		Dim txtBasic() As TextBox = {_txtBasic_0, _txtBasic_1, _txtBasic_2}
		Dim lblBasic() As Label = {_lblBasic_0, _lblBasic_1}
		Dim sNames()() As String = {msFlowerSeason, msFlowerColor}
		Dim sFlag As String
		Dim i, j As Integer

		' Codes shorter than the 50 characters GetBasicCode writes, such as the five-zero code
		' from Clear, are not decoded at all.
		If Len(sCode) < 50 Then Exit Sub
		For i = 0 To 2
			' "00150" becomes 150 / 100 = 1.5, which undoes the × 100 in GetBasicCode.
			txtBasic(i).Text = Format(Val(Mid(sCode, i * 5 + 1, 5)) / 100, "#.##")
		Next
		For i = 0 To 4
			' The "&H" prefix makes Val read the character as hex, so "A" restores index 10.
			cboBasic(i).SelectedIndex = CInt(Val("&H" & Mid(sCode, i + 16, 1)))
		Next
		For i = 0 To 1
			sFlag = If(i = 0, Mid(sCode, 21, 8), Mid(sCode, 29, 10))
			lblBasic(i).Tag = sFlag
			lblBasic(i).Text = ""
			For j = 1 To Len(sFlag)
				' Flag position j selects name j - 1. For example, season flags "01000001" list
				' names 1 and 7, each followed by a space.
				If Mid(sFlag, j, 1) = "1" Then lblBasic(i).Text = lblBasic(i).Text & sNames(i)(j - 1) & " "
			Next
		Next
		For i = 5 To 7
			' i + 34 reads positions 39 to 41 for combos 5 to 7, and i + 42 reads positions 42 to
			' 50 for the checkboxes.
			cboBasic(i).SelectedIndex = CInt(Val(Mid(sCode, i + 34, 1)))
		Next
		For i = 0 To 8
			chkBasic(i).CheckState = CType(Val(Mid(sCode, i + 42, 1)), CheckState)
		Next
		If Err.Number <> 0 Then Err.Clear()
	End Sub

	''' <summary>
	''' Both flag labels share this handler. The Tag passes the current flag string into the flower
	''' dialog and receives the result. An empty result leaves the label and the Tag unchanged;
	''' otherwise the text is rebuilt from the selected names, the same way LoadBasic does it.
	''' </summary>
	Private Sub lblBasic_Click(ByVal sender As System.Object, ByVal eventArgs As System.EventArgs) Handles _lblBasic_1.Click, _lblBasic_0.Click
		On Error Resume Next
		Dim lblBasic As Label
		Dim SelStr As String
		Dim Cnt As Integer

		lblBasic = TryCast(sender, Label)

		SelStr = mdlProc.ThatsNull(lblBasic.Tag)
		If lblBasic.Equals(_lblBasic_0) Then
			'花時期
			Using dlgFlower As New dlgEditWoodFlower()
				SelStr = dlgFlower.ShowFlowerSeason(SelStr)
			End Using
			If SelStr <> "" Then
				lblBasic.Text = ""
				For Cnt = 1 To Len(SelStr)
					If Mid(SelStr, Cnt, 1) = "1" Then
						lblBasic.Text = lblBasic.Text & msFlowerSeason(Cnt - 1) & " "
					End If
				Next
				lblBasic.Tag = SelStr
			End If
		Else
			'花の色
			Using dlgFlower As New dlgEditWoodFlower()
				SelStr = dlgFlower.ShowFlowerColor(SelStr)
			End Using
			If SelStr <> "" Then
				lblBasic.Text = ""
				For Cnt = 1 To Len(SelStr)
					If Mid(SelStr, Cnt, 1) = "1" Then
						lblBasic.Text = lblBasic.Text & msFlowerColor(Cnt - 1) & " "
					End If
				Next
				lblBasic.Tag = SelStr
			End If
		End If

		If Err.Number <> 0 Then
			If gbStaffMode Then
				MsgBox(Err.Description, MsgBoxStyle.Critical, "lblBasic_Click")
			End If
			Err.Clear()
		End If

		If Err.Number <> 0 Then
			Err.Clear()
		End If
	End Sub

	''' <summary>
	''' Selects the whole text when a numeric box gets focus, so typing replaces the old value.
	''' </summary>
	Private Sub txtBasic_Enter(ByVal sender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtBasic_2.Enter, _txtBasic_1.Enter, _txtBasic_0.Enter
		On Error Resume Next
		Dim txtBox As TextBox

		txtBox = TryCast(sender, TextBox)

		txtBox.SelectionStart = 0
		txtBox.SelectionLength = Len(txtBox.Text)

		If Err.Number <> 0 Then
			Err.Clear()
		End If
	End Sub

	Private Sub InitGrid()
		On Error Resume Next
		Dim c As C1.Win.C1FlexGrid.CellRange
		Dim i As Integer
		Dim cnt As Integer
		Dim toku As Integer

		With grid
			'少なくとも見出し行必要

			cnt = 10 '生成する単価リストの数
			' With cnt = 10, toku is 5, so the prices are split into two columns of five rows.
			toku = CInt(GetRoundUp(ThatsNullNum(cnt / 2), 0))

			.Cols.Count = 4
			' Four field rows, toku price rows and one memo row give 10 rows: rows 4 to 8 hold
			' prices and row 9 holds the memo.
			.Rows.Count = 4 + toku + 1
			.AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.Custom
			' Merged ranges: row 0 columns 2–3 for the hint text, rows 1 and 2 columns 1–3 for
			' name and 規格, row 3 columns 2–3, and the memo row columns 1–3.
			c = .GetCellRange(0, 2, 0, 3)
			.MergedRanges.Add(c)

			c = .GetCellRange(1, 1, 1, 3)
			.MergedRanges.Add(c)

			c = .GetCellRange(2, 1, 2, 3)
			.MergedRanges.Add(c)

			c = .GetCellRange(3, 2, 3, 3)
			.MergedRanges.Add(c)

			c = .GetCellRange(.Rows.Count - 1, 1, .Rows.Count - 1, 3)
			.MergedRanges.Add(c)

			.Styles.Normal.WordWrap = True

			.Item(0, 0) = "H.C."
			.Item(1, 0) = "名称"
			.Item(2, 0) = "規格"
			.Item(3, 0) = "単位"
			.Item(.Rows.Count - 1, 0) = "メモ"

			Dim y As Integer
			For i = 0 To cnt - 1
				If i < toku Then
					y = 0
				Else
					y = 2
				End If
				' Prices with i < toku are labelled in column 0 at row 4 + i; the rest go in
				' column 2 at row 4 + (i Mod toku). For example, price 7 is labelled at row 6,
				' column 2.
				.Item(4 + i Mod toku, y) = gsPriceName(i)
			Next

			.Item(0, 2) = "中木：樹高(ｍ)、高木：幹周(㎝)" & vbCrLf & "芝･地被･草花：リストから選択"

			'背景色のスタイルセット 気休め程度
			.Styles.Add("BackColorShadow")
			' The shaded style takes its colour from mlColorButtonShadow, and the edit and
			' navigation handlers test cells against that same value. Any cell given this style
			' therefore becomes read-only and is skipped by the cursor.
			.Styles("BackColorShadow").BackColor = System.Drawing.ColorTranslator.FromOle(mlColorButtonShadow)

			c = .GetCellRange(0, 2, 0, 3)
			c.Style = .Styles("BackColorShadow")
			c.StyleNew.Font = New Font("ＭＳ Ｐゴシック", 9)
			.Item(3, 2) = "　"
			c = .GetCellRange(3, 3)
			c.Style = .Styles("BackColorShadow")

			' The label column 0, the hint cell, row 3 column 3 and the price-label column 2 are
			' shaded.
			c = .GetCellRange(0, 0, .Rows.Count - 1, 0)
			c.Style = .Styles("BackColorShadow")
			c = .GetCellRange(3, 2, .Rows.Count - 2, 2)
			c.Style = .Styles("BackColorShadow")

			.Item(0, 1) = msText(0)
			.Item(1, 1) = msText(1)
			.Item(2, 1) = msText(2)
			.Item(3, 1) = msText(3)
			For i = 0 To cnt - 1
				If i < toku Then
					y = 1
				Else
					y = 3
				End If
				.Item(4 + i Mod toku, y) = mdlProc.FormatNumComma(msText(i + 4))

				c = .GetCellRange(4 + i Mod toku, y)
				' UserData holds the msText index that cmdOK_Click writes back to. For example,
				' price 7 sits at row 6, column 3 with UserData 11.
				c.UserData = i + 4
			Next
			.Item(.Rows.Count - 1, 1) = msMemo

			c = .GetCellRange(0, 1)
			c.StyleNew.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
			c = .GetCellRange(1, 1, 2, 3)
			c.StyleNew.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
			c = .GetCellRange(3, 0, .Rows.Count - 1, 0)
			c.StyleNew.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
			c = .GetCellRange(3, 2, .Rows.Count - 1, 2)
			c.StyleNew.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
			c = .GetCellRange(.Rows.Count - 1, 1, .Rows.Count - 1, 3)
			c.StyleNew.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter

			' Row heights are doubled before the grid height is computed from Rows(0).Height. This
			' sizes the grid to show every row without scroll bars, and the frames, tab control
			' and form are then resized to match.
			mdlGrid.SetGridAllRowHeight(grid, .Rows.DefaultSize * 2)

			.Height = .Rows.Count * (.Rows(0).Height) + (.Height - .ClientSize.Height)
			.ScrollBars = ScrollBars.None

			mdlGrid.SetGridAllColWidth(grid, CInt(Int(.ClientSize.Width / 4)))

			.Rows.Frozen = 4
		End With
		fra0.Height = grid.Height + grid.Top
		fra1.Height = fra0.Height
		fra2.Height = fra0.Height
		vst.Height = fra0.Top + fra0.Height + vst.GetTabRect(0).Height + grid.Top
		Me.Height = vst.Height + (Me.Height - Me.ClientRectangle.Height) + grid.Top
		With grid
			' The cursor starts on the H.C. value cell.
			.Select(0, 1)
		End With

		If Err.Number <> 0 Then
			Err.Clear()
		End If
	End Sub

	''' <summary>
	''' After an edit, the H.C. row is narrowed to half-width; rows 1 and 2 and the memo row stay as
	''' typed; price rows (4 and up) go through FormatNumComma. Row 3 falls into Case Else but is
	''' excluded by the row check. RowColChange then re-applies the settings for the current cell.
	''' </summary>
	Private Sub grid_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles grid.AfterEdit
		On Error Resume Next
		Dim CriGrid As C1.Win.C1FlexGrid.C1FlexGrid

		CriGrid = grid

		With CriGrid
			Select Case e.Row
				Case 0
					.Item(e.Row, e.Col) = StrConv(mdlProc.ThatsNull(.Item(e.Row, e.Col)), VbStrConv.Narrow, 0)
				Case 1, 2, .Rows.Count - 1
				Case Else
					If e.Row >= 4 Then
						.Item(e.Row, e.Col) = mdlProc.FormatNumComma(.Item(e.Row, e.Col))
					End If
			End Select
		End With

		grid_RowColChange(grid, New System.EventArgs())

		If Err.Number <> 0 Then
			Err.Clear()
		End If
	End Sub

	''' <summary>
	''' If the target cell is shaded, this handler scans from the target in the direction of travel
	''' for the first unshaded cell: it scans rows when the row changes, columns otherwise. It moves
	''' there and cancels the original move. For example, moving right from (4, 1) into the shaded
	''' (4, 2) lands on (4, 3), while moving left from (4, 1) into (4, 0) finds nothing and the
	''' cursor stays put.
	''' </summary>
	Private Sub grid_BeforeRowColChange(ByVal sender As System.Object, ByVal eventArgs As C1.Win.C1FlexGrid.RangeEventArgs) Handles grid.BeforeRowColChange
		On Error Resume Next
		Dim CriGrid As C1.Win.C1FlexGrid.C1FlexGrid
		Dim i As Integer

		CriGrid = grid
		With eventArgs
			If .NewRange.r1 >= 0 Then
				If mdlGrid.CompareGridBackColor(grid, .NewRange.r1, .NewRange.c1, mlColorButtonShadow) Then
					If .OldRange.r1 <> .NewRange.r1 Then
						If .OldRange.r1 > .NewRange.r1 Then
							For i = (.NewRange.r1) To 0 Step -1
								If mdlGrid.CompareGridBackColor(grid, i, .NewRange.c1, mlColorButtonShadow) = False Then
									CriGrid.Row = i
									Exit For
								End If
							Next
						Else
							For i = (.NewRange.r1) To CriGrid.Rows.Count - 1
								If mdlGrid.CompareGridBackColor(grid, i, .NewRange.c1, mlColorButtonShadow) = False Then
									CriGrid.Row = i
									Exit For
								End If
							Next
						End If
					Else
						If .OldRange.c1 <> .NewRange.c1 Then
							If .OldRange.c1 > .NewRange.c1 Then
								For i = (.NewRange.c1) To 0 Step -1
									If mdlGrid.CompareGridBackColor(grid, .NewRange.r1, i, mlColorButtonShadow) = False Then
										CriGrid.Col = i
										Exit For
									End If
								Next
							Else
								For i = (.NewRange.c1) To CriGrid.Cols.Count - 1
									If mdlGrid.CompareGridBackColor(grid, .NewRange.r1, i, mlColorButtonShadow) = False Then
										CriGrid.Col = i
										Exit For
									End If
								Next
							End If
						End If
					End If
					.Cancel = True
				End If
			End If
		End With

		If Err.Number <> 0 Then
			Err.Clear()
		End If
	End Sub

	''' <summary>
	''' Limits the text while typing by its Shift-JIS byte count, where a full-width character
	''' counts as two bytes, so the 128-byte name row holds 64 of them. Limits are 10 bytes for H.C.
	''' and prices, 128 for name and 規格, 12 for the unit and 255 for the memo. Over-limit text is
	''' cut with GetLeftB.
	''' </summary>
	Private Sub grid_ChangeEdit(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles grid.ChangeEdit
		Dim nMaxLenByte As Integer
		Dim mygrid As C1.Win.C1FlexGrid.C1FlexGrid

		mygrid = grid

		With mygrid
			Select Case .Row
				Case 0
					nMaxLenByte = 10
				Case 1, 2
					nMaxLenByte = 128
				Case 3
					nMaxLenByte = 12
				Case .Rows.Count - 1
					nMaxLenByte = 255
				Case Else
					nMaxLenByte = 10
			End Select
			If System.Text.Encoding.GetEncoding("Shift-JIS").GetByteCount(.Editor.Text) > nMaxLenByte Then
				.Editor.Text = GetLeftB(.Editor.Text, nMaxLenByte)
			End If
		End With
	End Sub

	Private Sub grid_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles grid.Enter
		On Error Resume Next

		' On focus, applies the IME mode, combo list and editable flag for the current cell.
		grid_RowColChange(grid, New System.EventArgs())

		If Err.Number <> 0 Then
			Err.Clear()
		End If
	End Sub

	Private Sub grid_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles grid.KeyDown
		On Error Resume Next
		Dim CriGrid As C1.Win.C1FlexGrid.C1FlexGrid
		Dim Clip As String

		CriGrid = grid

		With CriGrid
			' Delete opens the editor with empty text. Ctrl+V pastes only the text before the
			' first tab, so a multi-cell clipboard fills just the current cell. Ctrl+X calls this
			' handler twice, first as Ctrl+C and then as Delete.
			If (.Row >= .Rows.Fixed) And (.Row <= .Rows.Count - 1) Then
				Select Case e.KeyCode
					Case System.Windows.Forms.Keys.Delete
						.StartEditing()
						.Editor.Text = ""
					Case System.Windows.Forms.Keys.C
						'gridのコピー
						If e.Control Then
							If mdlProc.ThatsNull(.Item(.Row, .Col)) <> "" Then
								'gridから文字列をクリップボードへ
								My.Computer.Clipboard.SetText(mdlProc.ThatsNull(.Item(.Row, .Col)))
							End If
						End If
					Case System.Windows.Forms.Keys.V
						'クリップボードからgridへの貼付
						If e.Control Then
							Clip = My.Computer.Clipboard.GetText()
							If InStr(1, Clip, vbTab, CompareMethod.Binary) > 0 Then
								Clip = Microsoft.VisualBasic.Left(Clip, InStr(1, Clip, vbTab, CompareMethod.Binary) - 1)
							End If
							If Clip <> "" Then
								.StartEditing()
								.Editor.Text = Clip
							End If
						End If
					Case System.Windows.Forms.Keys.X
						'grid内での切り取り
						If e.Control Then
							grid_KeyDown(grid, New System.Windows.Forms.KeyEventArgs(System.Windows.Forms.Keys.C Or System.Windows.Forms.Keys.Control))
							grid_KeyDown(grid, New System.Windows.Forms.KeyEventArgs(System.Windows.Forms.Keys.Delete))
						End If

				End Select
			End If
		End With

		If Err.Number <> 0 Then
			If gbStaffMode Then
				MsgBox(Err.Description, MsgBoxStyle.Critical, "grid_KeyDown")
			End If
			Err.Clear()
		End If
	End Sub

	Private Sub grid_RowColChange(ByVal sender As System.Object, ByVal eventArgs As System.EventArgs) Handles grid.RowColChange
		On Error Resume Next
		Dim CriGrid As C1.Win.C1FlexGrid.C1FlexGrid

		CriGrid = grid
		With CriGrid
			' The H.C. row gets the H.C. combo list with the IME off, the text rows and memo get
			' the IME on, and price rows get it off. Every row except row 0 clears the combo list.
			' The memo case comes before Case Else so that the last row is not treated as a price
			' row.
			Select Case .Row
				Case 0
					'H.C.列
					.ImeMode = ImeMode.Off
					.ComboList = mdlProc.GetHCComboList(True)
				Case 1, 2
					'名称、規格
					.ImeMode = ImeMode.On
					.ComboList = ""
				Case 3
					'単位
					.ImeMode = ImeMode.On
					.ComboList = ""
				Case .Rows.Count - 1
					'メモ
					.ImeMode = ImeMode.On
					.ComboList = ""
				Case Else
					'単価
					.ImeMode = ImeMode.Off
					.ComboList = ""
			End Select

			' Editing is switched off whenever the current cell carries the shaded colour.
			.AllowEditing = Not mdlGrid.CompareGridBackColor(grid, .Row, .Col, mlColorButtonShadow)
		End With

		If Err.Number <> 0 Then
			Err.Clear()
		End If
	End Sub

	'入力を感知 ｸﾞﾘｯﾄﾞへの攻撃
	Private Sub grid_StartEdit(ByVal sender As System.Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles grid.StartEdit
		On Error Resume Next
		' Refuses to open the editor on shaded cells, however editing is started.
		e.Cancel = mdlGrid.CompareGridBackColor(grid, e.Row, e.Col, mlColorButtonShadow)

		If Err.Number <> 0 Then
			Err.Clear()
		End If
	End Sub

	''' <summary>
	''' Validates the editor text before it is committed. A non-empty message is shown and the
	''' commit is cancelled.
	''' </summary>
	Private Sub grid_ValidateEdit(ByVal sender As System.Object, ByVal e As C1.Win.C1FlexGrid.ValidateEditEventArgs) Handles grid.ValidateEdit
		On Error Resume Next
		Dim ErrStr As String

		ErrStr = ""

		With grid
			Select Case e.Row
				Case 0
					ErrStr = mdlProc.CheckHcwError(mdlProc.GetPlantHCWord2Num(.Editor.Text))
					If ErrStr <> "" Then
						ErrStr = "H.C. : " & ErrStr
					End If
				Case 1
					ErrStr = mdlProc.CheckNameError(.Editor.Text, True, 128)
				Case 2
					ErrStr = mdlProc.CheckNameError(.Editor.Text, True, 128)
				Case 3
					'単位
					If e.Col = 1 Then
						' A blank unit is replaced by one full-width space before it is checked.
						If Trim(.Editor.Text) = "" Then
							.Editor.Text = "　"
						End If
						ErrStr = mdlProc.CheckNameError(.Editor.Text, True, 12)
					ElseIf e.Col = 3 Then
						ErrStr = mdlProc.CheckNameError(.Editor.Text, True, 128)
					End If
				Case .Rows.Count - 1 'メモ
					ErrStr = mdlProc.CheckNameError(.Editor.Text, True, 255)
				Case Else
					ErrStr = mdlProc.CheckPriceError(.Editor.Text)
			End Select
		End With

		' Len returns a number, and any non-zero length counts as True.
		If Len(ErrStr) Then
			MsgBox(ErrStr, MsgBoxStyle.Critical, "入力エラー")
			e.Cancel = True
		End If

		If Err.Number <> 0 Then
			Err.Clear()
		End If
	End Sub

	''' <summary>
	''' Removes CR+LF pairs and tabs, but keeps a lone CR or LF. The property getters pass their
	''' values through this function before returning them.
	''' </summary>
	Private Function EraseNoNeedWord(ByVal s As String) As String
		On Error Resume Next
		Dim strRet As String

		strRet = Replace(s, vbCrLf, "")
		strRet = Replace(strRet, vbTab, "")
		'Replace関数 VB6以降から
		'Len()は過剰

		EraseNoNeedWord = strRet
	End Function

	Private Sub vst_Selected(ByVal sender As Object, ByVal e As System.Windows.Forms.TabControlEventArgs) Handles vst.Selected
		On Error Resume Next

		' The user-setting button is visible only while tab page 1 is selected.
		cmdUserSetting.Visible = (e.TabPageIndex = 1)

		If Err.Number <> 0 Then
			Err.Clear()
		End If
	End Sub

	Private Sub grid_StartEdit1(ByVal sender As System.Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles grid.StartEdit
	End Sub

End Class
