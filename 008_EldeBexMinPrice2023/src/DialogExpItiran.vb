' Shows a dialog that lists the correction settings and the expense-formula text for the current
' estimate mode `geExp`. On load it sets up two FlexGrids, fills the title label from Exp_Ind, and
' adds one entry to ComboMit. Selecting that entry refills both grids through
' ReadDataGridExpStatus and ReadDataGridExpFormula. The formula grid gets two rows per matching
' gclsDataExp record, and a mode-specific helper labels them from FormHead's GridHead0, looked up
' by ReCode. Every procedure runs under On Error Resume Next and clears Err at the end, so a
' failing statement is skipped silently instead of stopping the dialog.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Friend Class DialogExpItiran
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Also raised when ReadData sets SelectedIndex to 0 during Load, which gives the first fill.
	''' The status grid ignores the selection, but the formula grid takes its book number from the
	''' selected item's ItemData.
	''' </summary>
	Private Sub Cbo見積_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboMit.SelectedIndexChanged

		On Error Resume Next
		ReadDataGridExpStatus()
		ReadDataGridExpFormula()
		If Err.Number Then Err.Clear()
	End Sub

	''' <summary>
	''' Only sets DialogResult to OK; for a dialog shown modally this closes it.
	''' </summary>
	Private Sub ButtonOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ButtonOK.Click

		On Error Resume Next
		Me.DialogResult = System.Windows.Forms.DialogResult.OK
		If Err.Number Then Err.Clear()
	End Sub


	'===============================================================================
	'機能：初期状態において、グリッドの初期化を行う
	'引数：なし
	'戻値：なし
	'備考：
	'===============================================================================
	Private Sub DispInit()

		On Error Resume Next

		' Has one fixed header row plus fixed column 0, so 補正項目 is drawn in the fixed style. Data
		' rows are appended later by ReadDataGridExpStatus.
		With GridExpStatus
			.Cols.Count = 2
			.Cols.Fixed = 1
			.Rows.Count = 1
			.Rows.Fixed = 1
			.ExtendLastCol = True

			Call SetGridAllColTextAlignFixed(.Cols, C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter)
			Call SetGridAllColTextAlign(.Cols, C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter)

			.Cols(0).Name = "補正項目"

			.Item(0, "補正項目") = "補  正  項  目"
			.Cols.Item("補正項目").Width = 213

			.Cols(1).Name = "補正内容"

			.Item(0, "補正内容") = "補  正  内  容"
			' ExtendLastCol stretches the last column over the grid's remaining width, so this
			' small width is not what is shown.
			.Cols.Item("補正内容").Width = 6

			Call SetGridAllRowHeight(.Rows, CInt(gGridHeight * 1.2))

		End With

		With GridExpFormula
			.Cols.Count = 3
			.Cols.Fixed = 1
			.Rows.Count = 1
			.Rows.Fixed = 1
			.ExtendLastCol = True
			.Styles.[Normal].WordWrap = True
			' OwnerDraw is required for GridExpFormula_OwnerDrawCell to be raised; that handler
			' adds the lines between record pairs.
			.DrawMode = C1.Win.C1FlexGrid.DrawModeEnum.OwnerDraw

			Call SetGridAllColTextAlignFixed(.Cols, C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter)
			Call SetGridAllColTextAlign(.Cols, C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter)

			.Cols(0).Name = "Mdl"
			.Item(0, "Mdl") = "Mdl"
			' Width 0 hides this column; it only stores gclsDataExp.Sml on the first row of each
			' record pair.
			.Cols.Item("Mdl").Width = 0

			.Cols(1).Name = "経費名"
			.Item(0, "経費名") = "経  費  名"
			.Cols.Item("経費名").Width = 160

			.Cols(2).Name = "計算式"
			.Item(0, "計算式") = "計  算  式  内  容"
			.Cols.Item("計算式").Width = 6

			' Merging is enabled only on 経費名, so the identical label written to both rows of a
			' pair can show as one cell.
			.AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.RestrictCols
			.Cols.Item("経費名").AllowMerging = True

		End With

		If Err.Number Then Err.Clear()

	End Sub


	'===============================================================================
	'機能：初期状態において、画面の読込のための設定
	'引数：なし
	'戻値：なし
	'備考：
	'===============================================================================
	Private Sub ReadData()
		On Error Resume Next

		ReadDataLblBig()

		With ComboMit
			' The only entry added; ItemData 1 becomes book 0 in ReadDataGridExpFormula (1 - 1).
			.Items.Add(New ClassComboBoxItem("標準", 1))

			' Setting SelectedIndex raises SelectedIndexChanged, which loads both grids.
			If .SelectedIndex = -1 And .Items.Count > 0 Then .SelectedIndex = 0
		End With

		If Err.Number Then Err.Clear()
	End Sub

	Private Sub ReadDataLblBig()

		On Error Resume Next

		LabelBig.Text = "省庁: "

		' geExp is concatenated as the Big key. The first row's Name is appended to the prefix;
		' with no row, the label keeps only the prefix.
		Using WkDt As DataTable = gclsDbExp.DataTable("SELECT * FROM Exp_Ind WHERE [Big] = " & geExp & ";")
			If WkDt IsNot Nothing AndAlso WkDt.Rows.Count > 0 Then
				LabelBig.Text = LabelBig.Text & ThatsNull(WkDt.Rows(0)("Name"))
			End If
		End Using

		If Err.Number Then Err.Clear()

	End Sub

	Private Sub ReadDataGridExpStatus()

		Dim i As Integer

		On Error Resume Next

		With GridExpStatus
			' Truncating to the header row first means a repeat call replaces the rows instead of
			' appending duplicates.
			.Rows.Count = .Rows.Fixed
			.BeginUpdate()

			' Each row with ID > -1, in ID order, becomes one grid row: LclStr1 goes to 補正項目 and
			' LclStr2 goes to 補正内容.
			Using WkDt As DataTable = gclsDbWork.DataTable("SELECT * FROM LpExp_Book WHERE [ID] > -1 ORDER BY [ID];")

				If WkDt IsNot Nothing AndAlso WkDt.Rows.Count > 0 Then

					For i = 0 To WkDt.Rows.Count - 1
						.Rows.Count = .Rows.Count + 1

						.Item(.Rows.Count - 1, "補正項目") = ThatsNull(WkDt.Rows(i)("LclStr1"))
						.Item(.Rows.Count - 1, "補正内容") = ThatsNull(WkDt.Rows(i)("LclStr2"))
					Next

				End If

			End Using

			Call SetGridAllRowHeight(.Rows, CInt(gGridHeight * 1.2))
			' Sized after filling so the column fits its longest entry.
			.AutoSizeCol(.Cols.Item("補正項目").Index)

			.EndUpdate()
		End With

		If Err.Number Then Err.Clear()
	End Sub

	Private Sub ReadDataGridExpFormula()

		Dim nMdl As Integer
		Dim nBook As Integer

		On Error Resume Next

		With GridExpFormula
			.Rows.Count = .Rows.Fixed
			.BeginUpdate()

			' With no selection the book stays 0; the single "標準" item also yields 0.
			nBook = 0
			If ComboMit.SelectedIndex > -1 Then
				nBook = ComboMit.Items(ComboMit.SelectedIndex).ItemData - 1
			End If

			' Walks the records with FindFirst and then FindNext, using the same mode and book
			' arguments, until NoMatch is set.
			gclsDataExp.FindFirst(CInt(geExp), -999999, -999999, nBook, 0)
			Do Until gclsDataExp.NoMatch
				' Only Mdl 51 to 59 are shown. Each gets two rows: the first holds Sml and
				' LclStr1, the second holds LclStr2.
				If gclsDataExp.Mdl >= 51 And gclsDataExp.Mdl <= 59 Then
					.Rows.Count = .Rows.Count + 2

					.Item(.Rows.Count - 2, "Mdl") = gclsDataExp.Sml
					.Item(.Rows.Count - 2, "計算式") = gclsDataExp.LclStr1

					.Item(.Rows.Count - 1, "計算式") = gclsDataExp.LclStr2

					' Skipped for the first pair. With one fixed row, the first pair makes
					' Rows.Count 3, which equals Fixed + 2. The second pair makes it 5, so the
					' call targets row 3, the first row of that pair.
					If .Rows.Count > .Rows.Fixed + 2 Then
						Call SetGridCellBorder(GridExpFormula, ColorTranslator.FromOle(&H888888), 0, 1, 0, 0, 0, 0, _
																		 .Rows.Count - 2, 0, .Rows.Count - 2, .Cols.Count - 1)
					End If

					' The mode picks the helper that fills 経費名 for the new pair. Most helpers take
					' Mdl ByRef and the value is copied back to gclsDataExp.Mdl. eKokudoUnit and
					' eUserUnit share one helper. 水道災害 takes Mdl ByVal, so nothing is written
					' back.
					Select Case geExp
						Case GEnumExpCalcMode.eMinkan           '見積種類(1000番台)に依存する
							nMdl = gclsDataExp.Mdl
							ReadDataGridExpFormula_民間(nMdl)
							gclsDataExp.Mdl = nMdl
						Case GEnumExpCalcMode.eDenryoku
							nMdl = gclsDataExp.Mdl
							ReadDataGridExpFormula_電力(nMdl)
							gclsDataExp.Mdl = nMdl
						Case GEnumExpCalcMode.eKokudoUnit
							nMdl = gclsDataExp.Mdl
							ReadDataGridExpFormula_国交省UnitPrice(nMdl)
							gclsDataExp.Mdl = nMdl
						Case GEnumExpCalcMode.eUserUnit
							nMdl = gclsDataExp.Mdl
							ReadDataGridExpFormula_国交省UnitPrice(nMdl)
							gclsDataExp.Mdl = nMdl
						Case GEnumExpCalcMode.eSuidouSai
							Call ReadDataGridExpFormula_水道災害(gclsDataExp.Mdl)
						Case Else
							nMdl = gclsDataExp.Mdl
							Call ReadDataGridExpFormula_その他(nMdl)
							gclsDataExp.Mdl = nMdl
					End Select

				End If
				' Runs for every record, filtered or not, so the loop always moves on toward
				' NoMatch.
				Call gclsDataExp.FindNext(CInt(geExp), -999999, -999999, nBook)
			Loop

			If .Rows.Count > .Rows.Fixed Then
				.Select(.Rows.Fixed, .Cols.Fixed)

			End If

			' Row heights are recomputed after the wrapped formula text is in place.
			Call SetGridRowHeightExpFormula()

			.EndUpdate()

		End With

		If Err.Number Then Err.Clear()

	End Sub

	''' <summary>
	''' Maps Mdl 51–56 to a default label and a ReCode, and searches GridHead0's ReCode column for
	''' that code. A found row's Name replaces the default. When nRow is not above 0, including Mdl
	''' 57–59 where nRow stays 0, both rows of the pair are hidden rather than removed.
	''' </summary>
	Private Sub ReadDataGridExpFormula_電力(ByRef nMdl As Integer)

		Dim lblTitle As String = ""
		Dim nRow As Integer

		On Error Resume Next

		With My.Forms.FormHead.GridHead0
			Select Case nMdl
				Case 51
					lblTitle = "技術経費"
					nRow = .FindRow(CStr(1004), 0, .Cols.Item("ReCode").Index, True, True, False)
				Case 52
					lblTitle = "仮設備費"
					nRow = .FindRow(CStr(1005), 0, .Cols.Item("ReCode").Index, True, True, False)
				Case 53
					lblTitle = "安全対策費"
					nRow = .FindRow(CStr(1006), 0, .Cols.Item("ReCode").Index, True, True, False)
				Case 54
					lblTitle = "機械器具損料"
					nRow = .FindRow(CStr(1007), 0, .Cols.Item("ReCode").Index, True, True, False)
				Case 55
					lblTitle = "現場経費"
					nRow = .FindRow(CStr(1008), 0, .Cols.Item("ReCode").Index, True, True, False)
				Case 56
					lblTitle = "一般管理費"
					nRow = .FindRow(CStr(1111), 0, .Cols.Item("ReCode").Index, True, True, False)
			End Select

			If nRow > 0 Then
				lblTitle = .Item(nRow, "Name")
			End If

		End With

		With GridExpFormula
			If nRow > 0 Then
				.Item(.Rows.Count - 2, "経費名") = lblTitle
				.Item(.Rows.Count - 1, "経費名") = lblTitle
			Else
				.Rows(.Rows.Count - 2).Visible = False
				.Rows(.Rows.Count - 1).Visible = False
			End If

		End With

		If Err.Number Then Err.Clear()

	End Sub

	''' <summary>
	''' Only Mdl 51 is mapped. In every other case, or when the lookup fails, 経費名 stays empty but
	''' the rows remain visible.
	''' </summary>
	Private Sub ReadDataGridExpFormula_民間(ByRef nMdl As Integer)

		Dim lblTitle As String = ""
		Dim nRow As Integer

		On Error Resume Next

		With My.Forms.FormHead.GridHead0
			Select Case nMdl
				Case 51
					lblTitle = "諸雑費"
					nRow = .FindRow(CStr(1001), 0, .Cols.Item("ReCode").Index, True, True, False)
			End Select

			If nRow > 0 Then
				lblTitle = .Item(nRow, "Name")
			End If

		End With

		With GridExpFormula
			If nRow > 0 Then
				.Item(.Rows.Count - 2, "経費名") = lblTitle
				.Item(.Rows.Count - 1, "経費名") = lblTitle
			End If

		End With

		If Err.Number Then Err.Clear()

	End Sub

	''' <summary>
	''' Mdl 56–58 have labels but no lookup, so nRow stays 0 and the default label is used. The
	''' label is written even when empty, for example for Mdl 55 or 59.
	''' </summary>
	Private Sub ReadDataGridExpFormula_国交省UnitPrice(ByRef nMdl As Integer)

		Dim lblTitle As String = ""
		Dim nRow As Integer

		On Error Resume Next

		With My.Forms.FormHead.GridHead0
			Select Case nMdl
				Case 51
					lblTitle = "共通仮設費"
					nRow = .FindRow(CStr(1001), 0, .Cols.Item("ReCode").Index, True, True, False)
				Case 52
					lblTitle = "ｲﾒｰｼﾞｱｯﾌﾟ経費"
					nRow = .FindRow(CStr(1002), 0, .Cols.Item("ReCode").Index, True, True, False)
				Case 53
					lblTitle = "現場管理費"
					nRow = .FindRow(CStr(2001), 0, .Cols.Item("ReCode").Index, True, True, False)
				Case 54
					lblTitle = "一般管理費"
					nRow = .FindRow(CStr(3001), 0, .Cols.Item("ReCode").Index, True, True, False)
				Case 56
					lblTitle = "直接／共通仮設費(一部)"
				Case 57
					lblTitle = "直接／現場管理費"
				Case 58
					lblTitle = "間接／現場管理費"
			End Select

			If nRow > 0 Then
				lblTitle = .Item(nRow, "Name")
			End If

		End With

		With GridExpFormula
			.Item(.Rows.Count - 2, "経費名") = lblTitle
			.Item(.Rows.Count - 1, "経費名") = lblTitle
		End With

		If Err.Number Then Err.Clear()

	End Sub

	''' <summary>
	''' Takes Mdl ByVal, unlike the other helpers. Covers Mdl 51–58, and labels the pair only when
	''' the ReCode row is found.
	''' </summary>
	Private Sub ReadDataGridExpFormula_水道災害(ByVal nMdl As Integer)

		Dim lblTitle As String = ""
		Dim nRow As Integer

		On Error Resume Next

		With My.Forms.FormHead.GridHead0
			Select Case nMdl
				Case 51
					lblTitle = "準備費"
					nRow = .FindRow(CStr(1010), 0, .Cols.Item("ReCode").Index, True, True, False)
				Case 52
					lblTitle = "技術管理費"
					nRow = .FindRow(CStr(1011), 0, .Cols.Item("ReCode").Index, True, True, False)
				Case 53
					lblTitle = "営繕損料"
					nRow = .FindRow(CStr(1012), 0, .Cols.Item("ReCode").Index, True, True, False)
				Case 54
					lblTitle = "労務者輸送費"
					nRow = .FindRow(CStr(1013), 0, .Cols.Item("ReCode").Index, True, True, False)
				Case 55
					lblTitle = "一般安全費"
					nRow = .FindRow(CStr(1014), 0, .Cols.Item("ReCode").Index, True, True, False)
				Case 56
					lblTitle = "環境対策費"
					nRow = .FindRow(CStr(1015), 0, .Cols.Item("ReCode").Index, True, True, False)
				Case 57
					lblTitle = "工事雑費"
					nRow = .FindRow(CStr(2001), 0, .Cols.Item("ReCode").Index, True, True, False)
				Case 58
					lblTitle = "諸経費"
					nRow = .FindRow(CStr(3001), 0, .Cols.Item("ReCode").Index, True, True, False)
			End Select

			If nRow > 0 Then
				lblTitle = .Item(nRow, "Name")
			End If

		End With

		With GridExpFormula
			If nRow > 0 Then
				.Item(.Rows.Count - 2, "経費名") = lblTitle
				.Item(.Rows.Count - 1, "経費名") = lblTitle
			End If

		End With

		If Err.Number Then Err.Clear()

	End Sub

	''' <summary>
	''' Mdl 52 takes its default label from Expenses.Name1, where Big is the current mode, Mdl=8 and
	''' Sml=-1. Mdl 55 and 56 have no case, so their pairs stay unlabeled.
	''' </summary>
	Private Sub ReadDataGridExpFormula_その他(ByRef nMdl As Integer)

		Dim lblTitle As String = ""
		Dim nRow As Integer
		Dim strOut As String

		On Error Resume Next

		With My.Forms.FormHead.GridHead0
			Select Case nMdl
				Case 51
					lblTitle = "共通仮設費"
					nRow = .FindRow(CStr(1001), 0, .Cols.Item("ReCode").Index, True, True, False)
				Case 52
					strOut = gclsDbExp.ExecuteScalarString("SELECT Name1 FROM Expenses WHERE Big=" & ThatsNullNum(geExp, 0).ToString & " AND Mdl=8 AND Sml=-1")
					lblTitle = strOut
					nRow = .FindRow(CStr(1002), 0, .Cols.Item("ReCode").Index, True, True, False)
				Case 53
					lblTitle = "現場管理費"
					nRow = .FindRow(CStr(2001), 0, .Cols.Item("ReCode").Index, True, True, False)
				Case 54
					lblTitle = "一般管理費"
					nRow = .FindRow(CStr(3001), 0, .Cols.Item("ReCode").Index, True, True, False)
				Case 57
					lblTitle = "契約保証費"
					nRow = .FindRow(CStr(3010), 0, .Cols.Item("ReCode").Index, True, True, False)
				Case 58
					lblTitle = "技術者間接費"
					nRow = .FindRow(CStr(2011), 0, .Cols.Item("ReCode").Index, True, True, False)
				Case 59
					lblTitle = "機器管理費"
					nRow = .FindRow(CStr(2012), 0, .Cols.Item("ReCode").Index, True, True, False)
			End Select

			If nRow > 0 Then
				lblTitle = .Item(nRow, "Name")
			End If

		End With

		With GridExpFormula
			If nRow > 0 Then
				.Item(.Rows.Count - 2, "経費名") = lblTitle
				.Item(.Rows.Count - 1, "経費名") = lblTitle
			End If

		End With

		If Err.Number Then Err.Clear()

	End Sub

	Private Sub DialogExpItiran_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

		On Error Resume Next

		' Links F1 help on this form to topic 121 of the application's help file.
		HelpProv.HelpNamespace = gsAppPath & "Help\MinPrice.chm"
		HelpProv.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.TopicId)
		HelpProv.SetHelpKeyword(Me, CStr(121))

		' Order matters. Columns must be named before ReadData fills them by name, and ResizeForm
		' measures the status grid's filled rows.
		DispInit()

		ReadData()

		ResizeForm()

		SetGridRowHeightExpFormula()

		If Err.Number Then Err.Clear()
	End Sub

	Private Sub ResizeForm()

		Dim r As System.Drawing.Rectangle
		Dim nLoop As Integer

		On Error Resume Next

		With LabelBig
			.AutoSize = True

			r.Y = 10
			r.X = 6
			r.Width = 266
			.SetBounds(r.X, r.Y, r.Width, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y Or Windows.Forms.BoundsSpecified.Width)
		End With

		With ComboMit
			' Centres the combo vertically on the label. For example, with a label 12 high and a
			' combo 20 high, Y is label top minus 4.
			r.Y = LabelBig.Top - (.Height - LabelBig.Height) / 2
			r.Width = 133
			' Right-aligned with a 6-pixel margin.
			r.X = Me.ClientRectangle.Width - r.Width - 6
			.SetBounds(r.X, r.Y, r.Width, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y Or Windows.Forms.BoundsSpecified.Width)
		End With

		With LabelMit
			.AutoSize = True
			r.Y = ComboMit.Top - (.Height - ComboMit.Height) / 2
			r.X = ComboMit.Left - .Width - 6
			.SetBounds(r.X, r.Y, 0, 0, Windows.Forms.BoundsSpecified.Location)
		End With


		With GridExpStatus
			r.X = LabelBig.Left
			' The status grid has a fixed width of 466 pixels.
			r.Width = 266 + 180 + 20
			r.Y = LabelBig.Top + LabelBig.Height + 6

			r.Height = 0
			' The height is the sum of the displayed row heights plus 4, so every status row shows
			' without scrolling.
			For nLoop = 0 To .Rows.Count - 1
				r.Height = r.Height + .Rows(nLoop).HeightDisplay
			Next

			r.Height = r.Height + 4

			.SetBounds(r.X, r.Y, r.Width, r.Height)
		End With

		With ButtonOK
			r.Width = 100
			r.Height = 23
			r.Y = Me.ClientRectangle.Height - r.Height - 6
			r.X = Me.ClientRectangle.Width - r.Width - 6
			.SetBounds(r.X, r.Y, r.Width, r.Height)
		End With

		With GridExpFormula
			r.X = 6
			r.Y = GridExpStatus.Top + GridExpStatus.Height + 6
			r.Width = Me.ClientRectangle.Width - r.X - 6
			' The formula grid fills the space between the status grid and the OK button; negative
			' sizes on a small form are clamped to 0.
			r.Height = ButtonOK.Top - 6 - r.Y
			If r.Width < 0 Then r.Width = 0
			If r.Height < 0 Then r.Height = 0
			.SetBounds(r.X, r.Y, r.Width, r.Height)
		End With

		If Err.Number Then Err.Clear()
	End Sub

	Private Sub GridExpFormula_OwnerDrawCell(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.OwnerDrawCellEventArgs) Handles GridExpFormula.OwnerDrawCell

		On Error Resume Next

		Select Case e.Col
			' On 経費名, a line is drawn under a data row whose label equals the next row's label.
			' The last row is excluded because e.Row + 1 would be past the end.
			Case GridExpFormula.Cols.Item("経費名").Index
				If e.Row >= GridExpFormula.Rows.Fixed Then
					If e.Row < GridExpFormula.Rows.Count - 1 Then
						If GridExpFormula.Item(e.Row, "経費名") = GridExpFormula.Item(e.Row + 1, "経費名") Then
							Call DrawGridLine(GridExpFormula, e, System.Drawing.SystemColors.ControlText, 0, 0, 1, 0)
						End If
					End If
				End If
			Case GridExpFormula.Cols.Item("計算式").Index
				' On 計算式, rows after the first data row get a line where the next row's label
				' differs, marking the end of a labelled group.
				If e.Row > GridExpFormula.Rows.Fixed Then
					If e.Row < GridExpFormula.Rows.Count - 1 Then
						If GridExpFormula.Item(e.Row, "経費名") <> GridExpFormula.Item(e.Row + 1, "経費名") Then
							Call DrawGridLine(GridExpFormula, e, System.Drawing.SystemColors.ControlText, 0, 0, 1, 0)
						End If
					End If
				End If
		End Select

		If Err.Number Then Err.Clear()

	End Sub

	Private Sub SetGridRowHeightExpFormula()

		Dim i As Integer

		On Error Resume Next

		With GridExpFormula
			' Only data rows are resized. Each is fitted to its wrapped text and then given 8
			' extra pixels.
			For i = .Rows.Fixed To .Rows.Count - 1
				.AutoSizeRow(i)
				.Rows.Item(i).Height = .Rows.Item(i).HeightDisplay + 8
			Next
		End With

		If Err.Number Then Err.Clear()

	End Sub

End Class
