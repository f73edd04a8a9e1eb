' Rewrites rows of the shared table gdtHead in place for one report id, selected in ReportNo then
' LineNo order so that each header row (LineNo 0) is met before the detail rows that follow it.
' Two routines remember the index of the last header seen and fold detail rows into it: code and
' Quantity1 pairs go onto the header's Outline1 as "code:qty," entries, and multi-line text goes
' into its TEMP2. The third routine turns the report's detail rows into package rows and strips
' their Level3 text from Outline1 of rows belonging to other reports, tagging those rows with the
' UserCode. All three run under On Error Resume Next, so a failing statement is skipped rather
' than aborting the loop, and any error left over is cleared before returning.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports C1.Win.C1FlexGrid

Partial Friend Class ClassPdfDef
	
	
    '===============================================================================
	'　機能：労務単価、機械賃料の上に施工パッケージの構成情報を積む処理
    '　　：さいたま市H28年度対応
	'　　：試験的に施工パッケージを吸い上げます
	'　　：見積書(第8号様式)をCSVに出して労務単価、機械賃料に第8号様式のDBTEXTを
	'　　：コンバートした後にこの処理をやらないと意味無い
	'　引数：eTargetReport (H28施工パッケージ対応) < 現在バージョン
	'　戻値：なし
	'　備考：SetMdbStreamHeadSpecial
	'===============================================================================
	Private Sub SetMdbStreamHeadSpecialPackageSaitamaH28(ByVal eTargetReport As EnumReport) 'UPGRADE_NOTE: eTargetReport は更新されました。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"' をクリックしてください。
		
		On Error Resume Next
		
		Dim varTemp As Object
		Dim wdr() As DataRow
		Dim PackageIndex As Integer
		Dim Temp As String
		
		'第6～8号様式の前項目候補をDataTableから引き抜く
		wdr = gdtHead.Select("ReportId=" & eTargetReport, "ReportNo,LineNo")
		If Not wdr Is Nothing Then
			
			If wdr.Length > 0 Then
				
				' PackageIndex is the wdr index of the current package header, or -1 after a
				' header that is not a package; detail rows under such a header are left
				' untouched, TEMP columns included.
				PackageIndex = -1
				Temp = ""
				For i As Integer = 0 To wdr.Length - 1
					
					If wdr(i)("ReportNo") > 0 Then
						
						If wdr(i)("LineNo") = 0 Then
							PackageIndex = i
							With wdr(i)
                                varTemp = .Item("Outline1")
                                Temp = ThatsNull(varTemp)
                                .Item("Outline1") = varTemp
                            End With
                            If Temp.StartsWith("施工P") = True Then
                                ' For example "施工P(機10％,労20％,材30％,市40％)" becomes
                                ' "K:10,R:20,Z:30,S:40,", so the trailing comma lets detail codes
                                ' be appended to the same list.
                                Temp = Temp.Replace("施工P(機", "K:").Replace("％,労", ",R:").Replace("％,材", ",Z:").Replace("％,市", ",S:").Replace("％)", ",")
                            Else
                                PackageIndex = -1
                                Temp = ""
                            End If
							' A header that is not a package has its Outline1 overwritten with "".
							wdr(i)("Outline1") = Temp
						Else
							If PackageIndex > -1 Then
								With wdr(i)
                                    varTemp = .Item("Outline1")
                                    Temp = ThatsNull(varTemp)
                                    .Item("Outline1") = varTemp
								End With
								Select Case Temp
									Case "K1", "K2", "K3", "K4", "R1", "R2", "R3", "R4", "Z1", "Z2", "Z3", "Z4", "S1", "S2", "S3", "S4"
										' Only the sixteen codes K1 to S4 are folded in; a K1 row
										' with Quantity1 of 2 appends "K1:2," to the header.
										wdr(PackageIndex)("Outline1") = wdr(PackageIndex)("Outline1") & Temp & ":" & ThatsNull(wdr(i)("Quantity1")) & ","
									Case Else
								End Select
								' NỘI DUNG NÀY MÀ MUỐN TIẾP TỤC SỬ DỤNG THÌ KHAI BÁO HẰNG Ở ĐẦU CLASS
								If ThatsNullInt(wdr(i)("Musi"), 0) = mlMUSI_ON_THIS_JYOKEN Then
									If PackageIndex > -1 Then
                                        ' q1(i1), q2(i1) and q3(i1) all give line i1 of TEMP1,
                                        ' TEMP2 and TEMP3. The loop count follows q2.
                                        Dim q1() As String = Split(ThatsNull(wdr(i)("TEMP1")), vbCrLf)
                                        Dim q2() As String = Split(ThatsNull(wdr(i)("TEMP2")), vbCrLf)
                                        Dim q3() As String = Split(ThatsNull(wdr(i)("TEMP3")), vbCrLf)
										If q1.Length > 0 Then
											Dim Temp_1 As String = ""
											For i1 As Integer = 0 To q2.Length - 1
												' Each output line pairs entries by position, so
												' TEMP1 "a", TEMP2 "1" and TEMP3 "0.9" give "a:1 =
												' 0.9".
												Temp_1 &= vbCrLf & q1(i1) & ":" & q2(i1) & " = " & q3(i1)
											Next i1
											If Temp_1.Length > 0 Then
												' Substring(2) drops the vbCrLf placed before the
												' first line.
												Temp_1 = Temp_1.Substring(2)
											End If
											' The header's TEMP2 is replaced, not appended to, so
											' when several flagged rows follow one header only the
											' last one's text remains.
											wdr(PackageIndex)("TEMP2") = Temp_1 ' ここに
										End If
									End If
								End If
								' TẠO XONG LẠI CHẠY QUA HÀM NÀY
								wdr(i)("TEMP1") = "" ' TEMP1 CS_詳細分類
								wdr(i)("TEMP2") = "" ' TEMP2 CS_補正値
								wdr(i)("TEMP3") = "" ' TEMP3 CS_補正率
							End If
						End If
					End If
				Next i
				
			End If
			
		End If
		
		If Err.Number <> 0 Then
			Err.Clear()
		End If
		
	End Sub

	'===============================================================================
	'　引数：eTargetReport (H28施工パッケージ対応) < 現在バージョン
	'　戻値：なし
	'===============================================================================
	Private Sub SetMdbStreamHeadSpecialPackageMieH28(ByVal eTargetReport As EnumReport) 'UPGRADE_NOTE: eTargetReport は更新されました。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"' をクリックしてください。
		
		On Error Resume Next
		
		Dim varTemp As Object
		Dim wdr() As DataRow
		Dim Temp As String
		Dim wstrOutline As String
		
		'第6～8号様式の前項目候補をDataTableから引き抜く
		wdr = gdtHead.Select("ReportId=" & eTargetReport, "ReportNo,LineNo")
		If Not wdr Is Nothing Then
			
			If wdr.Length > 0 Then
				' wdr is an array taken before the loop, so setting LineNo to 0 below neither
				' reorders nor re-filters the rows being walked.
				For i As Integer = 0 To wdr.Length - 1
					
					' Every detail row of the target report becomes a package row with LineNo 0
					' and IsPackage 1.
					If wdr(i)("LineNo") > 0 Then
						
						wdr(i)("LineNo") = 0
						wdr(i)("IsPackage") = 1
						
						With wdr(i)
                            varTemp = .Item("Level3")
                            Temp = ThatsNull(varTemp)
                            .Item("Level3") = varTemp
						End With
						
						' An empty Level3 must be skipped, because IndexOf("") returns 0 and would
						' match every row.
						If Temp.Length > 0 Then
							' Scans the whole of gdtHead rather than wdr, and skips rows of the
							' target report itself.
							For j As Integer = 0 To gdtHead.Rows.Count - 1
								
								Dim ReportId As Decimal
								With gdtHead.Rows(j)
                                    varTemp = .Item("ReportId")
                                    ReportId = ThatsNullNum(varTemp)
                                    .Item("ReportId") = varTemp
                                End With
								
								If ReportId <> eTargetReport Then
									
									With gdtHead.Rows(j)
                                        varTemp = .Item("Outline1")
                                        wstrOutline = ThatsNull(varTemp)
                                        .Item("Outline1") = varTemp
									End With
									If wstrOutline.IndexOf(Temp) > -1 Then
										' Replace removes every occurrence of the text; if several
										' target rows match the same row, the later one's UserCode
										' is the one kept.
										gdtHead.Rows(j)("Outline1") = Replace(ThatsNull(gdtHead.Rows(j)("Outline1")), Temp, "")
										gdtHead.Rows(j)("UserCode") = ThatsNullNum(wdr(i)("UserCode"))
										gdtHead.Rows(j)("UserCodeType") = eTargetReport
									End If
									
								End If
								
							Next j
						End If
						
					End If
				Next i
			End If
			
		End If
		
		If Err.Number <> 0 Then
			Err.Clear()
		End If
		
	End Sub
	
	'===============================================================================
	'　引数：eTargetReport (H28施工パッケージ対応) < 現在バージョン
	'　戻値：なし
	'===============================================================================
	Private Sub SetMdbStreamHeadSpecialPackageKyotoH28(ByVal eTargetReport As EnumReport) 'UPGRADE_NOTE: eTargetReport は更新されました。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"' をクリックしてください。
		
		On Error Resume Next
		
		Dim varTemp As Object
		Dim wdr() As DataRow
		Dim CommentIndex As Integer
		Dim CommentText As String
		Dim wstrTemp As String
		
		'第6～8号様式の前項目候補をDataTableから引き抜く
		wdr = gdtHead.Select("ReportId=" & eTargetReport, "ReportNo,LineNo")
		If Not wdr Is Nothing Then
			
			If wdr.Length > 0 Then
				
				' Unlike the Saitama routine, CommentIndex is not reset when a header lacks the
				' marker, so detail rows always attach to the most recent header.
				CommentIndex = -1
				
				For i As Integer = 0 To wdr.Length - 1
					
					If wdr(i)("ReportNo") > 0 Then
						
						If wdr(i)("LineNo") = 0 Then
							CommentIndex = i
							With wdr(i)
                                varTemp = .Item("Temp1")
                                CommentText = ThatsNull(varTemp)
                                .Item("Temp1") = varTemp
                            End With
                            ' For example "（1）A（2）B" becomes "\r\n（1）A\r\n（2）B"; Substring(2)
                            ' drops the first break, a final break is added, and doubled breaks
                            ' from text that already had one are collapsed. Only one-digit markers
                            ' get breaks.
                            If CommentText.StartsWith("（1）") = True Then
                                For j As Integer = 1 To 9
                                    CommentText = Replace(CommentText, "（" & j.ToString & "）", vbNewLine & "（" & j.ToString & "）")
                                Next j
                                CommentText = CommentText.Substring(2) & vbNewLine
                                CommentText = Replace(CommentText, vbNewLine & vbNewLine, vbNewLine)
                                wdr(CommentIndex)("Temp2") = CommentText
								wdr(CommentIndex)("Temp1") = ""
							End If
						Else
							
							If CommentIndex > -1 Then
								
								With wdr(i)
                                    varTemp = .Item("Outline1")
                                    CommentText = ThatsNull(varTemp)
                                    .Item("Outline1") = varTemp
								End With
								' StrConv Narrow turns full-width input such as "Ｋ１" into "K1"
								' before matching, and single letters K, R, Z and S are accepted
								' here as well as the numbered codes.
								Select Case StrConv(CommentText, VbStrConv.Narrow)
									Case "K", "R", "Z", "S", _
									     "K1", "K2", "K3", "K4", _
									     "R1", "R2", "R3", "R4", _
									     "Z1", "Z2", "Z3", "Z4", _
									     "S1", "S2", "S3", "S4"
										' The narrowed code is stored, so the header reads
										' "K1:qty," whatever width the detail row used.
										wdr(CommentIndex)("Outline1") = wdr(CommentIndex)("Outline1") & StrConv(ThatsNull(wdr(i)("Outline1")), VbStrConv.Narrow) & ":" & ThatsNull(wdr(i)("Quantity1")) & ","
                                    Case Else
                                        With wdr(i)
                                            varTemp = .Item("Temp2")
                                            wstrTemp = ThatsNull(varTemp)
                                            .Item("Temp2") = varTemp
                                        End With
                                        ' Other detail rows contribute their Temp2 only when it
                                        ' opens with marker (1), (4) or (7); it is broken into
                                        ' lines the same way and appended to the header's Temp2.
                                        If wstrTemp.StartsWith("（1）") = True _
                                    OrElse wstrTemp.StartsWith("（4）") = True _
                                    OrElse wstrTemp.StartsWith("（7）") = True Then
                                            For j As Integer = 1 To 9
                                                wstrTemp = Replace(wstrTemp, "（" & j.ToString & "）", vbNewLine & "（" & j.ToString & "）")
                                            Next j
                                            wstrTemp = wstrTemp.Substring(2) & vbNewLine
                                            wstrTemp = Replace(wstrTemp, vbNewLine & vbNewLine, vbNewLine)
                                            wdr(CommentIndex)("Temp2") = wdr(CommentIndex)("Temp2") & wstrTemp
                                        End If
                                End Select
								' The detail row's value is cleared after being read, whether or
								' not it was appended.
								wdr(i)("TEMP2") = "" ' TEMP2 CS_補正値

							End If
						End If

                        varTemp = wdr(i)("hName")
                        Dim Name As String = ThatsNull(varTemp)
                        wdr(i)("hName") = varTemp
                        ' Any row with ReportNo above 0 and an empty hName is deleted, header or
                        ' detail, after its content has already been folded into the header.
                        If Name.Length = 0 Then wdr(i).Delete() ' hName CS_項目順序

                    End If
                Next i
			End If
			
		End If
		
		If Err.Number <> 0 Then
			Err.Clear()
		End If
		
	End Sub
	
End Class
