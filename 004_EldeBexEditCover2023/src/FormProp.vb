' Shows and edits the attributes of one cover item as a two-level C1FlexGrid of label and value
' rows, with collapsible section headers and combo, button and text editors. Each attribute lives
' in a slot of mtValue indexed by its genumCovProp value; a slot also holds its grid row and
' optional pipe-separated display texts with the parallel codes they stand for. Values come in
' through the default indexer, which stores the raw value and writes its display text into column
' 2, while RefreshSyubetu hides or greys rows to suit the item kind. User edits flow through
' StartEdit, SetupEditor, ValidateEdit and AfterEdit, which turns display text back into codes and
' raises one AfterEdit event per changed attribute after a single AfterEditStart. Rows are
' assigned in frmProp_Load, and until then the indexer only stores values because it skips display
' when a slot's Row is 0.
Imports C1.Win.C1FlexGrid

Friend Class FormProp
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Its five values follow the mtTitle indexes that frmProp_Load gives to the section header
	''' rows, in the same order: 0 first section, 1 data, 2 font, 3 position, 4 table.
	''' </summary>
	Private Enum menumTitle
		eEtc = 0
		eData = 1
		eFont = 2
		ePlace = 3
		eGrid = 4
	End Enum

	''' <summary>
	''' One attribute slot: Value is the stored value (DBNull after ClearProp), Row is its grid row
	''' with 0 meaning no row, ComboList holds the pipe-separated texts shown in the editor or "..."
	''' for a cell button, and ComboItem holds the codes that pair with those texts by position.
	''' ComboList2 and ComboItem2 form the second pair, used only for eSData5 when the item kind
	''' classifies as a line or text.
	''' </summary>
	Private Structure mtypValue
		Public Value As Object
		Public Row As Integer
		Public ComboList As String
		Public ComboList2 As String
		Public ComboItem As String
		Public ComboItem2 As String
	End Structure

	''' <summary>
	''' Row height captured from row 0 at load; GetBlnToHeight returns it to show a row, while a
	''' height of 0 hides the row without changing its Visible flag.
	''' </summary>
	Private mlRowHeight As Integer
	Private mbIme As Boolean
	''' <summary>
	''' Limit chosen per attribute in grid_StartEdit and applied to the TextBox editor in
	''' grid_SetupEditor, so the two handlers must stay in that order.
	''' </summary>
	Private mnEditMaxLength As Integer
	''' <summary>
	''' Default limit for data text, set to 1000 at load and replaceable through MaxLength.
	''' </summary>
	Private mnMaxLength As Integer
	''' <summary>
	''' 51 slots indexed by genumCovProp values; only slots given a Row in frmProp_Load appear in
	''' the grid, the rest keep Row 0 and are stored without display.
	''' </summary>
	Private mtValue(50) As mtypValue
	Private msDefaultFont As String
	Private mnBeforeWidth As Integer
	''' <summary>
	''' Section header rows, filled in frmProp_Load; they have no value and are never returned by
	''' GetRowKey.
	''' </summary>
	Private mtTitle(4) As mtypValue

	Private mwX, mwY As Single
	''' <summary>
	''' Private copies filled by ShowColData, dimensioned from the caller's arrays.
	''' </summary>
	Private msColData(,) As String
	Private msColDataIndent(,) As String
	Private mbLoading As Boolean
	''' <summary>
	''' Cell text captured when editing starts; grid_AfterEdit treats an edit whose final text
	''' equals it as no change, which is why the cell-button paths append "CHANGE" to the cell
	''' before calling grid_AfterEdit.
	''' </summary>
	Private msBeforeEditText As String

	''' <summary>
	''' Colour picked in the colour dialog, handed to the eForeColor branch of grid_AfterEdit
	''' because that handler takes only a row and column.
	''' </summary>
	Private mcolorDialogColorResult As Color
	''' <summary>
	''' Picture path picked in the file dialog; cleared before each dialog so a cancelled or
	''' rejected pick leaves nothing for grid_AfterEdit to substitute.
	''' </summary>
	Private msDialogFileResult As String = ""

	''' <summary>
	''' Raised once per attribute that changed, after AfterEditStart; vValue already holds the code
	''' form of a combo choice, not its display text.
	''' </summary>
	Friend Event AfterEdit(ByRef eProperty As mdlMain.genumCovProp, ByRef vValue As Object)
	Friend Event AfterEditStart()
	Friend Event CellButtonClick(ByRef eProperty As mdlMain.genumCovProp)

	''' <summary>
	''' True only while OnShown opens and commits an edit, so that grid_AfterEdit and
	''' grid_ValidateEdit ignore that round.
	''' </summary>
	Private mbShown As Boolean

	''' <summary>
	''' After the form appears, starts and finishes one edit in the current cell; the flag around
	''' the calls keeps this from being handled as a user edit and raising events.
	''' </summary>
	Protected Overrides Sub OnShown(ByVal e As System.EventArgs)
		MyBase.OnShown(e)

		On Error Resume Next
		mbShown = True
		grid.StartEditing()
		grid.FinishEditing(True)
		mbShown = False
		If Err.Number Then Err.Clear()
	End Sub

	''' <summary>
	''' Reads slot 5 directly, with ThatsNullInt turning DBNull into a number; the setter goes
	''' through the indexer so the Kind row's text, visibility and ShowAddData call all follow.
	''' </summary>
	Friend Property Kind() As Integer
		Get
			Return mdlProc.ThatsNullInt(mtValue(5).Value)
		End Get
		Set(ByVal Value As Integer)
			Me(mdlMain.genumCovProp.eKind) = Value
		End Set
	End Property

	''' <summary>
	''' Reads slot 4; set Flg before Kind, because the indexer uses the Flg slot to build the kind
	''' title.
	''' </summary>
	Friend Property Flg() As Integer
		Get
			Return mdlProc.ThatsNullInt(mtValue(4).Value)
		End Get
		Set(ByVal Value As Integer)
			Me(mdlMain.genumCovProp.eFlg) = Value
		End Set
	End Property

	''' <summary>
	''' Reads slot 6 as text; writes go through the indexer so the grid cell is updated too.
	''' </summary>
	Friend Property Data() As String
		Get
			Return mdlProc.ThatsNull(mtValue(6).Value)
		End Get
		Set(ByVal Value As String)
			Me(mdlMain.genumCovProp.eData) = Value
		End Set
	End Property

	''' <summary>
	''' Getter returns the slot for eProperty, and errors such as an index beyond 50 are swallowed
	''' so Nothing comes back. The setter works out display text per attribute, stores the raw
	''' value, writes the text to column 2 when the slot has a row, and re-enables the grid that
	''' ClearProp disabled.
	''' </summary>
	Default Friend Property Value(ByVal eProperty As mdlMain.genumCovProp) As Object
		Get
			On Error Resume Next
			Value = mtValue(eProperty).Value
			If Err.Number Then Err.Clear()
		End Get
		Set(ByVal Value As Object)
			On Error Resume Next
			Dim pValue As String = ""
			Select Case eProperty
				' A colour arrives as an OLE integer; the cell shows a swatch painted by
				' MakePicImage plus the word from GetColorWord. An empty value leaves both image
				' and text unchanged and the cell text becomes empty.
				Case mdlMain.genumCovProp.eForeColor
					If Len(mdlProc.ThatsNull(Value)) > 0 Then
						Dim lColor As Integer = mdlProc.ThatsNullInt(Value)
						MakePicImage(ColorTranslator.FromOle(lColor))
						grid.SetCellImage(mtValue(eProperty).Row, 2, pic.Image)
						pValue = Me.GetColorWord(lColor)
					End If
				Case mdlMain.genumCovProp.eKind
					' Codes of 1000 and up are shown as their number. A code from 0 up is named by
					' GetTitleName only when the Flg slot already holds something; otherwise, or
					' for a negative code, the Kind row is hidden by height, e.g. Kind 3 set while
					' Flg is still empty hides the row.
					If mdlProc.ThatsNullInt(Value) >= 1000 Then
						pValue = mdlProc.ThatsNull(Value)
					ElseIf mdlProc.ThatsNullInt(Value) >= 0 And Len(mtValue(4).Value) > 0 Then
						Dim nKind As Integer = mdlProc.ThatsNullInt(Value)
						Dim nFlg As Integer = mdlProc.ThatsNullInt(mtValue(4).Value)
						pValue = GetTitleName(nKind, nFlg)
					Else
                        grid.Rows(mtValue(5).Row).Height = 0
					End If
				' Combo-backed attributes show the text paired with the stored code; e.g. with
				' texts "はい|いいえ" and codes "1|0", a value of True is read as "1" and shown as the
				' first text. An empty value leaves the cell empty.
				Case mdlMain.genumCovProp.eLineStyle, mdlMain.genumCovProp.eFontBold, mdlMain.genumCovProp.eAlign, mdlMain.genumCovProp.eUnderLine, mdlMain.genumCovProp.eFontItalic, mdlMain.genumCovProp.eGridMerge, mdlMain.genumCovProp.eAutoHeightMode, mdlMain.genumCovProp.eGridDataMode
					Dim sValue As String = mdlProc.ThatsNull(Value)
					If sValue.Length > 0 Then
						pValue = GetComboItemToList(mtValue(eProperty).ComboList, mtValue(eProperty).ComboItem, sValue)
					End If
				' eSData5 picks its text list by the classified kind in slot 5: line and text
				' kinds use the second list pair, every other kind uses the first.
				Case mdlMain.genumCovProp.eSData5
					If Len(mdlProc.ThatsNull(Value)) > 0 Then
						Dim sValue As String = mdlProc.ThatsNull(Value)
						Select Case mdlProc.ClassifyKind(mdlProc.ThatsNullInt(mtValue(5).Value))
							Case mdlMain.genumCoverItemKind.eLine, mdlMain.genumCoverItemKind.eText
								pValue = GetComboItemToList(mtValue(eProperty).ComboList2, mtValue(eProperty).ComboItem2, sValue)
							Case Else
								pValue = GetComboItemToList(mtValue(eProperty).ComboList, mtValue(eProperty).ComboItem, sValue)
						End Select
					End If
				' Unlike the other combo cases, an empty value is still converted:
				' GetComboItemToList turns "" into code "0" when the list does not start with "|",
				' so an empty protect value shows the text paired with 0.
				Case mdlMain.genumCovProp.eProtect
					Dim sValue As String = mdlProc.ThatsNull(Value)
					pValue = GetComboItemToList(mtValue(eProperty).ComboList, mtValue(eProperty).ComboItem, sValue)
				Case Else
					pValue = mdlProc.ThatsNull(Value)
			End Select
			' The raw value is stored even when the slot has no row; only rows above 0 get their
			' display updated.
			mtValue(eProperty).Value = Value
			Dim lRow As Integer = mtValue(eProperty).Row
			If lRow > 0 Then
				grid.Item(mtValue(eProperty).Row, 2) = pValue
				If eProperty = mdlMain.genumCovProp.eKind Then
					ShowAddData()
				End If
			End If

			' Twip and mm positions come in pairs. After one member is set, the other member's row
			' is redrawn from that member's own stored slot, cut to an integer by ThatsNullInt,
			' with no unit conversion here, so callers set both members to keep the rows in
			' agreement.
			Select Case eProperty
				Case mdlMain.genumCovProp.eX1Twip, _
				     mdlMain.genumCovProp.eY1Twip, _
				     mdlMain.genumCovProp.eX2Twip, _
				     mdlMain.genumCovProp.eY2Twip, _
				     mdlMain.genumCovProp.eX1mm, _
				     mdlMain.genumCovProp.eY1mm, _
				     mdlMain.genumCovProp.eX2mm, _
				     mdlMain.genumCovProp.eY2mm
					Dim eTotal As mdlMain.genumCovProp
					Select Case eProperty
						Case mdlMain.genumCovProp.eX1Twip : eTotal = mdlMain.genumCovProp.eX1mm
						Case mdlMain.genumCovProp.eY1Twip : eTotal = mdlMain.genumCovProp.eY1mm
						Case mdlMain.genumCovProp.eX2Twip : eTotal = mdlMain.genumCovProp.eX2mm
						Case mdlMain.genumCovProp.eY2Twip : eTotal = mdlMain.genumCovProp.eY2mm
						Case mdlMain.genumCovProp.eX1mm : eTotal = mdlMain.genumCovProp.eX1Twip
						Case mdlMain.genumCovProp.eY1mm : eTotal = mdlMain.genumCovProp.eY1Twip
						Case mdlMain.genumCovProp.eX2mm : eTotal = mdlMain.genumCovProp.eX2Twip
						Case mdlMain.genumCovProp.eY2mm : eTotal = mdlMain.genumCovProp.eY2Twip
					End Select
					lRow = mtValue(eTotal).Row
					If lRow > 0 Then
						grid.Item(mtValue(eTotal).Row, 2) = _
						 mdlProc.ThatsNullInt(mtValue(eTotal).Value)
					End If
			End Select
			' Any successful set re-enables the grid, which ClearProp leaves disabled.
			grid.Enabled = True
			If Err.Number Then Err.Clear()
		End Set
	End Property
	''' <summary>
	''' Plain accessor for the font name that frmProp_Load sets to a default.
	''' </summary>
	Friend Property DefaultFontName() As String
		Get
			On Error Resume Next
			DefaultFontName = msDefaultFont
			If Err.Number Then Err.Clear()
		End Get
		Set(ByVal Value As String)
			On Error Resume Next
			msDefaultFont = Value
			If Err.Number Then Err.Clear()
		End Set
	End Property
	''' <summary>
	''' Becomes the editor limit for data rows through grid_StartEdit; changing it affects only
	''' edits started afterwards.
	''' </summary>
	Friend Property MaxLength() As Integer
		Get
			On Error Resume Next
			MaxLength = mnMaxLength
			If Err.Number Then Err.Clear()
		End Get
		Set(ByVal Value As Integer)
			On Error Resume Next
			mnMaxLength = Value
			If Err.Number Then Err.Clear()
		End Set
	End Property

	''' <summary>
	''' The argument means hide: True gives height 0, False gives the normal row height, so each
	''' condition passed in RefreshSyubetu lists the cases in which its row is hidden.
	''' </summary>
	Private Function GetBlnToHeight(ByVal bHide As Boolean) As Integer
		On Error Resume Next
		If bHide Then
			GetBlnToHeight = 0
		Else
			GetBlnToHeight = mlRowHeight
		End If
		If Err.Number Then Err.Clear()
	End Function

	''' <summary>
	''' Reshapes the grid for an item of kind nKind and flag nFlg. Rows for administrative
	''' attributes are hidden by height in user mode first, so this happens even when nKind is -1,
	''' which clears everything and stops. Otherwise every row is made visible and then hidden again
	''' by height per kind, labels are adjusted, colours set, and the cursor moved to a row that can
	''' be seen.
	''' </summary>
	Friend Sub RefreshSyubetu(ByVal nKind As Integer, ByVal nFlg As Integer)
        On Error Resume Next

        With Me.grid
            .BeginUpdate()

            '種類
            .Rows(mtValue(0).Row).Height = Me.GetBlnToHeight(mdlMain.geUserMode = mdlMain.genumUserMode.eModeUser)
            .Rows(mtValue(1).Row).Height = Me.GetBlnToHeight(mdlMain.geUserMode = mdlMain.genumUserMode.eModeUser)
            .Rows(mtValue(2).Row).Height = Me.GetBlnToHeight(mdlMain.geUserMode = mdlMain.genumUserMode.eModeUser)
            .Rows(mtValue(3).Row).Height = Me.GetBlnToHeight(mdlMain.geUserMode = mdlMain.genumUserMode.eModeUser)

            .Rows(mtValue(4).Row).Height = Me.GetBlnToHeight(mdlMain.geUserMode = mdlMain.genumUserMode.eModeUser)  'eFlg
            .Rows(mtTitle(0).Row).Height = Me.GetBlnToHeight(mdlMain.geUserMode = mdlMain.genumUserMode.eModeUser)  'その他
            .Rows(mtValue(25).Row).Height = Me.GetBlnToHeight(mdlMain.geUserMode = mdlMain.genumUserMode.eModeUser) 'eProhibitMode
            '種類見積/請求/注文/実行の各文言
            .Rows(mtValue(17).Row).Height = Me.GetBlnToHeight(mdlMain.geUserMode = mdlMain.genumUserMode.eModeUser)
            .Rows(mtValue(18).Row).Height = Me.GetBlnToHeight(mdlMain.geUserMode = mdlMain.genumUserMode.eModeUser)
            .Rows(mtValue(19).Row).Height = Me.GetBlnToHeight(mdlMain.geUserMode = mdlMain.genumUserMode.eModeUser)
            .Rows(mtValue(20).Row).Height = Me.GetBlnToHeight(mdlMain.geUserMode = mdlMain.genumUserMode.eModeUser)

            'データ/位置
            .Rows(mtValue(10).Row).Height = Me.GetBlnToHeight(mdlMain.geUserMode = mdlMain.genumUserMode.eModeUser) 'eX1Twip
            .Rows(mtValue(11).Row).Height = Me.GetBlnToHeight(mdlMain.geUserMode = mdlMain.genumUserMode.eModeUser) 'eY1Twip
            .Rows(mtValue(12).Row).Height = Me.GetBlnToHeight(mdlMain.geUserMode = mdlMain.genumUserMode.eModeUser) 'eX2Twip
            .Rows(mtValue(13).Row).Height = Me.GetBlnToHeight(mdlMain.geUserMode = mdlMain.genumUserMode.eModeUser) 'eY2Twip
            .Rows(mtValue(14).Row).Height = Me.GetBlnToHeight(mdlMain.geUserMode = mdlMain.genumUserMode.eModeUser)  'eLines
            .Rows(mtValue(27).Row).Height = Me.GetBlnToHeight(mdlMain.geUserMode = mdlMain.genumUserMode.eModeUser)  'eItemZOrder

            ' Kind -1 stands for no item: frmProp_Load passes it so the grid starts empty, hidden
            ' and disabled.
            If nKind = -1 Then ClearProp() : GoTo END_PROC

            ' Visibility and height are separate: rows are all set visible here, while rows
            ' already hidden by zero height stay out of view.
            mdlGridConvert.SetGridAllRowVisible(.Rows, True)

            Dim eSyubetu As mdlMain.genumCoverItemKind = mdlProc.ClassifyKind(nKind)

            Dim bHide As Boolean
            ' Flag 1 or 4 hides the slot 21 row for database-text items only; for grid and picture
            ' kinds it is hidden whatever the flag.
            If nFlg = 1 Or nFlg = 4 Then bHide = True
            .Rows(mtValue(5).Row).Height = MyClass.GetBlnToHeight(eSyubetu = mdlMain.genumCoverItemKind.eLine Or eSyubetu = mdlMain.genumCoverItemKind.eGridT Or eSyubetu = mdlMain.genumCoverItemKind.ePicture)
            .Rows(mtValue(16).Row).Height = MyClass.GetBlnToHeight(eSyubetu <> mdlMain.genumCoverItemKind.eLine) 'eLineStyle
            .Rows(mtValue(6).Row).Height = MyClass.GetBlnToHeight(eSyubetu = mdlMain.genumCoverItemKind.eLine Or eSyubetu = mdlMain.genumCoverItemKind.eTextDB Or eSyubetu = mdlMain.genumCoverItemKind.eGridT) 'eData
            .Rows(mtValue(21).Row).Height = MyClass.GetBlnToHeight((eSyubetu = mdlMain.genumCoverItemKind.eTextDB And Not bHide) Or eSyubetu = mdlMain.genumCoverItemKind.eGridT Or eSyubetu = mdlMain.genumCoverItemKind.ePicture)
            .Rows(mtValue(7).Row).Height = MyClass.GetBlnToHeight(eSyubetu = mdlMain.genumCoverItemKind.eLine Or eSyubetu = mdlMain.genumCoverItemKind.eGridT Or eSyubetu = mdlMain.genumCoverItemKind.ePicture) 'eFont
            .Rows(mtValue(8).Row).Height = MyClass.GetBlnToHeight(eSyubetu = mdlMain.genumCoverItemKind.eLine Or eSyubetu = mdlMain.genumCoverItemKind.eGridT Or eSyubetu = mdlMain.genumCoverItemKind.ePicture) 'eFontSize
            .Rows(mtValue(9).Row).Height = MyClass.GetBlnToHeight(eSyubetu = mdlMain.genumCoverItemKind.eGridT Or eSyubetu = mdlMain.genumCoverItemKind.ePicture) 'eFontBold
            .Rows(mtValue(23).Row).Height = MyClass.GetBlnToHeight(eSyubetu = mdlMain.genumCoverItemKind.eLine Or eSyubetu = mdlMain.genumCoverItemKind.eGridT Or eSyubetu = mdlMain.genumCoverItemKind.ePicture) 'eFontItalic
            .Rows(mtValue(33).Row).Height = MyClass.GetBlnToHeight(eSyubetu = mdlMain.genumCoverItemKind.eGridT)
            .Rows(mtValue(35).Row).Height = MyClass.GetBlnToHeight(eSyubetu = mdlMain.genumCoverItemKind.eGridT)
            .Rows(mtValue(36).Row).Height = MyClass.GetBlnToHeight(eSyubetu = mdlMain.genumCoverItemKind.eGridT)
            .Rows(mtValue(15).Row).Height = MyClass.GetBlnToHeight(eSyubetu = mdlMain.genumCoverItemKind.eLine Or eSyubetu = mdlMain.genumCoverItemKind.eGridT Or eSyubetu = mdlMain.genumCoverItemKind.ePicture) 'eAlign
            .Rows(mtValue(22).Row).Height = MyClass.GetBlnToHeight(eSyubetu = mdlMain.genumCoverItemKind.eLine Or eSyubetu = mdlMain.genumCoverItemKind.eGridT Or eSyubetu = mdlMain.genumCoverItemKind.ePicture) 'eUnderLine
            .Rows(mtValue(24).Row).Height = MyClass.GetBlnToHeight(eSyubetu = mdlMain.genumCoverItemKind.eGridT Or eSyubetu = mdlMain.genumCoverItemKind.ePicture) 'eForeColor
            .Rows(mtValue(45).Row).Height = MyClass.GetBlnToHeight(eSyubetu = mdlMain.genumCoverItemKind.eLine Or eSyubetu = mdlMain.genumCoverItemKind.eGridT Or eSyubetu = mdlMain.genumCoverItemKind.ePicture) 'eAutoHeightMode
            '表
            .Rows(mtTitle(4).Row).Height = MyClass.GetBlnToHeight(True)
            .Rows(mtValue(46).Row).Height = MyClass.GetBlnToHeight(True)
            .Rows(mtValue(47).Row).Height = MyClass.GetBlnToHeight(True)
            .Rows(mtValue(48).Row).Height = MyClass.GetBlnToHeight(True)
            .Rows(mtValue(49).Row).Height = MyClass.GetBlnToHeight(True)
            .Rows(mtValue(50).Row).Height = MyClass.GetBlnToHeight(True)


            ' Compares the raw nKind with the kind enum rather than the classified value, so the
            ' font header and bold labels switch to line wording only for that exact code.
            If nKind = mdlMain.genumCoverItemKind.eLine Then
                .Item(mtTitle(2).Row, 1) = "線"   'eFont
                .Item(mtValue(9).Row, 1) = "太線"  'eFontBold
            Else
                .Item(mtTitle(2).Row, 1) = "フォント"   'eFont
                .Item(mtValue(9).Row, 1) = "太字"  'eFontBold
            End If

            ' For a picture kind the data row gets a "..." button that opens a file dialog; for
            ' all other kinds its list is cleared so a plain text editor is used.
            Select Case nKind
                Case mdlMain.genumCoverItemKind.ePicture
                    .Item(mtValue(6).Row, 1) = "ファイル名"
                    mtValue(6).ComboList = "..."
                Case Else
                    .Item(mtValue(6).Row, 1) = "表示文字"
                    mtValue(6).ComboList = ""
            End Select

            Dim sList() As String = Nothing
            ' The document-title list fills the labels of rows 17 to 20 and needs at least four
            ' entries; a shorter list raises an error that On Error Resume Next skips, leaving the
            ' rest of those labels unchanged.
            mdlMain.gclsCover.GetCoverSyoruiList(sList)

            .Item(mtValue(17).Row, 1) = "表題：" & sList(0)
            .Item(mtValue(18).Row, 1) = "表題：" & sList(1)
            .Item(mtValue(19).Row, 1) = "表題：" & sList(2)
            .Item(mtValue(20).Row, 1) = "表題：" & sList(3)
            ' In developer mode the Kind label shows the numeric code, e.g. "種別12" for kind 12.
            If geUserMode = genumUserMode.eModeDev Then .Item(mtValue(5).Row, 1) = "種別" & CStr(nKind)

            ' An empty protect slot counts as protected, so SetForeColor greys the rows that
            ' protection locks until a protect value arrives.
            If Len(mdlProc.ThatsNull(mtValue(25).Value)) = 0 Then
                SetForeColor(nKind, nFlg, True)
            Else
                Dim bProtect As Boolean = mdlProc.ThatsNullBln((mtValue(25).Value), False)
                SetForeColor(nKind, nFlg, bProtect)
            End If

            ' MoveVisibleRow may leave the cursor where it is, so the row-change handler is
            ' invoked directly to load the combo list and IME mode for the current cell either
            ' way.
            MoveVisibleRow()
            grid_AfterRowColChange(grid, (New RangeEventArgs(grid.GetCellRange(.Row, .Col), grid.GetCellRange(.Row, .Col))))

END_PROC:
            .EndUpdate()
        End With

        If Err.Number Then Err.Clear()
    End Sub

	''' <summary>
	''' Colours value cells grey or normal by kind, and the colour acts as the edit lock:
	''' grid_StartEdit and grid_CellButtonClick refuse any cell whose text is grey. Four groups are
	''' set: the Kind row, the font row, the data rows (6 and 17 to 20) and the slot 21 row. E.g. a
	''' text kind that is not protected gets a grey Kind row and editable font, data and slot 21
	''' rows.
	''' </summary>
	Private Sub SetForeColor(ByVal nKind As Integer, ByVal nFlg As Integer, ByVal bProtect As Boolean)
		On Error Resume Next

		Dim eSyubetu As mdlMain.genumCoverItemKind = mdlProc.ClassifyKind(nKind)
		Dim lForeColorFlg As Integer
		Dim lForeColor As Integer
		Dim lForeColorData As Integer
		Dim lForeColorItem As Integer

		Select Case eSyubetu
			Case mdlMain.genumCoverItemKind.eNone
				lForeColorFlg = ColorTranslator.ToOle(System.Drawing.SystemColors.GrayText)
				lForeColor = ColorTranslator.ToOle(System.Drawing.SystemColors.GrayText)
				lForeColorData = ColorTranslator.ToOle(System.Drawing.SystemColors.GrayText)
				lForeColorItem = ColorTranslator.ToOle(System.Drawing.SystemColors.ControlText)
			Case mdlMain.genumCoverItemKind.eLine
				lForeColorFlg = ColorTranslator.ToOle(System.Drawing.SystemColors.GrayText)
				lForeColor = ColorTranslator.ToOle(System.Drawing.SystemColors.GrayText)
				lForeColorData = ColorTranslator.ToOle(System.Drawing.SystemColors.GrayText)
				lForeColorItem = ColorTranslator.ToOle(System.Drawing.SystemColors.ControlText)
			Case mdlMain.genumCoverItemKind.eTextDB
				lForeColorFlg = ColorTranslator.ToOle(System.Drawing.SystemColors.ControlText)
				lForeColor = ColorTranslator.ToOle(System.Drawing.SystemColors.ControlText)
				lForeColorItem = ColorTranslator.ToOle(System.Drawing.SystemColors.ControlText)
				lForeColorData = ColorTranslator.ToOle(System.Drawing.SystemColors.GrayText)
			Case mdlMain.genumCoverItemKind.eGridT
				lForeColorFlg = ColorTranslator.ToOle(System.Drawing.SystemColors.GrayText)
				lForeColor = ColorTranslator.ToOle(System.Drawing.SystemColors.GrayText)
				lForeColorData = ColorTranslator.ToOle(System.Drawing.SystemColors.GrayText)
				lForeColorItem = ColorTranslator.ToOle(System.Drawing.SystemColors.GrayText)
			Case mdlMain.genumCoverItemKind.eText, mdlMain.genumCoverItemKind.ePicture
				lForeColorFlg = ColorTranslator.ToOle(System.Drawing.SystemColors.GrayText)
				lForeColor = ColorTranslator.ToOle(System.Drawing.SystemColors.ControlText)
				lForeColorItem = ColorTranslator.ToOle(System.Drawing.SystemColors.ControlText)
				lForeColorData = ColorTranslator.ToOle(System.Drawing.SystemColors.ControlText)
			Case Else
				lForeColorFlg = ColorTranslator.ToOle(System.Drawing.SystemColors.GrayText)
				lForeColor = ColorTranslator.ToOle(System.Drawing.SystemColors.GrayText)
				lForeColorData = ColorTranslator.ToOle(System.Drawing.SystemColors.GrayText)
				lForeColorItem = ColorTranslator.ToOle(System.Drawing.SystemColors.ControlText)
		End Select

		' Protection overrides the kind and greys the Kind, data and slot 21 rows; the font row
		' keeps the colour chosen for the kind.
		If bProtect Then
			lForeColorFlg = ColorTranslator.ToOle(Drawing.SystemColors.GrayText)
			lForeColorData = ColorTranslator.ToOle(Drawing.SystemColors.GrayText)
			lForeColorItem = ColorTranslator.ToOle(Drawing.SystemColors.GrayText)
		End If
		mdlGridConvert.SetGridForeColor(Me.grid, mtValue(5).Row, 2, ColorTranslator.FromOle(lForeColorFlg))

		mdlGridConvert.SetGridForeColor(Me.grid, mtValue(7).Row, 2, ColorTranslator.FromOle(lForeColor))
		mdlGridConvert.SetGridForeColor(Me.grid, mtValue(6).Row, 2, ColorTranslator.FromOle(lForeColorData))
		mdlGridConvert.SetGridForeColor(Me.grid, mtValue(17).Row, 2, ColorTranslator.FromOle(lForeColorData))	    '見積書
		mdlGridConvert.SetGridForeColor(Me.grid, mtValue(18).Row, 2, ColorTranslator.FromOle(lForeColorData))		'請求書
		mdlGridConvert.SetGridForeColor(Me.grid, mtValue(19).Row, 2, ColorTranslator.FromOle(lForeColorData))		'注文書
		mdlGridConvert.SetGridForeColor(Me.grid, mtValue(20).Row, 2, ColorTranslator.FromOle(lForeColorData))		'実行予算書
		mdlGridConvert.SetGridForeColor(Me.grid, mtValue(21).Row, 2, ColorTranslator.FromOle(lForeColorItem))

		If Err.Number Then Err.Clear()
	End Sub

	''' <summary>
	''' Sets every slot to DBNull, empties column 2 from row 1 down, hides all rows except the
	''' header row and disables the grid; the next value set through the indexer re-enables it.
	''' </summary>
	Friend Sub ClearProp()
		On Error Resume Next

		Dim lRow As Integer

		For lRow = 0 To UBound(Me.mtValue)
			Me.mtValue(lRow).Value = System.DBNull.Value
		Next

		With Me.grid
			Dim cr As CellRange = .GetCellRange(1, 2, .Rows.Count - 1, 2) '縦範囲選択
			cr.Clip = ""

			mdlGridConvert.SetGridAllRowVisible(.Rows, False)
			.Rows(0).Visible = True
			.Enabled = False
		End With
		If Err.Number Then Err.Clear()
	End Sub
	''' <summary>
	''' Linear search over the slots; when several share a row the highest index wins. A row that no
	''' slot owns, such as a section header, returns 0, the function's default value.
	''' </summary>
	Private Function GetRowKey(ByRef lRow As Integer) As mdlMain.genumCovProp
		On Error Resume Next
		Dim i As Integer
		For i = 0 To Me.mtValue.GetUpperBound(0)
			If Me.mtValue(i).Row = lRow Then
                GetRowKey = CType(i, mdlMain.genumCovProp)
            End If
		Next i
		If Err.Number Then Err.Clear()
	End Function

	''' <summary>
	''' The Tag works as a re-entry guard: it is "NO" while frmTop.SelectCtrID runs, so any
	''' selection change that call causes here does nothing. Items must be ClassComboBoxItem for the
	''' ItemData lookup.
	''' </summary>
	Private Sub cboItem_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboItem.SelectedIndexChanged
        On Error Resume Next
		If Me.cboItem.SelectedIndex >= 0 And Len(Me.cboItem.Tag) = 0 Then
			Me.cboItem.Tag = "NO"
			mdlMain.frmTop.SelectCtrID(CType(cboItem.Items(cboItem.SelectedIndex), ClassComboBoxItem).ItemData)
			Me.cboItem.Tag = ""
		End If
		If Err.Number Then Err.Clear()
	End Sub

	Private Sub Form_Initialize_Renamed()
		On Error Resume Next
		If Err.Number Then Err.Clear()
	End Sub

	''' <summary>
	''' Turns a finished edit into change events. Edits made during OnShown, and edits whose text
	''' matches msBeforeEditText, stop at once. Up to four attribute and value pairs are gathered,
	''' with unused pairs marked eCovPropNone; each pair whose value differs from its slot is
	''' stored, converted from display text to code and raised as AfterEdit. Cell-button handlers
	''' call this method directly after preparing the cell and the result fields.
	''' </summary>
	Private Sub grid_AfterEdit(ByVal sender As Object, ByVal e As RowColEventArgs) Handles grid.AfterEdit
		On Error Resume Next
		If Me.mbShown Then Exit Sub
		If (Me.msBeforeEditText = mdlProc.ThatsNull(Me.grid.Item(e.Row, e.Col))) Then Exit Sub

		Dim i As Integer
		Dim v(3) As Object
		Dim p(3) As mdlMain.genumCovProp
		Me.Cursor = Cursors.WaitCursor

		p(0) = Me.GetRowKey(e.Row)
		p(1) = mdlMain.genumCovProp.eCovPropNone
		p(2) = mdlMain.genumCovProp.eCovPropNone
		p(3) = mdlMain.genumCovProp.eCovPropNone

		Select Case p(0)
			Case mdlMain.genumCovProp.eForeColor
				v(0) = ColorTranslator.ToOle(mcolorDialogColorResult)
				MakePicImage(mcolorDialogColorResult)
				grid.SetCellImage(e.Row, 2, pic.Image)
				Me.grid.Item(e.Row, e.Col) = GetColorWord(mdlProc.ThatsNullInt(v(0)))
			Case mdlMain.genumCovProp.eData
				If Me.grid.ComboList = "..." AndAlso Me.msDialogFileResult.Length > 0 Then
					Me.grid.Item(e.Row, e.Col) = Me.msDialogFileResult
				End If
				v(0) = Me.grid.Item(e.Row, e.Col)
			Case mdlMain.genumCovProp.eKind
				' grid_CellButtonClick has already put the new kind and flag into slots 5 and 4.
				' They are moved into v and the slots set to -1, so the comparison in the loop
				' below sees a change and raises both events; the Flg row text is also refreshed,
				' and RefreshSyubetu reshapes the grid before the events go out.
				v(0) = mtValue(5).Value : mtValue(5).Value = -1
				p(1) = mdlMain.genumCovProp.eFlg : v(1) = Me.mtValue(4).Value : grid.Item(Me.mtValue(4).Row, 2) = v(1) : Me.mtValue(4).Value = -1
				Me.RefreshSyubetu(mdlProc.ThatsNullInt(v(0)), mdlProc.ThatsNullInt(v(1)))
			Case mdlMain.genumCovProp.eLineStyle
				v(0) = Me.grid.Item(e.Row, e.Col)
				' A non-zero line style switches bold off in the same round, e.g. choosing the
				' style with code "2" gives 2, so an eFontBold event with False follows; code "0"
				' adds nothing.
				If mdlProc.ThatsNullInt(GetComboListToItem(mtValue(16).ComboList, mtValue(16).ComboItem, mdlProc.ThatsNull(v(0)))) Then p(1) = mdlMain.genumCovProp.eFontBold : v(1) = False
			Case mdlMain.genumCovProp.eFontBold
				v(0) = Me.grid.Item(e.Row, e.Col)
				' The reverse rule: bold with a non-zero code also sends line style 0, so the two
				' settings are never both non-zero after an edit here.
				If mdlProc.ThatsNullInt(GetComboListToItem(mtValue(9).ComboList, mtValue(9).ComboItem, mdlProc.ThatsNull(v(0)))) Then p(1) = mdlMain.genumCovProp.eLineStyle : v(1) = 0
			Case mdlMain.genumCovProp.eProtect
				v(0) = Me.grid.Item(e.Row, e.Col)
				' Recolours at once with the newly chosen protect code so locked rows grey out
				' before the events are raised.
				Dim nKind As Integer = mdlProc.ThatsNullInt(mtValue(5).Value)
				Dim nFlg As Integer = mdlProc.ThatsNullInt(mtValue(4).Value)
				Dim bProtect As Boolean = mdlProc.ThatsNullBln(GetComboListToItem(mtValue(25).ComboList, mtValue(25).ComboItem, mdlProc.ThatsNull(v(0))), False)
				Call SetForeColor(nKind, nFlg, bProtect)
			Case mdlMain.genumCovProp.eFont, mdlMain.genumCovProp.eFontSize
				v(0) = Me.grid.Item(e.Row, e.Col)
			Case mdlMain.genumCovProp.eAlign, mdlMain.genumCovProp.eSData5
				v(0) = Me.grid.Item(e.Row, e.Col)
			Case mdlMain.genumCovProp.eFontItalic, mdlMain.genumCovProp.eAutoHeightMode
				v(0) = Me.grid.Item(e.Row, e.Col)
			Case mdlMain.genumCovProp.eSData1, mdlMain.genumCovProp.eSData2, mdlMain.genumCovProp.eSData3, mdlMain.genumCovProp.eSData4
				v(0) = Me.grid.Item(e.Row, e.Col)
			Case mdlMain.genumCovProp.eX1mm : p(0) = mdlMain.genumCovProp.eX1mm : v(0) = Me.grid.Item(e.Row, e.Col)
			Case mdlMain.genumCovProp.eY1mm : p(0) = mdlMain.genumCovProp.eY1mm : v(0) = Me.grid.Item(e.Row, e.Col)
			Case mdlMain.genumCovProp.eX2mm : p(0) = mdlMain.genumCovProp.eX2mm : v(0) = Me.grid.Item(e.Row, e.Col)
			Case mdlMain.genumCovProp.eY2mm : p(0) = mdlMain.genumCovProp.eY2mm : v(0) = Me.grid.Item(e.Row, e.Col)
			Case Else : v(0) = Me.grid.Item(e.Row, e.Col)
		End Select

		' Raised once before any AfterEdit, including when no pair turns out to have changed.
		RaiseEvent AfterEditStart()
		For i = 0 To UBound(p)
			If p(i) = mdlMain.genumCovProp.eCovPropNone Then GoTo LoopNext
			' Compared as text, so "1" and 1 count as equal; unchanged pairs raise nothing.
			If mdlProc.ThatsNull(v(i)) = mdlProc.ThatsNull(Me.mtValue(p(i)).Value) Then GoTo LoopNext
			' The slot receives the value as shown in the cell; only the value passed with the
			' event is converted to its code.
			mtValue(p(i)).Value = v(i)
			' Free text and "..." button rows go out as entered; eSData5 converts with the list
			' pair its kind uses, and other combo rows with the first pair.
			If mdlProc.ThatsNull(mtValue(p(i)).ComboList).Length = 0 Then
			ElseIf mtValue(p(i)).ComboList = "..." Then
			ElseIf p(i) = mdlMain.genumCovProp.eSData5 Then
				Select Case mdlProc.ClassifyKind(mtValue(5).Value)
					Case mdlMain.genumCoverItemKind.eLine, mdlMain.genumCoverItemKind.eText
						v(i) = GetComboListToItem(mtValue(p(i)).ComboList2, mtValue(p(i)).ComboItem2, mdlProc.ThatsNull(v(i)))
					Case Else
						v(i) = GetComboListToItem(mtValue(p(i)).ComboList, mtValue(p(i)).ComboItem, mdlProc.ThatsNull(v(i)))
				End Select
			Else
				v(i) = GetComboListToItem(mtValue(p(i)).ComboList, mtValue(p(i)).ComboItem, mdlProc.ThatsNull(v(i)))
			End If
			RaiseEvent AfterEdit(p(i), v(i))
