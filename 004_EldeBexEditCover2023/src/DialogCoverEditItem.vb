' Edits the cover-page items: the six document names in GridFile, standard items (IDs below 100)
' in GridContentA, user-added extended items (IDs 100 and up) in GridContentB, and the price and
' tax label words. Load lays out every grid, then fills the content grids from the CoverItem table
' through LoadCoverItem and the label words from mdlMain globals through LoadKingakuFormat. The
' content-grid rows are the working copy: selecting a row first writes the detail panel back into
' the previous item's row (WriteCoverItem, located by the ID in TextName.Tag) and then reads the
' new row into the panel (ReadCoverItem). OK validates with CheckValueCancel, writes the panel
' back, saves the grid rows to CoverItem, and saves the label words to the globals and the XML
' settings file. Deleting an extended item only hides its row, and the hidden row becomes a DELETE
' when the dialog is saved.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Friend Class DialogCoverEditItem
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Row height in pixels, computed once in Load from GridFile's font. It is applied to every
	''' grid so that rows added later (new items, value-list entries) match the existing rows.
	''' </summary>
	Dim mlRowHeight As Integer
	''' <summary>
	''' OLE colour taken from GridContentA's fixed-row background. Content cells painted with this
	''' colour are read-only, and the colour is the only record of that state. SaveCoverItem,
	''' WriteCoverItem and ReadCoverItem compare each cell's back colour with it to decide whether
	''' to write or enable Line, Word1-6 and WordT1-6.
	''' </summary>
	Dim mlNotEditableColor As Integer
	Dim clsObjectEnabled As New classHandleObjectEnabledColor
	''' <summary>
	''' True for the whole of Load, so the content grids' BeforeRowColChange and RowColChange
	''' handlers return at once while the grids are built and filled.
	''' </summary>
	Dim mbLoading As Boolean
	''' <summary>
	''' Set around each Rows.Count change on a content grid, so that row-change events raised by
	''' resizing neither validate nor swap the panel's data.
	''' </summary>
	Dim mbInitializing As Boolean

	''' <summary>
	''' Shows the dialog modally. Any error raised while it is open is cleared here instead of
	''' reaching the caller.
	''' </summary>
	Friend Sub ShowForm()
		On Error Resume Next
		Me.ShowDialog()
		If Err.Number <> 0 Then Err.Clear()
	End Sub

	Private Sub ButtonCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonCancel.Click
		On Error Resume Next
		Me.DialogResult = Windows.Forms.DialogResult.Cancel
		If Err.Number <> 0 Then Err.Clear()
	End Sub
	Private Sub ButtonExAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonExAdd.Click
		On Error Resume Next
		Dim strName As String
		strName = InputBox("追加する項目名を入力してください。" & vbCrLf, "追加項目名の入力")
		If Len(strName) > 0 Then
			With GridContentB
				.Rows.Count = .Rows.Count + 1
				.Item(.Rows.Count - 1, "ID") = GetNewCoverID()
				.Item(.Rows.Count - 1, "Name") = strName
				.Item(.Rows.Count - 1, "Type") = 0
				.Item(.Rows.Count - 1, "Line") = 1
				.Rows(.Rows.Count - 1).Height = mlRowHeight
				' Selecting the new row raises the row-change events, which write the previous
				' item back and load this row into the panel.
				.Row = .Rows.Count - 1
			End With
		End If
		If Err.Number <> 0 Then Err.Clear()
	End Sub
	''' <summary>
	''' Deleting hides the row and zeroes its height instead of removing it, so SaveCoverItem can
	''' still see the ID and delete the stored record. Selection then moves to the nearest visible
	''' row below, else the nearest above, else to no row.
	''' </summary>
	Private Sub ButtonExDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonExDel.Click
		On Error Resume Next
		Dim i As Integer
		Dim dlgResponse As System.Windows.Forms.DialogResult
		Dim bReturnValue As Boolean
		With GridContentB
			If .Row >= .Rows.Fixed Then
				dlgResponse = mdlProc.ShowMessageBox("選択中の項目を削除してよろしいですか？" & vbCrLf & vbCrLf & "項目名：   " & ThatsNull(.Item(.Row, "Name")), "確認メッセージ", MessageBoxButtons.YesNo, MessageBoxIcon.None, MessageBoxDefaultButton.Button2)
				If dlgResponse = Windows.Forms.DialogResult.Yes Then
					.Rows(.Row).Visible = False
					.Rows(.Row).Height = 0
					' Example: data rows 2 to 5 with row 3 already hidden. Deleting row 4 selects
					' row 5; deleting row 5 instead finds nothing below, skips hidden row 3 going
					' up, and selects row 2.
					For i = .Row + 1 To .Rows.Count - 1
						If .Rows(i).Visible = True Then
							.Row = i
							bReturnValue = True
							Exit For
						End If
					Next
					If bReturnValue = False Then
						For i = .Row - 1 To .Rows.Fixed Step -1
							If .Rows(i).Visible = True Then
								.Row = i
								bReturnValue = True
								Exit For
							End If
						Next
					End If
					If bReturnValue = False Then
						' With no row selected, the row-change handler's ReadCoverItem disables
						' the whole panel, and ClearCoverItem has emptied TextName.Tag.
						.Row = -1
					End If
				End If
			End If
		End With
		If Err.Number <> 0 Then Err.Clear()
	End Sub
	''' <summary>
	''' Moves the selected item up (ButtonExMove0) or down (ButtonExMove1) by swapping every cell
	''' value with the nearest visible neighbour, skipping hidden (deleted) rows. CoverOrder is
	''' saved as the grid row index, so the swap changes the stored order. When there is no
	''' selection or no visible neighbour, the only action is a beep.
	''' </summary>
	Private Sub ButtonExMove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonExMove0.Click, ButtonExMove1.Click
		On Error Resume Next
		Dim strTemp() As String
		Dim lIndex As Integer
		Dim lTarget As Integer
		With GridContentB
			If .Row < .Rows.Fixed Then
				Beep()
			ElseIf sender.Equals(ButtonExMove0) Then
				lTarget = .Row - 1
				' Example: current row 5, row 4 hidden, row 3 visible: lTarget goes 4, then 3, and
				' rows 5 and 3 swap. If every row above is hidden, lTarget drops below Rows.Fixed
				' and the move beeps.
				Do While lTarget >= .Rows.Fixed AndAlso Not .Rows(lTarget).Visible
					lTarget = lTarget - 1
				Loop
				If lTarget < .Rows.Fixed Then
					Beep()
				Else
					' The three passes copy the current row into a string array, copy the target
					' over the current row, then copy the array into the target. Values therefore
					' travel as strings, including ID, Type and Line.
					ReDim strTemp(.Cols.Count - 1)
					For lIndex = 0 To .Cols.Count - 1
						strTemp(lIndex) = ThatsNull(.Item(.Row, lIndex))
					Next
					For lIndex = 0 To .Cols.Count - 1
						.Item(.Row, lIndex) = ThatsNull(.Item(lTarget, lIndex))
					Next
					For lIndex = 0 To .Cols.Count - 1
						.Item(lTarget, lIndex) = strTemp(lIndex)
					Next
					' Selection follows the moved item. WriteCoverItem finds rows by ID rather
					' than by index, so the panel's edits still land in the item's new position.
					.Row = lTarget
				End If
			Else
				lTarget = .Row + 1
				Do While lTarget <= .Rows.Count - 1 AndAlso Not .Rows(lTarget).Visible
					lTarget = lTarget + 1
				Loop
				If lTarget > .Rows.Count - 1 Then
					Beep()
				Else
					ReDim strTemp(.Cols.Count - 1)
					For lIndex = 0 To .Cols.Count - 1
						strTemp(lIndex) = ThatsNull(.Item(.Row, lIndex))
					Next
					For lIndex = 0 To .Cols.Count - 1
						.Item(.Row, lIndex) = ThatsNull(.Item(lTarget, lIndex))
					Next
					For lIndex = 0 To .Cols.Count - 1
						.Item(lTarget, lIndex) = strTemp(lIndex)
					Next
					.Row = lTarget
				End If
			End If
		End With
		If Err.Number <> 0 Then Err.Clear()
	End Sub
	''' <summary>
	''' The form closes only after this handler returns, because setting DialogResult does not
	''' interrupt it. WriteCoverItem must run before SaveCoverItem so that edits still sitting in
	''' the panel are stored. When validation fails, the dialog stays open and nothing is saved.
	''' </summary>
	Private Sub ButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
		On Error Resume Next
		If CheckValueCancel() = False Then
			Me.DialogResult = Windows.Forms.DialogResult.OK

			WriteCoverItem()
			SaveCoverItem()
			SaveKingakuFormat()
		End If
		If Err.Number <> 0 Then Err.Clear()
	End Sub
	''' <summary>
	''' Copies the six rows of the price and tax grids into the mdlMain globals, taking column 1 as
	''' the left word and column 3 as the right word. Column 2 holds only the sample number. Each
	''' pair is then stored as "left;right", so a left word A and a right word B give "A;B" under
	''' the key for that document number.
	''' </summary>
	Private Sub SaveKingakuFormat()
		On Error Resume Next
		Dim lIndex As Integer
		Dim strIniFilePath As String
		For lIndex = 0 To 5
			mdlMain.gsCoverPriceLWord(lIndex) = ThatsNull(GridPriceFormat.Item(lIndex + GridPriceFormat.Rows.Fixed, 1))
			mdlMain.gsCoverPriceRWord(lIndex) = ThatsNull(GridPriceFormat.Item(lIndex + GridPriceFormat.Rows.Fixed, 3))
			mdlMain.gsCoverTaxLWord(lIndex) = ThatsNull(GridTaxFormat.Item(lIndex + GridTaxFormat.Rows.Fixed, 1))
			mdlMain.gsCoverTaxRWord(lIndex) = ThatsNull(GridTaxFormat.Item(lIndex + GridTaxFormat.Rows.Fixed, 3))
		Next
		mdlMain.gsCoverTaxNoneWord = TextTaxNoneWord.Text

		' When no settings path comes back, the globals are still updated for this session but
		' nothing is written to the file.
		strIniFilePath = GetLocalSettingFilePath(True)
		If Len(strIniFilePath) > 0 Then
			' The flag is written as "True" on every save, next to the six formatted pairs.
			PutXmlSetting(strIniFilePath, "表紙", "金額表示", "True")
			PutXmlSetting(strIniFilePath, "表紙", "金額表示1", mdlMain.gsCoverPriceLWord(0) + ";" + mdlMain.gsCoverPriceRWord(0))
			PutXmlSetting(strIniFilePath, "表紙", "金額表示2", mdlMain.gsCoverPriceLWord(1) + ";" + mdlMain.gsCoverPriceRWord(1))
			PutXmlSetting(strIniFilePath, "表紙", "金額表示3", mdlMain.gsCoverPriceLWord(2) + ";" + mdlMain.gsCoverPriceRWord(2))
			PutXmlSetting(strIniFilePath, "表紙", "金額表示4", mdlMain.gsCoverPriceLWord(3) + ";" + mdlMain.gsCoverPriceRWord(3))
			PutXmlSetting(strIniFilePath, "表紙", "金額表示5", mdlMain.gsCoverPriceLWord(4) + ";" + mdlMain.gsCoverPriceRWord(4))
			PutXmlSetting(strIniFilePath, "表紙", "金額表示6", mdlMain.gsCoverPriceLWord(5) + ";" + mdlMain.gsCoverPriceRWord(5))

			PutXmlSetting(strIniFilePath, "表紙", "消費税表示", "True")
			PutXmlSetting(strIniFilePath, "表紙", "消費税表示1", mdlMain.gsCoverTaxLWord(0) + ";" + mdlMain.gsCoverTaxRWord(0))
			PutXmlSetting(strIniFilePath, "表紙", "消費税表示2", mdlMain.gsCoverTaxLWord(1) + ";" + mdlMain.gsCoverTaxRWord(1))
			PutXmlSetting(strIniFilePath, "表紙", "消費税表示3", mdlMain.gsCoverTaxLWord(2) + ";" + mdlMain.gsCoverTaxRWord(2))
			PutXmlSetting(strIniFilePath, "表紙", "消費税表示4", mdlMain.gsCoverTaxLWord(3) + ";" + mdlMain.gsCoverTaxRWord(3))
			PutXmlSetting(strIniFilePath, "表紙", "消費税表示5", mdlMain.gsCoverTaxLWord(4) + ";" + mdlMain.gsCoverTaxRWord(4))
			PutXmlSetting(strIniFilePath, "表紙", "消費税表示6", mdlMain.gsCoverTaxLWord(5) + ";" + mdlMain.gsCoverTaxRWord(5))

			PutXmlSetting(strIniFilePath, "表紙", "消費税表示含まず", mdlMain.gsCoverTaxNoneWord)
		End If

		If Err.Number <> 0 Then Err.Clear()
	End Sub

	''' <summary>
	''' Appends one entry to the value list of the current extended item. An empty reply adds
	''' nothing. Row heights are reapplied because a row added with AddItem does not take
	''' mlRowHeight by itself.
	''' </summary>
	Private Sub ButtonValueListAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonValueListAdd.Click
		On Error Resume Next
		Dim strTemp As String
		strTemp = InputBox("追加するリストを入力してください", "リストの追加")
		If strTemp <> "" Then
			GridValueList.AddItem(strTemp)
			SetGridAllRowHeight(GridValueList.Rows, mlRowHeight)
		End If

		If Err.Number <> 0 Then Err.Clear()
	End Sub

	''' <summary>
	''' Unlike item deletion, the list entry is removed at once. The list reaches the item's
	''' ValueList cell only when WriteCoverItem joins it back.
	''' </summary>
	Private Sub ButtonValueListDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonValueListDel.Click
		On Error Resume Next
		Dim dlgResponse As System.Windows.Forms.DialogResult
		With GridValueList
			If .Row >= .Rows.Fixed Then
				dlgResponse = mdlProc.ShowMessageBox("選択してるリストを削除してよろしいですか？", "確認メッセージ", MessageBoxButtons.YesNo)
				If dlgResponse = Windows.Forms.DialogResult.Yes Then
					GridValueList.RemoveItem(.Row)
				End If
			Else
				mdlProc.ShowMessageBox("削除したいリストを選択してから削除ボタンをクリックしてください", "確認メッセージ")
			End If
		End With
		If Err.Number <> 0 Then Err.Clear()
	End Sub


	''' <summary>
	''' The order is: help setup, geometry, the layout of every grid, then data, then the initial
	''' selection and tab setup. mbLoading stays set until the data is in place, so no validation or
	''' panel swap runs on a half-built grid.
	''' </summary>
	Private Sub DialogCoverEditItem_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		On Error Resume Next
		Dim lIndex As Integer

		mbLoading = True

		hlp.HelpNamespace = gsAppPath & "Help\EditCover.chm"
		hlp.SetHelpNavigator(Me, HelpNavigator.TopicId)
		hlp.SetHelpKeyword(Me, ThatsNullNum(genumHelpId.eEditCoverItem).ToString)

		clsObjectEnabled.Init(Me)
		' The fixed-row colour is taken so that read-only cells look like headers. It must be set
		' before LoadCoverItem, which paints with it.
		mlNotEditableColor = ColorTranslator.ToOle(GridContentA.Styles.Fixed.BackColor)
		' The font height in pixels is scaled by 1.0875 and then by 1.2, and each assignment to
		' the Integer rounds. Example: if the conversion gives 12, then 12 × 1.0875 = 13.05 rounds
		' to 13, and 13 × 1.2 = 15.6 rounds to 16 pixels.
		mlRowHeight = GetScalePointsToPixels(GridFile.Font.SizeInPoints) * 1.0875

		mlRowHeight = mlRowHeight * 1.2

		numupValueLine.Minimum = 1
		numupValueLine.Maximum = 10

		LabelExplain.Text = "標準：従来の" & gsOyaTitleY & "の表紙項目" & vbCrLf & "拡張：ユーザーが自由に追加、削除ができる項目"

		' GridFile has two header rows and six document rows (2 to 7). Its columns are the number,
		' the document name, the cover text and the slip text. Its cells are filled from CoverItem
		' IDs 0 and 1.
		With GridFile
			.Rows.Count = 8
			.Cols.Count = 4
			.Rows.Fixed = 2
			.Item(0, 0) = "№"
			.Item(1, 0) = .Item(0, 0)
			.Item(0, 1) = "書類名"
			.Item(1, 1) = .Item(0, 1)
			.Item(0, 2) = "印刷で使用する文字"
			.Item(0, 3) = .Item(0, 2)
			.Item(1, 2) = "表　紙"
			.Item(1, 3) = "単　票"
			For lIndex = .Rows.Fixed To .Rows.Count - 1
				' Numbers the document rows 1 to 6 (row 2 becomes 1).
				.Item(lIndex, 0) = lIndex - .Rows.Fixed + 1
			Next
			SetGridAllRowHeight(.Rows, mlRowHeight)
			.Cols.Item(0).Width = 33
			.Cols.Item(1).Width = .ClientSize.Width / 3
			.Cols.Item(2).Width = .ClientSize.Width / 3
			.Cols.Item(3).Width = 6
			.Cols.Item(0).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.RightCenter
			.Cols.Item(1).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
			.Cols.Item(2).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
			.Cols.Item(3).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter

			SetGridAllColTextAlignFixed(.Cols, C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter)

			.AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.None
			' Merging is allowed only in the fixed rows, so equal header texts join. The "№" and
			' document-name headers span both header rows, and the shared text over columns 2 and
			' 3 spans both columns in row 0.
			.AllowMergingFixed = C1.Win.C1FlexGrid.AllowMergingEnum.Free
			.Cols.Item(0).AllowMerging = True
			.Cols.Item(1).AllowMerging = True
			.Rows.Item(0).AllowMerging = True

			' Sizes the grid to show all eight rows exactly: rows × row height plus the border
			' (Height − ClientSize.Height). For example, 8 × 16 + 4 = 132.
			.Height = (.Rows.Count * .Rows(0).Height) + (.Height - .ClientSize.Height)
		End With
		' Both content grids get the same 17 named columns. Only Name is visible; the other
		' columns are hidden storage that ReadCoverItem and WriteCoverItem move in and out of the
		' panel. Choose(lIndex + 1, …) yields GridContentA, then GridContentB.
		For lIndex = 0 To 1
			With TryCast(Choose(lIndex + 1, GridContentA, GridContentB), C1.Win.C1FlexGrid.C1FlexGrid)
				' Changing Rows.Count can raise row-change events, and mbInitializing makes those
				' handlers skip their work.
				mbInitializing = True
				.Rows.Count = 2
				.Cols.Count = 17
				.Rows.Fixed = 2
				.Cols.Fixed = 0
				mbInitializing = False
				.Cols.Item(0).Name = "ID"
				.Cols.Item(1).Name = "Name"
				.Cols.Item(2).Name = "Type"
				.Cols.Item(3).Name = "Line"
				.Cols.Item(4).Name = "Word1"
				.Cols.Item(5).Name = "Word2"
				.Cols.Item(6).Name = "Word3"
				.Cols.Item(7).Name = "Word4"
				.Cols.Item(8).Name = "Word5"
				.Cols.Item(9).Name = "Word6"
				.Cols.Item(10).Name = "WordT1"
				.Cols.Item(11).Name = "WordT2"
				.Cols.Item(12).Name = "WordT3"
				.Cols.Item(13).Name = "WordT4"
				.Cols.Item(14).Name = "WordT5"
				.Cols.Item(15).Name = "WordT6"
				.Cols.Item(16).Name = "ValueList"

				.Item(0, "ID") = "ID"
				.Item(1, "ID") = "ID"
				.Item(0, "Name") = "項目名"
				.Item(1, "Name") = "項目名"
				.Item(0, "Word1") = "表題（表紙）"
				.Item(0, "Word2") = .Item(0, "Word1")
				.Item(0, "Word3") = .Item(0, "Word1")
				.Item(0, "Word4") = .Item(0, "Word1")
				.Item(0, "Word5") = .Item(0, "Word1")
				.Item(0, "Word6") = .Item(0, "Word1")
				.Item(1, "Word1") = "見積書①"
				.Item(1, "Word2") = "請求書"
				.Item(1, "Word3") = "注文書"
				.Item(1, "Word4") = "実行予算書"
				.Item(1, "Word5") = "見積書②"
				.Item(1, "Word6") = "請け書"
				.Item(0, "Type") = "入力"
				.Item(0, "Line") = "入力"
				.Item(1, "Type") = "書式"
				.Item(1, "Line") = "行数"
				.Item(0, "WordT1") = "表題（単票）"
				.Item(0, "WordT2") = .Item(0, "WordT1")
				.Item(0, "WordT3") = .Item(0, "WordT1")
				.Item(0, "WordT4") = .Item(0, "WordT1")
				.Item(0, "WordT5") = .Item(0, "WordT1")
				.Item(0, "WordT6") = .Item(0, "WordT1")
				.Item(1, "WordT1") = "見積書①"
				.Item(1, "WordT2") = "請求書"
				.Item(1, "WordT3") = "注文書"
				.Item(1, "WordT4") = "実行予算書"
				.Item(1, "WordT5") = "見積書②"
				.Item(1, "WordT6") = "請け書"

				' The second header row is hidden, so each content grid shows a single header line
				' over the Name column.
				.Rows(1).Visible = False
				SetGridAllColTextAlignFixed(.Cols, C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter)
				SetGridAllColTextAlign(.Cols, C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter)
				SetGridAllColVisible(.Cols, False)
				.Cols("Name").Visible = True
				.Cols("Name").Width = 6
				.ScrollBars = ScrollBars.Vertical
				.ExtendLastCol = True
			End With
		Next
		' Rows 1 to 6 hold the cover (column 1) and slip (column 2) titles. ReadCoverItem and
		' WriteCoverItem address them as GridTitle.Item(n, 1/2) for Word n and WordT n, which
		' relies on exactly one fixed row.
		With GridTitle
			.Rows.Count = 7
			.Cols.Count = 3
			.Rows.Fixed = 1
			.Cols.Fixed = 1
			.Item(0, 1) = "表紙"
			.Item(0, 2) = "単票"
			.Cols(0).Width = 100
			.Cols(1).Width = (.ClientSize.Width - .Cols(0).WidthDisplay) / 2
			.Cols(2).Width = 6
			SetGridAllColTextAlignFixed(.Cols, C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter)
			SetGridAllColTextAlign(.Cols, C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter)
			.ExtendLastCol = True
			SetGridAllRowHeight(.Rows, mlRowHeight)
			.Height = (.Rows.Count * .Rows(0).Height) + (.Height - .ClientSize.Height)
		End With
		' There are no fixed rows, so row i is list entry i. WriteCoverItem and ReadCoverItem rely
		' on this when joining and splitting the list.
		With GridValueList
			.Rows.Count = 0
			.Cols.Count = 1
			SetGridAllColTextAlign(.Cols, C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter)
		End With
		' Column 0 shows the document name (filled when the tab changes), column 1 the left word,
		' column 2 a read-only sample "123,456" with header colouring, and column 3 the right
		' word. Rows.Fixed is 0, so row i is document i.
		With GridPriceFormat
			.Rows.Count = 6
			.Cols.Count = 4
			.Rows.Fixed = 0
			.Cols.Fixed = 1
			SetGridText(GridPriceFormat, .Rows.Fixed, 2, .Rows.Count - 1, 2, "123,456")
			SetGridBackColor(GridPriceFormat, .Rows.Fixed, 2, .Rows.Count - 1, 2, .Styles.Fixed.BackColor)
			.AutoSizeCol(2)
			.Cols(0).Width = 100
			' Column 1 takes half the width left after columns 0 and 2. Column 3 is set narrow and
			' then stretched by ExtendLastCol to fill the rest.
			.Cols(1).Width = (.ClientSize.Width - .Cols(0).WidthDisplay - .Cols(2).WidthDisplay) / 2
			.Cols(3).Width = 6
			SetGridAllColTextAlignFixed(.Cols, C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter)
			SetGridAllColTextAlign(.Cols, C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter)
			.Cols(2).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
			.ExtendLastCol = True
			SetGridAllRowHeight(.Rows, mlRowHeight)
			.Height = (.Rows.Count * .Rows(0).Height) + (.Height - .ClientSize.Height)
		End With
		' Same layout as the price grid, for the tax words.
		With GridTaxFormat
			.Rows.Count = 6
			.Cols.Count = 4
			.Rows.Fixed = 0
			.Cols.Fixed = 1
			SetGridText(GridTaxFormat, .Rows.Fixed, 2, .Rows.Count - 1, 2, "123,456")
			SetGridBackColor(GridTaxFormat, .Rows.Fixed, 2, .Rows.Count - 1, 2, .Styles.Fixed.BackColor)
			.AutoSizeCol(2)
			.Cols(0).Width = 100
			.Cols(1).Width = (.ClientSize.Width - .Cols(0).WidthDisplay - .Cols(2).WidthDisplay) / 2
			.Cols(3).Width = 6
			SetGridAllColTextAlignFixed(.Cols, C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter)
			SetGridAllColTextAlign(.Cols, C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter)
			.Cols(2).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
			.ExtendLastCol = True
			SetGridAllRowHeight(.Rows, mlRowHeight)
			.Height = (.Rows.Count * .Rows(0).Height) + (.Height - .ClientSize.Height)
		End With
		' Data goes in only after the layout, because LoadCoverItem addresses columns by name and
		' paints cells with mlNotEditableColor.
		LoadCoverItem()
		LoadKingakuFormat()

		' Rows appended by LoadCoverItem still have the default height, so the heights are applied
		' again here.
		SetGridAllRowHeight(GridContentA.Rows, mlRowHeight)
		SetGridAllRowHeight(GridContentB.Rows, mlRowHeight)
		' mbLoading is cleared before the first data row is selected, so that selection raises
		' RowColChange fully and loads the row into the panel; the write-back is skipped because
		' TextName.Tag is still empty.
		mbLoading = False
		For lIndex = 0 To 1
			With TryCast(Choose(lIndex + 1, GridContentA, GridContentB), C1.Win.C1FlexGrid.C1FlexGrid)
				If .Rows.Count > .Rows.Fixed Then
					.Row = .Rows.Fixed
					.Col = .Cols("Name").Index
				End If
			End With
		Next


		' The Selecting handler is also called directly, so tab 0's setup (the panel hidden) runs
		' whether or not the index assignment raised the event.
		vstTab.SelectedIndex = 0
		Me.vstTab_Selecting(Me.vstTab, New System.Windows.Forms.TabControlCancelEventArgs(Me.vstTab.TabPages(0), 0, False, Windows.Forms.TabControlAction.Selecting))


		If Err.Number <> 0 Then Err.Clear()
	End Sub
	''' <summary>
	''' Drops the form's reference to the enabled-colour helper on close.
	''' </summary>
	Private Sub DialogCoverEditItem_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
		On Error Resume Next
		clsObjectEnabled = Nothing
		If Err.Number <> 0 Then Err.Clear()
	End Sub
	''' <summary>
	''' The inverse of SaveKingakuFormat: the globals fill columns 1 and 3 of each row, and column 2
	''' is reset to the sample number.
	''' </summary>
	Private Sub LoadKingakuFormat()
		On Error Resume Next
		Dim lIndex As Integer
		For lIndex = 0 To 5
			GridPriceFormat.Item(lIndex + GridPriceFormat.Rows.Fixed, 1) = mdlMain.gsCoverPriceLWord(lIndex)
			GridPriceFormat.Item(lIndex + GridPriceFormat.Rows.Fixed, 2) = "123,456"
			GridPriceFormat.Item(lIndex + GridPriceFormat.Rows.Fixed, 3) = mdlMain.gsCoverPriceRWord(lIndex)

			GridTaxFormat.Item(lIndex + GridTaxFormat.Rows.Fixed, 1) = mdlMain.gsCoverTaxLWord(lIndex)
			GridTaxFormat.Item(lIndex + GridTaxFormat.Rows.Fixed, 2) = "123,456"
			GridTaxFormat.Item(lIndex + GridTaxFormat.Rows.Fixed, 3) = mdlMain.gsCoverTaxRWord(lIndex)
		Next
		TextTaxNoneWord.Text = mdlMain.gsCoverTaxNoneWord
		If Err.Number <> 0 Then Err.Clear()
	End Sub

	''' <summary>
	''' Reads every editable item except the reserved rows of 900 and up (row 901 holds the ID
	''' counter), in CoverOrder. ID 0 fills GridFile column 1 (the document names). ID 1 fills
	''' GridFile columns 2 and 3 (cover and slip text). Every other ID becomes a row in GridContentA
	''' or GridContentB.
	''' </summary>
	Private Sub LoadCoverItem()
		On Error Resume Next
		Dim lIndex As Integer
		Dim lGridIndex As Integer
		Dim lValue As Integer
		Dim rgTarget As C1.Win.C1FlexGrid.C1FlexGrid

		Using rcCover As DataTable = gclsDbCover.DataTable("SELECT * FROM CoverItem WHERE (EditableTitle=-1 OR EditableLines=-1) AND CoverID<900 ORDER BY CoverOrder;")
			If rcCover IsNot Nothing Then
				If rcCover.Rows.Count > 0 Then
					For lIndex = 0 To rcCover.Rows.Count - 1
						Select Case ThatsNullInt(rcCover.Rows.Item(lIndex).Item("CoverID"))
							Case 0
								With GridFile
									.Item(2, 1) = ThatsNull(rcCover.Rows.Item(lIndex).Item("Word1"))
									.Item(3, 1) = ThatsNull(rcCover.Rows.Item(lIndex).Item("Word2"))
									.Item(4, 1) = ThatsNull(rcCover.Rows.Item(lIndex).Item("Word3"))
									.Item(5, 1) = ThatsNull(rcCover.Rows.Item(lIndex).Item("Word4"))
									.Item(6, 1) = ThatsNull(rcCover.Rows.Item(lIndex).Item("Word5"))
									.Item(7, 1) = ThatsNull(rcCover.Rows.Item(lIndex).Item("Word6"))
								End With
							Case 1
								With GridFile
									.Item(2, 2) = ThatsNull(rcCover.Rows.Item(lIndex).Item("Word1"))
									.Item(3, 2) = ThatsNull(rcCover.Rows.Item(lIndex).Item("Word2"))
									.Item(4, 2) = ThatsNull(rcCover.Rows.Item(lIndex).Item("Word3"))
									.Item(5, 2) = ThatsNull(rcCover.Rows.Item(lIndex).Item("Word4"))
									.Item(6, 2) = ThatsNull(rcCover.Rows.Item(lIndex).Item("Word5"))
									.Item(7, 2) = ThatsNull(rcCover.Rows.Item(lIndex).Item("Word6"))
									.Item(2, 3) = ThatsNull(rcCover.Rows.Item(lIndex).Item("WordT1"))
									.Item(3, 3) = ThatsNull(rcCover.Rows.Item(lIndex).Item("WordT2"))
									.Item(4, 3) = ThatsNull(rcCover.Rows.Item(lIndex).Item("WordT3"))
									.Item(5, 3) = ThatsNull(rcCover.Rows.Item(lIndex).Item("WordT4"))
									.Item(6, 3) = ThatsNull(rcCover.Rows.Item(lIndex).Item("WordT5"))
									.Item(7, 3) = ThatsNull(rcCover.Rows.Item(lIndex).Item("WordT6"))
								End With
							Case Else
								' The ID picks the grid. For example, CoverID 5 gives lValue 0 and
								' GridContentA, and CoverID 120 gives 1 and GridContentB.
								lValue = IIf(ThatsNullNum(rcCover.Rows.Item(lIndex).Item("CoverID")) < 100, 0, 1)
								rgTarget = TryCast(Choose(lValue + 1, GridContentA, GridContentB), C1.Win.C1FlexGrid.C1FlexGrid)
								With rgTarget
									mbInitializing = True
									.Rows.Count = .Rows.Count + 1
									mbInitializing = False
									lGridIndex = .Rows.Count - 1
									.Item(lGridIndex, "ID") = ThatsNullInt(rcCover.Rows.Item(lIndex).Item("CoverID"))
									.Item(lGridIndex, "Name") = ThatsNull(rcCover.Rows.Item(lIndex).Item("Name"))
									' With Option Strict Off, True compares as −1, so only a
									' stored −1 counts as editable, the same value the query
									' filters on. Titles that cannot be edited are not loaded;
									' their cells are painted read-only, and that colour later
									' stops Save and Write from touching them.
									If ThatsNullInt(rcCover.Rows.Item(lIndex).Item("EditableTitle")) = True Then
										.Item(lGridIndex, "Word1") = ThatsNull(rcCover.Rows.Item(lIndex).Item("Word1"))
										.Item(lGridIndex, "Word2") = ThatsNull(rcCover.Rows.Item(lIndex).Item("Word2"))
										.Item(lGridIndex, "Word3") = ThatsNull(rcCover.Rows.Item(lIndex).Item("Word3"))
										.Item(lGridIndex, "Word4") = ThatsNull(rcCover.Rows.Item(lIndex).Item("Word4"))
										.Item(lGridIndex, "Word5") = ThatsNull(rcCover.Rows.Item(lIndex).Item("Word5"))
										.Item(lGridIndex, "Word6") = ThatsNull(rcCover.Rows.Item(lIndex).Item("Word6"))
										.Item(lGridIndex, "WordT1") = ThatsNull(rcCover.Rows.Item(lIndex).Item("WordT1"))
										.Item(lGridIndex, "WordT2") = ThatsNull(rcCover.Rows.Item(lIndex).Item("WordT2"))
										.Item(lGridIndex, "WordT3") = ThatsNull(rcCover.Rows.Item(lIndex).Item("WordT3"))
										.Item(lGridIndex, "WordT4") = ThatsNull(rcCover.Rows.Item(lIndex).Item("WordT4"))
										.Item(lGridIndex, "WordT5") = ThatsNull(rcCover.Rows.Item(lIndex).Item("WordT5"))
										.Item(lGridIndex, "WordT6") = ThatsNull(rcCover.Rows.Item(lIndex).Item("WordT6"))
									Else
										SetGridBackColorOLE(rgTarget, lGridIndex, .Cols.Item("Word1").Index, lGridIndex, .Cols.Item("Word6").Index, mlNotEditableColor)
										SetGridBackColorOLE(rgTarget, lGridIndex, .Cols.Item("WordT1").Index, lGridIndex, .Cols.Item("WordT6").Index, mlNotEditableColor)
									End If
									.Item(lGridIndex, "Type") = ThatsNullInt(rcCover.Rows.Item(lIndex).Item("Type"))

									' A Lines value that cannot be edited leaves the cell empty
									' and painted, which later disables the panel's line spinner
									' for this item.
									If ThatsNullInt(rcCover.Rows.Item(lIndex).Item("EditableLines")) = True Then
										.Item(lGridIndex, "Line") = ThatsNullInt(rcCover.Rows.Item(lIndex).Item("Lines"))
									Else
										SetGridBackColorOLE(rgTarget, lGridIndex, .Cols.Item("Line").Index, mlNotEditableColor)
									End If

									If lValue = 0 Then
										If ThatsNullInt(rcCover.Rows.Item(lIndex).Item("CoverID")) = 0 Then
											' 表紙項目の表題（単票）は編集不可に
											.Item(lGridIndex, "WordT1") = ""
											.Item(lGridIndex, "WordT2") = ""
											.Item(lGridIndex, "WordT3") = ""
											.Item(lGridIndex, "WordT4") = ""
											.Item(lGridIndex, "WordT5") = ""
											.Item(lGridIndex, "WordT6") = ""
											SetGridBackColorOLE(rgTarget, lGridIndex, .Cols.Item("WordT1").Index, lGridIndex, .Cols.Item("WordT6").Index, mlNotEditableColor)
										End If

									End If
									' ValueList is kept as a single tab-separated string, which
									' ReadCoverItem splits and WriteCoverItem joins.
									.Item(lGridIndex, "ValueList") = ThatsNull(rcCover.Rows.Item(lIndex).Item("ValueList"))
								End With
						End Select
					Next
				End If
			End If
		End Using
		If Err.Number <> 0 Then Err.Clear()
	End Sub

	''' <summary>
	''' Doubles single quotes so that a value can sit inside a '…' SQL literal; for example, it's
	''' becomes it''s.
	''' </summary>
	Private Function SqlQuote(ByVal strValue As String) As String
		SqlQuote = Replace(strValue, "'", "''")
	End Function

	''' <summary>
	''' Runs in two passes. First, IDs 0 and 1 are updated from GridFile. Then each content-grid row
	''' is processed: a visible row gets an INSERT if the snapshot lacks its ID, followed by an
	''' UPDATE; a hidden row is deleted if it was stored. The snapshot is read once, before any
	''' insert, and decides every existence check.
	''' </summary>
	Private Sub SaveCoverItem()
		On Error Resume Next
		Dim lIndex As Integer
		Dim lSubIndex As Integer
		Dim strSQL As String
		Dim lCoverID As Decimal
		Dim rcCover As DataTable
		Dim rcRecord() As DataRow
		Dim rgTarget As C1.Win.C1FlexGrid.C1FlexGrid

		rcCover = gclsDbCover.DataTable("SELECT * FROM CoverItem WHERE EditableTitle=-1 OR EditableLines=-1;")
		Using rcCover
			If rcCover IsNot Nothing Then
				With GridFile
					For lIndex = 0 To rcCover.Rows.Count - 1
						lCoverID = ThatsNullNum(rcCover.Rows.Item(lIndex).Item("CoverID"))
						If lCoverID = 0 Then
							strSQL = "UPDATE CoverItem "
							strSQL = strSQL & "SET Word1='" & SqlQuote(ThatsNull(.Item(2, 1))) & "',"
							strSQL = strSQL & " Word2='" & SqlQuote(ThatsNull(.Item(3, 1))) & "',"
							strSQL = strSQL & " Word3='" & SqlQuote(ThatsNull(.Item(4, 1))) & "',"
							strSQL = strSQL & " Word4='" & SqlQuote(ThatsNull(.Item(5, 1))) & "',"
							strSQL = strSQL & " Word5='" & SqlQuote(ThatsNull(.Item(6, 1))) & "',"
							strSQL = strSQL & " Word6='" & SqlQuote(ThatsNull(.Item(7, 1))) & "' "
							' Every statement repeats the editable condition, so a record that is
							' not marked editable is never changed even when its ID matches.
							strSQL = strSQL & "WHERE CoverID=" & 0 & " AND (EditableTitle=-1 OR EditableLines=-1)"
							gclsDbCover.Execute(strSQL)
						ElseIf lCoverID = 1 Then
							strSQL = "UPDATE CoverItem "
							strSQL = strSQL & "SET Word1='" & SqlQuote(ThatsNull(.Item(2, 2))) & "',"
							strSQL = strSQL & " Word2='" & SqlQuote(ThatsNull(.Item(3, 2))) & "',"
							strSQL = strSQL & " Word3='" & SqlQuote(ThatsNull(.Item(4, 2))) & "',"
							strSQL = strSQL & " Word4='" & SqlQuote(ThatsNull(.Item(5, 2))) & "',"
							strSQL = strSQL & " Word5='" & SqlQuote(ThatsNull(.Item(6, 2))) & "',"
							strSQL = strSQL & " Word6='" & SqlQuote(ThatsNull(.Item(7, 2))) & "',"
							strSQL = strSQL & " WordT1='" & SqlQuote(ThatsNull(.Item(2, 3))) & "',"
							strSQL = strSQL & " WordT2='" & SqlQuote(ThatsNull(.Item(3, 3))) & "',"
							strSQL = strSQL & " WordT3='" & SqlQuote(ThatsNull(.Item(4, 3))) & "',"
							strSQL = strSQL & " WordT4='" & SqlQuote(ThatsNull(.Item(5, 3))) & "',"
							strSQL = strSQL & " WordT5='" & SqlQuote(ThatsNull(.Item(6, 3))) & "',"
							strSQL = strSQL & " WordT6='" & SqlQuote(ThatsNull(.Item(7, 3))) & "' "
							strSQL = strSQL & "WHERE CoverID=" & 1 & " AND (EditableTitle=-1 OR EditableLines=-1)"
							gclsDbCover.Execute(strSQL)
						End If
					Next
				End With
				For lIndex = 0 To 1
					rgTarget = TryCast(Choose(lIndex + 1, GridContentA, GridContentB), C1.Win.C1FlexGrid.C1FlexGrid)
					With rgTarget
						For lSubIndex = .Rows.Fixed To .Rows.Count - 1
							' Looks the ID up in the snapshot. An extended item added in this
							' session has no record yet, so a minimal editable row is inserted
							' first, and the UPDATE that follows fills it.
							rcRecord = rcCover.Select("CoverID=" & ThatsNullNum(.Item(lSubIndex, "ID")).ToString)
							If .Rows(lSubIndex).Visible Then
								If rcRecord.Length = 0 Then
									strSQL = "INSERT INTO CoverItem(CoverID,EditableTitle,EditableLines) VALUES (" & ThatsNullInt(.Item(lSubIndex, "ID")).ToString & ",-1,-1)"
									gclsDbCover.Execute(strSQL)
								End If
								strSQL = "UPDATE CoverItem "
								strSQL = strSQL & "SET "

								strSQL = strSQL & "Name='" & SqlQuote(ThatsNull(.Item(lSubIndex, "Name"))) & "',"
								strSQL = strSQL & "Type=" & ThatsNullNum(.Item(lSubIndex, "Type")).ToString & ","
								' The row index becomes CoverOrder, which LoadCoverItem sorts by,
								' so moves persist. For example, the first data row (index 2) gets
								' CoverOrder 2.
								strSQL = strSQL & "CoverOrder=" & lSubIndex.ToString & ","
								' Fields painted read-only are left out of SET, so their stored
								' values stay untouched. Every optional clause ends with a comma,
								' which is valid because the ValueList clause always follows.
								If GetGridCellBackColor(rgTarget, lSubIndex, .Cols.Item("Line").Index) <> ColorTranslator.FromOle(mlNotEditableColor) Then _
								strSQL = strSQL & "Lines=" & ThatsNullInt(.Item(lSubIndex, "Line")).ToString & ","
								If GetGridCellBackColor(rgTarget, lSubIndex, .Cols.Item("Word1").Index) <> ColorTranslator.FromOle(mlNotEditableColor) Then
									strSQL = strSQL & "Word1='" & SqlQuote(ThatsNull(.Item(lSubIndex, "Word1"))) & "',"
									strSQL = strSQL & "Word2='" & SqlQuote(ThatsNull(.Item(lSubIndex, "Word2"))) & "',"
									strSQL = strSQL & "Word3='" & SqlQuote(ThatsNull(.Item(lSubIndex, "Word3"))) & "',"
									strSQL = strSQL & "Word4='" & SqlQuote(ThatsNull(.Item(lSubIndex, "Word4"))) & "',"
									strSQL = strSQL & "Word5='" & SqlQuote(ThatsNull(.Item(lSubIndex, "Word5"))) & "',"
									strSQL = strSQL & "Word6='" & SqlQuote(ThatsNull(.Item(lSubIndex, "Word6"))) & "',"
								End If
								If GetGridCellBackColor(rgTarget, lSubIndex, .Cols.Item("WordT1").Index) <> ColorTranslator.FromOle(mlNotEditableColor) Then
									strSQL = strSQL & "WordT1='" & SqlQuote(ThatsNull(.Item(lSubIndex, "WordT1"))) & "',"
									strSQL = strSQL & "WordT2='" & SqlQuote(ThatsNull(.Item(lSubIndex, "WordT2"))) & "',"
									strSQL = strSQL & "WordT3='" & SqlQuote(ThatsNull(.Item(lSubIndex, "WordT3"))) & "',"
									strSQL = strSQL & "WordT4='" & SqlQuote(ThatsNull(.Item(lSubIndex, "WordT4"))) & "',"
									strSQL = strSQL & "WordT5='" & SqlQuote(ThatsNull(.Item(lSubIndex, "WordT5"))) & "',"
									strSQL = strSQL & "WordT6='" & SqlQuote(ThatsNull(.Item(lSubIndex, "WordT6"))) & "',"
								End If
								' ValueList is always written and has no trailing comma, so it
								' closes the SET list whatever optional clauses came before it.
								strSQL = strSQL & "ValueList='" & SqlQuote(ThatsNull(.Item(lSubIndex, "ValueList"))) & "' "
								strSQL = strSQL & "WHERE CoverID=" & ThatsNullNum(.Item(lSubIndex, "ID")).ToString & " AND (EditableTitle=-1 OR EditableLines=-1)"
								gclsDbCover.Execute(strSQL)
							Else
								' A hidden row runs a DELETE only if its ID was already stored. An
								' item added and then deleted in the same session never touches
								' the table.
								If rcRecord.Length > 0 Then
									strSQL = "DELETE FROM CoverItem "
									strSQL = strSQL & "WHERE CoverID=" & ThatsNullNum(.Item(lSubIndex, "ID")).ToString & " AND (EditableTitle=-1 OR EditableLines=-1)"
									gclsDbCover.Execute(strSQL)
								End If
							End If
						Next
					End With
				Next
			End If
		End Using
		If Err.Number <> 0 Then Err.Clear()
	End Sub

	''' <summary>
	''' The last issued extended ID is kept as text in Word1 of the reserved row CoverID 901. Each
	''' call returns that value plus one, never below 100, and stores it. Example: Word1 "104" gives
	''' 105. When the row is missing, it is created with 100 and 100 is returned. The counter
	''' advances even if the new item is never saved.
	''' </summary>
	Private Function GetNewCoverID() As Integer
		On Error Resume Next
		Dim rcTemp As DataTable
		Dim lReturnValue As Integer
		rcTemp = gclsDbCover.DataTable("SELECT * FROM CoverItem WHERE CoverID=901;")

		Using rcTemp
			If Not rcTemp Is Nothing AndAlso rcTemp.Rows.Count > 0 Then
				lReturnValue = ThatsNullInt(rcTemp.Rows(0)("Word1")) + 1
				If lReturnValue < 100 Then lReturnValue = 100
				gclsDbCover.Execute("UPDATE CoverItem SET Word1='" & lReturnValue & "' WHERE CoverID=901;")
			Else
				lReturnValue = 100
				gclsDbCover.Execute("INSERT INTO CoverItem (CoverID,Word1) VALUES (901,'" & lReturnValue & "');")
			End If
		End Using

		If Err.Number <> 0 Then Err.Clear()
		GetNewCoverID = lReturnValue

	End Function
	''' <summary>
	''' Each text box is checked against its own length limit, chosen by the index passed to
	''' VerifyWordLengthTextBox.
	''' </summary>
	Private Sub TextName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextName.TextChanged
		On Error Resume Next
		VerifyWordLengthTextBox(gEnumWordLengthIndex.eNameW, TextName)
		If Err.Number <> 0 Then Err.Clear()

	End Sub
	Private Sub TextTaxNoneWord_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextTaxNoneWord.TextChanged
		On Error Resume Next
		VerifyWordLengthTextBox(gEnumWordLengthIndex.eTaxDivW, TextTaxNoneWord)
		If Err.Number <> 0 Then Err.Clear()

	End Sub

	''' <summary>
	''' Blocks leaving the current row while the panel holds invalid input (an empty document or
	''' item name), keeping the user on the item being edited. The check is skipped during Load and
	''' while the grid is being resized.
	''' </summary>
	Private Sub Grid_BeforeRowColChange(ByVal sender As System.Object, ByVal e As C1.Win.C1FlexGrid.RangeEventArgs) Handles GridContentA.BeforeRowColChange, GridContentB.BeforeRowColChange
		On Error Resume Next
		If mbLoading Then Exit Sub
		If mbInitializing = False Then
			e.Cancel = CheckValueCancel()
		End If
		If Err.Number <> 0 Then Err.Clear()
	End Sub
	''' <summary>
	''' The grid is kept read-only with IME off; editing happens in the panel. The order is
	''' required: write the old item back by its Tag ID, clear the panel (which empties Tag and the
	''' value list), then read the new row. Reading without clearing first would add the value-list
	''' entries on top of the previous item's list.
	''' </summary>
	Private Sub Grid_RowColChange(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GridContentA.RowColChange, GridContentB.RowColChange
		On Error Resume Next
		Dim gridSender As C1.Win.C1FlexGrid.C1FlexGrid
		If mbLoading Then Exit Sub
		gridSender = TryCast(sender, C1.Win.C1FlexGrid.C1FlexGrid)
		With gridSender
			If mbInitializing = False Then
				.AllowEditing = False
				.ImeMode = System.Windows.Forms.ImeMode.Off
				WriteCoverItem()
				ClearCoverItem()
				ReadCoverItem(gridSender)
			End If
		End With
		If Err.Number <> 0 Then Err.Clear()
	End Sub

	''' <summary>
	''' The 127-character limit is set on the cell editor when it is a TextBox; any other editor
	''' makes the cast fail, and the error is discarded.
	''' </summary>
	Private Sub GridContent_StartEdit(ByVal sender As System.Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles GridContentA.StartEdit, GridContentB.StartEdit
		Try
			With TryCast(sender, C1.Win.C1FlexGrid.C1FlexGrid)
				CType(.Editor, TextBox).MaxLength = 127
			End With
		Catch
			Err.Clear()
		End Try
	End Sub
	''' <summary>
	''' Rejects text over 127 characters, an empty Name, a Line outside 1 to 10, and, for ID 0 only,
	''' an empty Word1 to Word4. After a rejection, the row-change logic is run again so that the
	''' panel matches the grid.
	''' </summary>
	Private Sub GridContent_ValidateEdit(ByVal sender As System.Object, ByVal e As C1.Win.C1FlexGrid.ValidateEditEventArgs) Handles GridContentA.ValidateEdit, GridContentB.ValidateEdit
		On Error Resume Next
		With TryCast(sender, C1.Win.C1FlexGrid.C1FlexGrid)
			If Len(.Editor.Text) > 127 Then
				Beep()
				e.Cancel = True
			Else
				Select Case .Cols.Item(e.Col).Name
					Case "Name"
						If Len(.Editor.Text) = 0 Then
							mdlProc.ShowMessageBox("項目名を入力してください", "確認メッセージ")
							e.Cancel = True
						End If
					Case "Line"
						If Len(.Editor.Text) = 0 Then
							mdlProc.ShowMessageBox("1～10の数値を入力してください", "確認メッセージ")
							e.Cancel = True
						Else
							' For example, "0" or "11" is rejected, while "1" and "10" pass.
							If ThatsNullNum(.Editor.Text) < 1 Or ThatsNullNum(.Editor.Text) > 10 Then
								mdlProc.ShowMessageBox("1～10の数値を入力してください", "確認メッセージ")
								e.Cancel = True
							End If
						End If
					Case "Word1", "Word2", "Word3", "Word4"
						If ThatsNullInt(.Item(e.Row, "ID")) = 0 Then
							If Len(.Editor.Text) = 0 Then
								mdlProc.ShowMessageBox("書類名を入力してください", "確認メッセージ")
								e.Cancel = True
							End If
						End If
				End Select
			End If
			If e.Cancel Then
				Grid_RowColChange(sender, New System.EventArgs)
			End If
			If Err.Number <> 0 Then Err.Clear()
		End With
	End Sub

	''' <summary>
	''' AfterEdit and Enter both run the RowColChange logic again so that the Hiragana IME setting
	''' is restored after editing or on focus.
	''' </summary>
	Private Sub GridFile_AfterEdit(ByVal sender As System.Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles GridFile.AfterEdit
		On Error Resume Next
		GridFile_RowColChange(GridFile, New System.EventArgs)
		If Err.Number <> 0 Then Err.Clear()
	End Sub
	Private Sub GridFile_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GridFile.Enter
		On Error Resume Next
		GridFile_RowColChange(GridFile, New System.EventArgs)
		If Err.Number <> 0 Then Err.Clear()
	End Sub
	''' <summary>
	''' Key presses go to HandleGridClipBoard, the grid's clipboard handling.
	''' </summary>
	Private Sub GridFile_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles GridFile.KeyDown
		On Error Resume Next
		HandleGridClipBoard(GridFile, e, False)
		If Err.Number <> 0 Then Err.Clear()
	End Sub
	Private Sub GridFile_RowColChange(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GridFile.RowColChange
		On Error Resume Next
		GridFile.ImeMode = System.Windows.Forms.ImeMode.Hiragana
		If Err.Number <> 0 Then Err.Clear()
	End Sub

	Private Sub GridPriceFormat_AfterEdit(ByVal sender As System.Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles GridPriceFormat.AfterEdit
		On Error Resume Next
		GridPriceFormat_RowColChange(GridPriceFormat, New System.EventArgs)
		If Err.Number <> 0 Then Err.Clear()
	End Sub
	Private Sub GridPriceFormat_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GridPriceFormat.Enter
		On Error Resume Next
		GridPriceFormat_RowColChange(GridPriceFormat, New System.EventArgs)
		If Err.Number <> 0 Then Err.Clear()
	End Sub
	Private Sub GridPriceFormat_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles GridPriceFormat.KeyDown
		On Error Resume Next
		HandleGridClipBoard(GridPriceFormat, e, False)
		If Err.Number <> 0 Then Err.Clear()
	End Sub
	''' <summary>
	''' Column 2 holds only the fixed sample number, so it is locked with IME off. The word columns
	''' are editable with Hiragana input.
	''' </summary>
	Private Sub GridPriceFormat_RowColChange(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GridPriceFormat.RowColChange
		On Error Resume Next
		With GridPriceFormat
			Select Case .Col
				Case 2
					.AllowEditing = False
					.ImeMode = System.Windows.Forms.ImeMode.Off
				Case Else
					.AllowEditing = True
					.ImeMode = System.Windows.Forms.ImeMode.Hiragana
			End Select
		End With
		If Err.Number <> 0 Then Err.Clear()
	End Sub
	Private Sub GridTaxFormat_AfterEdit(ByVal sender As System.Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles GridTaxFormat.AfterEdit
		On Error Resume Next
		GridTaxFormat_RowColChange(GridTaxFormat, New System.EventArgs)
		If Err.Number <> 0 Then Err.Clear()
	End Sub
	Private Sub GridTaxFormat_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GridTaxFormat.Enter
		On Error Resume Next
		GridTaxFormat_RowColChange(GridTaxFormat, New System.EventArgs)
		If Err.Number <> 0 Then Err.Clear()
	End Sub
	Private Sub GridTaxFormat_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles GridTaxFormat.KeyDown
		On Error Resume Next
		HandleGridClipBoard(GridTaxFormat, e, False)
		If Err.Number <> 0 Then Err.Clear()
	End Sub
	Private Sub GridTaxFormat_RowColChange(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GridTaxFormat.RowColChange
		On Error Resume Next
		With GridTaxFormat
			Select Case .Col
				Case 2
					.AllowEditing = False
					.ImeMode = System.Windows.Forms.ImeMode.Off
				Case Else
					.AllowEditing = True
					.ImeMode = System.Windows.Forms.ImeMode.Hiragana
			End Select
		End With
		If Err.Number <> 0 Then Err.Clear()
	End Sub
	Private Sub GridTitle_AfterEdit(ByVal sender As System.Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles GridTitle.AfterEdit
		On Error Resume Next
		GridTitle_RowColChange(GridTitle, New System.EventArgs)
		If Err.Number <> 0 Then Err.Clear()
	End Sub
	Private Sub GridTitle_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GridTitle.Enter
		On Error Resume Next
		GridTitle_RowColChange(GridTitle, New System.EventArgs)
		If Err.Number <> 0 Then Err.Clear()
	End Sub
	Private Sub GridTitle_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles GridTitle.KeyDown
		On Error Resume Next
		HandleGridClipBoard(GridTitle, e, False)
		If Err.Number <> 0 Then Err.Clear()
	End Sub
	Private Sub GridTitle_RowColChange(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GridTitle.RowColChange
		On Error Resume Next
		GridTitle.ImeMode = System.Windows.Forms.ImeMode.Hiragana
		If Err.Number <> 0 Then Err.Clear()
	End Sub

	Private Sub GridValueList_AfterEdit(ByVal sender As System.Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles GridValueList.AfterEdit
		On Error Resume Next
		GridValueList_RowColChange(GridValueList, New System.EventArgs)
		If Err.Number <> 0 Then Err.Clear()
	End Sub
	Private Sub GridValueList_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GridValueList.Enter
		On Error Resume Next
		GridValueList_RowColChange(GridValueList, New System.EventArgs)
		If Err.Number <> 0 Then Err.Clear()
	End Sub
	Private Sub GridValueList_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles GridValueList.KeyDown
		On Error Resume Next
		HandleGridClipBoard(GridValueList, e, False)
		If Err.Number <> 0 Then Err.Clear()
	End Sub
	Private Sub GridValueList_RowColChange(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GridValueList.RowColChange
		On Error Resume Next
		GridValueList.ImeMode = System.Windows.Forms.ImeMode.Hiragana
		If Err.Number <> 0 Then Err.Clear()
	End Sub
	''' <summary>
	''' A validation failure cancels the tab switch. Tab 0 hides the item panel. Tabs 1 and 2 first
	''' write the panel back, then copy the current document names from GridFile column 1 into
	''' column 0 of the title, price and tax grids, so that renames made on tab 0 show up there.
	''' </summary>
	Private Sub vstTab_Selecting(ByVal sender As Object, ByVal e As System.Windows.Forms.TabControlCancelEventArgs) Handles vstTab.Selecting
		On Error Resume Next
		If CheckValueCancel() Then
			e.Cancel = True
		Else
			Select Case e.TabPageIndex
				Case 0
					GroupCoverItem.Visible = False
				Case 1, 2
					WriteCoverItem()
					GroupCoverItem.Visible = True
					For lIndex As Integer = 0 To 5
						Dim strTemp As String = ThatsNull(GridFile.Item(lIndex + GridFile.Rows.Fixed, 1))
						GridTitle.Item(lIndex + GridTitle.Rows.Fixed, 0) = strTemp
						GridPriceFormat.Item(lIndex + GridPriceFormat.Rows.Fixed, 0) = strTemp
						GridTaxFormat.Item(lIndex + GridTaxFormat.Rows.Fixed, 0) = strTemp
					Next
					' Choose is 1-based, so tab 1 picks GridContentA and tab 2 picks GridContentB.
					' Their current row is then reloaded into the panel.
					Dim rgTarget As C1.Win.C1FlexGrid.C1FlexGrid = TryCast(Choose(e.TabPageIndex, GridContentA, GridContentB), C1.Win.C1FlexGrid.C1FlexGrid)
					Grid_RowColChange(rgTarget, New System.EventArgs)
			End Select
		End If


		If Err.Number <> 0 Then Err.Clear()
	End Sub

	''' <summary>
	''' Emptying Tag turns WriteCoverItem into a no-op until ReadCoverItem loads another item. The
	''' value list is emptied because ReadCoverItem appends to it.
	''' </summary>
	Private Sub ClearCoverItem()
		On Error Resume Next
		TextName.Text = ""
		TextName.Tag = ""
		GridTitle.Clear(C1.Win.C1FlexGrid.ClearFlags.Content, GridTitle.Rows.Fixed, GridTitle.Cols.Fixed, GridTitle.Rows.Count - 1, GridTitle.Cols.Count - 1)
		numupValueLine.Value = 1
		GridValueList.Rows.Count = 0
		If Err.Number <> 0 Then Err.Clear()
	End Sub

	''' <summary>
	''' The inverse of ReadCoverItem: the panel's values go back into the content-grid row whose ID is
	''' TextName.Tag. Nothing is written while no item is loaded.
	''' </summary>
	Private Sub WriteCoverItem()
		On Error Resume Next
		Dim lRow As Integer
		Dim lIndex As Integer
		Dim strTemp() As String

		If Len(TextName.Tag) = 0 Then Exit Sub
		' Searches both content grids and stops at the first row whose ID matches Tag, so IDs are
		' expected to be unique across the two grids.
		For Each gridTarget As C1.Win.C1FlexGrid.C1FlexGrid In {GridContentA, GridContentB}
			With gridTarget
				For lRow = .Rows.Fixed To .Rows.Count - 1
					If ThatsNull(.Item(lRow, "ID")) = ThatsNull(TextName.Tag) Then
						.Item(lRow, "Name") = TextName.Text
						For lIndex = 1 To 6
							' GridTitle row n maps to Word n (column 1) and WordT n (column 2),
							' for n from 1 to 6.
							.Item(lRow, "Word" + lIndex.ToString) = GridTitle.Item(lIndex, 1)
							.Item(lRow, "WordT" + lIndex.ToString) = GridTitle.Item(lIndex, 2)
						Next
						' Line is written only when the cell is not painted read-only, which
						' mirrors the spinner being disabled in ReadCoverItem.
						If GetGridCellBackColor(gridTarget, lRow, .Cols.Item("Line").Index) <> ColorTranslator.FromOle(mlNotEditableColor) Then
							.Item(lRow, "Line") = numupValueLine.Value
						End If
						' Only extended items (ID 100 and up) carry a value list. Entries are
						' joined with tabs, so "A" and "B" become "A<tab>B". An empty list gives
						' ReDim strTemp(−1), a zero-length array, which joins to an empty string.
						If ThatsNullInt(TextName.Tag) >= 100 Then
							ReDim strTemp(GridValueList.Rows.Count - 1)
							For lIndex = 0 To GridValueList.Rows.Count - 1
								strTemp(lIndex) = ThatsNull(GridValueList.Item(lIndex, 0))
							Next
							.Item(lRow, "ValueList") = Join(strTemp, vbTab)
						End If
						Exit Sub
					End If
				Next
			End With
		Next
		If Err.Number <> 0 Then Err.Clear()
	End Sub

	''' <summary>
	''' With a data row selected, enables the panel and copies the row's name, ID, titles, line
	''' count and value list into it. The ID becomes TextName.Tag, the key WriteCoverItem uses
	''' later. With no row selected, the panel is only disabled.
	''' </summary>
	Private Sub ReadCoverItem(ByRef gridTarget As C1.Win.C1FlexGrid.C1FlexGrid)
		On Error Resume Next
		Dim lReadIndex As Integer
		Dim lValueIndex As Integer
		Dim strTemp() As String

		With gridTarget
			If .Row >= .Rows.Fixed Then
				clsObjectEnabled.SetEnabledChild(Me, GroupCoverItem, True)
				TextName.Text = ThatsNull(.Item(.Row, "Name"))
				TextName.Tag = .Item(.Row, "ID")
				For lReadIndex = 1 To 6
					GridTitle.Item(lReadIndex, 1) = .Item(.Row, "Word" + lReadIndex.ToString)
					GridTitle.Item(lReadIndex, 2) = .Item(.Row, "WordT" + lReadIndex.ToString)
				Next
				If GetGridCellBackColor(gridTarget, .Row, .Cols.Item("Line").Index) <> ColorTranslator.FromOle(mlNotEditableColor) Then
					clsObjectEnabled.SetEnabledControl(LabelValueLine, True)
					clsObjectEnabled.SetEnabledControl(numupValueLine, True)
					' The spinner is held to 1 to 10 by its Minimum and Maximum set in Load,
					' matching the grid validation.
					numupValueLine.Value = ThatsNullNum(.Item(.Row, "Line"))
				Else
					clsObjectEnabled.SetEnabledControl(LabelValueLine, False)
					clsObjectEnabled.SetEnabledControl(numupValueLine, False)

				End If
				If ThatsNullInt(.Item(.Row, "ID")) >= 100 Then
					clsObjectEnabled.SetEnabledControl(LabelValueList, True)
					clsObjectEnabled.SetEnabledGrid(GridValueList, True)
					clsObjectEnabled.SetEnabledControl(ButtonValueListAdd, True)
					clsObjectEnabled.SetEnabledControl(ButtonValueListDel, True)
					' The tab-separated list is split back into rows. When the stored text is
					' empty, Split returns one empty element, so one blank entry appears.
					strTemp = Split(ThatsNull(.Item(.Row, "ValueList")), vbTab)
					For lValueIndex = 0 To UBound(strTemp)
						GridValueList.AddItem(strTemp(lValueIndex))
					Next
					SetGridAllRowHeight(GridValueList.Rows, mlRowHeight)
				Else
					clsObjectEnabled.SetEnabledControl(LabelValueList, False)
					clsObjectEnabled.SetEnabledGrid(GridValueList, False)
					clsObjectEnabled.SetEnabledControl(ButtonValueListAdd, False)
					clsObjectEnabled.SetEnabledControl(ButtonValueListDel, False)
				End If
				' The format group shown depends on the ID: 5 shows GroupFormat0, 6 shows
				' GroupFormat1, and every other ID shows GroupFormat2.
				Select Case ThatsNullInt(.Item(.Row, "ID"))
					Case 5
						GroupFormat0.Visible = True
						GroupFormat1.Visible = False
						GroupFormat2.Visible = False
						GroupFormat0.BringToFront()
					Case 6
						GroupFormat0.Visible = False
						GroupFormat1.Visible = True
						GroupFormat2.Visible = False
						GroupFormat1.BringToFront()
					Case Else
						GroupFormat0.Visible = False
						GroupFormat1.Visible = False
						GroupFormat2.Visible = True
						GroupFormat2.BringToFront()
				End Select
			Else
				clsObjectEnabled.SetEnabledChild(Me, GroupCoverItem, False)
			End If
		End With
		If Err.Number <> 0 Then Err.Clear()
	End Sub

	''' <summary>
	''' Returns True to block the action: any empty document name in GridFile, or an empty item name
	''' while an item is loaded. It also clamps the line spinner into 1 to 10 without blocking, so 0
	''' becomes 1 and 12 becomes 10.
	''' </summary>
	Private Function CheckValueCancel() As Boolean
		On Error Resume Next
		Dim lRowIndex As Integer
		Dim lColIndex As Integer

		CheckValueCancel = False

		With GridFile
			For lRowIndex = .Rows.Fixed To .Rows.Count - 1
				For lColIndex = .Cols.Fixed To .Cols.Count - 1
					' The test reads column 1 on every pass. A failing row therefore fails at the
					' first column visited, and that cell becomes the selected one.
					If Len(.Item(lRowIndex, 1)) = 0 Then
						mdlProc.ShowMessageBox("書類名を入力してください", "確認メッセージ")
						.Select(lRowIndex, lColIndex)
						.Focus()
						CheckValueCancel = True
						Exit For
					End If
				Next
				If CheckValueCancel Then Exit For
			Next
		End With
		If Len(TextName.Tag) > 0 Then
			If Len(TextName.Text) = 0 Then
				mdlProc.ShowMessageBox("項目名を入力してください", "確認メッセージ")
				TextName.Focus()
				CheckValueCancel = True
			End If

			If ThatsNullNum(numupValueLine.Value) > 1 Then
				If ThatsNullNum(numupValueLine.Value) > 10 Then
					numupValueLine.Value = 10
				End If
			Else
				numupValueLine.Value = 1
			End If
		End If
		If Err.Number <> 0 Then Err.Clear()
	End Function
	''' <summary>
	''' The same 127-character limit is applied to the editors of the other grids. A failing cast is
	''' ignored, as in GridContent_StartEdit.
	''' </summary>
	Private Sub GridFile_StartEdit(sender As Object, e As C1.Win.C1FlexGrid.RowColEventArgs) Handles GridFile.StartEdit
		Try
			CType(GridFile.Editor, TextBox).MaxLength = 127
		Catch
			Err.Clear()
		End Try
	End Sub
	Private Sub GridValueList_StartEdit(sender As Object, e As C1.Win.C1FlexGrid.RowColEventArgs) Handles GridValueList.StartEdit
		Try
			CType(GridValueList.Editor, TextBox).MaxLength = 127
		Catch
			Err.Clear()
		End Try
	End Sub
	Private Sub GridTitle_StartEdit(sender As Object, e As C1.Win.C1FlexGrid.RowColEventArgs) Handles GridTitle.StartEdit
		Try
			CType(GridTitle.Editor, TextBox).MaxLength = 127
		Catch
			Err.Clear()
		End Try
	End Sub
	Private Sub GridPriceFormat_StartEdit(sender As Object, e As C1.Win.C1FlexGrid.RowColEventArgs) Handles GridPriceFormat.StartEdit
		Try
			CType(GridPriceFormat.Editor, TextBox).MaxLength = 127
		Catch
			Err.Clear()
		End Try
	End Sub
	Private Sub GridTaxFormat_StartEdit(sender As Object, e As C1.Win.C1FlexGrid.RowColEventArgs) Handles GridTaxFormat.StartEdit
		Try
			CType(GridTaxFormat.Editor, TextBox).MaxLength = 127
		Catch
			Err.Clear()
		End Try
	End Sub
End Class
