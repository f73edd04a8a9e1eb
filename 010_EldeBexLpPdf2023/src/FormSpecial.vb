' A modal price-entry dialog for one report. InitGrid0 loads the report's gdtHead rows that have a
' nonzero ratio into GridList, and the user types a price on one row, which GridList_AfterEdit
' spreads to every other row by ratio. ShowMethod0 drives the order: build the grid, show the
' dialog unless the XML AutoStart setting is true, then copy the grid prices back into the
' matching gdtHead rows. The Price1 column carries the result: OK leaves it filled, and a user
' close clears it.
Option Strict Off
Option Explicit On

Imports C1.Win.C1FlexGrid

Friend Class FormSpecial
	Inherits System.Windows.Forms.Form
	
	
	Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
		On Error Resume Next
		
		' Hiding before DialogResult is set means FormSpecial_FormClosing sees Visible as False,
		' so the entered prices stay for ShowMethod0 to save.
		Me.Visible = False
		' Mono re-enables the forms its ShowDialog disabled only when DialogResult is set.
		DialogResult = DialogResult.OK
	End Sub
	
	Friend Sub ShowMethod0(ByVal nTargetReport As Integer) 
		On Error Resume Next	
		Dim nRowIdx As Integer
		Dim sSql As String
		Dim drBuff() As DataRow
		
		
		Call InitGrid0(nTargetReport)
		
		' With AutoStart true no dialog appears, every Price1 cell stays blank from InitGrid0, and
		' the check below writes nothing.
		If DebugShowMethod0 = False Then ShowDialog(gfrmParent)
		
		With GridList
			If .Rows.Count > .Rows.Fixed Then
				' Only the first data row is tested, since an edit fills every row at once and a
				' user close clears every row together.
				If .Item(.Rows.Fixed, .Cols("Price1").Index) <> "" Then
					For nRowIdx = .Rows.Fixed To .Rows.Count - 1
						' Each grid row is matched back to gdtHead by the hidden ReportId,
						' ReportNo and LineNo columns, and only the first match is updated.
						sSql = "ReportId=" & .Item(nRowIdx, .Cols("ReportId").Index)
						sSql = sSql & " AND ReportNo=" & .Item(nRowIdx, .Cols("ReportNo").Index)
						sSql = sSql & " AND LineNo=" & .Item(nRowIdx, .Cols("LineNo").Index)
						drBuff = gdtHead.Select(sSql)
						If Not drBuff Is Nothing Then
							If drBuff.Length > 0 Then
								drBuff(0).Item("Price1") = ThatsNullNum(.Item(nRowIdx, .Cols("Price1").Index), 0)
							End If
						End If
					Next
				End If
			End If
		End With
		
	End Sub
	
	''' <summary>
	''' Rebuilds the grid on every call, and setting Rows.Count to 1 drops rows left from an earlier
	''' report.
	''' </summary>
	Private Sub InitGrid0(ByVal nTargetReport As Integer) 
		On Error Resume Next
		
		Dim nRowIdx As Integer
		Dim nTemp As Integer
		Dim drBuff() As DataRow
		
		With GridList
			.Rows.Count = 1        '行の初期化
			.Cols.Count = 8        '列の初期化	'2020.06.07 Col7追加
			.Rows.Fixed = 1        '固定行
			.Cols.Fixed = 0        '固定列
			.Cols(0).Name = "ReportId"
			.Cols(1).Name = "ReportNo"
			.Cols(2).Name = "LineNo"
			.Cols(3).Name = "hName"
			.Cols(4).Name = "hStand"
			.Cols(5).Name = "hUnit"
			.Cols(6).Name = "Price1"
			.Cols(7).Name = "Temp1"	'2020.06.07
			
			.Item(0, .Cols("hName").Index) = "名称"          '列タイトルセット
			.Item(0, .Cols("hStand").Index) = "規格"
			.Item(0, .Cols("hUnit").Index) = "単位"
			.Item(0, .Cols("Price1").Index) = "単価"
			.Item(0, .Cols("Temp1").Index) = "基準単価率"	'2020.06.07
			
			.Cols(.Cols("ReportId").Index).Visible = False
			.Cols(.Cols("ReportNo").Index).Visible = False
			.Cols(.Cols("LineNo").Index).Visible = False
			
			' The five visible columns share the width less 50 in tenths of 3, 3, 1, 1.5 and 1.5,
			' which sum to the whole; a 1050 client width gives 300, 300, 100, 150 and 150.
			nTemp = .ClientSize.Width - 50
			
			.Cols(.Cols("hName").Index).Width = nTemp / 10 * 3
			.Cols(.Cols("hStand").Index).Width = nTemp / 10 * 3
			.Cols(.Cols("hUnit").Index).Width = nTemp / 10
			.Cols(.Cols("Price1").Index).Width = nTemp / 10 * 1.5
			.Cols(.Cols("Temp1").Index).Width = nTemp / 10 * 1.5	'2020.06.07
			
			.Rows(0).TextAlign = TextAlignEnum.CenterCenter   ' 1行目
			.Cols(.Cols("hName").Index).TextAlign = TextAlignEnum.LeftCenter
			.Cols(.Cols("hStand").Index).TextAlign = TextAlignEnum.LeftCenter
			.Cols(.Cols("hUnit").Index).TextAlign = TextAlignEnum.CenterCenter
			.Cols(.Cols("Price1").Index).TextAlign = TextAlignEnum.RightCenter
			.Cols(.Cols("Temp1").Index).TextAlign = TextAlignEnum.RightCenter	'2020.06.07
			
			drBuff = gdtHead.Select("ReportId=" & nTargetReport)
			If Not drBuff Is Nothing Then
				If drBuff.Length > 0 Then
					For nRowIdx = 0 To drBuff.Length - 1
						' Rows with a zero or null ratio are skipped, which keeps the divisor in
						' GridList_AfterEdit nonzero for any row that can be edited.
						If (ThatsNullNum(drBuff(nRowIdx).Item("Temp1"), 0) <> 0) Then
							.Rows.Count = .Rows.Count + 1
							.Item(.Rows.Count - 1, .Cols("ReportId").Index) = ThatsNullNum(drBuff(nRowIdx).Item("ReportId"), 0)
							.Item(.Rows.Count - 1, .Cols("ReportNo").Index) = ThatsNullNum(drBuff(nRowIdx).Item("ReportNo"), 0)
							.Item(.Rows.Count - 1, .Cols("LineNo").Index) = ThatsNullNum(drBuff(nRowIdx).Item("LineNo"), 0)
							.Item(.Rows.Count - 1, .Cols("hName").Index) = ThatsNull(drBuff(nRowIdx).Item("hName"))
							.Item(.Rows.Count - 1, .Cols("hStand").Index) = ThatsNull(drBuff(nRowIdx).Item("hStand"))
							.Item(.Rows.Count - 1, .Cols("hUnit").Index) = ThatsNull(drBuff(nRowIdx).Item("hUnit"))
							.Item(.Rows.Count - 1, .Cols("Price1").Index) = ""
							.Item(.Rows.Count - 1, .Cols("Temp1").Index) = ThatsNullNum(drBuff(nRowIdx).Item("Temp1"), 0)	'2020.06.07
							Call SetGridBackColorOLE(GridList, .Rows.Count - 1, .Cols("Price1").Index, RGB(255, 255, 208))
						End If
					Next
				End If
			End If
			' Puts the cursor on the last row's price cell so entry can start at once.
			If .Rows.Count > .Rows.Fixed Then
				.Select(.Rows.Count - 1, .Cols("Price1").Index)
			End If
		End With
	End Sub
	
	''' <summary>
	''' Adds thousands separators to a number string; only the part before the decimal point goes
	''' through FormatNumericComma, and the rest is appended unchanged.
	''' </summary>
	Friend Function TenChaun(ByVal sData As String)  As String
		On Error Resume Next
		
		Dim nDot As Integer
		Dim nMinus As Integer
		
		nMinus = 0
		If Len(sData) > 0 Then
			If Strings.Left(sData, 1) = "-" Then nMinus = 1
			nDot = InStr(1, sData, ".")
			If nDot <> 0 Then
				' A leading dot gets a zero, so ".5" becomes "0.5" and "0" is the part passed on.
				If nDot = 1 Then
					sData = "0" & sData
					nDot = InStr(1, sData, ".")
				End If
				TenChaun = FormatNumericComma(Strings.Left(sData, nDot - 1)) & Mid(sData, nDot)
			Else
				TenChaun = FormatNumericComma(sData)
			End If
			' A leftover leading comma is dropped, and a minus sign lost in formatting is put back
			' in front.
			If Strings.Left(TenChaun, 1) = "," Then TenChaun = Mid(TenChaun, 2)
			If nMinus = 1 Then
				If Strings.Left(TenChaun, 1) <> "-" Then TenChaun = "-" & TenChaun
			End If
		Else
			TenChaun = sData
		End If
		If Err.Number <> 0 Then Err.Clear()
	End Function

	''' <summary>
	''' Moves to the price cell of the first row whose ratio is exactly 100 and gives the grid
	''' focus; nothing moves if no row has 100.
	''' </summary>
	Private Sub cmdShowStand_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdShowStand.Click
		On Error Resume Next
		
		Dim nRowIdx As Integer
		
		With GridList
			For nRowIdx = .Rows.Fixed To .Rows.Count - 1
				If ThatsNullNum(.Item(nRowIdx, .Cols("Temp1").Index), 0) = 100 Then
					.Row = nRowIdx
					.Col = .Cols("Price1").Index
					.ShowCell(.Row, .Col)
					Call .Focus()
					Exit For
				End If
			Next
		End With
	End Sub
	
	
	
	Private Sub FormSpecial_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
		Dim Cancel As Boolean = eventArgs.Cancel
		Dim UnloadMode As System.Windows.Forms.CloseReason = eventArgs.CloseReason
		Dim oRange As C1.Win.C1FlexGrid.CellRange
		' Only a user close while the form is still showing reaches this branch; cmdOK hides the
		' form first, so its close skips it.
		If UnloadMode = System.Windows.Forms.CloseReason.UserClosing And Visible Then
			With GridList
				If .Rows.Count > .Rows.Fixed Then
					' One range over every data row's Price1 cell lets a single Clip assignment
					' blank them all.
					oRange = .GetCellRange(.Rows.Fixed, .Cols("Price1").Index, .Rows.Count - 1, .Cols("Price1").Index)
					oRange.Clip = ""
				End If
			End With
			' The form is hidden and the close let through, so ShowDialog returns: Mono gives the
			' owner back only when the close goes on (a cancelled one sets DialogResult back to None).
			' The cleared prices stop ShowMethod0 from saving anything.
			Me.Visible = False
		End If
		eventArgs.Cancel = Cancel
	End Sub

	Private Sub GridList_AfterEdit(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1FlexGrid.RowColEventArgs) Handles GridList.AfterEdit
		On Error Resume Next
		
		Dim nRowIdx As Integer
		Dim nTemp As Decimal
		Dim nTemp1 As Decimal
		Dim nTemp2 As Decimal
		Dim nTemp9 As Decimal
		Dim nRow As Int32
		
		With GridList
			nRowIdx = eventArgs.Row
			nTemp1 = ThatsNullNum(.Item(nRowIdx, .Cols("Price1").Index), 0)
			nTemp2 = ThatsNullNum(.Item(nRowIdx, .Cols("Temp1").Index), 0)
			' The edited row's price becomes the reference for all other rows, and its Decimal
			' value reaches the String parameter of TenChaun by implicit conversion under Option
			' Strict Off.
			.Item(nRowIdx, .Cols("Price1").Index) = TenChaun(nTemp1)
			For nRow = .Rows.Fixed To .Rows.Count - 1
				If nRow <> nRowIdx Then
					nTemp9 = ThatsNullNum(.Item(nRow, .Cols("Temp1").Index), 0)
					' Each other row's price is the entered price scaled by the ratio of that row
					' to the edited row, floored by Int. For example, entering 5000 on a row with
					' ratio 100 gives Int(5000 * 80 / 100) = 4000 on a row with ratio 80.
					nTemp = Int(nTemp1 * nTemp9 / nTemp2)
					.Item(nRow, .Cols("Price1").Index) = TenChaun(nTemp)
				End If
			Next
		End With
		Call Grid_RowColChange(GridList, New System.EventArgs())
		
	End Sub
	
	Private Sub vsg_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GridList.Enter
		On Error Resume Next
		
		Call Grid_RowColChange(GridList, New System.EventArgs())
		
	End Sub
	''' <summary>
	''' Only the Price1 column is editable; the Nothing check covers events raised before InitGrid0
	''' has named the columns.
	''' </summary>
	Private Sub Grid_RowColChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles GridList.RowColChange
		On Error Resume Next
		With GridList
			If Not .Cols("Price1") Is Nothing Then
				If .Col = .Cols("Price1").Index Then
					.AllowEditing = True
				Else
					.AllowEditing = False
				End If
			End If
			.ImeMode = System.Windows.Forms.ImeMode.Off
		End With
	End Sub
	Private Sub Grid_ValidateEdit(ByVal sender As System.Object, ByVal e As C1.Win.C1FlexGrid.ValidateEditEventArgs) Handles GridList.ValidateEdit
		'入力制限（数字・一部記号のみ）
		On Error Resume Next
		With GridList
			' Setting Cancel rejects editor text that is not numeric after FormatToString.
			If IsNumeric(FormatToString(.Editor.Text)) = False Then
				e.Cancel = True
			End If
		End With
	End Sub

	''' <summary>
	''' Reads Special/AutoStart from an XML file named like gsPdfFileNameOriginal with its last four
	''' characters replaced, so "x.pdf" gives "x.xml"; the comparison ignores case, and an error in
	''' the read leaves the result False.
	''' </summary>
	Private Function DebugShowMethod0() As Boolean
		On Error Resume Next
		Dim g_XmlPath As String
		g_XmlPath = Strings.Left(gsPdfFileNameOriginal, Len(gsPdfFileNameOriginal) - 4) & ".xml"
		DebugShowMethod0 = (UCase(GetXmlSettingStr(g_XmlPath, "Special", "AutoStart")) = "TRUE")
		If Err.Number <> 0 Then Err.Clear()
	End Function
End Class