LoopNext:
		Next i

		Dim bIme As Boolean
		' The raw kind is compared with the text kind, and only data and eSData1 to eSData4 edits
		' keep Japanese input on; every other case turns IME off.
		If mdlProc.ThatsNullInt(mtValue(5).Value) = mdlMain.genumCoverItemKind.eText Then
			Select Case p(0)
				' The range case works on numeric enum values, so it covers every attribute whose
				' value lies between eSData1 and eSData4.
				Case mdlMain.genumCovProp.eData, mdlMain.genumCovProp.eSData1 To mdlMain.genumCovProp.eSData4
					bIme = True
			End Select
		End If

		If Me.grid.Visible Then grid.Focus()
		If bIme Then
			grid.ImeMode = ImeMode.Hiragana
		Else
			grid.ImeMode = ImeMode.Off
		End If
		Me.Cursor = System.Windows.Forms.Cursors.Default
		If Err.Number Then Err.Clear()
	End Sub

	''' <summary>
	''' Lays out the grid: attribute slots get rows 1 to 42 grouped under five bold, collapsible
	''' header rows, labels are written in column 1, administrative rows are greyed, and
	''' RefreshSyubetu(-1, 0) leaves everything cleared and hidden until an item is shown.
	''' </summary>
	Private Sub frmProp_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
		On Error Resume Next
		mnMaxLength = 1000
		msDefaultFont = "ＭＳ 明朝"

		Me.mtTitle(0).Row = 1 'その他
		' Slot 3 is placed before slot 2 on purpose, as rows are given by display order and not by
		' slot order.
		Me.mtValue(0).Row = 2
		Me.mtValue(1).Row = 3
		Me.mtValue(3).Row = 4
		Me.mtValue(2).Row = 5
		Me.mtValue(4).Row = 6
		Me.mtValue(25).Row = 7

		Me.mtTitle(1).Row = 8 'データ
		Me.mtValue(5).Row = 9
		Me.mtValue(6).Row = 10
		Me.mtValue(17).Row = 11
		Me.mtValue(18).Row = 12
		Me.mtValue(19).Row = 13
		Me.mtValue(20).Row = 14
		Me.mtValue(21).Row = 15

		Me.mtTitle(2).Row = 16 'フォント
		Me.mtValue(7).Row = 17
		Me.mtValue(8).Row = 18
		Me.mtValue(15).Row = 19
		Me.mtValue(9).Row = 20
		Me.mtValue(23).Row = 21
		Me.mtValue(22).Row = 22
		Me.mtValue(16).Row = 23
		Me.mtValue(24).Row = 24

		Me.mtTitle(3).Row = 25 '位置
		Me.mtValue(10).Row = 26
		Me.mtValue(11).Row = 27
		Me.mtValue(12).Row = 28
		Me.mtValue(13).Row = 29
		Me.mtValue(33).Row = 30
		Me.mtValue(34).Row = 31
		Me.mtValue(35).Row = 32
		Me.mtValue(36).Row = 33
		Me.mtValue(45).Row = 34
		Me.mtValue(14).Row = 35
		Me.mtValue(27).Row = 36

		Me.mtTitle(4).Row = 37 '表
		Me.mtValue(46).Row = 38
		Me.mtValue(47).Row = 39
		Me.mtValue(48).Row = 40
		Me.mtValue(49).Row = 41
		Me.mtValue(50).Row = 42

		With grid
			.BeginUpdate()

			' Rows up to 42 are needed below the fixed rows; row 0's height is read after this so
			' GetBlnToHeight has a height to restore.
			.Rows.Count = (43 + .Rows.Fixed)
			Me.mlRowHeight = .Rows(0).Height
			.Cols.Count = 3

			.Cols(0).TextAlignFixed = TextAlignEnum.CenterCenter
			.Cols(1).TextAlignFixed = TextAlignEnum.CenterCenter
			.Cols(2).TextAlignFixed = TextAlignEnum.CenterCenter
			.Cols(1).TextAlign = TextAlignEnum.LeftCenter
			.Cols(2).TextAlign = TextAlignEnum.LeftCenter

			.Item(0, 1) = "設定名"
			.Item(0, 2) = "設定値"

			.Cols(0).Width = 13
			.Cols(1).Width = 86

			'---タイトル再定義
			.Styles.Add("Title", .Styles.Normal)
			' Header rows use a bold copy of the normal style's font with the same name and size.
			.Styles.Item("Title").Font = New Font(.Styles.Normal.Font.Name, .Styles.Normal.Font.Size, FontStyle.Bold)

			' Tree column 0 with IsNode header rows lets a double click on a header collapse its
			' section.
			.Tree.Column = 0
			'その他
			.Item(mtTitle(0).Row, 1) = "その他"
			.SetCellStyle(mtTitle(0).Row, 1, "Title")
			.Rows(mtTitle(0).Row).IsNode = True
			.Item(mtValue(0).Row, 1) = "Ptn1"
			.Item(mtValue(1).Row, 1) = "Ptn2"
			.Item(mtValue(3).Row, 1) = "Ptn3"
			.Item(mtValue(2).Row, 1) = "Ptn_Nm"
			.Item(mtValue(4).Row, 1) = "Flg"
			' Row 7 is the row given to slot 25 above.
			.Item(7, 1) = "保護"

			SetGridForeColor(Me.grid, mtValue(0).Row, 2, SystemColors.GrayText)
			SetGridForeColor(Me.grid, mtValue(1).Row, 2, SystemColors.GrayText)
			SetGridForeColor(Me.grid, mtValue(2).Row, 2, SystemColors.GrayText)
			SetGridForeColor(Me.grid, mtValue(3).Row, 2, SystemColors.GrayText)
			SetGridForeColor(Me.grid, mtValue(4).Row, 2, SystemColors.GrayText)
			SetGridForeColor(Me.grid, mtValue(25).Row, 2, SystemColors.GrayText)

			'データ
			.Item(mtTitle(1).Row, 1) = "データ"
			.SetCellStyle(mtTitle(1).Row, 1, "Title")
			.Rows(mtTitle(1).Row).IsNode = True
			.Item(mtValue(5).Row, 1) = "種別"
			.Item(mtValue(6).Row, 1) = "共通の表示文字"
			.Item(mtValue(17).Row, 1) = "見積書の文字"
			.Item(mtValue(18).Row, 1) = "請求書の文字"
			.Item(mtValue(19).Row, 1) = "注文書の文字"
			.Item(mtValue(20).Row, 1) = "実行予算書の文字"
			.Item(mtValue(21).Row, 1) = "表示／非表示"

			'フォント
			.Item(mtTitle(2).Row, 1) = "フォント"
			Me.grid.SetCellStyle(Me.mtTitle(2).Row, 1, "Title")
			.Rows(mtTitle(2).Row).IsNode = True
			.Item(mtValue(7).Row, 1) = "フォント"
			.Item(mtValue(8).Row, 1) = "サイズ"
			.Item(mtValue(15).Row, 1) = "配置"
			.Item(mtValue(14).Row, 1) = "行数"
			.Item(mtValue(9).Row, 1) = "太字"
			.Item(mtValue(23).Row, 1) = "斜体"
			.Item(mtValue(22).Row, 1) = "下線数"
			.Item(mtValue(16).Row, 1) = "線種類"
			.Item(mtValue(24).Row, 1) = "色"

			'位置
			.Item(mtTitle(3).Row, 1) = "位置"
			Me.grid.SetCellStyle(Me.mtTitle(3).Row, 1, "Title")
			.Rows(mtTitle(3).Row).IsNode = True
			.Item(mtValue(10).Row, 1) = "左位置(Twips)"
			.Item(mtValue(11).Row, 1) = "上位置(Twips)"
			.Item(mtValue(12).Row, 1) = "幅(Twips)"
			.Item(mtValue(13).Row, 1) = "高さ(Twips)"
			.Item(mtValue(33).Row, 1) = "左位置(mm)"
			.Item(mtValue(34).Row, 1) = "上位置(mm)"
			.Item(mtValue(35).Row, 1) = "幅(mm)"
			.Item(mtValue(36).Row, 1) = "高さ(mm)"
			.Item(mtValue(45).Row, 1) = "高さ自動調整"
			.Item(mtValue(27).Row, 1) = "表示順"

			'表	
			.Item(mtTitle(4).Row, 1) = "表"
			Me.grid.SetCellStyle(Me.mtTitle(4).Row, 1, "Title")
			.Rows(mtTitle(4).Row).IsNode = True
			.Item(mtValue(46).Row, 1) = "列数"
			.Item(mtValue(47).Row, 1) = "行数"
			.Item(mtValue(48).Row, 1) = "タイトル行数"
			.Item(mtValue(49).Row, 1) = "マージ"
			.Item(mtValue(50).Row, 1) = "表示データ"

			MyClass.RefreshSyubetu(-1, 0)
			.EndUpdate()
		End With

		hlp.HelpNamespace = gsAppPath & "Help\EditCover.chm"
		hlp.SetHelpNavigator(Me, HelpNavigator.TopicId)
		hlp.SetHelpKeyword(Me, mdlProc.ThatsNullNum(genumHelpId.eEdit).ToString)
		If Err.Number Then Err.Clear()
	End Sub

    ''' <summary>
    ''' Fills the display texts and codes for the combo rows; texts and codes pair up by position,
    ''' e.g. "左|右|中央|均等" with "0|1|2|3" stores 2 for the third text. The first block runs only while
    ''' slot 24 has no list, so the font list is read once; the slot 21 second list is rebuilt on
    ''' every call from the document titles.
    ''' </summary>
    Friend Sub LoadComboList()
        On Error Resume Next

        If mdlProc.ThatsNull(Me.mtValue(24).ComboList).Length = 0 Then
            Me.mtValue(24).ComboList = "..." 'eForeColor
            Me.mtValue(22).ComboList = "0|1|2|3" 'eUnderLine
            Me.mtValue(15).ComboList = "左|右|中央|均等" 'eAlign
            Me.mtValue(15).ComboItem = "0|1|2|3" 'eAlign
            ' A leading "|" adds an empty first choice; for such lists GetComboItemToList keeps an
            ' empty value empty instead of mapping it to code "0".
            Me.mtValue(14).ComboList = "|1|2|3" 'eLines
            Me.mtValue(8).ComboList = "|8|9|10|11|12|13|14|16|18|20|22|24|26" 'eFontSize
            Me.mtValue(9).ComboList = "はい|いいえ" 'eFontBold
            Me.mtValue(9).ComboItem = "1|0" 'eFontBold
            Me.mtValue(25).ComboList = "はい|いいえ" 'eProhibitMode
            Me.mtValue(25).ComboItem = "1|0" 'eProhibitMode
            Me.mtValue(23).ComboList = "はい|いいえ" 'eFontItalic
            Me.mtValue(23).ComboItem = "1|0" 'eFontItalic
            Me.mtValue(16).ComboList = "実線|破線|点線|一点鎖線|二点鎖線" 'eLineStyle
            Me.mtValue(16).ComboItem = "0|1|2|3|4" 'eLineStyle
            Me.mtValue(21).ComboList = "常に表示|【値】があれば表示"
            Me.mtValue(21).ComboItem = "0|1"
            Me.mtValue(7).ComboList = Join(mdlProc.GetFontList, "|") 'eFont
            Me.mtValue(49).ComboList = "はい|いいえ"
            Me.mtValue(49).ComboItem = "1|0"
            Me.mtValue(50).ComboList = "工種内訳書|内訳書"
            Me.mtValue(50).ComboItem = "1|2"
            Me.mtValue(45).ComboList = "はい|いいえ" 'eAutoHeightMode
            Me.mtValue(45).ComboItem = "1|0" 'eAutoHeightMode
        End If

        Dim sList() As String = Nothing
        mdlMain.gclsCover.GetCoverSyoruiList(sList)
        ' Needs at least six document titles; the texts pair with codes 0 and 11 to 16, e.g. the
        ' second text stores 11.
        Me.mtValue(21).ComboList2 = "常に表示|" & sList(0) & "のみ表示|" & sList(1) & "のみ表示|" & sList(2) & "のみ表示|" & sList(3) & "のみ表示|" & sList(4) & "のみ表示|" & sList(5) & "のみ表示"
        Me.mtValue(21).ComboItem2 = "0|11|12|13|14|15|16"
        ' The Kind row always uses a button, which opens the kind dialog in grid_CellButtonClick
        ' instead of an inline editor.
        mtValue(5).ComboList = "..."	'eKind

        If Err.Number Then Err.Clear()
    End Sub

	''' <summary>
	''' Searches from the current row downward for the first row that is visible and has non-zero
	''' height, since rows hidden by height still count as Visible; if none is found below, the
	''' cursor stays put.
	''' </summary>
	Private Sub MoveVisibleRow()
		On Error Resume Next
		Dim i As Integer
		With Me.grid
			For i = .Row To .Rows.Count - 1
				If .Rows(i).Visible AndAlso .Rows(i).HeightDisplay > 0 Then
					.Row = i
					Exit For
				End If
			Next i
		End With
		If Err.Number Then Err.Clear()
	End Sub

	Private Sub frmProp_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        On Error Resume Next
        ' Closing started by the MDI parent is cancelled for this form; other close reasons
        ' proceed.
        If e.CloseReason = CloseReason.MdiFormClosing Then
            e.Cancel = True
        End If
        If Err.Number Then Err.Clear()
    End Sub

	''' <summary>
	''' Loads the new row's choices into the grid-wide ComboList, which applies to whatever cell is
	''' edited next, and sets the IME. eSData5 uses the second list for line and text kinds and no
	''' list when the kind classifies as none; header rows map to slot 0's list.
	''' </summary>
	Private Sub grid_AfterRowColChange(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RangeEventArgs) Handles grid.AfterRowColChange
		On Error Resume Next
		With e.NewRange

			Dim eProperty As mdlMain.genumCovProp = Me.GetRowKey(.r1)
			Select Case eProperty
				Case mdlMain.genumCovProp.eSData5
					Select Case mdlProc.ClassifyKind(mtValue(5).Value)
						Case mdlMain.genumCoverItemKind.eLine, mdlMain.genumCoverItemKind.eText
							Me.grid.ComboList = Me.mtValue(eProperty).ComboList2
						Case mdlMain.genumCoverItemKind.eNone
							Me.grid.ComboList = ""
						Case Else
							Me.grid.ComboList = Me.mtValue(eProperty).ComboList
					End Select
				Case Else
					Me.grid.ComboList = Me.mtValue(eProperty).ComboList
			End Select
			mbIme = False
			Select Case eProperty
				Case mdlMain.genumCovProp.eData, mdlMain.genumCovProp.eSData1 To mdlMain.genumCovProp.eSData4
					' Japanese input is turned on for data and eSData1 to eSData4 only when slot
					' 25 does not read as True; an empty slot counts as not protected here.
					If Not mdlProc.ThatsNullBln(mtValue(25).Value, False) Then
						mbIme = True
					End If
			End Select

			If mbIme Then
				grid.ImeMode = ImeMode.Hiragana
			Else
				grid.ImeMode = ImeMode.Off
			End If
		End With

		If Err.Number Then Err.Clear()
	End Sub

	''' <summary>
	''' When the eSData5 list opens, preselects the entry whose text equals slot 21's stored value,
	''' so the current choice is highlighted.
	''' </summary>
	Private Sub grid_ComboDropDown(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles grid.ComboDropDown
		On Error Resume Next
        Select Case MyClass.GetRowKey(e.Row)
            Case mdlMain.genumCovProp.eSData5
                If mdlProc.ThatsNullNum(mtValue(21).Value) >= 0 Then
                    Dim i As Integer
                    For i = 0 To Me.grid.ComboBoxEditor.Items.Count - 1
                        If mdlProc.ThatsNull(Me.grid.ComboBoxEditor.Items(i)) = mdlProc.ThatsNull(mtValue(21).Value) Then
                            Me.grid.ComboBoxEditor.SelectedIndex = i : Exit For
                        End If
                    Next i
                End If
        End Select
		If Err.Number Then Err.Clear()
	End Sub

	''' <summary>
	''' The text is captured first, so grid_AfterEdit can compare against it even when the edit is
	''' cancelled. Header rows, grey cells and eSData5 while the kind is -1 are refused. The length
	''' limit is 5 for twip positions and 2 for font size and table counts; eFont keeps whatever
	''' limit the previous edit left.
	''' </summary>
	Private Sub grid_StartEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles grid.StartEdit
		On Error Resume Next
		With Me.grid
			Dim eProperty As mdlMain.genumCovProp = Me.GetRowKey(e.Row)

			Me.msBeforeEditText = mdlProc.ThatsNull(.Item(e.Row, e.Col))

			If .Rows(e.Row).IsNode Then e.Cancel = True : GoTo LEXIT

			If GetGridCellForeColor(Me.grid, e.Row, e.Col) = SystemColors.GrayText Then e.Cancel = True : GoTo LEXIT
			If eProperty = mdlMain.genumCovProp.eSData5 And mdlProc.ThatsNullNum(mtValue(5).Value) = -1 Then
				e.Cancel = True : GoTo LEXIT
			End If

			Select Case eProperty
				Case mdlMain.genumCovProp.eFont
				Case mdlMain.genumCovProp.eX1Twip, mdlMain.genumCovProp.eY1Twip, mdlMain.genumCovProp.eX2Twip, mdlMain.genumCovProp.eY2Twip : Me.mnEditMaxLength = 5
				Case mdlMain.genumCovProp.eData, mdlMain.genumCovProp.eSData1 To mdlMain.genumCovProp.eSData4 : Me.mnEditMaxLength = Me.mnMaxLength
				' Clearing the captured text makes any commit on eSData5 count as a change, even
				' reselecting the same entry.
				Case mdlMain.genumCovProp.eSData5 : Me.msBeforeEditText = "" : Me.mnEditMaxLength = Me.mnMaxLength
				Case mdlMain.genumCovProp.eFontSize, mdlMain.genumCovProp.eGridCols, mdlMain.genumCovProp.eGridRows, mdlMain.genumCovProp.eGridFixedRows : Me.mnEditMaxLength = 2
				Case Else : Me.mnEditMaxLength = Me.mnMaxLength
			End Select
LEXIT:
		End With
		If Err.Number Then Err.Clear()
	End Sub

	''' <summary>
	''' Shift+Enter and Ctrl+Enter are swallowed inside the editor; a plain Enter is left to the
	''' grid.
	''' </summary>
	Private Sub grid_KeyDownEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.KeyEditEventArgs) Handles grid.KeyDownEdit
		On Error Resume Next
		If e.KeyCode = Keys.Enter AndAlso (((Control.ModifierKeys And Keys.Shift) = Keys.Shift) Or ((Control.ModifierKeys And Keys.Control) = Keys.Control)) Then
			e.Handled = True
		End If
		If Err.Number Then Err.Clear()
	End Sub

	''' <summary>
	''' Seven named colours get a word by OLE value; any other value becomes "&amp;H" plus hex
	''' digits padded to six, e.g. 4660 gives Hex "1234" and so "&amp;H001234".
	''' </summary>
	Private Function GetColorWord(ByVal lColor As Integer) As String
		On Error Resume Next
		Select Case lColor
			Case ColorTranslator.ToOle(Color.Black) : Return "黒"
			Case ColorTranslator.ToOle(Color.White) : Return "白"
			Case ColorTranslator.ToOle(Color.Red) : Return "赤"
			Case ColorTranslator.ToOle(Color.Blue) : Return "青"
			Case ColorTranslator.ToOle(Color.Lime) : Return "緑"
			Case ColorTranslator.ToOle(Color.Yellow) : Return "黄"
			Case ColorTranslator.ToOle(Color.Magenta) : Return "赤紫"
			Case Else
				Return "&H" & New String("0"c, 6 - Len(Hex(lColor))) & Hex(lColor)
		End Select
		If Err.Number Then Err.Clear()
	End Function

	''' <summary>
	''' Button cells in column 2 open a dialog for colour, picture file or kind; grey cells do
	''' nothing. On a real change the cell text has "CHANGE" appended so the text differs from
	''' msBeforeEditText, and grid_AfterEdit is called directly with column 2, which then writes the
	''' proper cell text.
	''' </summary>
	Private Sub grid_CellButtonClick(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles grid.CellButtonClick
		On Error Resume Next
		With Me.grid

			If GetGridCellForeColor(Me.grid, e.Row, e.Col) = SystemColors.GrayText Then Exit Sub
			Dim eProperty As mdlMain.genumCovProp = Me.GetRowKey(e.Row)
			Select Case eProperty
				Case mdlMain.genumCovProp.eForeColor

					Using dlg As ColorDialog = New ColorDialog()
						' The dialog starts on the stored colour only when one exists; choosing
						' the same colour again leaves without raising anything.
						Dim lColor As Integer = mdlProc.ThatsNullInt(Me.mtValue(24).Value)
						If Len(Me.mtValue(24).Value) > 0 Then
							dlg.Color = System.Drawing.ColorTranslator.FromOle(lColor)
						End If
						If dlg.ShowDialog = System.Windows.Forms.DialogResult.OK Then
							'変更されてなかったら何もしない
							If lColor = ColorTranslator.ToOle(dlg.Color) Then Exit Select
							'変更されていればCLIPを設定してイベントを発生させる
							Me.mcolorDialogColorResult = dlg.Color
							Me.grid.Item(e.Row, 2) = mdlProc.ThatsNull(Me.grid.Item(e.Row, 2)) & "CHANGE"
							Call Me.grid_AfterEdit(Me.grid, (New C1.Win.C1FlexGrid.RowColEventArgs(e.Row, 2)))
						End If
					End Using

				Case mdlMain.genumCovProp.eData
                    Using dlg As OpenFileDialog = New OpenFileDialog
                        With dlg
                            .CheckFileExists = True
                            .CheckPathExists = True
                            .ShowReadOnly = False
                            .Title = "ピクチャーファイルを選択してください"
                            .Filter = "ピクチャーファイル(*.bmp;*.jpeg;*.jpg;*.png;*.gif)|*.bmp;*.jpeg;*.jpg;*.png;*.gif"
                            .InitialDirectory = gsDataPath
                            .FileName = mdlProc.ThatsNull(Me.mtValue(6).Value)

                            'FileDialog閉じた後にDropイベントを発生させるためにCLIPを空で設定
                            msDialogFileResult = ""

                            ' The extension is checked again after the dialog, upper-cased so
                            ' ".Png" and ".PNG" both pass; other files show a message and change
                            ' nothing.
                            If .ShowDialog = System.Windows.Forms.DialogResult.OK Then
                                Dim sExt As String = System.IO.Path.GetExtension(dlg.FileName).ToUpper()
                                If sExt = ".BMP" OrElse sExt = ".JPEG" OrElse sExt = ".JPG" OrElse sExt = ".GIF" OrElse sExt = ".PNG" Then

                                    msDialogFileResult = dlg.FileName
                                    Me.grid.Item(e.Row, 2) = mdlProc.ThatsNull(Me.grid.Item(e.Row, 2)) & "CHANGE"
                                    Call Me.grid_AfterEdit(Me.grid, (New C1.Win.C1FlexGrid.RowColEventArgs(e.Row, 2)))
                                Else
                                    MessageBox.Show("選択したファイルは開けません", gsTitle, MessageBoxButtons.OK)
                                End If
                            Else
                                ' Cancelling the dialog also cancels the cell-button action.
                                e.Cancel = True
                            End If
                        End With
                    End Using

                Case mdlMain.genumCovProp.eKind
                    Dim nKind As Integer = mdlProc.ThatsNullInt(Me.mtValue(5).Value)
                    Dim nFlg As Integer = mdlProc.ThatsNullInt(Me.mtValue(4).Value)
                    ' The grid is disabled while the kind dialog is open and enabled again
                    ' afterwards on every path, including a cancelled dialog.
                    Me.grid.Enabled = False	'表からフォーカスを消すため
                    Using dlg As DialogEditCoverItemKind = New DialogEditCoverItemKind
                        dlg.NewObject = False
                        dlg.Nidan = dlgStyle.Nidan
                        If dlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
                            nKind = dlg.Kind
                            nFlg = dlg.Flg
                            ' Only a new kind or flag is written to slots 5 and 4; grid_AfterEdit
                            ' then moves them into events and redraws the grid.
                            If Not (mdlProc.ThatsNullInt(mtValue(5).Value) = nKind AndAlso mdlProc.ThatsNullInt(mtValue(4).Value) = nFlg) Then
                                Me.grid.Item(e.Row, 2) = mdlProc.ThatsNull(Me.grid.Item(e.Row, 2)) & "CHANGE"
                                mtValue(5).Value = nKind
                                mtValue(4).Value = nFlg
                                Call Me.grid_AfterEdit(Me.grid, (New C1.Win.C1FlexGrid.RowColEventArgs(e.Row, 2)))
                            End If
                        End If
                    End Using
                    Me.grid.Enabled = True

            End Select
        End With
        If Err.Number Then Err.Clear()
    End Sub

	''' <summary>
	''' Turns a stored code into its display text. Without codes, or for a "..." button list, the
	''' value passes through unchanged. "" becomes "0" unless the list starts with "|", and
	''' "True"/"False" become "1"/"0", e.g. texts "はい|いいえ" with codes "1|0" turn True into "はい".
	''' When no code matches, Nothing is returned.
	''' </summary>
	Private Function GetComboItemToList(ByVal sComboList As String, ByVal sComboItem As String, ByVal sValue As String) As String
		On Error Resume Next
		Dim i As Integer
		Dim sList() As String
		Dim sItem() As String

		If mdlProc.ThatsNull(sComboItem).Length = 0 Then
			Return sValue
		End If
		If sComboList = "..." Then
			Return sValue
		End If

		sList = Split(sComboList, "|")
		sItem = Split(sComboItem, "|")
		Select Case sValue
			Case "" : If sComboList.Substring(0, 1) <> "|" Then sValue = "0"
			Case "True" : sValue = "1"
			Case "False" : sValue = "0"
		End Select
		For i = 0 To sItem.Length - 1
			If sItem(i) = sValue Then
				Return sList(i)
			End If
		Next i

		If Err.Number Then Err.Clear()
	End Function
	''' <summary>
	''' Reverse of GetComboItemToList: finds the display text and returns the code at the same
	''' position, e.g. the third of "左|右|中央|均等" returns "2" from "0|1|2|3". The same pass-through
	''' and normalisation rules apply, and Nothing is returned when no text matches.
	''' </summary>
	Private Function GetComboListToItem(ByVal sComboList As String, ByVal sComboItem As String, ByVal sValue As String) As String
		On Error Resume Next
		Dim i As Integer
		Dim sList() As String
		Dim sItem() As String

		If mdlProc.ThatsNull(sComboItem).Length = 0 Then
			Return sValue
		End If
		If sComboList = "..." Then
			Return sValue
		End If

		sList = Split(sComboList, "|")
		sItem = Split(sComboItem, "|")
		Select Case sValue
			Case "" : If sComboList.Substring(0, 1) <> "|" Then sValue = "0"
			Case "True" : sValue = "1"
			Case "False" : sValue = "0"
		End Select
		For i = 0 To sList.Length - 1
			If sList(i) = sValue Then
				Return sItem(i)
			End If
		Next i

		If Err.Number Then Err.Clear()
	End Function
	Private Function GetComboListIndex(ByVal sComboList As String, ByVal sList As String) As Integer
		On Error Resume Next
		Dim i As Integer
		Dim sItem() As String
		If Len(sComboList) <= 0 Then Exit Function

		sItem = Split(sComboList & "|", " ")
		For i = 0 To UBound(sItem)
			If sItem(i) = sList Then
				Return i
			End If
		Next i
		If Err.Number Then Err.Clear()
	End Function
	''' <summary>
	''' Returns the entry after sList in a pipe list, wrapping at the end: "a|b|c" becomes four
	''' pieces whose last is overwritten with "a", so "c" gives "a" and "a" gives "b". A value not
	''' in the list gives the first entry, and an empty list returns sList itself.
	''' </summary>
	Private Function SetNextComboIndex(ByVal sComboList As String, ByVal sList As String) As String
		On Error Resume Next
		Dim sItem() As String
		Dim i As Integer
		If Len(sComboList) = 0 Then Return sList

		sItem = Split(sComboList & "|", "|")
		i = UBound(sItem)
		sItem(i) = sItem(0)
		For i = 0 To UBound(sItem) - 1
			If sItem(i) = sList Then
				Return sItem(i + 1)
			End If
		Next i
		If i > UBound(sItem) - 1 Then
			Return sItem(0)
		End If
		If Err.Number Then Err.Clear()
	End Function

	''' <summary>
	''' Commits as soon as the drop-down closes, so one choice raises grid_AfterEdit without leaving
	''' the cell.
	''' </summary>
	Private Sub grid_ComboCloseUp(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles grid.ComboCloseUp
		On Error Resume Next
		Me.grid.FinishEditing()
		If Err.Number Then Err.Clear()
	End Sub

	''' <summary>
	''' Double-clicking a label in column 1 toggles a header row's section, or selects the value
	''' cell and edits it. Combo rows skip the editor and step to the next choice, wrapping: with
	''' three items and index 2 selected, (2 + 1) Mod 3 gives 0, and the choice is committed at
	''' once.
	''' </summary>
	Private Sub grid_DblClick(ByVal sender As Object, ByVal e As EventArgs) Handles grid.DoubleClick
		On Error Resume Next
		Dim lRow, lCol As Integer
		With Me.grid
			lRow = .MouseRow : lCol = .MouseCol
			If lRow >= 1 And lRow <= .Rows.Count - 1 And lCol = 1 Then
				If .Rows(lRow).IsNode Then
					If Not .Rows(lRow).Node.Collapsed Then
						.Rows(lRow).Node.Collapsed = True
					Else
						.Rows(lRow).Node.Collapsed = False
					End If
				Else
					.Select(lRow, 2)
					Dim eProperty As mdlMain.genumCovProp = GetRowKey(lRow)
					Select Case Me.mtValue(eProperty).ComboList
						Case ""
							.StartEditing()
						Case "..."
							' Button rows capture the text here, so grid_AfterEdit can detect the
							' "CHANGE" suffix that the button handler appends.
							msBeforeEditText = mdlProc.ThatsNull(.Item(lRow, 2))
							.StartEditing()
						Case Else
							.StartEditing()
							If Not .ComboBoxEditor Is Nothing Then
								If Not .ComboBoxEditor.Items Is Nothing Then
									If .ComboBoxEditor.Items.Count > 0 Then
										.ComboBoxEditor.SelectedIndex = ((.ComboBoxEditor.SelectedIndex + 1) Mod .ComboBoxEditor.Items.Count)
									End If
								End If
							End If
							.FinishEditing()
					End Select
				End If
			End If
		End With
		If Err.Number Then Err.Clear()
	End Sub

	''' <summary>
	''' Clamps numbers typed into numeric rows by rewriting the editor text with the violated bound;
	''' any runtime error cancels the edit through L2. Empty text and non-numeric attributes pass
	''' unchanged, and the edit is ignored while OnShown runs.
	''' </summary>
	Private Sub grid_ValidateEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.ValidateEditEventArgs) Handles grid.ValidateEdit
		If Me.mbShown Then Exit Sub
		On Error GoTo L2

		Dim sStr As String = MyClass.grid.Editor.Text
		If Len(sStr) = 0 Then Exit Sub

		Dim eProperty As mdlMain.genumCovProp = Me.GetRowKey(e.Row)
		Dim nNum As Double
		Select Case eProperty
			Case mdlMain.genumCovProp.eFontSize
				nNum = mdlProc.ThatsNullNumDouble(sStr)
				' Math.Round rounds halves to the even number, so "12.5" becomes 12 and "4.5"
				' becomes 4, which the check below then raises to the minimum of 5.
				nNum = Math.Round(nNum, 0)
				MyClass.grid.Editor.Text = nNum.ToString
			Case mdlMain.genumCovProp.eX1Twip, mdlMain.genumCovProp.eY1Twip, mdlMain.genumCovProp.eX2Twip, mdlMain.genumCovProp.eY2Twip, _
				mdlMain.genumCovProp.eLines, _
				mdlMain.genumCovProp.eX1mm, mdlMain.genumCovProp.eY1mm, mdlMain.genumCovProp.eX2mm, mdlMain.genumCovProp.eY2mm, _
				mdlMain.genumCovProp.eGridCols, mdlMain.genumCovProp.eGridRows, mdlMain.genumCovProp.eGridFixedRows
				nNum = mdlProc.ThatsNullNumDouble(sStr)
		End Select

		Dim lMin As Integer
		Dim lMax As Integer
		Select Case eProperty
			Case mdlMain.genumCovProp.eFontSize
				lMin = 5
				lMax = 99
			Case mdlMain.genumCovProp.eGridCols, mdlMain.genumCovProp.eGridRows
				lMin = 1
				lMax = 99
			Case mdlMain.genumCovProp.eLines
				lMin = 1
				lMax = 10
			Case mdlMain.genumCovProp.eGridFixedRows
				lMin = 0
				' Fixed rows may not exceed the table's row count stored in slot 47; with that
				' slot empty the maximum is 0.
				lMax = mdlProc.ThatsNullInt(Me.mtValue(47).Value) '表の行数
			Case mdlMain.genumCovProp.eX1Twip
				lMin = 0
				' The left edge may go up to the paper width in twips at the current zoom minus
				' the item width in slot 12, so the item stays on the paper.
				lMax = _
				 CInt(mdlProc.GetScalePixelsToTwips((mdlMain.frmTop.picPaper.ClientRectangle.Width) / mdlMain.gcZoomEditPer)) - _
				 mdlProc.ThatsNullInt(mtValue(12).Value)				  'eX2Twip
			Case mdlMain.genumCovProp.eY1Twip
				' Non-grid items subtract slot 40's pixel amount from the paper height before
				' scaling; the grid kind instead subtracts the bottom print margin and a further
				' 20 pixels.
				If mdlProc.ThatsNullInt(mtValue(5).Value) <> mdlMain.genumCoverItemKind.eGridT Then
					lMin = 0
					lMax = mdlProc.GetScalePixelsToTwips(((mdlMain.frmTop.picPaper.ClientRectangle.Height - mdlProc.ThatsNullInt(mtValue(40).Value)) / mdlMain.gcZoomEditPer))
				Else
					lMin = 0
					lMax = _
						  mdlProc.GetScalePixelsToTwips(((mdlMain.frmTop.picPaper.ClientRectangle.Height) / mdlMain.gcZoomEditPer)) - _
						  mdlProc.GetScalePixelsToTwips(mdlProc.GetScaleMmToPixels(mdlProc.ThatsNullNum(mdlMain.dlgOption.GetOption(genumPrintOption.eMarginBottom)))) - _
						  mdlProc.GetScalePixelsToTwips(20)
				End If
			Case mdlMain.genumCovProp.eX2Twip
				lMin = 0
				lMax = mdlProc.GetScalePixelsToTwips(((mdlMain.frmTop.picPaper.ClientRectangle.Width) / mdlMain.gcZoomEditPer))
			Case mdlMain.genumCovProp.eY2Twip
				lMin = 0
				lMax = mdlProc.GetScalePixelsToTwips(((mdlMain.frmTop.picPaper.ClientRectangle.Height) / mdlMain.gcZoomEditPer))
			Case mdlMain.genumCovProp.eX1mm
				lMin = 0
				lMax = _
				 CInt(mdlProc.GetScalePixelsToMm((mdlMain.frmTop.picPaper.ClientRectangle.Width) / mdlMain.gcZoomEditPer)) - _
				 mdlProc.ThatsNullInt(mtValue(35).Value)				  'eX2mm
			Case mdlMain.genumCovProp.eY1mm
				If mdlProc.ThatsNullInt(mtValue(5).Value) <> mdlMain.genumCoverItemKind.eGridT Then
					lMin = 0
					lMax = mdlProc.GetScalePixelsToMm(((mdlMain.frmTop.picPaper.ClientRectangle.Height - mdlProc.ThatsNullInt(mtValue(40).Value)) / mdlMain.gcZoomEditPer))
				Else
					lMin = 0
					lMax = _
						  mdlProc.GetScalePixelsToMm(((mdlMain.frmTop.picPaper.ClientRectangle.Height) / mdlMain.gcZoomEditPer)) - _
						  mdlProc.ThatsNullNum(mdlMain.dlgOption.GetOption(genumPrintOption.eMarginBottom)) - _
						  mdlProc.GetScalePixelsToMm(20)
				End If
			Case mdlMain.genumCovProp.eX2mm
				lMin = 0
				lMax = mdlProc.GetScalePixelsToMm(((mdlMain.frmTop.picPaper.ClientRectangle.Width) / mdlMain.gcZoomEditPer))
			Case mdlMain.genumCovProp.eY2mm
				lMin = 0
				lMax = mdlProc.GetScalePixelsToMm(((mdlMain.frmTop.picPaper.ClientRectangle.Height) / mdlMain.gcZoomEditPer))
		End Select


		Select Case eProperty
			Case mdlMain.genumCovProp.eFontSize, _
			mdlMain.genumCovProp.eX1Twip, mdlMain.genumCovProp.eY1Twip, mdlMain.genumCovProp.eX2Twip, mdlMain.genumCovProp.eY2Twip, _
			mdlMain.genumCovProp.eLines, _
			mdlMain.genumCovProp.eX1mm, mdlMain.genumCovProp.eY1mm, mdlMain.genumCovProp.eX2mm, mdlMain.genumCovProp.eY2mm, _
			mdlMain.genumCovProp.eGridCols, mdlMain.genumCovProp.eGridRows, mdlMain.genumCovProp.eGridFixedRows
			Case Else
				Exit Sub
		End Select
		' Only the editor text is changed, e.g. a font size of 120 becomes 99 and 3 becomes 5; the
		' typed value is not stored at this point.
		If nNum < lMin Then MyClass.grid.Editor.Text = lMin
		If nNum > lMax Then MyClass.grid.Editor.Text = lMax

		Exit Sub
