' Fills the item list grid for a code range and moves the category grids to a given code, and also
' drags a splitter bar that sets the height of the category grids. LoadCri empties gridCriList and
' builds a query over Cri, or over Cri_KB when the current gridCriGroup0 row holds kind 5. It then
' colors each row by code length, works out a price and writes the cells. JumpCri turns a code
' into a category ID with GetCriSmlID, selects the matching rows in gridCriGroup0 and in category
' levels 1 to 3, then calls the row-change handler itself and selects the code in the list; wood
' codes go to JumpWood instead. Both jump methods hold mbLoadingNotShowCri True while they move
' the category grids.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports C1.Win.C1FlexGrid
Partial Friend Class FormIntoCri
	Inherits System.Windows.Forms.Form
	
#Region "Windows フォーム デザイナによって生成されたコード "
#End Region 
	
	''カテゴリー移動でフラグ ON フォーカス移動せず
	
	Private Sub LoadCri(ByRef sStrtCode As String, ByRef sEndCode As String) 'V4.0.0 ByVal を ByRef に(VBUC)
		
		' Any runtime error skips to the next statement, so the method still reaches EndUpdate;
		' the error is cleared at the end and never reaches the caller.
		On Error Resume Next
		
		Dim iTmpCriNum As Integer
		Dim i As Integer
		
		' 工事内訳
		With gridCriList
			.BeginUpdate()
			' iTmpCriNum is the next grid row to write, starting at the first non-fixed row.
			iTmpCriNum = .Rows.Fixed
			' Every data row is removed first, so an empty start code or an empty result leaves an
			' empty list.
			.Rows.Count = .Rows.Fixed
			
			If (sStrtCode = "") Then
				
				' 空っぽ
				.EndUpdate()
				Exit Sub
				
			End If
			
			Dim kenId As Integer = GetKenId()
			
			Dim siaulationStrPrice As String = GetSqlFindPrice(1) ' 自動集計単価の場合
			Dim siaulationStrExp As String = GetSqlFindPrice(2) ' 自動集計経費
			
			Dim isPricebook As Boolean = False

            ' Kind 5 in column 0 of the selected gridCriGroup0 row switches the query to Cri_KB
            ' and is also passed on to GetCriPrice.
            If (gridCriGroup0.Row >= gridCriGroup0.Rows.Fixed) Then
                If (ThatsNullInt(gridCriGroup0.Item(gridCriGroup0.Row, 0), 0) = 5) Then
                    isPricebook = True
                End If
            End If

            ' Single quotes are doubled so the codes can sit inside SQL string literals.
            Dim sStrtCodeSql As String = Replace(sStrtCode, "'", "''")
            Dim sEndCodeSql As String = Replace(sEndCode, "'", "''")

            ' dtBase is read once per call and searched in memory for each 14-character code in
            ' the loop below.
            Using dtBase As DataTable = gclsDbWork.DataTable("SELECT * FROM _CriBaseInd;")

                Dim strSQL As String

                If isPricebook = False Then

                    ' The first part takes codes under 14 characters in the half-open range from
                    ' start up to end, not below '0003', with an empty ChangeCode or one equal to
                    ' GetHarborLevel. It drops 11-character codes whose cStand contains '⇒'; rows
                    ' with a null cStand are kept.
                    strSQL = "SELECT Cri.[Index], Cri.Code, Cri.cName, Cri.cStand, Cri.cUnit,"
                    strSQL = strSQL & "       0 AS Used, " & siaulationStrPrice & ", 0 AS 県ID, 0 AS 種別ID "
                    strSQL = strSQL & "FROM   Cri "
                    strSQL = strSQL & "WHERE  (Cri.Code >= '" & sStrtCodeSql & "' AND Cri.Code < '" & sEndCodeSql & "') AND "
                    strSQL = strSQL & "       (LEN(Cri.Code)<" & 14.ToString & ") AND (Cri.Code>='0003') AND "
                    strSQL = strSQL & "       (Cri.ChangeCode IS NULL OR LEN(Cri.ChangeCode)=0 OR Cri.ChangeCode='" & GetHarborLevel() & "') AND "
                    strSQL = strSQL & "       (ISNULL(Cri.cStand) OR NOT(LEN(Cri.Code)=" & 11.ToString & " AND INSTR(Cri.cStand,'⇒')>0)) "

                    ' When GetKenId gives 0 or more, codes of 14 or more characters are added from
                    ' a join with Cri_Base. Only this part carries real 県ID and 種別ID values; the
                    ' first part returns 0 for both.
                    If (kenId > -1) Then
                        strSQL = strSQL & "UNION "
                        strSQL = strSQL & "SELECT Cri.[Index], Cri.Code, Cri.cName, Cri.cStand, Cri.cUnit,"
                        strSQL = strSQL & "       0 AS Used, " & siaulationStrExp & ", Cri_Base.県ID, Cri_Base.種別ID "
                        strSQL = strSQL & "FROM  (Cri INNER JOIN Cri_Base ON Cri.Code = Cri_Base.Code) "
                        strSQL = strSQL & "WHERE (Cri.Code >= '" & sStrtCodeSql & "' AND Cri.Code < '" & sEndCodeSql & "') AND "
                        strSQL = strSQL & "      (LEN(Cri.Code) >= " & 14.ToString & ") AND (Cri.Code>='0003') AND "
                        strSQL = strSQL & "      (Cri.ChangeCode IS NULL OR LEN(Cri.ChangeCode)=0 OR Cri.ChangeCode='" & GetHarborLevel() & "') "
                    End If

                    ' The ORDER BY sorts the combined result of the UNION.
                    strSQL = strSQL & "ORDER BY [Index],[Code]"

                Else

                    ' The price-book query has no length, '0003' or ChangeCode filter, only the
                    ' code range.
                    strSQL = "SELECT [Index], Code, cName, cStand, cUnit,"
                    strSQL = strSQL & "       0 AS Used, " & siaulationStrPrice & ", 0 AS 県ID, 0 AS 種別ID "
                    strSQL = strSQL & "FROM   Cri_KB as Cri "
                    strSQL = strSQL & "WHERE  (Code >= '" & sStrtCodeSql & "' AND Code < '" & sEndCodeSql & "')"

                    strSQL = strSQL & "ORDER BY [Index],[Code]"

                End If

                Using rsCri As DataTable = gclsDbCri.DataTable(strSQL)

                    If (rsCri IsNot Nothing) Then

                        If (0 < rsCri.Rows.Count) Then

                            ' All grid rows are created at once, one per result row, after the
                            ' fixed rows.
                            .Rows.Count = rsCri.Rows.Count + .Rows.Fixed
                            Dim iRowData As Integer
                            iRowData = 0

                            For i = 0 To rsCri.Rows.Count - 1

                                ' The row color depends on code length. For example, a
                                ' 13-character code gets glColorAuto, and an 11-character code
                                ' gets glColorArrow if cStand contains '⇒' and glColorLand if not.
                                Dim iCodeLen = VB.Len(rsCri.Rows(i).Item("Code"))

                                Select Case iCodeLen

                                    Case 10, 15 ''V4.0.0 グレー行追加

                                        Dim backcolor = glColorCri

                                        ' The color is applied from column 0 through the PRICE
                                        ' column of the row being written.
                                        SetGridForeColorOLE(
                                            gridCriList, iTmpCriNum, 0, iTmpCriNum, .Cols("PRICE").Index,
                                            backcolor)

                                    Case 11 'V3.2.4 ⇒を含んでいるときに黒字にする
                                        Dim backcolor

                                        If InStr(ThatsNull(rsCri.Rows(i).Item("cStand")), "⇒") Then
                                            backcolor = glColorArrow '黒
                                        Else
                                            backcolor = glColorLand '背景色
                                        End If

                                        SetGridForeColorOLE(
                                            gridCriList, iTmpCriNum, 0, iTmpCriNum, .Cols("PRICE").Index,
                                            backcolor)

                                    Case 12 ''V4.0.0 インデント

                                        SetGridForeColorOLE(
                                            gridCriList, iTmpCriNum, 0, iTmpCriNum, .Cols("PRICE").Index,
                                            glColorUser)

                                    Case 9, 13 'V3.2.4 自動集計行に水色をつけます

                                        SetGridForeColorOLE(
                                            gridCriList, iTmpCriNum, 0, iTmpCriNum, .Cols("PRICE").Index,
                                            glColorAuto)

                                    Case 14

                                        SetGridForeColorOLE(
                                            gridCriList, iTmpCriNum, 0, iTmpCriNum, .Cols("PRICE").Index,
                                            glColorKen)

                                    Case Else

                                        SetGridForeColorOLE(
                                            gridCriList, iTmpCriNum, 0, iTmpCriNum, .Cols("PRICE").Index,
                                            glColorArrow)

                                End Select

                                ' The price stays "0" unless one of the branches below finds a
                                ' value.
                                Dim strBuf = "0"
                                Dim objRows As DataRow()

                                ' Only codes of exactly 14 characters take their price from
                                ' Cri_Base. Longer codes, such as 15-character ones from the UNION
                                ' part, go through GetCriPrice.
                                If (
                                    VB.Len(rsCri.Rows(i).Item("Code")) = 14) Then

                                    ' The dtBase row is matched on prefecture and kind. Its Used
                                    ' value picks the price column, so Used = 2 reads Price2 for
                                    ' this code.
                                    objRows = dtBase.Select($"PrefId={ThatsNull(rsCri.Rows(i).Item("県ID"))} AND Kind={ThatsNull(rsCri.Rows(i).Item("種別ID"))}")

                                    If ((objRows IsNot Nothing) AndAlso
                                            (0 < objRows.Length) AndAlso
                                            (0 < ThatsNullInt(objRows(0).Item("Used"), 0))) Then
                                        If ((objRows IsNot Nothing) AndAlso
                                            (0 < objRows.Length) AndAlso
                                            (0 < ThatsNullInt(objRows(0).Item("Used"), 0))) Then
                                            If (0 < ThatsNullNum(objRows(0).Item("Used"), 0)) Then
                                                strBuf = ThatsNull(gclsDbCri.ExecuteScalarDecimal(
                                                                  "SELECT Price" & ThatsNull(objRows(0).Item("Used")) & " FROM Cri_Base WHERE Code = '" & Replace(ThatsNull(rsCri.Rows(i).Item("Code")), "'", "''") & "'"))
                                            End If

                                        End If
                                    End If
                                    objRows = Nothing
                                Else
                                    'V6.8.0.5 歩掛歩掛表示は歩掛表示設定の場合
                                    Dim dblGenk As Decimal, dblHaza As Decimal, dblBuho As Decimal, dblCr As Decimal
                                    Dim strClass As String

                                    strClass = ""
                                    ' GetCriPrice fills the Decimal arguments by reference, and
                                    ' only dblGenk is shown. The third argument is True for Cri
                                    ' and False for Cri_KB.
                                    GetCriPrice(rsCri.Rows(i), dblGenk, dblHaza, False = isPricebook, strClass, dblBuho, dblCr)

                                    strBuf = ThatsNull(dblGenk)

                                End If

                                ' Cells are addressed by column key, so the order of the grid
                                ' columns does not matter here.
                                .Item(iTmpCriNum, "ID") = ThatsNullInt(rsCri.Rows(i).Item("Index"), 0)
                                .Item(iTmpCriNum, "CODE") = rsCri.Rows(i).Item("Code")
                                .Item(iTmpCriNum, "NAME") = ThatsNull(rsCri.Rows(i).Item("cName"))
                                .Item(iTmpCriNum, "STAND") = ThatsNull(rsCri.Rows(i).Item("cStand"))
                                .Item(iTmpCriNum, "UNIT") = ThatsNull(rsCri.Rows(i).Item("cUnit"))
                                .Item(iTmpCriNum, "PRICE") = GetNumFormat(strBuf)
                                iTmpCriNum = iTmpCriNum + 1
                                iRowData = iRowData + 1
                            Next i

                        End If
                    End If

                End Using

            End Using

            ' The first data row is selected only when at least one row was loaded.
            If .Rows.Count > .Rows.Fixed Then
                .Row = .Rows.Fixed
            End If
			.TopRow = 0
			.EndUpdate()
		End With
		
		If Err.Number Then
			
			Err.Clear()
			
		End If
		
	End Sub
	
	''' <summary>
	''' Returns the ID of the first range row whose StrtCode is at or below the code and whose
	''' EndCode is above it. 15-character codes are looked up in Cri_IndKB and all other codes in
	''' Cri_Ind.
	''' </summary>
	Private Function GetCriSmlID(ByRef sCode As String) As Integer
		
		Dim criTbl As String
		If ThatsNull(sCode).Length <> 15 Then
			
			criTbl = "Cri_Ind"
			
		Else
			
			criTbl = "Cri_IndKB"
			
		End If
		
		Dim sCodeSql As String = Replace(sCode, "'", "''")
		GetCriSmlID = gclsDbCri.ExecuteScalarInteger("SELECT TOP 1 [ID] FROM " & criTbl & " WHERE [StrtCode]<='" & sCodeSql & "' AND [EndCode]>'" & sCodeSql & "';")
		
		Err.Clear()
		
	End Function

	Private Sub JumpCri(ByRef sCode As String) 'V4.0.0 ByVal を ByRef に(VBUC)
		' Indexes 1 to 3 hold the category IDs for each level; index 0 is not used.
		Dim lKindID(3) As Integer
		
		Dim iCriSmlID As Integer
		Dim lCriGrpID As Integer
		
		Dim i As Integer, j As Integer
		Dim bExit As Boolean
		
		On Error GoTo ErrorHandler
		
		lCriGrpID = GetCriSmlID(sCode)
		lKindID(3) = lCriGrpID
		' Levels 2 and 1 come from rounding the ID down and adding 1. For example, 30512 gives
		' 30501 for level 2 (Int(305.12)*100+1) and 30001 for level 1 (Int(3.0512)*10000+1).
		lKindID(2) = (Int(lCriGrpID / 100) * 100) + 1
		lKindID(1) = (Int(lCriGrpID / 10000) * 10000) + 1
		
		Dim iLoopKind As genumTabCriKindIndex = GetTabCriKindIndex(sCode)
		' A code with no tab kind leaves every grid unchanged.
		If iLoopKind = genumTabCriKindIndex.eEnd Then
			Exit Sub
		End If
		' Selects the gridCriGroup0 row whose column 0 holds this kind and clears column 2 of that
		' row.
		For i = gridCriGroup0.Rows.Fixed To gridCriGroup0.Rows.Count - 1
			If ThatsNullInt(gridCriGroup0.Item(i, 0), 0) = CInt(iLoopKind) Then
				gridCriGroup0.Item(i, 2) = ""
				gridCriGroup0.Row = i
				Exit For
			End If
		Next i
		
		' Wood codes are placed by JumpWood, and category levels 1 to 3 are skipped.
		If iLoopKind = genumTabCriKindIndex.eWoodSekisan Then
			JumpWood(sCode)
			Exit Sub
		End If
		
		mbLoadingNotShowCri = True
		
		' The levels are walked in order, and the walk stops at the first level with no matching
		' row, so deeper levels keep their current selection.
		For iCriSmlID = 1 To UBound(lKindID)
			
			bExit = False
			
			With GetGridCriGroup(iCriSmlID)
				
				For j = .Rows.Fixed To .Rows.Count - 1
					
					If ThatsNullInt(.Item(j, 0), 0) = lKindID(iCriSmlID) Then
						
						' Row is set to 0 first, so assigning j is always a change of row, even
						' when j was already selected.
						.Row = 0
						.Row = j
						
						If (j < .BottomRow) Or (.TopRow < j) Then
							
							.TopRow = j
							
						End If
						
						bExit = True
						Exit For
						
					End If
					
				Next j
				
			End With
			
			If bExit = False Then
				
				Exit For
				
			End If
			
		Next iCriSmlID
		
		' After the flag is reset, the row-change handler is called directly for gridCriGroup3,
		' with its current cell as both the old and the new range.
		mbLoadingNotShowCri = False
		
		' フォーカス移動がとまるのでコードを細分化
		gridCriGroup_AfterRowColChange(gridCriGroup3, New C1.Win.C1FlexGrid.RangeEventArgs(gridCriGroup3.GetCellRange(gridCriGroup3.Row, gridCriGroup3.Col), gridCriGroup3.GetCellRange(gridCriGroup3.Row, gridCriGroup3.Col)))
		
		' The item list is searched only when every level found its row.
		If Not bExit Then
			Exit Sub
		End If
		With gridCriList
			For i = .Rows.Fixed To .Rows.Count - 1
				' The item row must match the code exactly; if none matches, the list selection is
				' left as it is.
				If ThatsNull(.Item(i, "CODE")) = sCode Then
					.Row = i
					If (i < .BottomRow) Or (.TopRow < i) Then
						.TopRow = i
					End If
					Exit For
				End If
			Next i
		End With
		
		Exit Sub
' Any error ends the jump silently.
ErrorHandler: 
		
		Err.Clear()
		
	End Sub
	
	Private Sub JumpWood(ByVal sCode As String)
		Dim i As Integer
		Dim bExit As Boolean
		Dim strBuf As String
		
		On Error Resume Next
		
		' At least five characters are needed, because the first four pick the gridCriGroup1 row
		' and the full code names the gridCriGroup2 row.
		If ThatsNull(sCode).Length <= 4 Then
			Exit Sub
		End If
		
		mbLoadingNotShowCri = True
		
		With gridCriGroup1
			For i = .Rows.Fixed To .Rows.Count - 1
				If (ThatsNull(.Item(i, 0)) = sCode.Substring(0, 4)) Then
					
					.Row = 0
					.Row = i
					
					If (i < .BottomRow) Or (.TopRow < i) Then
						
						.TopRow = i
						
					End If
					
					bExit = True
					
					Exit For
					
				End If
			Next i
		End With
		
		' With no matching first-level row, gridCriGroup2 is not touched.
		If bExit = False Then
			mbLoadingNotShowCri = False
			Exit Sub
		End If
		
		mbLoadingNotShowCri = False
		
		With gridCriGroup2
			' The Woody name of the full code is matched against column 1 of gridCriGroup2; an
			' empty name skips the search.
			strBuf = gclsDbCri.ExecuteScalarString("SELECT cName FROM Woody WHERE Code='" & Replace(sCode, "'", "''") & "';")
			If ThatsNull(strBuf).Length > 0 Then
				For i = .Rows.Fixed To .Rows.Count - 1
					If ThatsNull(.Item(i, 1)) = strBuf Then
						
						.Row = 0
						.Row = i
						
						If (i < .BottomRow) Or (.TopRow < i) Then
							
							.TopRow = i
							
						End If
						
						bExit = True
						
						Exit For
						
					End If
				Next i
			End If
		End With
		
		If Err.Number Then
			
			Err.Clear()
			
		End If
		
	End Sub
	
	
	'-----------------------------------------------------------------------------------------------
	Private Sub picCriSplit_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles picCriSplit.MouseDown
		'-------------------------------------------------------<<< MouseDown Start >>>(clsCri)
		
		Dim Button As Integer = eventArgs.Button \ &H100000
		
		' MouseButtons.Left is &H100000, so dividing by it gives 1 when only the left button is
		' pressed.
		If (Button = 1) Then
			
			picCriSplit.BackColor = System.Drawing.SystemColors.ControlDark
			
		End If
		
		'-------------------------------------------------------<<< MouseDown End   >>>(clsCri)
	End Sub
	
	'-----------------------------------------------------------------------------------------------
	Private Sub picCriSplit_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles picCriSplit.MouseMove
		'--------------------------------------------------------<<< MouseMove Start >>>(クラスモジュール名)
		
		Dim Button As Integer = eventArgs.Button \ &H100000
		Dim Shift As Integer = System.Windows.Forms.Control.ModifierKeys \ &H10000
		
		Dim iBuf As Integer
		
		On Error Resume Next
		
		If Button = 1 Then
			
			' The new bar top is the old top plus the pointer offset inside the bar. It is held 53
			' units from either edge of fra0, so with a height of 400 a drag to 380 stops at 347.
			iBuf = picCriSplit.Top + eventArgs.Y
			
			If iBuf < 53 Then
				iBuf = 53
			ElseIf iBuf > fra0.Height - 53 Then 
				iBuf = fra0.Height - 53
			End If
			
			picCriSplit.Top = iBuf
			
		End If
		
		If Err.Number Then
			
			Err.Clear()
			
		End If
		
		'--------------------------------------------------------<<< MouseMove End   >>>(クラスモジュール名)
	End Sub
	
	'-----------------------------------------------------------------------------------------------
	Private Sub picCriSplit_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles picCriSplit.MouseUp
		'----------------------------------------------------------<<< MouseUp Start >>>(クラスモジュール名)
		
		On Error Resume Next
		
		Dim Button As Integer = eventArgs.Button \ &H100000
		
		Dim iBuf As Integer
		Dim iLoop As Integer
		
		If Button = 1 Then
			
			' All four category grids get the same height, measured from the top of gridCriGroup0
			' to the bar, before ResizeControl lays out the form.
			iBuf = picCriSplit.Top - gridCriGroup0.Top
			For iLoop = 0 To 3
				
				GetGridCriGroup(iLoop).Height = iBuf
				
			Next iLoop
			picCriSplit.BackColor = System.Drawing.SystemColors.Control
			ResizeControl()
			
		End If
		
		If Err.Number Then
			
			Err.Clear()
			
		End If
		
		'-----------------------------------------------------------<<< MouseUp End   >>>(クラスモジュール名)
	End Sub
End Class
