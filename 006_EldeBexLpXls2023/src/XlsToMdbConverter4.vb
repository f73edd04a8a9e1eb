' Converts a cost-estimate workbook opened as a C1XLBook into line records in the work database,
' through gclsDbWork and SaveDBLineData. XlsToMdbInitType first writes three PdfStreamHead rows
' whose numbers are all -1. XlsToMdb is then called once per sheet and works out that sheet's
' slice of a 0–100 progress bar. It hands the sheet to the expense reader when the sheet is named
' 本工事, or to the breakdown or unit-price reader by the title in row 3, column 6. Each reader walks
' the sheet in 4-row steps and fills a 42-slot string buffer for every item it saves. The sheet
' counter persists between calls, so one instance should serve exactly one workbook.
Option Strict Off
Option Explicit On

Imports C1.C1Excel

''' <summary>
''' mlCalcSheetCount is set to zero only in New and grows by one on every XlsToMdb call, whether or
''' not the sheet matched a reader.
''' </summary>
Public Class XlsToMdbConverter4
	
	'MdbへのデータとなるSheet数をカウント
	Private mlCalcSheetCount As Integer
	
	''' <summary>
	''' Returns a one-element array holding an empty string. Any error is swallowed by Resume Next
	''' and then cleared, so the caller never sees a pending Err.
	''' </summary>
	Public Sub GetFileNames(ByRef sFileNames() As String)
		
		On Error Resume Next
		
		ReDim sFileNames(0)
		sFileNames(0) = ""
		
		If Err.Number Then
			Err.Clear()
		End If
	End Sub
	
	''' <summary>
	''' Returns a single "*" entry as the sheet-name list.
	''' </summary>
	Public Sub GetSheetNames(ByRef sSheetNames() As String)
		
		On Error Resume Next
		
		ReDim sSheetNames(0)
		sSheetNames(0) = "*"
		
		If Err.Number Then
			Err.Clear()
		End If
	End Sub
	
	''' <summary>
	''' Writes into an array the caller allocates, so it must reach at least index (1, 6). The
	''' column indices 5 and 6 match the type codes the readers store in sBuf(34): 5 for breakdowns
	''' and 6 for unit price tables.
	''' </summary>
	Public Sub GetDocumentNames(ByRef sDocumentNames(,) As String)
		
		On Error Resume Next
		
		sDocumentNames(0, 4) = "経費計算書"
		sDocumentNames(0, 5) = "内訳書"
		sDocumentNames(1, 5) = "第,号内訳書"
		sDocumentNames(0, 6) = "単価表"
		sDocumentNames(1, 6) = "第,号単価表"
		
		If Err.Number Then
			Err.Clear()
		End If
	End Sub
	
	''' <summary>
	''' Both names are returned empty.
	''' </summary>
	Public Sub GetConvertPackageName(ByRef sConvertPackageName As String, ByRef sConvertSpecialName As String)
		
		On Error Resume Next
		
		sConvertPackageName = ""
		sConvertSpecialName = ""
		
		If Err.Number Then
			Err.Clear()
		End If
	End Sub
	
	''' <summary>
	''' Seeds PdfStreamHead with a format row for each of three report ids, with ReportNo, LineNo
	''' and PageNo all -1. The readers map a MAX(ReportNo) of -1 back to 0, so these rows do not
	''' push report numbering forward. The function never assigns its result, so it returns 0.
	''' </summary>
	Public Function XlsToMdbInitType() As Integer
		
		On Error Resume Next
		
		With gclsDbWork
			.AddNew("PdfStreamHead")
			.AddData("ReportId", genumReport.eMeisai)
			.AddData("ReportNo", -1)
			.AddData("LineNo", -1)
			.AddData("PageNo", -1)
			.AddData("Level3", "UserCodeFormat")
			.AddData("hName", "第,号内訳書")
			.AddUpdate()
		End With
		
		With gclsDbWork
			.AddNew("PdfStreamHead")
			.AddData("ReportId", genumReport.eDaika1)
			.AddData("ReportNo", -1)
			.AddData("LineNo", -1)
			.AddData("PageNo", -1)
			.AddData("Level3", "UserCodeFormat")
			.AddData("hName", "第,号単価表")
			.AddUpdate()
		End With
		
		With gclsDbWork
			.AddNew("PdfStreamHead")
			.AddData("ReportId", genumReport.eDaika2)
			.AddData("ReportNo", -1)
			.AddData("LineNo", -1)
			.AddData("PageNo", -1)
			.AddData("Level3", "UserCodeFormat")
			.AddData("hName", "共通第,号")
			.AddUpdate()
		End With
		
		If Err.Number Then
			Err.Clear()
		End If
	End Function
	
	Public Function XlsToMdb(ByRef xlsBook As C1XLBook, ByRef sSheetName As String) As Integer
		Dim lAns As Integer
		
		On Error Resume Next
		
		Dim lRtn As Integer
		Dim lMsgStart As Integer
		Dim lMsgEnd As Integer
		
		' Splits 0–100 evenly across sheets. With 3 sheets, the second call (counter 1) gets start
		' 33 and end 66. The third call gets start 66 and end 100 rather than 99, so integer
		' truncation never leaves the bar short.
		lMsgStart = Int((100 / xlsBook.Sheets.Count)) * mlCalcSheetCount
		If mlCalcSheetCount + 1 = xlsBook.Sheets.Count Then
			lMsgEnd = 100
		Else
			lMsgEnd = Int((100 / xlsBook.Sheets.Count)) * (mlCalcSheetCount + 1)
		End If
		mlCalcSheetCount = mlCalcSheetCount + 1
		
		' Sheets are dispatched by name first, then by the title cell with spaces removed. A sheet
		' matching none of these is skipped, and lRtn stays 0.
		If sSheetName = "本工事" Then
			lRtn = XlsToMdbKeihi(xlsBook, "経費計算書を読込中...", "3/4", lMsgStart, lMsgEnd)
		ElseIf Replace(xlsBook.Sheets.Item(sSheetName).Item(3, 6).Text, " ", "") = "内訳書" Then 
			lRtn = XlsToMdbUtiwake(xlsBook, sSheetName, "内訳書を読込中...", "3/4", lMsgStart, lMsgEnd)
		ElseIf Replace(xlsBook.Sheets.Item(sSheetName).Item(3, 6).Text, " ", "") = "単価表" Then 
			lRtn = XlsToMdbDaika(xlsBook, sSheetName, "単価表を読込中...", "3/4", lMsgStart, lMsgEnd)
		End If
		
		' Runs after every sheet, for both the breakdown and unit-price report ids, regardless of
		' which reader ran.
		Call SetMdbStreamHeadUpperStand(genumReport.eMeisai)
		Call SetMdbStreamHeadUpperStand(genumReport.eDaika1)
		
		lAns = lRtn
		
		' The result is the reader's captured error number. ShowError reports any error left after
		' the dispatch, and Err is then cleared so the next sheet starts clean.
		If Err.Number Then
			Call ShowError()
		End If
		
		If Err.Number Then
			Err.Clear()
		End If
		
		XlsToMdb = lAns
	End Function
	
	''' <summary>
	''' Always reads sheet 本工事, whatever the caller passed. Items sit every 4 rows and are read at
	''' lRow+3, starting at row 5. Each item is saved as a line of report 1 under the eUtiwake id.
	''' </summary>
	Private Function XlsToMdbKeihi(ByRef xlsBook As C1XLBook, ByVal sMsg1 As String, ByVal sMsg2 As String, ByVal lMsgStart As Integer, ByVal lMsgEnd As Integer) As Integer
		Dim lAns As Integer
		
		On Error Resume Next
		
		Dim xlsSheet As XLSheet
		Dim lRow As Integer
		Dim lRowMax As Integer
		' Indices 0–41: the numeric slots are preset to "0", and the text slots stay empty unless
		' a cell fills them.
		Dim sBuf(41) As String
		
		Call gclsXls.RaiseEventProgress(sMsg1, sMsg2, lMsgStart)
		
		xlsSheet = xlsBook.Sheets.Item("本工事")
		
		With xlsSheet
			lRowMax = .Rows.Count
			Dim lPageNo As Integer
			Dim lLineNo As Integer
			Dim sDaikaNo As String
			
			lPageNo = 1
			lLineNo = 1
			
			lRow = 2
			' The bound keeps lRow+3 inside the sheet. Reading stops at the first column-1 cell
			' containing 直接工事費計, before that row is saved.
			Do While lRow < lRowMax - 3
				If InStr(.Item(lRow + 3, 1).Text, "直接工事費計") > 0 Then
					Exit Do
				End If
				
				' Clearing the buffer per item stops fields from the previous item leaking into
				' this one.
				Call Array.Clear(sBuf, 0, sBuf.Length)
				
				sBuf(18) = "0"
				sBuf(19) = "0"
				sBuf(27) = "0"
				sBuf(28) = "0"
				sBuf(29) = "0"
				sBuf(30) = "0"
				sBuf(31) = "0"
				sBuf(32) = "0"
				sBuf(33) = "0"
				sBuf(34) = "0"
				
				' The first non-empty column sets the level. Column 0 fills slots 22–24, column 1
				' fills 23–24 and column 2 fills only 24, so sBuf(24) always holds the item name.
				' A 本工事費 heading leaves all three empty and is not saved.
				If .Item(lRow + 3, 0).Text <> "" Then
					If Replace(.Item(lRow + 3, 0).Text, " ", "") <> "本工事費" Then
						sBuf(22) = .Item(lRow + 3, 0).Text
						sBuf(23) = .Item(lRow + 3, 0).Text
						sBuf(24) = .Item(lRow + 3, 0).Text
					End If
				ElseIf .Item(lRow + 3, 1).Text <> "" Then
					sBuf(23) = .Item(lRow + 3, 1).Text
					sBuf(24) = .Item(lRow + 3, 1).Text
				ElseIf .Item(lRow + 3, 2).Text <> "" Then
					sBuf(24) = .Item(lRow + 3, 2).Text
				End If
				
				' Catches a spaced 直接工事費計 label, which the InStr test at the top of the loop
				' misses, and stores it unspaced.
				If Replace(sBuf(23), " ", "") = "直接工事費計" Then
					sBuf(23) = "直接工事費計"
					sBuf(24) = "直接工事費計"
				End If
				
				' Name comes from column 3, unit from column 5, and quantity from column 4 after
				' ThatsNullNum.
				sBuf(25) = Trim(.Item(lRow + 3, 3).Text)
				sBuf(26) = Trim(.Item(lRow + 3, 5).Text)
				sBuf(27) = ThatsNullNum(.Item(lRow + 3, 4).Text)
				
				' The column-8 reference decides the link. 第n号内訳書 stores the number with type 5.
				' 第n号単価表 drops hyphens before GetNumInText and uses type 6. 共通第n号 is appended to
				' the name with both link slots set to 0.
				sDaikaNo = Replace(Trim(.Item(lRow + 3, 8).Text), " ", "")
				
				If sDaikaNo Like "第*号内訳書" Then
					sDaikaNo = GetNumInText(sDaikaNo)
					
					sBuf(33) = sDaikaNo
					sBuf(34) = 5
					
				ElseIf sDaikaNo Like "第*号単価表" Then
					sDaikaNo = Replace(sDaikaNo, "-", "")
					sDaikaNo = GetNumInText(sDaikaNo)
					
					sBuf(33) = sDaikaNo
					sBuf(34) = 6
					
					' The night marker sits in column 4 of the row above the item. It is added
					' only if the name does not already mention 夜間.
					If Trim(.Item(lRow + 2, 4).Text) = "(夜間)" Then
						If InStr(sBuf(25), "夜間") = 0 Then
							sBuf(25) = sBuf(25) & " (夜間)"
						End If
					End If
					
				ElseIf sDaikaNo Like "共通第*号" Then
					If Trim(.Item(lRow + 2, 4).Text) = "(夜間)" Then
						sBuf(25) = sBuf(25) & " (夜間)"
					End If
					sBuf(25) = sBuf(25) & " " & Trim(.Item(lRow + 3, 8).Text)
					sBuf(33) = 0
					sBuf(34) = 0
				End If
				
				' sBuf(35) is empty after the clear, so it takes column 8 of the row above the
				' item.
				If sBuf(35) = "" Then
					sBuf(35) = Trim(.Item(lRow + 2, 8).Text)
				End If
				
				' Nameless rows are not saved, but the line number still advances, so blank rows
				' leave gaps in LineNo.
				If sBuf(24) <> "" Then
					Call SaveDBLineData(genumReport.eUtiwake, 1, lLineNo, lPageNo, sBuf)
				End If
				
				lLineNo = lLineNo + 1
				
				' Steps run 2, 6, …, 42. At 42 (42 Mod 42 = 0) the page becomes 2 and lRow jumps
				' to 44. The next wrap is at 84, which moves to 86, so each page spans 42 rows
				' with 2 skipped.
				lRow = lRow + 4
				If (lRow Mod 42) = 0 Then
					lPageNo = lPageNo + 1
					lRow = lRow + 2
				End If
			Loop 
		End With
		xlsSheet = Nothing
		
		' Err.Number is captured before ShowError and Err.Clear run.
		lAns = Err.Number
		
		If Err.Number Then
			Call ShowError()
		End If
		
		If Err.Number Then
			Err.Clear()
		End If
		
		XlsToMdbKeihi = lAns
	End Function
	
	Private Function XlsToMdbUtiwake(ByRef xlsBook As C1XLBook, ByRef sSheetName As String, ByVal sMsg1 As String, ByVal sMsg2 As String, ByVal lMsgStart As Integer, ByVal lMsgEnd As Integer) As Integer
		Dim lAns As Integer
		
		On Error Resume Next
		
		Dim xlsSheet As XLSheet
		Dim lRow As Integer
		Dim lRowMax As Integer
		Dim sBuf(41) As String
		
		Call gclsXls.RaiseEventProgress(sMsg1, sMsg2, lMsgStart)
		
		xlsSheet = xlsBook.Sheets.Item(sSheetName)
		
		With xlsSheet
			lRowMax = .Rows.Count
			Dim lPageNo As Integer
			Dim lLineNo As Integer
			Dim sDaikaNoBefore As String
			Dim lReportNo As Integer
			Dim sDaikaNo As String
			
			lPageNo = 1
			lLineNo = 1
			
			lRow = 3
			sDaikaNoBefore = ""
			
			' When only the seed row exists, MAX is -1 and becomes 0, so the first report is 1.
			' Reports from an earlier sheet continue the count, for example 3 → 4.
			lReportNo = gclsDbWork.ExecuteScalarInteger("SELECT MAX(ReportNo) FROM PdfStreamHead WHERE ReportId=" & genumReport.eMeisai)
			If lReportNo = -1 Then
				lReportNo = 0
			End If
			
			Do While lRow < lRowMax - 1
				
				'Case01 - 計が複数の時対応
				If Replace(.Item(lRow + 3, 0).Text, " ", "") = "計" Then
					For lRow = lRow + 4 To lRowMax - 1
						
						If Replace(.Item(lRow, 6).Text, " ", "") = "内訳書" Then
							Exit For
						End If
					Next 
					If lRow >= lRowMax Then
						Exit Do
					End If
				End If
				
				' Aligns lRow on the title row, whether the title is at lRow or three rows below
				' it.
				If Replace(.Item(lRow, 6).Text, " ", "") = "内訳書" Or Replace(.Item(lRow + 3, 6).Text, " ", "") = "内訳書" Then
					If Replace(.Item(lRow + 3, 6).Text, " ", "") = "内訳書" Then
						lRow = lRow + 3
					End If
					
					' Scales progress inside this sheet's slice. Row 50 of 100 in the slice 33–66
					' gives Int(0.5*33)+33 = 49.
					Call gclsXls.RaiseEventProgress(sMsg1, sMsg2, Int((lRow / lRowMax) * (lMsgEnd - lMsgStart)) + lMsgStart)
					
					Call Array.Clear(sBuf, 0, sBuf.Length)
					
					sBuf(18) = "0"
					sBuf(19) = "0"
					
					sBuf(27) = "0"
					sBuf(28) = "0"
					sBuf(29) = "0"
					sBuf(30) = "0"
					sBuf(31) = "0"
					sBuf(32) = "0"
					sBuf(33) = "0"
					sBuf(34) = 5
					
					' Mid skips 号 and the character after it. "第3号 舗装工" has 号 at position 3, so
					' Mid starts at 5 and gives "舗装工".
					If InStr(.Item(lRow, 0).Text, "号") > 0 Then
						sBuf(24) = Trim(Mid(.Item(lRow, 0).Text, InStr(.Item(lRow, 0).Text, "号") + 2))
					End If
					
					sBuf(25) = Trim(.Item(lRow + 2, 1).Text)
					sBuf(26) = "式"
					sBuf(27) = 1
					
					If InStr(.Item(lRow, 0).Text, "号") > 0 Then
						sBuf(33) = GetNumInText(Left(.Item(lRow, 0).Text, InStr(.Item(lRow, 0).Text, "号") - 1))
					End If
					
					If sDaikaNoBefore = sBuf(33) Then
						lPageNo = lPageNo + 1
					Else
						lPageNo = lPageNo + 1
						lReportNo = lReportNo + 1
						lLineNo = 1
						Call SaveDBLineData(genumReport.eMeisai, lReportNo, 0, lPageNo, sBuf)
						sDaikaNoBefore = sBuf(33)
					End If
					
					'Case02 - 明細書内の計単位もちゃんと内訳書として表示
					lRow = lRow + 4
				End If
				
				' A 計 row is not consumed here; the check at the top of the next pass scans past
				' it.
				If Replace(.Item(lRow + 3, 0).Text, " ", "") <> "計" Then
					
					Call Array.Clear(sBuf, 0, sBuf.Length)
					
					sBuf(18) = "0"
					sBuf(19) = "0"
					
					sBuf(27) = "0"
					sBuf(28) = "0"
					sBuf(29) = "0"
					sBuf(30) = "0"
					sBuf(31) = "0"
					sBuf(32) = "0"
					sBuf(33) = "0"
					sBuf(34) = "0"
					
					' Columns differ from the expense sheet. Name is column 0, spec is column 1,
					' unit is column 3, quantity is column 2 and the reference is column 6.
					sBuf(24) = Trim(.Item(lRow + 3, 0).Text)
					sBuf(25) = Trim(.Item(lRow + 3, 1).Text)
					sBuf(26) = Trim(.Item(lRow + 3, 3).Text)
					sBuf(27) = ThatsNullNum(.Item(lRow + 3, 2).Text)
					
					sDaikaNo = Replace(.Item(lRow + 3, 6).Text, " ", "")
					
					If sDaikaNo Like "第*号内訳書" Then
						sDaikaNo = GetNumInText(sDaikaNo)
						
						sBuf(33) = sDaikaNo
						sBuf(34) = 5
						
					ElseIf sDaikaNo Like "第*号単価表" Then
						sDaikaNo = Replace(sDaikaNo, "-", "")
						sDaikaNo = GetNumInText(sDaikaNo)
						
						sBuf(33) = sDaikaNo
						sBuf(34) = 6
						
						If Trim(.Item(lRow + 2, 2).Text) = "(夜間)" Then
							If InStr(sBuf(25), "夜間") = 0 Then
								sBuf(25) = sBuf(25) & " (夜間)"
							End If
						End If
						
					ElseIf sDaikaNo Like "共通第*号" Then
						If Trim(.Item(lRow + 2, 2).Text) = "(夜間)" Then
							sBuf(25) = sBuf(25) & " (夜間)"
						End If
						sBuf(25) = sBuf(25) & " " & Trim(.Item(lRow + 3, 6).Text)
						sBuf(33) = 0
						sBuf(34) = 0
					End If
					
					If sBuf(35) = "" Then
						sBuf(35) = Trim(.Item(lRow + 2, 6).Text)
					End If
					
					' Rows named empty or 計 are not saved, yet lLineNo still advances below.
					Select Case sBuf(24)
						Case "", "計"
							
						Case Else
							Call SaveDBLineData(genumReport.eMeisai, lReportNo, lLineNo, lPageNo, sBuf)
					End Select
					
					lLineNo = lLineNo + 1
					
					lRow = lRow + 4
				End If
			Loop 
		End With
		xlsSheet = Nothing
		
		' Returns the error number seen before ShowError and the clear; it is 0 on success.
		lAns = Err.Number
		
		If Err.Number Then
			Call ShowError()
		End If
		
		If Err.Number Then
			Err.Clear()
		End If
		
		XlsToMdbUtiwake = lAns
	End Function
	
	''' <summary>
	''' Mirrors the breakdown reader for 単価表 blocks under eDaika1. The header's unit comes from
	''' row+1, column 6 with 当り removed ("m当り" → "m"), and its quantity from row+1, column 5.
	''' </summary>
	Private Function XlsToMdbDaika(ByRef xlsBook As C1XLBook, ByRef sSheetName As String, ByVal sMsg1 As String, ByVal sMsg2 As String, ByVal lMsgStart As Integer, ByVal lMsgEnd As Integer) As Integer
        Dim lAns As Integer

        On Error Resume Next

        Dim xlsSheet As C1.C1Excel.XLSheet
        Dim lRow As Integer
        Dim lRowMax As Integer
        Dim sBuf(41) As String

        Call gclsXls.RaiseEventProgress(sMsg1, sMsg2, lMsgStart)

        xlsSheet = xlsBook.Sheets.Item(sSheetName)

        With xlsSheet
            lRowMax = .Rows.Count
            Dim lPageNo As Integer
            Dim lLineNo As Integer
            Dim sDaikaNoBefore As String
            Dim lReportNo As Integer
            Dim sDaikaNo As String

            lPageNo = 1
            lLineNo = 1

            lRow = 3
            sDaikaNoBefore = ""

            lReportNo = gclsDbWork.ExecuteScalarInteger("SELECT MAX(ReportNo) FROM PdfStreamHead WHERE ReportId=" & genumReport.eDaika1)
            If lReportNo = -1 Then
                lReportNo = 0
            End If

            Do While lRow < lRowMax - 1

                'Case01 - 計が複数の時対応
                If Replace(.Item(lRow + 3, 0).Text, " ", "") = "計" Or Replace(.Item(lRow + 3, 0).Text, " ", "") = "諸雑費" Then
                    For lRow = lRow + 4 To lRowMax - 1

                        If Replace(.Item(lRow, 6).Text, " ", "") = "単価表" Then
                            Exit For
                        End If
                    Next
                    If lRow >= lRowMax Then
                        Exit Do
                    End If
                End If

                If Replace(.Item(lRow, 6).Text, " ", "") = "単価表" Or Replace(.Item(lRow + 3, 6).Text, " ", "") = "単価表" Then
                    If Replace(.Item(lRow + 3, 6).Text, " ", "") = "単価表" Then
                        lRow = lRow + 3
                    End If

                    Call gclsXls.RaiseEventProgress(sMsg1, sMsg2, Int((lRow / lRowMax) * (lMsgEnd - lMsgStart)) + lMsgStart)

                    Call Array.Clear(sBuf, 0, sBuf.Length)

                    sBuf(18) = "0"
                    sBuf(19) = "0"

                    sBuf(27) = "0"
                    sBuf(28) = "0"
                    sBuf(29) = "0"
                    sBuf(30) = "0"
                    sBuf(31) = "0"
                    sBuf(32) = "0"
                    sBuf(33) = "0"
                    sBuf(34) = 6

                    If InStr(.Item(lRow, 0).Text, "号") > 0 Then
                        sBuf(24) = Trim(Mid(.Item(lRow, 0).Text, InStr(.Item(lRow, 0).Text, "号") + 2))
                    End If

                    sBuf(25) = Trim(.Item(lRow + 2, 1).Text)
                    sBuf(26) = Trim(Replace(.Item(lRow + 1, 6).Text, "当り", ""))
                    sBuf(27) = ThatsNullNum(.Item(lRow + 1, 5).Text)

                    If InStr(.Item(lRow, 0).Text, "号") > 0 Then
                        sBuf(33) = GetNumInText(Left(.Item(lRow, 0).Text, InStr(.Item(lRow, 0).Text, "号") - 1))
                    End If

                    If sDaikaNoBefore = sBuf(33) Then
                        lPageNo = lPageNo + 1
                    Else
                        lPageNo = lPageNo + 1
                        lReportNo = lReportNo + 1
                        lLineNo = 1
                        Call SaveDBLineData(genumReport.eDaika1, lReportNo, 0, lPageNo, sBuf)
                        sDaikaNoBefore = sBuf(33)
                    End If

                    'Case02 - 明細書内の計単位もちゃんと内訳書として表示
                    lRow = lRow + 4
                End If

                If Replace(.Item(lRow + 3, 0).Text, " ", "") <> "計" Then

                    Call Array.Clear(sBuf, 0, sBuf.Length)

                    sBuf(18) = "0"
                    sBuf(19) = "0"

                    sBuf(27) = "0"
                    sBuf(28) = "0"
                    sBuf(29) = "0"
                    sBuf(30) = "0"
                    sBuf(31) = "0"
                    sBuf(32) = "0"
                    sBuf(33) = "0"
                    sBuf(34) = "0"

                    sBuf(24) = Trim(.Item(lRow + 3, 0).Text)
                    sBuf(25) = Trim(.Item(lRow + 3, 1).Text)
                    sBuf(26) = Trim(.Item(lRow + 3, 3).Text)
                    sBuf(27) = ThatsNullNum(.Item(lRow + 3, 2).Text)

                    sDaikaNo = Trim(Replace(.Item(lRow + 3, 6).Text, " ", ""))

                    If sDaikaNo Like "第*号内訳書" Then
                        sDaikaNo = GetNumInText(sDaikaNo)

                        sBuf(33) = sDaikaNo
                        sBuf(34) = 5

                    ElseIf sDaikaNo Like "第*号単価表" Then
                        sDaikaNo = Replace(sDaikaNo, "-", "")
                        sDaikaNo = GetNumInText(sDaikaNo)

                        sBuf(33) = sDaikaNo
                        sBuf(34) = 6

                        If Trim(.Item(lRow + 2, 2).Text) = "(夜間)" Then
                            If InStr(sBuf(25), "夜間") = 0 Then
                                sBuf(25) = sBuf(25) & " (夜間)"
                            End If
                        End If

                    ElseIf sDaikaNo Like "共通第*号" Then
                        If Trim(.Item(lRow + 2, 2).Text) = "(夜間)" Then
                            sBuf(25) = sBuf(25) & " (夜間)"
                        End If
                        sBuf(25) = sBuf(25) & " " & Trim(.Item(lRow + 3, 6).Text)
                        sBuf(33) = 0
                        sBuf(34) = 0
                    End If

                    If sBuf(35) = "" Then
                        sBuf(35) = Trim(.Item(lRow + 2, 6).Text)
                    End If

                    ' Only named rows are saved, and the line number advances either way.
                    If sBuf(24) <> "" Then
                        Call SaveDBLineData(genumReport.eDaika1, lReportNo, lLineNo, lPageNo, sBuf)
                    End If

                    lLineNo = lLineNo + 1

                    lRow = lRow + 4
                End If
            Loop
        End With
        xlsSheet = Nothing

        ' Returns the error number captured before ShowError and Err.Clear.
        lAns = Err.Number

        If Err.Number Then
            Call ShowError()
        End If

        If Err.Number Then
            Err.Clear()
        End If

        XlsToMdbDaika = lAns
    End Function
	
	''' <summary>
	''' Starts the progress counter at the first sheet.
	''' </summary>
	Public Sub New()
		mlCalcSheetCount = 0
	End Sub
End Class