L2:
		e.Cancel = True
	End Sub

	Friend Sub ShowAddData()
	End Sub

	Private Sub gridAddData_DragOver1(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)
		' Offers a copy drop only while the global drag flag is set.
		If geDragFlag Then e.Effect = DragDropEffects.Copy
	End Sub

	''' <summary>
	''' Copies both arrays element by element into fresh arrays sized from the sources' upper
	''' bounds, so later changes to the caller's arrays do not reach this form.
	''' </summary>
	Friend Sub ShowColData(ByRef sColData(,) As String, ByRef sColDataIndent(,) As String)
		On Error Resume Next
		Dim i, i2 As Integer
		Erase msColData
		ReDim msColData(sColData.GetUpperBound(0), sColData.GetUpperBound(1))
		For i = 0 To sColData.GetUpperBound(0)
			For i2 = 0 To sColData.GetUpperBound(1)
				msColData(i, i2) = sColData(i, i2)
			Next i2
		Next i

		ReDim msColDataIndent(sColDataIndent.GetUpperBound(0), sColDataIndent.GetUpperBound(1))
		For i = 0 To sColDataIndent.GetUpperBound(0)
			For i2 = 0 To sColDataIndent.GetUpperBound(1)
				msColDataIndent(i, i2) = sColDataIndent(i, i2)
			Next i2
		Next i

		If Err.Number Then Err.Clear()
	End Sub
	''' <summary>
	''' Names an item by its classified kind: a line reads as straight or rectangle depending on
	''' whether nFlg equals the straight-line flag, database text asks gclsCover.Title, other known
	''' kinds get fixed text and anything else gets "".
	''' </summary>
	Private Function GetTitleName(ByVal nKind As Integer, ByVal nFlg As Integer) As String
		Dim eSyubetu As mdlMain.genumCoverItemKind = mdlProc.ClassifyKind(nKind)
		Select Case eSyubetu
			Case mdlMain.genumCoverItemKind.eLine : If nFlg = mdlMain.genumCoverItemLineFlg.eLine Then Return "線（直線）" Else Return "線（四角）"
			Case mdlMain.genumCoverItemKind.eTextDB : Return mdlMain.gclsCover.Title(nKind, nFlg)
			Case mdlMain.genumCoverItemKind.eGridT : Return "内訳書"
			Case mdlMain.genumCoverItemKind.ePicture : Return "ピクチャー"
			Case mdlMain.genumCoverItemKind.eText : Return "テキスト"
			Case Else : Return ""
		End Select
	End Function

    ''' <summary>
    ''' Applies the limit chosen in grid_StartEdit; combo and other non-TextBox editors are left
    ''' without a limit.
    ''' </summary>
    Private Sub grid_SetupEditor(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles grid.SetupEditor
        On Error Resume Next
        Dim tb As System.Windows.Forms.Control
        tb = TryCast(sender, C1FlexGrid).Editor
        If TypeOf tb Is TextBox Then
            CType(tb, TextBox).MaxLength = mnEditMaxLength
        End If
        If Err.Number Then Err.Clear()
    End Sub

    ''' <summary>
    ''' Points F1 help for this form at another topic number in the help file set up in
    ''' frmProp_Load.
    ''' </summary>
    Friend Sub SetHelpContextID(ByVal eHelpID As mdlMain.genumHelpId)
        On Error Resume Next
        hlp.SetHelpKeyword(Me, mdlProc.ThatsNullNum(eHelpID).ToString)
        If Err.Number Then Err.Clear()
    End Sub

    Private Sub FormProp_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize

        'オープン時に発生

        On Error Resume Next
        ' Only width changes trigger a new layout, as the stored width shows. The combo box spans
        ' the top with 6-pixel margins, its height left as is, and the grid fills the space below,
        ' e.g. a client width of 300 gives both a width of 288.
        If Not Me.Width = mnBeforeWidth Then
            Dim X As Integer, Y As Integer, W As Integer, H As Integer
            mnBeforeWidth = Me.Width

            '各コントロールの大きさの調整
            X = 6 : Y = 6 : W = Me.ClientRectangle.Width - X * 2 : H = 0
            cboItem.SetBounds(X, Y, W, H, BoundsSpecified.X Or _
              BoundsSpecified.Y Or BoundsSpecified.Width)

            X = 6 : Y = Me.cboItem.Top + Me.cboItem.Height + 6 : W = Me.ClientRectangle.Width - X * 2 : H = Me.ClientRectangle.Height - Y - 6
            grid.SetBounds(X, Y, W, H)
        End If
        If Err.Number Then Err.Clear()
    End Sub
    ''' <summary>
    ''' The swatch bitmap is created once at the picture box's size and reused; each call repaints
    ''' all of it with the given colour before the indexer or grid_AfterEdit attach it to a cell.
    ''' </summary>
    Private Sub MakePicImage(ByVal colorBack As Color)
        On Error Resume Next
        If pic.Image Is Nothing Then
            pic.Image = New Bitmap(pic.ClientRectangle.Width, pic.ClientRectangle.Height)
        End If
        Using gcTmp As Graphics = Graphics.FromImage(pic.Image())
            Using br As Brush = New SolidBrush(colorBack)
                gcTmp.FillRectangle(br, New Rectangle(0, 0, pic.ClientRectangle.Width, pic.ClientRectangle.Height))
            End Using
            gcTmp.Dispose()
        End Using
        If Err.Number Then Err.Clear()
    End Sub

End Class
