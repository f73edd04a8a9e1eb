' A modal dialog for adding or editing one unit-price entry, laid out as a small grid with rows
' for H.C., name, standard, unit and memo. The caller calls Clear, sets Code and the text
' properties, then calls ShowAdd or ShowEdit, and afterwards reads Cancel and the properties. Load
' captures the shade colour, sets the title and has InitGrid copy the stored texts into column 1.
' On OK, CheckInputError validates the cells and cmdOK_Click copies them back. Cells painted in
' the shade colour are kept read-only by the row/column-change, start-edit and focus handlers
' together.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports C1.Win.C1FlexGrid

Friend Class dlgEditWoodSub
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Set to 1 by ShowAdd and 2 by ShowEdit before ShowDialog, because Load reads it to pick the
	''' title; any other value leaves the title unchanged.
	''' </summary>
	Private mnStyle As Integer
	Private msCode As String
	''' <summary>
	''' Indexed by grid row: 0 holds H.C. in word form, 1 name, 2 standard, 3 unit; InitGrid writes
	''' them into column 1 of rows 0–3 and cmdOK_Click reads them back from there.
	''' </summary>
	Private msText(3) As String
	Private msMemo As String
	''' <summary>
	''' True after the Cancel button or a window close without a result; false after a successful OK
	''' or Clear.
	''' </summary>
	Private mbCancel As Boolean
	
	''' <summary>
	''' OLE colour of the grid's fixed style, taken once at Load; it both paints the read-only cells
	''' and is the value CompareGridBackColor tests, so painting a cell with this style is what
	''' makes it read-only.
	''' </summary>
	Private mlColorButtonShadow As Integer
	
	''' <summary>
	''' Not shown in the grid; it is passed with the H.C. value to frmTop.CheckHCOverlap during OK
	''' validation.
	''' </summary>
	Friend Property Code() As String
		Get
			On Error Resume Next
			
			Code = msCode
			
			If Err.Number Then Err.Clear()
		End Get
		Set(ByVal Value As String)
			On Error Resume Next
			
			msCode = Value
			
			If Err.Number Then Err.Clear()
		End Set
	End Property
	
	''' <summary>
	''' Stored in word form: the setter converts a number through GetPlantHCNum2Word, and the getter
	''' strips line breaks and tabs and converts back through GetPlantHCWord2Num.
	''' </summary>
	Friend Property HC() As String
		Get
			On Error Resume Next
			
			
			HC = GetPlantHCWord2Num(EraseNoNeedWord(msText(0)))
			
			If Err.Number Then Err.Clear()
		End Get
		Set(ByVal Value As String)
			On Error Resume Next
			
			
			msText(0) = GetPlantHCNum2Word(Value)
			
			If Err.Number Then Err.Clear()
		End Set
	End Property
	
	''' <summary>
	''' Setters for name, standard and unit store the raw text; getters strip CR/LF pairs and tabs
	''' through EraseNoNeedWord.
	''' </summary>
	Friend Property cName() As String
		Get
			On Error Resume Next
			
			
			cName = EraseNoNeedWord(msText(1))
			
			If Err.Number Then Err.Clear()
		End Get
		Set(ByVal Value As String)
			On Error Resume Next
			
			
			msText(1) = Value
			
			If Err.Number Then Err.Clear()
		End Set
	End Property
	
	Friend Property cStand() As String
		Get
			On Error Resume Next
			
			
			cStand = EraseNoNeedWord(msText(2))
			
			If Err.Number Then Err.Clear()
		End Get
		Set(ByVal Value As String)
			On Error Resume Next
			
			
			msText(2) = Value
			
			If Err.Number Then Err.Clear()
		End Set
	End Property
	
	Friend Property cUnit() As String
		Get
			On Error Resume Next
			
			
			cUnit = EraseNoNeedWord(msText(3))
			
			If Err.Number Then Err.Clear()
		End Get
		Set(ByVal Value As String)
			On Error Resume Next
			
			
			msText(3) = Value
			
			If Err.Number Then Err.Clear()
		End Set
	End Property
	
	Friend Property Memo() As String
		Get
			On Error Resume Next
			
			
			Memo = EraseNoNeedWord(msMemo)
			
			If Err.Number Then Err.Clear()
		End Get
		Set(ByVal Value As String)
			On Error Resume Next
			
			
			msMemo = Value
			
			If Err.Number Then Err.Clear()
		End Set
	End Property
	
	Friend ReadOnly Property Cancel() As Boolean
		Get
			On Error Resume Next
			
			
			Cancel = mbCancel
			
			If Err.Number Then Err.Clear()
		End Get
	End Property
	
	''' <summary>
	''' ShowDialog blocks until the dialog closes, so Cancel and the properties are ready to read
	''' once this returns.
	''' </summary>
	Friend Sub ShowAdd()
		On Error Resume Next
		
		
		mnStyle = 1
		ShowDialog()
		
		If Err.Number Then Err.Clear()
	End Sub
	
	Friend Sub ShowEdit()
		On Error Resume Next
		
		
		mnStyle = 2
		ShowDialog()
		
		If Err.Number Then Err.Clear()
	End Sub
	
	''' <summary>
	''' Fields persist on the instance after closing, so this resets them before the instance is
	''' reused for another record.
	''' </summary>
	Friend Sub Clear()
		On Error Resume Next
		
		
		msCode = ""
		
		msText(0) = ""
		msText(1) = ""
		msText(2) = ""
		msText(3) = ""
		
		msMemo = ""
		mbCancel = False
		
		If Err.Number Then Err.Clear()
	End Sub
	
	
	Private Sub dlgEditWoodSub_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		On Error Resume Next
		
		
		'それぞれの色を取得（一度でOK）
		mlColorButtonShadow = ColorTranslator.ToOle(Me.grid.Styles.Fixed.BackColor)
		
		Select Case mnStyle
			Case 1 '追加
				Me.Text = "単価の追加"
			Case 2 '編集
				Me.Text = "単価の編集"
		End Select
		
		' Runs after the shade colour is captured, because InitGrid builds the shaded style from
		' mlColorButtonShadow.
		InitGrid()
		
		If Err.Number Then Err.Clear()
	End Sub
	
	''' <summary>
	''' Checks H.C., then name, then memo, stopping at the first message; the duplicate-H.C. lookup
	''' runs only when all three pass. Returns an empty string when the input is acceptable.
	''' </summary>
	Private Function CheckInputError() As String
		
		On Error Resume Next
		
		Dim strErr As String
		strErr = ""
		
        With grid
            strErr = CheckHcwError(GetPlantHCWord2Num(ThatsNull(.Item(0, 1))))
            If Len(strErr) > 0 Then strErr = "H.C.:" & strErr
            If Len(strErr) = 0 Then strErr = CheckNameError(ThatsNull(.Item(1, 1)), False, 128)
            If Len(strErr) = 0 Then strErr = CheckNameError(ThatsNull(.Item(.Rows.Count - 1, 1)), True, 255)
        End With
		
		If Len(strErr) = 0 Then
			
			If frmTop.CheckHCOverlap(msCode, GetPlantHCWord2Num(ThatsNull(grid.Item(0, 1)))) = True Then
				strErr = "すでに同じH.C.のデータが存在します。H.C.の値を確認してください。"
			Else
				'ＯＫ
			End If
		End If
		
		CheckInputError = strErr
		
		If Err.Number Then Err.Clear()
	End Function
	
	Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
		On Error Resume Next
		
		mbCancel = True
		Me.DialogResult = Windows.Forms.DialogResult.Cancel
		
		If Err.Number Then Err.Clear()
	End Sub
	
	Private Sub dlgEditWoodSub_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
		On Error Resume Next
		
		' A title-bar close leaves DialogResult at None, so it counts as cancel; a close after OK
		' carries DialogResult OK and leaves mbCancel false.
		If e.CloseReason = CloseReason.UserClosing AndAlso DialogResult = DialogResult.None Then
			mbCancel = True
		End If
		
		If Err.Number Then Err.Clear()
	End Sub
	
	Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
		On Error Resume Next
		
		Dim strErr As String
		strErr = CheckInputError()
		
		If strErr <> "" Then
			MsgBox(strErr)
			' The OK button carries no DialogResult (Mono starts closing the moment one is set),
			' so the dialog stays open after an error.
			Me.DialogResult = Windows.Forms.DialogResult.None
		Else
			
			mbCancel = False
			
			With grid
				' Only column 1 of rows 0–3 is read back; the H.C. text is stored as entered and
				' converted to a number only by the HC getter.
				msText(0) = ThatsNull(.Item(0, 1))
				msText(1) = ThatsNull(.Item(1, 1))
				msText(2) = ThatsNull(.Item(2, 1))
				msText(3) = ThatsNull(.Item(3, 1))
				
				' The memo is the last row, row 4 with the five rows InitGrid creates.
				msMemo = ThatsNull(.Item(.Rows.Count - 1, 1))
			End With
			
			Me.DialogResult = Windows.Forms.DialogResult.OK
		End If
		
		If Err.Number Then
			' Errors are shown only in staff mode and are cleared either way.
			If gbStaffMode Then MsgBox(Err.Description, MsgBoxStyle.Critical, "cmdOK_Click")
			Err.Clear()
		End If
		
		If Err.Number Then Err.Clear()
	End Sub
	
	'インポートフォームの初期化
	Private Sub InitGrid()
		' Builds a 4-column, 5-row grid: column 0 holds labels, column 1 the values. Merges are
		' row 0 columns 2–3 (hint text), rows 1, 2 and 4 across columns 1–3, and row 3 columns
		' 2–3.
		On Error Resume Next
		
		Dim objCellStyle As CellStyle = Nothing
		Dim objCellRange As CellRange
		
        With Me.grid
            .Cols.Count = 4
            .Rows.Count = 5

            .Styles.Normal.WordWrap = True

            .AllowMerging = AllowMergingEnum.Custom

            '結合
            With Me.grid
                objCellRange = .GetCellRange(0, 2, 0, 3)
                .MergedRanges.Add(objCellRange)

                objCellRange = .GetCellRange(1, 1, 1, 3)
                .MergedRanges.Add(objCellRange)

                objCellRange = .GetCellRange(2, 1, 2, 3)
                .MergedRanges.Add(objCellRange)

                objCellRange = .GetCellRange(3, 2, 3, 3)
                .MergedRanges.Add(objCellRange)

                objCellRange = .GetCellRange(4, 1, 4, 3)
                .MergedRanges.Add(objCellRange)

            End With

            '固定列
            .Item(0, 0) = "H.C."
            .Item(1, 0) = "名称"
            .Item(2, 0) = "規格"
            .Item(3, 0) = "単位"

            .Item(.Rows.Count - 1, 0) = "メモ"

            .Item(0, 2) = "中木：樹高(ｍ)、高木：幹周(㎝)" & vbCrLf & _
                          "芝･地被･草花：リストから選択"

            .Item(0, 3) = .Item(0, 2)

            ' Every cell given this style becomes read-only, because its back colour equals
            ' mlColorButtonShadow.
            .Styles.Add("BackColorShadow")
            .Styles("BackColorShadow").BackColor = ColorTranslator.FromOle(mlColorButtonShadow)
            .Styles("BackColorShadow").Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9)
            objCellRange = .GetCellRange(0, 2, 0, 3) '規格のセル結合
            objCellRange.Style = .Styles("BackColorShadow")

            objCellRange = .GetCellRange(3, 3, 3, 3) '単位の下のセル
            objCellRange.Style = .Styles("BackColorShadow")

            '結合
            With .Rows(0) : .AllowMerging = True : End With
            With .Rows(1) : .AllowMerging = True : End With
            With .Rows(2) : .AllowMerging = True : End With
            With .Rows(3) : .AllowMerging = True : End With

            With .Rows(.Rows.Count - 1) : .AllowMerging = True : End With

            ' Shading the whole label column keeps the labels from being edited.
            objCellRange = .GetCellRange(0, 0, .Rows.Count - 1, 0) '項目欄のすべて
            objCellRange.Style = .Styles("BackColorShadow")

            ' With five rows this range is just cell (3,2), which with (3,3) above shades the
            ' merged block right of the unit value.
            objCellRange = .GetCellRange(3, 2, .Rows.Count - 2, 2) '単位の下のセル
            objCellRange.Style = .Styles("BackColorShadow")

            'データ
            .Item(0, 1) = msText(0)
            .Item(1, 1) = msText(1)
            .Item(2, 1) = msText(2)
            .Item(3, 1) = msText(3)

            .Item(.Rows.Count - 1, 1) = msMemo

            'フォーマット
            objCellRange = .GetCellRange(0, 1) 'ｺｰﾄﾞ
            objCellRange.StyleNew.TextAlign = TextAlignEnum.LeftCenter

            objCellRange = .GetCellRange(1, 1, 2, 3) '名称・規格
            objCellRange.StyleNew.TextAlign = TextAlignEnum.LeftCenter

            objCellRange = .GetCellRange(3, 0, .Rows.Count - 1, 0) '単位の下のセル
            objCellRange.StyleNew.TextAlign = TextAlignEnum.LeftCenter

            objCellRange = .GetCellRange(3, 2, .Rows.Count - 1, 2) '単位の下のセル
            objCellRange.StyleNew.TextAlign = TextAlignEnum.LeftCenter

            objCellRange = .GetCellRange(.Rows.Count - 1, 1, .Rows.Count - 1, 3) '単位の下のセル
            objCellRange.StyleNew.TextAlign = TextAlignEnum.LeftCenter


            ' Rows get twice the default height so the wrapped two-line hint in row 0 fits.
            SetGridAllRowHeight(Me.grid, .Rows.DefaultSize * 2)

            ' Grid height is five row heights plus its border; for example, rows of 40 pixels and
            ' a 4-pixel border give 204.
            .Height = .Rows.Count * .Rows(0).Height _
                   + (.Height - .ClientSize.Height)

            .ScrollBars = ScrollBars.None
            ' Each of the four columns takes a quarter of the client width, truncated by Int.
            SetGridAllColWidth(Me.grid, Int(.ClientSize.Width / 4))
            ' Form height is the grid height plus the form's title and border height plus the
            ' grid's top offset twice, so the gap below the grid equals the gap above it.
            Me.Height = .Height + (Me.Height - ClientRectangle.Height) + .Top * 2 '縦サイズ＝コントロールの高さ+ボタンの高さ＋ボタンと上枠の距離＊2＋タイトル高さ

            ' The cursor starts on the H.C. value cell, the first editable cell.
            .Select(0, 1)

        End With


        If Err.Number Then Err.Clear()
    End Sub
	
	''' <summary>
	''' H.C. text in row 0 is converted from full-width to half-width after editing; the
	''' RowColChange call then refreshes IME mode, combo list and editability.
	''' </summary>
	Private Sub grid_AfterEdit(ByVal sender As Object, ByVal e As RowColEventArgs) Handles grid.AfterEdit
		On Error Resume Next
		
		
		With grid
			If .Row = 0 Then
				.Item(e.Row, e.Col) = StrConv(ThatsNull(.Item(e.Row, e.Col)), VbStrConv.Narrow)
			End If
		End With
		
		Call grid_RowColChange(grid, New System.EventArgs())
		
		If Err.Number Then Err.Clear()
	End Sub
	
	''' <summary>
	''' When the target cell is shaded, the move is cancelled and the code instead walks in the
	''' direction of travel, along the same column for vertical moves or the same row for horizontal
	''' moves, to the first unshaded cell. For example, moving right from (0,1) onto (0,2) finds
	''' columns 2 and 3 both shaded, so no new target is set and the cursor stays at (0,1).
	''' </summary>
	Private Sub grid_BeforeRowColChange(ByVal sender As Object, ByVal e As RangeEventArgs) Handles grid.BeforeRowColChange
		On Error Resume Next
		
		Dim nRow As Integer
		
		With grid
			If Not (e.NewRange.r1 < 0) Then
				
				If CompareGridBackColor(grid, e.NewRange.r1, e.NewRange.c1, mlColorButtonShadow) Then
					If e.OldRange.r1 <> e.NewRange.r1 Then
						If e.OldRange.r1 > e.NewRange.r1 Then
							For nRow = e.NewRange.r1 To 0 Step -1
								If Not CompareGridBackColor(grid, nRow, e.NewRange.c1, mlColorButtonShadow) Then
									.Row = nRow
									Exit For
								End If
							Next 
						Else
							For nRow = e.NewRange.r1 To .Rows.Count - 1
								If Not CompareGridBackColor(grid, nRow, e.NewRange.c1, mlColorButtonShadow) Then
									.Row = nRow
									Exit For
								End If
							Next 
						End If
					Else
						If e.OldRange.c1 <> e.NewRange.c1 Then
							If e.OldRange.c1 > e.NewRange.c1 Then
								For nRow = e.NewRange.c1 To 0 Step -1
									If Not CompareGridBackColor(grid, e.NewRange.r1, nRow, mlColorButtonShadow) Then
										.Col = nRow
										Exit For
									End If
								Next 
							Else
								For nRow = e.NewRange.c1 To .Cols.Count - 1
									If Not CompareGridBackColor(grid, e.NewRange.r1, nRow, mlColorButtonShadow) Then
										.Col = nRow
										Exit For
									End If
								Next 
							End If
						End If
					End If
					
					e.Cancel = True
				End If
			End If
		End With
		
		If Err.Number Then Err.Clear()
	End Sub
	
	''' <summary>
	''' Limits the text as it is typed, counting bytes in Shift-JIS, where full-width characters
	''' take two bytes. For example, the unit row's 12-byte limit allows six full-width characters.
	''' </summary>
	Private Sub grid_ChangeEdit(ByVal sender As Object, ByVal e As EventArgs) Handles grid.ChangeEdit
		
		Dim lMaxByte As Integer
		
		With grid
			Select Case .Row
				Case 0 'HCW
					lMaxByte = 10
				Case 1, 2 '名称、規格
					lMaxByte = 128
				Case 3 '単位
					lMaxByte = 12
				Case .Rows.Count - 1 'メモ
					lMaxByte = 255
				Case Else
					lMaxByte = 10
			End Select
			
			If (System.Text.Encoding.GetEncoding("Shift-JIS").GetByteCount(.Editor.Text) > lMaxByte) Then .Editor.Text = GetLeftB(.Editor.Text, lMaxByte)
		End With
		
		If Err.Number Then Err.Clear()
	End Sub
	
	''' <summary>
	''' Applies the current cell's IME mode, combo list and editability when focus enters the grid.
	''' </summary>
	Private Sub grid_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles grid.Enter
		On Error Resume Next
		
		Call grid_RowColChange(grid, New System.EventArgs())
		
		If Err.Number Then Err.Clear()
	End Sub
	
	''' <summary>
	''' Adds editing shortcuts: Delete opens the editor with empty text, Ctrl+C copies a non-empty
	''' cell, Ctrl+V pastes, and Ctrl+X runs this handler twice, first as Ctrl+C and then as Delete.
	''' </summary>
	Private Sub grid_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles grid.KeyDown
		On Error Resume Next
		
		Dim strTmp As String
		
		With grid
			If .Row >= .Rows.Fixed And .Row <= .Rows.Count - 1 Then
				Select Case e.KeyCode
					Case System.Windows.Forms.Keys.Delete
						.StartEditing()
						.Editor.Text = ""
					Case System.Windows.Forms.Keys.C
						If e.Control = True Then
							If ThatsNull(.Item(.Row, .Col)) <> "" Then
								My.Computer.Clipboard.SetText(ThatsNull(.Item(.Row, .Col)))
							End If
						End If
					Case System.Windows.Forms.Keys.V
						If e.Control = True Then
							
							
							strTmp = My.Computer.Clipboard.GetText
							' Only the first tab-separated field is pasted, so copied spreadsheet
							' cells "A", tab, "B" paste as "A".
							If InStr(1, strTmp, vbTab) > 0 Then strTmp = VB.Left(strTmp, InStr(1, strTmp, vbTab) - 1)
							
							If strTmp <> "" Then
								.StartEditing()
								.Editor.Text = strTmp
							End If
						End If
					Case System.Windows.Forms.Keys.X
						If e.Control = True Then
							grid_KeyDown(grid, New System.Windows.Forms.KeyEventArgs(System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.C))
							grid_KeyDown(grid, New System.Windows.Forms.KeyEventArgs(System.Windows.Forms.Keys.Delete))
						End If
				End Select
				
			End If
		End With
		
		If Err.Number Then
			If gbStaffMode Then MsgBox(Err.Description, MsgBoxStyle.Critical, "grid_KeyDown")
			Err.Clear()
		End If
	End Sub
	
	''' <summary>
	''' Row 0 turns the IME off and offers the list from GetHCComboList; the other rows turn the IME
	''' on with no list. Editing is allowed only where the current cell is unshaded.
	''' </summary>
	Private Sub grid_RowColChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles grid.RowColChange
		On Error Resume Next
		
		
		With grid
			Select Case .Row
				Case 0
					.ImeMode = System.Windows.Forms.ImeMode.Off
					.ComboList = GetHCComboList(True)
				Case 1, 2
					.ImeMode = System.Windows.Forms.ImeMode.On
					.ComboList = ""
				Case 3
					.ImeMode = System.Windows.Forms.ImeMode.On
					.ComboList = ""
				Case Else
					.ImeMode = System.Windows.Forms.ImeMode.On
					.ComboList = ""
			End Select
			.AllowEditing = Not CompareGridBackColor(grid, .Row, .Col, mlColorButtonShadow)
		End With
		
		If Err.Number Then Err.Clear()
	End Sub
	
	Private Sub grid_StartEdit(ByVal sender As Object, ByVal e As RowColEventArgs) Handles grid.StartEdit
		On Error Resume Next
		
		' A second guard that stops editing from starting on a shaded cell even when navigation
		' has landed there.
		e.Cancel = CompareGridBackColor(grid, e.Row, e.Col, mlColorButtonShadow)
		
		If Err.Number Then Err.Clear()
	End Sub
	
	''' <summary>
	''' Checks the editor text per row before it is committed; cancelling keeps the editor open with
	''' the text unchanged.
	''' </summary>
	Private Sub grid_ValidateEdit(ByVal sender As Object, ByVal e As ValidateEditEventArgs) Handles grid.ValidateEdit
		On Error Resume Next
		
		Dim strErr As String
		strErr = ""
		
		With grid
			Select Case .Row
				Case 0 'コード
					strErr = CheckHcwError(GetPlantHCWord2Num(.Editor.Text))
                    If strErr <> "" Then strErr = "H.C. : " & strErr
                Case 1 '名称
                    strErr = CheckNameError(.Editor.Text, True, 128)
                Case 2 '規格
                    strErr = CheckNameError(.Editor.Text, True, 128)
                Case 3 '単位
                    If e.Col = 1 Then
                        If Trim(.Editor.Text) = "" Then
                            ' A blank unit is replaced with a full-width space before the length
                            ' check, so a committed unit cell is not left empty.
                            .Editor.Text = "　" '全角空白
                        End If
                        strErr = CheckNameError(.Editor.Text, True, 12)
                    ElseIf e.Col = 3 Then
                        strErr = CheckNameError(.Editor.Text, True, 128)
                    End If
                Case .Rows.Count - 1 'メモ
                    strErr = CheckNameError(.Editor.Text, True, 255)
            End Select
		End With
		
		If Len(strErr) <> 0 Then
			MsgBox(strErr, MsgBoxStyle.Critical, "入力エラー")
			e.Cancel = True
		End If
		
		If Err.Number Then Err.Clear()
	End Sub
	
	''' <summary>
	''' Removes only CR/LF pairs and tabs. For example, "ab", CR LF, "c" becomes "abc", while a lone
	''' CR or LF is kept.
	''' </summary>
	Private Function EraseNoNeedWord(ByVal s As String) As String
		On Error Resume Next
		
		
		Dim strTmp As String
		
		strTmp = Replace(s, vbCrLf, "")
		strTmp = Replace(strTmp, vbTab, "")
		
		EraseNoNeedWord = strTmp
		
		If Err.Number Then Err.Clear()
	End Function
End Class
