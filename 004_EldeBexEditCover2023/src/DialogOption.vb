' Shows and stores the cover editor's options: grid display, drag snapping unit, item borders,
' five item colours, text display mode and default font. InitOptionData fills the m-fields from
' the SetEditCover, SetOption and PrintWidth tables, and InitData (run on Load) copies them onto
' the controls. OK validates the grid spacing, copies the controls back into the fields, applies
' them to frmTop and frmProp, then writes SetEditCover rows 1001–1012 and SetOption row 632. Other
' code reads the saved values through the read-only properties and snaps coordinates with
' RoundUnit and RoundUnitReal. The picture and estimate-file buttons act directly on frmTop and
' gclsCover, and every handler swallows runtime errors with On Error Resume Next.
Option Strict Off
Option Explicit On

Imports LpHandleDao

Friend Class DialogOption
	Inherits System.Windows.Forms.Form
	
	Private mbItemBorder As Boolean 'オプション ダイアログ用
	''' <summary>
	''' Five OLE colour integers at indices 0–4, stored under IDs 1004–1008 and shown as the
	''' BackColor of cmdColor0 to cmdColor4.
	''' </summary>
	Private mlColor(4) As Integer 'オプション ダイアログ用
	''' <summary>
	''' Pipe-joined text built in InitOptionData from PrintWidth row 11; msTableColWidth is built
	''' the same way from row 12.
	''' </summary>
	Private msTableColText As String ' 明細部　タイトル印刷用
	Private msTableColWidth As String ' 明細部　タイトル印刷用
	''' <summary>
	''' Indexed directly by SetOption ID, so only slots 601–699 are filled; 631–633 hold text and
	''' the rest integers, and slot 632 holds the default font name.
	''' </summary>
	Private mvOption(699) As Object
	Private mbShowGrid As Boolean 'オプション ダイアログ用
	Private mbUseDragUnit As Boolean 'オプション ダイアログ用
	''' <summary>
	''' Grid spacing in millimetres (ID 1001); OK accepts only whole values from 1 to 10.
	''' </summary>
	Private mcDragUnit As Decimal 'オプション ダイアログ用
	Private mnShowTextMode As Integer 'オプション ダイアログ用

	''' <summary>
	''' The old image is kept in a local so it can be disposed once the picture box no longer refers
	''' to it, then the paper is repainted.
	''' </summary>
	Private Sub cmdClearBackPic_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClearBackPic.Click
		On Error Resume Next
		
		Dim oldBackPic As Image = frmTop.imgBackPic.Image
		frmTop.imgBackPic.Image = Nothing
		If oldBackPic IsNot Nothing Then oldBackPic.Dispose()
		frmTop.RefreshPaper()
		
		If Err.Number <> 0 Then
			Err.Clear()
		End If
	End Sub
	Private Sub cmdEditItem_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdEditItem.Click
		On Error Resume Next
		
		Dim blnOK As Boolean
		
		Using frmCoverTitle = New DialogCoverEditItem
			frmCoverTitle.ShowForm()
			' The result is read inside the Using block, before the dialog is disposed.
			blnOK = (frmCoverTitle.DialogResult = Windows.Forms.DialogResult.OK)
		End Using
		
		'OKの時
		If blnOK Then
			' Titles are reloaded before the cover layout is rebuilt from them.
			gclsCover.LoadTitle()
			frmTop.LoadCover196()
		End If
		
		If Err.Number <> 0 Then
			Err.Clear()
		End If
	End Sub
	Private Sub cmdLoadBackPic_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdLoadBackPic.Click
		On Error Resume Next
		
		Using CommonDialog = New OpenFileDialog
			CommonDialog.CheckFileExists = True 'ファイルの存在チェック
			CommonDialog.CheckPathExists = True 'パスの存在チェック
			CommonDialog.ShowReadOnly = False '読み込み専用オプション
			CommonDialog.Filter = "ピクチャーファイル|*.bmp;*.jpeg;*.jpg;*.gif" 'フィルタ
			CommonDialog.InitialDirectory = gsDataPath
			CommonDialog.FileName = ""
			
			If CommonDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
				If ThatsNull(CommonDialog.FileName).Length > 0 Then
					Dim oldBackPic As Image = frmTop.imgBackPic.Image
					frmTop.imgBackPic.Image = Image.FromFile(CommonDialog.FileName)
					' The identity check keeps the image that was just assigned from being
					' disposed.
					If oldBackPic IsNot Nothing AndAlso oldBackPic IsNot frmTop.imgBackPic.Image Then oldBackPic.Dispose()
					frmTop.RefreshPaper()
				End If
			End If
		End Using
		
		If Err.Number <> 0 Then
			Err.Clear()
		End If
	End Sub
	Private Sub cmdLoadMituFile_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdLoadMituFile.Click
		On Error Resume Next
		
		Dim sDefaultFile As String
		
		' Starts the file dialog in the folder stored in Environ row 1, falling back to the
		' application path when that value has no length.
		sDefaultFile = gclsDbSet.ExecuteScalarString("SELECT SetName FROM Environ WHERE [ID]=1;")
		If Len(sDefaultFile) = 0 Then sDefaultFile = gsAppPath
		
		Using CommonDialog = New OpenFileDialog
			CommonDialog.InitialDirectory = sDefaultFile
			CommonDialog.CheckPathExists = True 'パスの存在チェック
			CommonDialog.ShowReadOnly = False '読み込み専用オプション
			' Accepts the gsOyaKakuchosi extension followed by any digit from 4 to 8.
			CommonDialog.Filter = $"見積書ファイル ({gsOyaTitle}2002以降）|*.{gsOyaKakuchosi}4;*.{gsOyaKakuchosi}5;*.{gsOyaKakuchosi}6;*.{gsOyaKakuchosi}7;*.{gsOyaKakuchosi}8"
			
			'ダイアログボックスを表示する
			If CommonDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
				'ダイアログボックスの「OK」ボタンを押されたとき
				If ThatsNull(CommonDialog.FileName).Length > 0 Then
					'見積書ファイル(*.mit2002以降）をデータセットから呼出す
					gclsCover.LoadData(CommonDialog.FileName)
					' After the data is loaded, the control texts are refreshed before the paper
					' is repainted.
					frmTop.SetCtrText()
					frmTop.RefreshPaper()
				End If
			End If
		End Using
		
		If Err.Number <> 0 Then
			Err.Clear()
		End If
	End Sub
	Private Sub frmOption_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		On Error Resume Next
		
		hlp.HelpNamespace = gsAppPath & "Help\EditCover.chm" 'chmファイルを指定する
		hlp.SetHelpNavigator(Me, HelpNavigator.TopicId) 'ID検索
		hlp.SetHelpKeyword(Me, ThatsNullNum(genumHelpId.eOption).ToString()) 'Chm内ＩＤを指定値)
		
		' Runs on every opening, so values are re-read from the database and changes that were
		' never confirmed with OK are dropped.
		InitData()
		
		If Err.Number <> 0 Then
			Err.Clear()
		End If
	End Sub
	Friend Sub InitData()
		On Error Resume Next
		
		' Must run first: every control below is filled from the fields that this call loads.
		InitOptionData()
		
		chkShowGrid.Checked = mbShowGrid
		chkDragUnit.Checked = mbUseDragUnit
		txtDragUnit.Text = CStr(mcDragUnit)
		
		chkItemBorder.Checked = mbItemBorder
		
		' Colours are stored as OLE integers and converted for display; cmdOK_Click converts them
		' back with ToOle.
		cmdColor0.BackColor = System.Drawing.ColorTranslator.FromOle(mlColor(0))
		cmdColor1.BackColor = System.Drawing.ColorTranslator.FromOle(mlColor(1))
		cmdColor2.BackColor = System.Drawing.ColorTranslator.FromOle(mlColor(2))
		cmdColor3.BackColor = System.Drawing.ColorTranslator.FromOle(mlColor(3))
		cmdColor4.BackColor = System.Drawing.ColorTranslator.FromOle(mlColor(4))
		
		' Any stored mode other than 0 selects the second option.
		If mnShowTextMode = 0 Then
			optShowTextMode0.Checked = True
		Else
			optShowTextMode1.Checked = True
		End If
		
		cboFont.Items.Add("ＭＳ 明朝")
		cboFont.Items.Add("ＭＳ ゴシック")
		
		' Selecting index 0 gives a default, and setting Text then shows the stored font name,
		' which does not have to be one of the two listed fonts.
		cboFont.SelectedIndex = 0
		cboFont.Text = ThatsNull(mvOption(632))
		
		fra2.Text = $"{gsOyaTitleY}の表紙データ"
		lbl2.Text = $"{gsOyaTitleY}の表紙データ 【題】"
		lbl3.Text = $"{gsOyaTitleY}の表紙データ 【値】"
		lbl4.Text = $"{gsOyaTitleY}の表紙データ 【題＋値】"
		
		
		If Err.Number <> 0 Then
			Err.Clear()
		End If
	End Sub
	
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		On Error Resume Next
		' Closes the modal dialog without touching the fields, so the properties keep their last
		' saved values.
		DialogResult = System.Windows.Forms.DialogResult.Cancel
		
		If Err.Number <> 0 Then
			Err.Clear()
		End If
	End Sub
	
	''' <summary>
	''' One handler serves all five colour buttons; the button's own BackColor holds the pending
	''' choice until OK copies it into mlColor.
	''' </summary>
	Private Sub cmdColor_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdColor0.Click, cmdColor1.Click, cmdColor2.Click, cmdColor3.Click, cmdColor4.Click
		On Error Resume Next
		Dim cmdColor As Button
		cmdColor = TryCast(eventSender, Button)
		
		'コマンドボタンのクリックされた色を取得する
		Using CommonDialog = New ColorDialog
			CommonDialog.Color = cmdColor.BackColor
			If CommonDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then cmdColor.BackColor = CommonDialog.Color
		End Using
		
		If Err.Number <> 0 Then
			Err.Clear()
		End If
	End Sub
	''' <summary>
	''' Returns no text when the grid spacing is valid and the error message otherwise; e.g. 7
	''' passes, while 0 or 11 fails, and any conversion error jumps to L0 and returns the same
	''' message.
	''' </summary>
	Private Function MS_InputErr() As String
		On Error GoTo L0
		Dim n As Integer
		n = ThatsNullInt(txtDragUnit.Text)
		
		If n >= 1 And n <= 10 Then
			' Writes the converted integer back so that cmdOK_Click's CDec reads a clean value.
			txtDragUnit.Text = CStr(n) 'テキストボックスに表示する
			MS_InputErr = ""
		Else
			Return "グリッドの間隔は 1㎜ ～ 10㎜ の範囲で設定してください。"
		End If
		Exit Function
L0: 
		MS_InputErr = "グリッドの間隔は 1㎜ ～ 10㎜ の範囲で設定してください。"
		Err.Clear()
	End Function
	Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
		On Error Resume Next
		
		Dim sErr As String
		Dim nId, i As Integer
		Dim cNumeric As Decimal
		Dim sExplain As String = ""
		
		' Validation runs before anything is changed, so a bad value leaves every setting as it
		' was.
		sErr = MS_InputErr()
		If Len(sErr) > 0 Then
			MsgBox(sErr, MsgBoxStyle.Critical, gsTitle)
			txtDragUnit.Focus()
			Exit Sub
		End If
		
		Cursor = System.Windows.Forms.Cursors.WaitCursor
		
		mlColor(0) = System.Drawing.ColorTranslator.ToOle(cmdColor0.BackColor)
		mlColor(1) = System.Drawing.ColorTranslator.ToOle(cmdColor1.BackColor)
		mlColor(2) = System.Drawing.ColorTranslator.ToOle(cmdColor2.BackColor)
		mlColor(3) = System.Drawing.ColorTranslator.ToOle(cmdColor3.BackColor)
		mlColor(4) = System.Drawing.ColorTranslator.ToOle(cmdColor4.BackColor)
		
		mbShowGrid = chkShowGrid.CheckState <> System.Windows.Forms.CheckState.Unchecked
		mcDragUnit = CDec(txtDragUnit.Text)
		mbUseDragUnit = chkDragUnit.CheckState <> System.Windows.Forms.CheckState.Unchecked
		If optShowTextMode0.Checked Then
			mnShowTextMode = 0
		Else
			mnShowTextMode = 1
		End If
		
		mbItemBorder = chkItemBorder.CheckState <> Windows.Forms.CheckState.Unchecked
		mvOption(632) = cboFont.Text
		
		' The new settings are applied to the open forms before they are saved, and RefreshPaper
		' comes last so that the repaint sees all of them.
		frmProp.DefaultFontName = cboFont.Text
		
		'表示文字を対応する文字列に変換して表示する
		frmTop.SetShowTextMode(mnShowTextMode)
		frmTop.SetCtrBorder(0)
		frmTop.SetCtrColor(0)
		frmTop.SetDefaultFont(CStr(mvOption(632)))
		frmTop.RefreshPaper()
		
		'データベース登録
		Using rsGet = gclsDbSet.DataTable("SELECT * FROM SetEditCover;")
			For i = 1 To 12
				' Choose maps i = 1..12 to IDs 1001..1012, i.e. nId = 1000 + i.
				nId = CType(Choose(i, 1001, 1002, 1003, 1004, 1005, 1006, 1007, 1008, 1009, 1010, 1011, 1012), Integer)
				
				Dim rows = rsGet.Select("ID=" & nId.ToString())
				' Inserts a missing row so the UPDATE below always has a row to change.
				If rows.Length = 0 Then
					Dim sSql = "INSERT INTO SetEditCover(ID) VALUES (" & nId.ToString() & ")"
					gclsDbSet.Execute(sSql)
				End If
				
				'データの登録
				Select Case nId
					Case 1001
						cNumeric = mcDragUnit
						sExplain = "cDragUnit 単位:㎜"
					Case 1002
						' CInt(True) is -1 in VB, so booleans are stored as -1 or 0 and read back
						' through ThatsNullBln.
						cNumeric = CInt(mbUseDragUnit)
						sExplain = "bUseDragUnit"
					Case 1003
						cNumeric = CInt(mbItemBorder)
						sExplain = "bItemBorder"
					Case 1004
						cNumeric = mlColor(0)
						sExplain = "lColor0"
					Case 1005
						cNumeric = mlColor(1)
						sExplain = "lColor1"
					Case 1006
						cNumeric = mlColor(2)
						sExplain = "lColor2"
					Case 1007
						cNumeric = mlColor(3)
						sExplain = "lColor3"
					Case 1008
						cNumeric = mlColor(4)
						sExplain = "lColor4"
					Case 1009
						' IDs 1009 and 1010 are written as -1 with a "-" description and are never
						' read in InitOptionData.
						cNumeric = -1
						sExplain = "-"
					Case 1010
						cNumeric = -1
						sExplain = "-"
					Case 1011
						cNumeric = CInt(mbShowGrid)
						sExplain = "mbShowGrid"
					Case 1012
						cNumeric = CInt(mnShowTextMode)
						sExplain = "mnShowTextMode"
				End Select
				Dim sqlUpdate = $"UPDATE SetEditCover SET num={cNumeric}, Explain='{sExplain}' WHERE [ID]={nId}"
				gclsDbSet.Execute(sqlUpdate)
			Next
		End Using
		
		' Single quotes in the font name are doubled so the SQL string literal stays intact.
		gclsDbSet.Execute($"UPDATE SetOption SET Contents='{Replace(ThatsNull(mvOption(632)), "'", "''")}' WHERE [ID]=632;")
		
		Cursor = System.Windows.Forms.Cursors.Default
		
		' Setting OK closes the modal dialog for the caller.
		DialogResult = System.Windows.Forms.DialogResult.OK
		
		If Err.Number <> 0 Then
			Err.Clear()
		End If
	End Sub
	'グリッドに合わせた座標を取得する（表示倍率を掛けた画面上の座標）
	Friend Function RoundUnit(ByVal nValue As Integer, Optional ByVal cPlusMM As Decimal = 0) As Integer
		' Converts a screen coordinate to unzoomed pixels, snaps it, then scales back; e.g. at
		' zoom 2, 100 is snapped as 50 and the result is doubled.
		RoundUnit = RoundUnitReal(nValue / gcZoomEditPer, cPlusMM) * gcZoomEditPer
	End Function
	'グリッドに合わせた座標を取得する
	Friend Function RoundUnitReal(ByVal nValue As Integer, Optional ByVal cPlusMM As Decimal = 0) As Integer
		On Error Resume Next
		
		Dim cMm As Decimal
		
		' Keeps one decimal of the offset, so 1.23 becomes Int(12.3) * 0.1 = 1.2 before it is
		' added in millimetres.
		cPlusMM = Int(cPlusMM * 10) * 0.1
		
		' Same condition as UseDragUnit: snapping needs both the checkbox and a positive unit.
		If mcDragUnit > 0 And mbUseDragUnit Then
			cMm = GetScalePixelsToMm(nValue) / mcDragUnit
			
			' The millimetre value is cut to whole grid steps by RoundDown, multiplied back by the
			' unit, and then the offset is added.
			cMm = RoundDown(cMm, 0) * mcDragUnit + cPlusMM
			
			RoundUnitReal = GetScaleMmToPixels(cMm)
		Else
			' Without a grid, the value is rounded to 0.1 mm; e.g. 12.34 mm becomes 12.3, and an
			' offset of 1.2 gives 13.5 mm.
			cMm = Math.Round(GetScalePixelsToMm(nValue), 1) + cPlusMM
			
			RoundUnitReal = GetScaleMmToPixels(cMm)
			
		End If
		
		If Err.Number <> 0 Then
			Err.Clear()
		End If
	End Function
	
	''' <summary>
	''' Every property returns the last loaded or saved value, not the current state of the
	''' controls.
	''' </summary>
	Friend ReadOnly Property ShowGrid() As Boolean
		Get
			On Error Resume Next
			ShowGrid = mbShowGrid
			
			If Err.Number <> 0 Then
				Err.Clear()
			End If
		End Get
	End Property
	
	Friend ReadOnly Property ShowTextMode() As Integer
		Get
			On Error Resume Next
			ShowTextMode = mnShowTextMode
			
			If Err.Number <> 0 Then
				Err.Clear()
			End If
		End Get
	End Property
	
	Friend ReadOnly Property UseDragUnit() As Boolean
		Get
			On Error Resume Next
			UseDragUnit = mcDragUnit > 0 And mbUseDragUnit
			
			If Err.Number <> 0 Then
				Err.Clear()
			End If
		End Get
	End Property
	
	Friend ReadOnly Property DragUnit() As Decimal
		Get
			On Error Resume Next
			DragUnit = mcDragUnit
			
			If Err.Number <> 0 Then
				Err.Clear()
			End If
		End Get
	End Property
	
	Friend ReadOnly Property ItemBorder() As Boolean
		Get
			On Error Resume Next
			ItemBorder = mbItemBorder
			
			If Err.Number <> 0 Then
				Err.Clear()
			End If
		End Get
	End Property
	
	''' <summary>
	''' Default indexer over mlColor; an index outside 0–4 raises an error that is swallowed, so 0
	''' is returned.
	''' </summary>
	Default Friend ReadOnly Property ItemColor(ByVal Index As Integer) As Integer
		Get
			On Error Resume Next
			ItemColor = mlColor(Index)
			
			If Err.Number <> 0 Then
				Err.Clear()
			End If
		End Get
	End Property
	
	Friend ReadOnly Property TableColText() As String
		Get
			On Error Resume Next
			TableColText = msTableColText
			
			If Err.Number <> 0 Then
				Err.Clear()
			End If
		End Get
	End Property
	
	Friend ReadOnly Property TableColWidth() As String
		Get
			On Error Resume Next
			TableColWidth = msTableColWidth
			
			If Err.Number <> 0 Then
				Err.Clear()
			End If
		End Get
	End Property
	
	''' <summary>
	''' Slots never loaded from SetOption return Nothing.
	''' </summary>
	Friend ReadOnly Property GetOption(ByVal ePrintOption As genumPrintOption) As Object
		Get
			On Error Resume Next
			GetOption = mvOption(ePrintOption)
			
			If Err.Number <> 0 Then
				Err.Clear()
			End If
		End Get
	End Property
	
	Private Sub txtDragUnit_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtDragUnit.Enter
		On Error Resume Next
		
		' Selects the whole text on entry so that typing replaces it.
		txtDragUnit.SelectionStart = 0
		txtDragUnit.SelectionLength = Len(txtDragUnit.Text)
		
		If Err.Number <> 0 Then
			Err.Clear()
		End If
	End Sub
	
	Private Sub txtDragUnit_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtDragUnit.KeyPress
		Dim nAsc As Integer
		nAsc = Asc(eventArgs.KeyChar)
		On Error Resume Next
		
		' TenKeyOnly may change the key; a result of 0 marks it as rejected and the event is then
		' handled.
		nAsc = TenKeyOnly(nAsc, txtDragUnit, 0, False, 0)
		
		If Err.Number <> 0 Then
			Err.Clear()
		End If
		eventArgs.KeyChar = Chr(nAsc)
		If nAsc = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	Private Sub InitOptionData()
		Dim i, nId As Integer
		Dim nSum As Integer
		'SetEditCover
		Using rsGet = gclsDbSet.DataTable("SELECT * FROM SetEditCover")
			Dim mid As Decimal
			' IDs not present in the table leave their fields unchanged; if an ID appears twice,
			' the later row wins.
			For i = 0 To rsGet.Rows.Count - 1
				mid = ThatsNullNum(rsGet.Rows(i)("ID"))
				
				' Read through ThatsNullInt, so any fraction in the stored unit is dropped.
				If mid = 1001 Then mcDragUnit = CDec(ThatsNullInt(rsGet.Rows(i)("num")))
				
				If mid = 1002 Then mbUseDragUnit = ThatsNullBln(rsGet.Rows(i)("num"), False)
				
				If mid = 1003 Then mbItemBorder = ThatsNullBln(rsGet.Rows(i)("num"), False)
				
				If mid = 1004 Then mlColor(0) = ThatsNullInt(rsGet.Rows(i)("num"))
				
				If mid = 1005 Then mlColor(1) = ThatsNullInt(rsGet.Rows(i)("num"))
				
				If mid = 1006 Then mlColor(2) = ThatsNullInt(rsGet.Rows(i)("num"))
				
				If mid = 1007 Then mlColor(3) = ThatsNullInt(rsGet.Rows(i)("num"))
				
				If mid = 1008 Then mlColor(4) = ThatsNullInt(rsGet.Rows(i)("num"))
				
				If mid = 1011 Then mbShowGrid = ThatsNullBln(rsGet.Rows(i)("num"), False)
				
				If mid = 1012 Then mnShowTextMode = ThatsNullInt(rsGet.Rows(i)("num"))
			Next 
		End Using
		
		'SetOption
		Using rsGet = gclsDbSet.DataTable("SELECT * FROM SetOption WHERE [ID]>=601 AND [ID]<=699;")
			For i = 0 To rsGet.Rows.Count() - 1
				nId = ThatsNullInt(rsGet.Rows(i)("ID"))
				Select Case nId
					Case 631, 632, 633
						mvOption(nId) = ThatsNull(rsGet.Rows(i)("Contents"))
					Case Else
						mvOption(nId) = ThatsNullInt(rsGet.Rows(i)("Result"))
				End Select
			Next 
		End Using
		
		'PrintWidth
		'表番号11,12 を元に下記へ表示幅を変換する
		Using rsGet = gclsDbSet.DataTable("SELECT * FROM PrintWidth WHERE [ID]=11 OR [ID]=12;")
			For i = 0 To rsGet.Rows.Count - 1
				Select Case ThatsNullInt(rsGet.Rows(i)("ID"))
					Case 11
						' Column 2, then columns 7–12, joined by "|" into seven pieces; columns
						' 3–6 are skipped.
						msTableColText = ThatsNull(rsGet.Rows(i).Item(2))
						For nId = 7 To 12
							msTableColText = msTableColText & "|" & ThatsNull(rsGet.Rows(i).Item(nId))
						Next 
					Case 12
						nSum = 0
						' Columns 2–6 are summed into the first width, so widths 10, 20, 30, 40,
						' 50 give "150|…", matching the single first title piece.
						For nId = 2 To 6
							nSum = nSum + ThatsNullInt(rsGet.Rows(i).Item(nId))
						Next 
						msTableColWidth = CStr(nSum)
						For nId = 7 To 12
							msTableColWidth = msTableColWidth & "|" & ThatsNull(rsGet.Rows(i).Item(nId))
						Next 
				End Select
			Next 
		End Using
	End Sub
End Class
