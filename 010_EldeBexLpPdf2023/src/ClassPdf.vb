''' <summary>
''' Converts PDF files into rows of shared DataTables. PdfToMdb loads settings from a definition
''' file and may ask for a page range. For each listed file, LoadPdf parses the cross-reference
''' data, object streams, trailer and page list into module-level state (gbPdfFile, gtObj, gvPages).
''' SetMdbStreamToMdbStreamTj then walks each page's content and writes characters, segments,
''' MediaBox and Rotate into gdtTj, and ClassPdfDef fills gdtHead from those rows.
''' LoadPdfDefInitValue must run first because its flags steer extraction, and gclsPdf points at
''' this instance only while PdfToMdb runs.
''' </summary>
<System.Runtime.InteropServices.ProgId("clsPdf_NET.clsPdf")>
Public Class ClassPdf

	''' <summary>
	''' Passed to ClassPdfDef.GetJokenValue only in staff mode; ProcTerminate sets it to Nothing
	''' only when it holds an array.
	''' </summary>
	Public gvPdfDefJokenValue As Object 'As String

	''' <summary>
	''' Carries one progress report: callers in this class put a status text in ProcName, a stage
	''' label such as "2/4" or vbNullString in Message, and a percentage in Per.
	''' </summary>
	Public Class ProgressEventArgs
		Inherits EventArgs
		Public ProcName As String
		Public Message As String
		Public Per As Integer
	End Class
	Public Event Progress(ByVal sender As Object, ByVal e As ProgressEventArgs)

	''' <summary>
	''' Called through gclsPdf during parsing. DoEvents pumps the window message queue so the host
	''' form can repaint during long loops, and any error raised by a handler is swallowed so it
	''' cannot stop the conversion.
	''' </summary>
	Friend Sub RaiseEventProgress(sProc As String, sMsg As String, lPer As Integer)

		On Error Resume Next

		Dim myProgressEventArgs As New ProgressEventArgs
		myProgressEventArgs.ProcName = sProc
		myProgressEventArgs.Message = sMsg
		myProgressEventArgs.Per = lPer

		RaiseEvent Progress(Me, myProgressEventArgs)

		Application.DoEvents()

		If Err.Number <> 0 Then
			Err.Clear()
		End If

	End Sub

	''' <summary>
	''' Cleared at the start of each PdfToMdb call; set by LoadPdf when an encrypted file cannot be
	''' opened, or when report matching fails. A non-empty value is shown in preference to any
	''' pending Err.
	''' </summary>
	Dim msErrorMessage As String

	''' <summary>
	''' Runs the whole conversion with every error resumed, so it returns nothing; callers read the
	''' results through DataTj and DataHead. mbLoadOnly stops after extraction and mbAnalyseOnly
	''' reuses rows already placed in gdtTj.
	''' </summary>
	Public Sub PdfToMdb(sPdfFileNameOriginal As String, sDefFileName As String, sDbWorkPath As String, lExeModeFlag As Integer, ByVal frmParent As System.Windows.Forms.Form)

		On Error Resume Next

		' Private helpers report progress through gclsPdf, so it must point at this instance
		' before any of them runs; it is reset to Nothing at the end.
		gclsPdf = Me
		gclsDecrypt = New ClassDecrypt
		msErrorMessage = ""

		' The working tables are created only once per instance; the same flag is checked by the
		' DataTj setter and by InitDataTable.
		If mbInitialized = False Then
			ModuleDataBase.InitWorkDataSet()
			mbInitialized = True
		End If

		Dim i, j As Integer

		' Every slot of gcCmap gets a fresh ClassCmap on each call, so mappings from the previous
		' conversion are not reused.
		For i = 0 To gcCmap.GetUpperBound(0)
			gcCmap(i) = New ClassCmap
		Next

		' Both flags come from bit 0 of the mode: a value of 3 gives 3 And 1 = 1 (True), while 2
		' gives 0 (False).
		gbDebugMultiBookAutoSelect = lExeModeFlag And 1
		gbDebugAnlizePageAutoSelect = lExeModeFlag And 1

		gfrmParent = frmParent

		gsConvertPackageName = ""
		gsConvertSpecialName = ""

		Dim clsPdfDef As ClassPdfDef
		' Must precede the page-range prompt and the file loop, because it sets
		' gbInitValueAskAnalyzePage, gsInitValueFiles and every extraction flag read later.
		LoadPdfDefInitValue(sDefFileName)

		If gbDebugMultiBookAutoSelect Then
			' Drops the last four characters and appends ".xml", e.g. "C:\in\a.pdf" becomes
			' "C:\in\a.xml". The ini is converted only when no xml exists yet, so an existing xml
			' file is kept.
			Dim sXmlFile = Left$(sPdfFileNameOriginal, Len(sPdfFileNameOriginal) - 4) & ".xml"
			If Not IO.File.Exists(sXmlFile) Then
				'ini-file exists, convert ini to xml
				Dim sIniFile As String = Left$(sXmlFile, sXmlFile.Length - 4) + ".ini"
				If IO.File.Exists(sIniFile) Then ConvertIniToXml(sXmlFile)
			End If
		End If

		If gbInitValueAskAnalyzePage Then
			Dim b As Boolean
			If gbDebugAnlizePageAutoSelect Then
				Dim sXmlFile As String = Left$(sPdfFileNameOriginal, Len(sPdfFileNameOriginal) - 4) + ".xml"
				If Not IO.File.Exists(sXmlFile) Then
					Dim sIniFile As String = Left$(sXmlFile, sXmlFile.Length - 4) + ".ini"
					If IO.File.Exists(sIniFile) Then ConvertIniToXml(sXmlFile)
				End If

				'AutoStart	False
				'AnalyzePageBegin	1
				'AnalyzePageEnd	3
				b = UCase(GetXmlSettingStr(sXmlFile, "AnalyzePage", "AutoStart")) = "TRUE"
				' Both page bounds go through ThatsNullNum with 0 as its second argument.
				glAnalyzePageBegin = ThatsNullNum(GetXmlSettingStr(sXmlFile, "AnalyzePage", "AnalyzePageBegin"), 0)
				glAnalyzePageEnd = ThatsNullNum(GetXmlSettingStr(sXmlFile, "AnalyzePage", "AnalyzePageEnd"), 0)
			Else
				b = False
			End If
			' When AutoStart is not "TRUE" (compared case-insensitively) or auto mode is off, the
			' modal dialog's BeginPage and EndPage overwrite any values read from the xml.
			If Not b Then
				Using frmAskAnalyzePage As New FormAskAnalyzePage
					frmAskAnalyzePage.ShowDialog(frmParent)

					'Results
					glAnalyzePageBegin = frmAskAnalyzePage.BeginPage
					glAnalyzePageEnd = frmAskAnalyzePage.EndPage
				End Using
			End If
		End If

		Dim lPageStart As Integer
		Dim bTjExist As Boolean

		' The load path rebuilds gdtTj from the files. The analyse-only path keeps the rows
		' already in gdtTj (for example set through DataTj) and only strips test rows.
		If mbAnalyseOnly = False Then
			gsPdfFileNameOriginal = sPdfFileNameOriginal
			Dim nFiles As Integer
			' With no FILES entry in the definition file, only the original file is loaded;
			' otherwise GetFileNames expands the patterns into a list that may contain empty
			' names.
			If gsInitValueFiles(0) = "" Then
				ReDim gsPdfFileNames(0)
				gsPdfFileNames(0) = sPdfFileNameOriginal
				nFiles = 1
			Else
				GetFileNames(gsInitValueFiles, gsPdfFileNames, sPdfFileNameOriginal)
				nFiles = UBound(gsPdfFileNames) + 1
			End If

			' lPageStart is passed ByRef to SetMdbStreamToMdbStreamTj, so page numbers continue
			' across files: a first file of 3 pages yields PageNo 1 to 3, and the next file starts
			' at 4.
			gdtTj.Clear()
			gdtHead.Clear()
			bTjExist = False
			lPageStart = 0
			For i = 0 To nFiles - 1
				If gsPdfFileNames(i).Length > 0 Then
					If IO.File.Exists(gsPdfFileNames(i)) Then
						' Text-state and XObject data are reset for each file before its bytes are
						' parsed.
						InitializeTf()
						ReDim gtXObject(0)
						gtXObject(0) = New gtypXObject
						gtXObject(0).Init()

						' Extraction and duplicate removal run only for files that LoadPdf
						' accepts; a single accepted file is enough to set bTjExist.
						If LoadPdf(gsPdfFileNames(i), i, nFiles) Then
							'  Pass 2,3 (Jx020, Jx025)
							SetMdbStreamToMdbStreamTj(lPageStart)
							'  BUG  2014/03/14 Start ----------------------------
							DelStreamTjChofuku()
							'  BUG  2014/03/14 End   ----------------------------
							bTjExist = True
						End If
					End If
				End If
			Next
		Else
			' Check TEST_INAREA and TEST_BASE
			For i = gdtTj.Rows.Count - 1 To 0 Step -1
				' The loop runs backwards so that deleting a row cannot shift the rows still to be
				' visited.
				Select Case gdtTj.Rows(i)("Operator")
					Case "TEST_INAREA", "TEST_BASE"
						gdtTj.Rows(i).Delete()
				End Select
			Next
			bTjExist = (gdtTj.Rows.Count > 0)
		End If
		' Report matching needs extracted rows and is skipped in load-only mode, which leaves
		' gdtHead empty.
		If bTjExist And mbLoadOnly = False Then
			gdtHead.Clear()

			clsPdfDef = New ClassPdfDef
			clsPdfDef.LoadPdfDefFile(sDefFileName)
			'2019.02.07 UPD START
			'書式ファイルのIDと比較して一致しないと、メッセージは出るが解析は途中終了するのを暫定で防ぐため、
			'gvPdfDefJokenValue関係はスタッフモードの時のみ処理を行うように変更
			If gbStaffMode Then
				clsPdfDef.GetJokenValue(gvPdfDefJokenValue)
			End If
			' gdtHead is filled only when the extracted rows match a report defined in the
			' definition file; otherwise the error text is set and shown below.
			If clsPdfDef.SetMdbPdfStreamTjToReportId() = True Then
				clsPdfDef.SetMdbStreamTjToMdbStreamHead()
			Else
				msErrorMessage = "書式ファイルで定義されている情報と一致しなかったため、" & vbNewLine & "変換できませんでした。"
			End If
			clsPdfDef = Nothing
		End If

		' Only one message box is shown: the stored error text takes precedence, and a runtime
		' error is reported with its number and description.
		If msErrorMessage <> "" Then
			MsgBox(msErrorMessage, vbOKOnly, "確認メッセージ")
		ElseIf Err.Number <> 0 Then
			MsgBox("解析中にエラーが発生しました。" & vbNewLine & vbNewLine & Err.Number & vbTab & Err.Description, vbOKOnly, "確認メッセージ")
		End If

		gclsPdf = Nothing
		gclsDecrypt = Nothing

		If Err.Number <> 0 Then
			Err.Clear()
		End If
	End Sub

	''' <summary>
	''' Reads the ini file that has the same base name as sXmlFile (Shift_JIS) and writes UTF-8 XML.
	''' Each [Section] becomes an element under Root and each key=value line becomes a child
	''' element: "[AnalyzePage]" followed by "AutoStart=True" yields
	''' &lt;Root&gt;&lt;AnalyzePage&gt;&lt;AutoStart&gt;True&lt;/AutoStart&gt;&lt;/AnalyzePage&gt;&lt;/Root&gt;.
	''' Lines with neither "[" at the start nor "=" are ignored.
	''' </summary>
	Private Sub ConvertIniToXml(sXmlFile As String)

		Dim sTag As String = ""

		Using swXml As New IO.StreamWriter(sXmlFile, False, New Text.UTF8Encoding())
			Using xwXml As New Xml.XmlTextWriter(swXml)
				xwXml.WriteStartDocument()
				xwXml.WriteWhitespace(vbNewLine)

				'root
				xwXml.WriteStartElement("Root")
				xwXml.WriteWhitespace(vbNewLine)

				'Read ini-File 
				Dim sIniFile As String = sXmlFile.Substring(0, sXmlFile.Length - 4) & ".ini"
				Using srIni As New IO.StreamReader(sIniFile, System.Text.Encoding.GetEncoding("shift_jis"))
					Dim sTagCurrent As String = ""
					Dim sSection As String = ""

					While srIni.Peek() > -1
						sSection = srIni.ReadLine()

						If sSection.StartsWith("[") Then
							' Takes the text between the first and last character, so
							' "[AnalyzePage]" gives "AnalyzePage". A header equal to the current
							' section does not open a second element.
							sTagCurrent = sSection.Substring(1, sSection.Length - 2)
							If sTagCurrent <> sTag Then
								If sTag <> "" Then
									'End Tag
									xwXml.WriteEndElement()
									xwXml.WriteWhitespace(vbNewLine)
								End If

								'Start Tag
								xwXml.WriteStartElement(sTagCurrent)
								xwXml.WriteWhitespace(vbNewLine)

								sTag = sTagCurrent
							End If
						Else
							If sSection.IndexOf("=") > -1 Then
								'Item
								Dim asItem() As String = sSection.Split("="c)

								asItem(0) = ThatsNull(asItem(0))
								asItem(1) = ThatsNull(asItem(1))
								' A value starting with a double quote loses its first and last
								' characters, so "\"3\"" becomes 3.
								If asItem(1).StartsWith("""") Then
									asItem(1) = asItem(1).Substring(1, asItem(1).Length - 2)
								End If

								xwXml.WriteElementString(asItem(0), asItem(1))
								xwXml.WriteWhitespace(vbNewLine)
							End If
						End If
					End While
				End Using

				' Closes the last open section, if any, before Root is closed.
				If sTag <> "" Then
					'End Tag
					xwXml.WriteEndElement()
					xwXml.WriteWhitespace(vbNewLine)
				End If

				'End Root
				xwXml.WriteEndElement()
			End Using
		End Using
	End Sub

	''' <summary>
	''' For each page object in gvPages, it writes a MediaBox row and a Rotate row (ObjOrder -1) to
	''' gdtTj. It then concatenates the page's content streams and walks their operators, adding one
	''' row per text item and S/F rows for painted path segments. Per-page white-fill and Y-snapping
	''' passes follow each page. After the last page, the table-wide delete passes run, and
	''' lStartPage is advanced by this file's page count.
	''' </summary>
	Private Sub SetMdbStreamToMdbStreamTj(ByRef lStartPage As Integer)

		Dim i As Integer
		Dim j As Integer
		Dim jj As Integer
		Dim c() As Byte = Nothing		'sbyte
		Dim lObjId As Integer
		Dim lID As Integer
		Dim eLastOpe As String
		Dim vItem As Object
		Dim lTf As Decimal
		Dim lChars As Integer
		Dim c2() As Byte = Nothing
		Dim GetLine As Boolean
		Dim GetExists As Boolean

		' Debug dump of page separators, closed after the page loop.
		If gbOutputStream Then
			gnOutputStreamFileNumber = FreeFile()
			FileOpen(gnOutputStreamFileNumber, My.Application.Info.DirectoryPath & "\Stream.txt", OpenMode.Output)
		End If

		gclsPdf.RaiseEventProgress("設計書ファイルを展開中...", "2/4", 0)

		Dim clsStream As ClassStream = Nothing

		' Guarantees UBound works; with only slot 0 the loop bounds are 1 To -1 and no page is
		' processed.
		If gvPages Is Nothing Then ReDim gvPages(0)

		For i = 1 To UBound(gvPages) - 1
			If gbOutputStream Then
				PrintLine(gnOutputStreamFileNumber, vbCrLf & "P." & i & "  -------------------------" & vbCrLf & vbCrLf)
			End If

			lObjId = gvPages(i)
			lChars = 0
			' Pages whose object ID is negative produce no rows and no progress report.
			If lObjId >= 0 Then
				clsStream = New ClassStream
				If clsStream.SetPageResource(lObjId) Then

					'MediaBox	-200,-200,600,800
					lID = 0
					' Joins the four MediaBox values with commas, e.g. "0,0,595,842".
					Dim sMediaBox As String = clsStream("MediaBox", 0)
					For jj = 2 To 4
						sMediaBox = sMediaBox & "," & clsStream("MediaBox", jj - 1)
					Next jj

					Dim dr_ As DataRow = gdtTj.NewRow
					dr_("PageNo") = i + lStartPage
					' Every row written by this method carries ReportID 0.
					dr_("ReportID") = lID
					dr_("Operator") = "MediaBox"
					dr_("ObjOrder") = -1
					dr_("Text") = sMediaBox
					dr_("X1") = 0
					dr_("Y1") = 0
					dr_("X2") = 0
					dr_("Y2") = 0
					dr_("Tfs") = 0
					gdtTj.Rows.Add(dr_)


					'Rotate	90
					dr_ = gdtTj.NewRow
					dr_("PageNo") = i + lStartPage
					dr_("ReportID") = lID
					dr_("Operator") = "Rotate"
					dr_("ObjOrder") = -1
					dr_("Text") = clsStream("Rotate", 0)
					dr_("X1") = 0
					dr_("Y1") = 0
					dr_("X2") = 0
					dr_("Y2") = 0
					dr_("Tfs") = 0
					gdtTj.Rows.Add(dr_)

					' A page may list several content streams; they are appended in order. With
					' streams of 100 and 50 bytes, c first spans 0..99 (wLen 100), then grows to
					' 0..149 with the second copied into 100..149.
					vItem = CalcZokuseiValueArray(lObjId, "/Contents", 0)
					c = Nothing
					Dim wLen As Integer = 0
					For j = 0 To UBound(vItem) - 1
						GetStream(RtoID(vItem(j)), c2)
						ReDim Preserve c(wLen + UBound(c2))
						For jj = 0 To UBound(c2)
							c(jj + wLen) = c2(jj)
						Next jj
						wLen = wLen + UBound(c2) + 1
					Next
					clsStream.SetStream(c)

					Dim clsStreamPos As Long
					clsStreamPos = 0

					' The operator loop advances with MoveNext after every operator, whether
					' handled or not.
					clsStream.MoveFirst()
					Do Until clsStream.EndOfStream

						eLastOpe = clsStream.OperatorName

						Select Case eLastOpe
							Case "Tj", "TJ"
								' Each text operator starts a new block of 100 in ObjOrder (items
								' get lChars + jj + 1, e.g. 101, 102, then 201 for the next
								' operator), which keeps drawing order sortable. The blocks stay
								' separate only while an operator has at most 99 items.
								lChars = lChars + 100

								lTf = clsStream("Tfs", 1)
								vItem = clsStream(eLastOpe, 0)
								Dim cmX1_old As Decimal
								Dim cmY1_old As Decimal
								Dim wBrank As Boolean = False
								' wBrank starts False, so the first item of each operator is never
								' compared with the sentinel coordinates.
								Dim cmX1_d As Decimal = 100000
								Dim cmY1_d As Decimal = 100000

								' Items with an empty X1 are skipped and do not update the
								' previous-position state.
								For jj = 0 To CInt(clsStream("TjCnt", 0)) - 1
									If Len(ThatsNull(vItem(ClassStream.GEnumTjItem.etjiX1, jj))) > 0 Then

										Dim Ck As String
										' The character text is cut by CarefulLeftB with a limit
										' of 255.
										Ck = CarefulLeftB(vItem(ClassStream.GEnumTjItem.etjiMoji, jj), 255)
										If Len(Ck) = 1 Then
											If Asc(Ck) = 0 Then
												Ck = "　" '20.09.28 0をスペースに返還した場合エラーが出るため 半角スペースから全角スペースに修正
											End If

										End If

										' X is rounded to 4 places. Y is lowered by the font value
										' lTf, then rounded to ROUNDTJY places, or to 4 places
										' when ROUNDTJY is -1. With Y 700.123456, lTf 10.5 and
										' ROUNDTJY 1, the result is 689.6.
										cmX1_d = Math.Round(ThatsNullNum(vItem(ClassStream.GEnumTjItem.etjiX1, jj), 0), 4)
										cmY1_d = ThatsNullNum(vItem(ClassStream.GEnumTjItem.etjiY1, jj), 0)
										If glInitValueRoundTjY = -1 Then
											cmY1_d = Math.Round(cmY1_d - lTf, 4)
										Else
											cmY1_d = Math.Round(cmY1_d - lTf, glInitValueRoundTjY)
										End If

										Dim testBrank As Boolean = (Ck = " ")
										' A half-width space that follows another space on the
										' same Y, less than 10 units to its right (or anywhere to
										' its left), is not written. Spaces at X 100 and 105 keep
										' only the first.
										If wBrank And testBrank And ((cmX1_d - cmX1_old) < 10) And cmY1_d = cmY1_old Then
											GoTo eXit_For_1
										End If
										dr_ = gdtTj.NewRow
										dr_("PageNo") = i + lStartPage
										dr_("ReportID") = lID
										dr_("Operator") = eLastOpe
										dr_("ObjOrder") = lChars + jj + 1
										dr_("X1") = cmX1_d
										dr_("Y1") = cmY1_d
										dr_("X2") = 0
										dr_("Y2") = 0
										dr_("Tfs") = lTf
										dr_("Text") = Ck
										gdtTj.Rows.Add(dr_)
eXit_For_1:
										' These run even for a skipped space, so a run of closely
										' spaced blanks keeps only its first space.
										wBrank = testBrank
										cmX1_old = cmX1_d
										cmY1_old = cmY1_d
									End If
								Next

							' Path painting operators are read only when GETLINE is set in the
							' definition file or OutputLine is on. clsStreamPos, reset per page,
							' caps a page at 8000 kept segments.
							Case "s", "S", "f", "F", "f*", "b", "B", "b*", "B*"
								If (gbInitValueGetLine Or gbOutputLine) Then
									If clsStreamPos <= 8000 Then

										' Stroke operators give S rows only, fill operators F rows
										' only, and fill-and-stroke operators both. eLastOpe is
										' rewritten to "S" or "F" because that is the key used to
										' read the segment list from clsStream.
										Select Case eLastOpe
											Case "s", "S"
												GetLine = True
												GetExists = False
												eLastOpe = "S"
											Case "f", "F", "f*"
												GetLine = False
												GetExists = True
												eLastOpe = "F"
											Case "b", "B", "b*", "B*"
												GetLine = True
												GetExists = True
												eLastOpe = "S"
										End Select

										Dim varLines() As String
										Dim varLine() As String

										' The value is a ";"-separated list of segments
										' "x1,y1,x2,y2,v5,v6". ReDim Preserve pads shorter entries
										' to six fields so the indexes below exist.
										varLines = Split(clsStream(eLastOpe, 0), ";")
										For jj = 0 To UBound(varLines)
											varLine = Split(varLines(jj), ",")
											ReDim Preserve varLine(5)
											' Compares squared length with
											' gwInitValueDontGetLineLength, which is stored
											' squared (default 25, i.e. length 5). Segment
											' (0,0)-(3,3) gives 18 and is dropped; (0,0)-(4,4)
											' gives 32 and is kept. A threshold of 0 keeps every
											' segment.
											If (gwInitValueDontGetLineLength = 0) OrElse ((ThatsNullNum(varLine(0), 0) - ThatsNullNum(varLine(2), 0)) ^ 2 + (ThatsNullNum(varLine(1), 0) - ThatsNullNum(varLine(3), 0)) ^ 2 > gwInitValueDontGetLineLength) Then

												' Raised once per kept segment, so the S and F rows
												' of one segment share an ObjOrder.
												lChars = lChars + 100

												If GetLine Then
													dr_ = gdtTj.NewRow
													dr_("PageNo") = i + lStartPage
													dr_("ReportID") = lID
													dr_("Operator") = "S"
													dr_("ObjOrder") = lChars + 1
													dr_("X1") = ThatsNullNum(varLine(0), 0)
													dr_("Y1") = ThatsNullNum(varLine(1), 0)
													dr_("X2") = ThatsNullNum(varLine(2), 0)
													dr_("Y2") = ThatsNullNum(varLine(3), 0)
													dr_("Tfs") = ThatsNullNum(varLine(4), 0)
													dr_("Text") = ThatsNullNum(varLine(5), 0)
													' LINEYUP and LINEXLEFT subtract fixed offsets: with
													' LINEYUP 2, Y1 100 becomes 98.
													If gcInitValueLineYUp <> 0 Then
														dr_("Y1") = dr_("Y1") - gcInitValueLineYUp
														dr_("Y2") = dr_("Y2") - gcInitValueLineYUp
													End If
													If gcInitValueLineXLeft <> 0 Then
														dr_("X1") = dr_("X1") - gcInitValueLineXLeft
														dr_("X2") = dr_("X2") - gcInitValueLineXLeft
													End If
													gdtTj.Rows.Add(dr_)
												End If
												If GetExists Then
													dr_ = gdtTj.NewRow
													dr_("PageNo") = i + lStartPage
													dr_("ReportID") = lID
													dr_("Operator") = "F"
													dr_("ObjOrder") = lChars + 1
													dr_("X1") = ThatsNullNum(varLine(0), 0)
													dr_("Y1") = ThatsNullNum(varLine(1), 0)
													dr_("X2") = ThatsNullNum(varLine(2), 0)
													dr_("Y2") = ThatsNullNum(varLine(3), 0)
													dr_("Tfs") = ThatsNullNum(varLine(4), 0)
													If gcInitValueLineYUp <> 0 Then
														dr_("Y1") = dr_("Y1") - gcInitValueLineYUp
														dr_("Y2") = dr_("Y2") - gcInitValueLineYUp
													End If
													If gcInitValueLineXLeft <> 0 Then
														dr_("X1") = dr_("X1") - gcInitValueLineXLeft
														dr_("X2") = dr_("X2") - gcInitValueLineXLeft
													End If

													' Only the first segment's F row can carry the whole
													' path string, and only when CHECKRANGEPAINTWHITE is
													' set; CheckRangePaintWhite parses exactly this text
													' later. Other F rows get empty text.
													If jj = 0 Then
														If gbInitValueCheckRangePaintWhite Then
															dr_("Text") = clsStream(eLastOpe, 0)
														End If
													Else
														dr_("Text") = ""
													End If

													' An F row whose text exceeds 255 characters is not
													' stored at all.
													If ThatsNull(dr_("Text")).Length <= 255 Then
														gdtTj.Rows.Add(dr_)
													End If
												End If
												clsStreamPos = clsStreamPos + 1
												If clsStreamPos > 8000 Then Exit For
											End If
										Next
									End If
								End If

						End Select

						clsStream.MoveNext()

					Loop

					c = Nothing

					vItem = Nothing

				End If

				' Per-page passes run as soon as the page's rows exist, using the same PageNo the
				' rows were given.
				If gbInitValueCheckRangePaintWhite Then
					CheckRangePaintWhite(i + lStartPage)
				End If
				If gcInitValueIntensiveRoundY > 0 Then
					CheckIntensiveRoundY(i + lStartPage)
				End If

				' Percentage of pages done: page 3 of 10 (UBound 11) reports CInt(3 / 10 * 100) =
				' 30.
				gclsPdf.RaiseEventProgress("設計書ファイルを展開中...", "2/4", CInt(i / (UBound(gvPages) - 1) * 100))

				clsStream = Nothing

			End If

		Next

		If gbOutputStream Then
			FileClose(gnOutputStreamFileNumber)
		End If

		' These passes scan all of gdtTj, including rows from files loaded earlier in the same
		' run.
		If gbInitValueDeleteTjTrimNull Then
			DeleteTjTrimNull()
		End If
		If gbInitValueDeleteTjSamePoint Then
			DeleteTjSamePoint()
		End If
		If ThatsNull(gsInitValueDeleteTjWord).Length > 0 Then
			DeleteTjWord(gsInitValueDeleteTjWord)
		End If
		If gbInitValueDeleteTjNullChar Then
			DeleteTjNullChar()
		End If
		If gbInitValueDeleteTjCrLf Then
			DeleteTjCrLf()
		End If

		' Adds the number of pages just processed so the next file's PageNo values follow on.
		lStartPage = lStartPage + (UBound(gvPages) - 1)
	End Sub

	''' <summary>
	''' Removes overlapping text rows. After sorting by page, Y1, X1 and Text, each row is compared
	''' with the previous one when both X and Y differ by less than 1. Identical text deletes the
	''' current row. An all-space current row is deleted when the previous text is at least as long
	''' in bytes (GetLenB). An all-space previous row is deleted when it is not longer than the
	''' current one. When no text rows exist, ShowError is called and nothing is deleted.
	''' </summary>
	Private Sub DelStreamTjChofuku()

		Dim rReturn As DataRow()
		Dim sWork As String
		Dim i As Integer
		Dim x1, y1 As Decimal
		Dim x, y As Decimal
		Dim txt, txt_old As String

		sWork = "Operator='Tj' OR Operator='TJ'"
		rReturn = gdtTj.Select(sWork, "PageNo,Y1,X1,Text")
		If rReturn Is Nothing OrElse rReturn.Length = 0 Then
			ShowError()
			Exit Sub
		End If

		x1 = -1
		y1 = -1
		txt_old = "@@@@@@@"

		For i = 0 To rReturn.Length - 1

			x = ThatsNullNum(rReturn(i).Item("X1"), 0)
			y = ThatsNullNum(rReturn(i).Item("Y1"), 0)
			txt = ThatsNull(rReturn(i).Item("Text"))

			' The starting values -1 and the sentinel text are placeholders so the first row has
			' something to compare against.
			If Math.Abs(x1 - x) < 1 And Math.Abs(y - y1) < 1 Then

				If txt_old = txt Then
					rReturn(i).Delete()

				ElseIf txt = New String(" "c, Len(txt)) Then
					If GetLenB(txt_old) >= GetLenB(txt) Then
						rReturn(i).Delete()
					End If

				ElseIf txt_old = New String(" "c, Len(txt_old)) Then
					If GetLenB(txt_old) <= GetLenB(txt) Then
						rReturn(i - 1).Delete()

					End If
				End If
			End If

			x1 = x
			y1 = y
			txt_old = txt

		Next

		If Err.Number <> 0 Then
			ShowError()
			Err.Clear()
		End If

	End Sub

	''' <summary>
	''' Each public property in this class wraps a global or field and swallows any error, so
	''' callers never see an exception from these accessors.
	''' </summary>
	Public Property StaffMode() As Boolean
		Get
			On Error Resume Next
			StaffMode = gbStaffMode
			If Err.Number <> 0 Then
				Err.Clear()
			End If
		End Get
		Set(ByVal Value As Boolean)
			On Error Resume Next
			gbStaffMode = Value
			If Err.Number <> 0 Then
				Err.Clear()
			End If
		End Set
	End Property

	Public Property OutputLine() As Boolean
		Get
			On Error Resume Next
			OutputLine = gbOutputLine
			If Err.Number <> 0 Then
				Err.Clear()
			End If
		End Get
		Set(ByVal Value As Boolean)
			On Error Resume Next
			gbOutputLine = Value
			If Err.Number <> 0 Then
				Err.Clear()
			End If
		End Set
	End Property

	Public Property OutputStream() As Boolean
		Get
			On Error Resume Next
			OutputStream = gbOutputStream
			If Err.Number <> 0 Then
				Err.Clear()
			End If
		End Get
		Set(ByVal Value As Boolean)
			On Error Resume Next
			gbOutputStream = Value
			If Err.Number <> 0 Then
				Err.Clear()
			End If
		End Set
	End Property

	Private mbLoadOnly As Boolean
	''' <summary>
	''' Setting LoadOnly to True clears AnalyseOnly and the reverse holds in AnalyseOnly, so at most
	''' one of the two is True; setting either to False leaves the other unchanged.
	''' </summary>
	Public Property LoadOnly() As Boolean
		Get
			On Error Resume Next
			LoadOnly = mbLoadOnly
			If Err.Number <> 0 Then
				Err.Clear()
			End If
		End Get
		Set(ByVal Value As Boolean)
			On Error Resume Next
			mbLoadOnly = Value
			If mbLoadOnly Then
				mbAnalyseOnly = False
			End If
			If Err.Number <> 0 Then
				Err.Clear()
			End If
		End Set
	End Property

	Private mbAnalyseOnly As Boolean
	''' <summary>
	''' In PdfToMdb, AnalyseOnly skips file loading and reuses gdtTj, while LoadOnly skips report
	''' matching.
	''' </summary>
	Public Property AnalyseOnly() As Boolean
		Get
			On Error Resume Next
			AnalyseOnly = mbAnalyseOnly
			If Err.Number <> 0 Then
				Err.Clear()
			End If
		End Get
		Set(ByVal Value As Boolean)
			On Error Resume Next
			mbAnalyseOnly = Value
			If mbAnalyseOnly Then
				mbLoadOnly = False
			End If
			If Err.Number <> 0 Then
				Err.Clear()
			End If
		End Set
	End Property

	Public Property MLAppPath() As String
		Get
			On Error Resume Next
			MLAppPath = gsMLAppPath
			If Err.Number <> 0 Then
				Err.Clear()
			End If
		End Get
		Set(ByVal sPath As String)
			On Error Resume Next
			gsMLAppPath = sPath
			If Err.Number <> 0 Then
				Err.Clear()
			End If
		End Set
	End Property

	Friend ReadOnly Property PageCount() As Integer
		Get
			On Error Resume Next
			PageCount = lPageCount
			If Err.Number <> 0 Then
				Err.Clear()
			End If
		End Get
	End Property

	''' <summary>
	''' Setting a page resets mlAfterCalcPage and looks up the page object through GetPageObjIdSub.
	''' That call must come first because it fills mlPageObjId, which is then copied to
	''' glCurrentPageObjID.
	''' </summary>
	Friend Property CurrentPageNumber() As Integer
		Get
			On Error Resume Next
			CurrentPageNumber = glCurrentPageNumber
			If Err.Number <> 0 Then
				Err.Clear()
			End If
		End Get
		Set(ByVal lPageNumber As Integer)
			On Error Resume Next
			glCurrentPageNumber = lPageNumber
			mlAfterCalcPage = 0
			GetPageObjIdSub(gvPages, lPageNumber)
			glCurrentPageObjID = mlPageObjId
			If Err.Number <> 0 Then
				Err.Clear()
			End If
		End Set
	End Property

	''' <summary>
	''' Guarantees a trailing separator, e.g. "C:\App" becomes "C:\App\"; a path already ending in
	''' "\" or "/" is left as is.
	''' </summary>
	Friend ReadOnly Property AppPath() As String
		Get
			On Error Resume Next
			Dim sTmp As String
			sTmp = My.Application.Info.DirectoryPath
			If Right(sTmp, 1) <> "\" And Right(sTmp, 1) <> "/" Then
				sTmp = sTmp & "\"
			End If

			AppPath = sTmp

			If Err.Number <> 0 Then
				Err.Clear()
			End If
		End Get
	End Property

	''' <summary>
	''' Formats Major.Minor.Revision; the Build number is not included.
	''' </summary>
	Friend ReadOnly Property Version() As String
		Get
			On Error Resume Next
			Version = My.Application.Info.Version.Major() & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision()
			If Err.Number <> 0 Then
				Err.Clear()
			End If
		End Get
	End Property

	''' <summary>
	''' Returns a copy, so changes made by the caller do not reach the working table.
	''' </summary>
	Public ReadOnly Property DataHead() As DataTable
		Get
			On Error Resume Next
			DataHead = gdtHead.Copy()
			If Err.Number <> 0 Then
				Err.Clear()
			End If
		End Get
	End Property

	''' <summary>
	''' The getter returns a copy. The setter creates the working tables if needed and replaces
	''' gdtTj with a copy of the given table. The setter has no error handler, so passing Nothing
	''' raises an exception.
	''' </summary>
	Public Property DataTj() As DataTable
		Get
			On Error Resume Next
			DataTj = gdtTj.Copy()
			If Err.Number <> 0 Then
				Err.Clear()
			End If
		End Get
		Set(ByVal value As DataTable)
			If mbInitialized = False Then
				ModuleDataBase.InitWorkDataSet()
				mbInitialized = True
			End If
			gdtTj.Clear()
			gdtTj = value.Copy()
		End Set
	End Property

	Public ReadOnly Property ConvertPackageName() As String
		Get
			On Error Resume Next
			ConvertPackageName = gsConvertPackageName
			If Err.Number <> 0 Then
				Err.Clear()
			End If
		End Get
	End Property
	Public ReadOnly Property ConvertSpecialName() As String
		Get
			On Error Resume Next
			ConvertSpecialName = gsConvertSpecialName
			If Err.Number <> 0 Then
				Err.Clear()
			End If
		End Get
	End Property

	''' <summary>
	''' Prepares module state before a conversion: it sets the application path with a trailing
	''' separator, clears the stop flag and OutputLine, and resets the page list to one empty slot.
	''' It also reinitializes gtObj to a single slot and clears cmap slots 0 to 87 and their
	''' counters before resetting text state.
	''' </summary>
	Public Sub ProcInitialize()

		gsAppPath = My.Application.Info.DirectoryPath

		Dim tmpStr As String
		tmpStr = Right$(gsAppPath, 1)

		If tmpStr <> "\" And tmpStr <> "/" Then
			gsAppPath = gsAppPath & "\"
		End If

		gbOutputLine = False
		gbStopPdf = False

		EraseArrays(gvPages)
		ReDim gvPages(0)

		gtObj = Nothing
		ReDim gtObj(0)
		gtObj(0).Init()

		Dim i As Integer

		For i = 0 To 87
			gcCmap(i) = Nothing
		Next
		geCmapIDLoadedAdobeJapan1UCS2 = genmCmap.ecmpNone
		glCmapIdentityHCount = 0
		glCmapNoneToUnicodeCount = 0

		InitializeTf()

	End Sub

	''' <summary>
	''' Releases the file buffer, object table, page list and stream objects, then calls
	''' TerminateTf; it may be called without a prior conversion.
	''' </summary>
	Public Sub ProcTerminate()

		gbPdfFile = Nothing

		gtObj = Nothing

		If IsArray(gvPdfDefJokenValue) Then
			gvPdfDefJokenValue = Nothing
		End If

		gbPdfFile = Nothing

		EraseArrays(gvPages)

		gtObj = Nothing
		gcStream = Nothing

		TerminateTf()

	End Sub

	''' <summary>
	''' Only sets gbStopPdf, which ProcInitialize resets to False.
	''' </summary>
	Friend Sub StopPdf()
		On Error Resume Next
		gbStopPdf = True
		If Err.Number <> 0 Then
			Err.Clear()
		End If
	End Sub

	Public Sub New()
	End Sub

	''' <summary>
	''' Shared by PdfToMdb, the DataTj setter and InitDataTable so that InitWorkDataSet runs once
	''' per instance.
	''' </summary>
	Private mbInitialized As Boolean = False

	''' <summary>
	''' Reads a whole PDF into gbPdfFile, then builds the object table from the xref data, expanding
	''' object streams, and locates the trailer. It checks encryption and resolves /Root, /Pages,
	''' /Count and /Kids into lPageCount and gvPages. It returns False only when the file is
	''' encrypted in a way CheckPossibleDecrypt rejects; missing entries call ShowError and continue
	''' under On Error Resume Next.
	''' </summary>
	Private Function LoadPdf(sPdfFileName As String, lFileIndex As Integer, lFileCount As Integer) As Boolean

		On Error Resume Next

		LoadPdf = True

		Dim i, j As Integer

		Dim lObjIdRoot As Integer
		Dim lObjIdPages As Integer
		Dim Xref(,) As Integer
		Dim bHasObjStream As Boolean
		Dim lCon As Object

		Dim lPercentPer1 As Single
		Dim lPercent As Single

		' Each file gets an equal share of 0 to 100. With 2 files, the second starts at 50 and
		' each "10" step adds 5. A single pass of the steps adds 100 * lPercentPer1, which reaches
		' the next file's start.
		lPercentPer1 = 1 / lFileCount
		lPercent = 100 * lFileIndex / lFileCount

		gclsPdf.RaiseEventProgress("設計書ファイルを読込中...", vbNullString, lPercent)

		'Pass 1 (Jx010 /Jx015)

		gbEncryptFile = False
		gbDecryptAesMode = False

		If System.IO.File.Exists(sPdfFileName) = False Then
			Exit Function
		End If

		Dim lPdfFileNumber As Integer
		lPdfFileNumber = FreeFile()


		Using fsReadPdf As IO.FileStream = IO.File.Open(sPdfFileName,
							 IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.Read)
			' ReDim with the file length as the upper bound leaves one extra zero byte after the
			' file data.
			ReDim gbPdfFile(CInt(fsReadPdf.Length))
			fsReadPdf.Read(gbPdfFile, 0, CInt(fsReadPdf.Length))
		End Using

		lPercent = lPercent + (10 * lPercentPer1)

		gclsPdf.RaiseEventProgress("設計書ファイルを読込中...", vbNullString, lPercent)

		' Keyword positions must be indexed, and the xref table turned into gtObj, before any
		' object can be looked up.
		GetMainKeywordPos(gbPdfFile)

		ReDim Xref(1, 0)
		GetXrefList(gbPdfFile, Xref)

		XrefListToObjList(gbPdfFile, Xref, gtObj)

		' Unencrypted files leave after one pass. An encrypted file containing "/ObjStm" runs the
		' body a second time, after CheckPossibleDecrypt has set the decryption state, so object
		' streams are expanded again; the second pass then exits.
		Do
			If ExpandObjStream(gbPdfFile, Xref) Then
				XrefListToObjList(gbPdfFile, Xref, gtObj)
			End If

			lPercent = lPercent + (10 * lPercentPer1)
			gclsPdf.RaiseEventProgress("設計書ファイルを読込中...", vbNullString, lPercent)

			' Appends one slot after the last object for the trailer; i keeps its index unless
			' GetFirstTrailer replaces it with an xref-stream object ID.
			i = gtObj.Length - 1
			ReDim Preserve gtObj(i + 1)
			gtObj(i + 1) = New GTypeObj
			gtObj(i + 1).Init()

			GetFirstTrailer(gbPdfFile, gtObj, i)

			lPercent = lPercent + (10 * lPercentPer1)
			gclsPdf.RaiseEventProgress("設計書ファイルを読込中...", vbNullString, lPercent)

			'ADD 20170904 restore function by PDF Decrypt after 2010/03/01 -----------------------S
			lCon = CalcZokuseiValue(i, "/Encrypt", 0)
			If Not IsNothing(lCon) Then
				gbEncryptFile = True
				If Not CheckPossibleDecrypt(i) Then
					msErrorMessage = "このPDF文書は暗号化されているため解析できません。"
					LoadPdf = False
					Exit Function
				End If
				' Using by CheckPossibleDecrypt: gsDecryptKey, gbUseRc4, gbDecryptAesMode
				If InStrB(gbPdfFile, "/ObjStm") > 0 And Not bHasObjStream Then
					bHasObjStream = True
				Else
					Exit Do
				End If
				'ADD 20170904 restore function by PDF Decrypt after 2010/03/01 -----------------------E
			Else
				gbEncryptFile = False
				Exit Do
			End If
		Loop

		' Root, Pages and Count are resolved in this order because each lookup needs the object ID
		' found by the previous one.
		lCon = CalcZokuseiValue(i, "/Root", 0)
		If IsNothing(lCon) Then
			ShowError()
		End If
		lObjIdRoot = RtoID(lCon)
		EraseArrays(lCon)
		If lObjIdRoot < 0 Then
			ShowError()
		End If

		lPercent = lPercent + (10 * lPercentPer1)
		gclsPdf.RaiseEventProgress("設計書ファイルを読込中...", vbNullString, lPercent)

		lCon = CalcZokuseiValue(lObjIdRoot, "/Pages", 0)
		If IsNothing(lCon) Then
			ShowError()
		End If
		lObjIdPages = RtoID(lCon)
		EraseArrays(lCon)
		If lObjIdPages < 0 Then
			ShowError()
		End If

		lPercent = lPercent + (10 * lPercentPer1)
		gclsPdf.RaiseEventProgress("設計書ファイルを読込中...", vbNullString, lPercent)

		lCon = CalcZokuseiValue(lObjIdPages, "/Count", 0)
		If IsNothing(lCon) Then
			ShowError()
		End If
		lPageCount = lCon
		EraseArrays(lCon)

		lPercent = lPercent + (10 * lPercentPer1)
		gclsPdf.RaiseEventProgress("設計書ファイルを読込中...", vbNullString, lPercent)

		lCon = CalcZokuseiValue(lObjIdPages, "/Kids", 0)
		' Page references from /Kids are copied into gvPages starting at index 1, then converted
		' to object IDs; the page loop later reads indexes 1 to UBound - 1.
		ArraysToArray(lCon, gvPages, 1)
		EraseArrays(lCon)

		lPercent = lPercent + (20 * lPercentPer1)
		gclsPdf.RaiseEventProgress("設計書ファイルを読込中...", vbNullString, lPercent)

		For j = 1 To UBound(gvPages) - 1
			gvPages(j) = RtoID(gvPages(j))
		Next

		lPercent = lPercent + (20 * lPercentPer1)
		gclsPdf.RaiseEventProgress("設計書ファイルを読込中...", vbNullString, lPercent)

	End Function

	''' <summary>
	''' Collects object ID and offset pairs starting at the first xref section. It then follows each
	''' trailer's /Prev offset to older sections until a trailer has no /Prev, a "startxref" line is
	''' reached, or the lines run out. Because GetXrefListFromPos keeps the first entry seen for an
	''' ID, entries from later sections win over those reached through /Prev.
	''' </summary>
	Private Sub GetXrefList(
				  bPdfFile() As Byte,
	   ByRef lXrefList(,) As Integer
  )

		Dim lStartPosB As Integer
		Dim lEndPosB As Integer
		Dim tTrailer As GTypeObj
		Dim s As String

		tTrailer = New GTypeObj

		ReDim lXrefList(1, 0)

		lStartPosB = GetFirstXrefPosB(bPdfFile)

		If lStartPosB >= 0 Then
			GetXrefListFromPos(bPdfFile, lXrefList, lStartPosB, lEndPosB)
			lStartPosB = lEndPosB

			s = ""

			Do
				lStartPosB = GetPosNextLineB(bPdfFile, lStartPosB)
				s = Trim$(PosToLineB(bPdfFile, lStartPosB))

				If lStartPosB < 0 Then Exit Do
				If s = "startxref" Then Exit Do

				If s Like "trailer*" Then
					tTrailer.StartPosB = lStartPosB
					tTrailer.Dic = GetDic(bPdfFile, tTrailer.StartPosB, tTrailer.DicBinary)
					Dim lDicArray() As String
					Dim i As Integer
					Dim sPrevPos As Integer
					sPrevPos = 0

					' The binary dictionary is split when it decodes to a non-empty string;
					' otherwise the text form of the dictionary is used.
					If System.Text.Encoding.Unicode.GetString(tTrailer.DicBinary).Length > 0 Then
						lDicArray = GetDicSplitBinary(tTrailer.DicBinary)
					Else
						lDicArray = GetDicSplit(tTrailer.Dic)
					End If
					For i = 0 To lDicArray.Length - 1 - 1
						If lDicArray(i) = "/Prev" Then
							If IsNumeric(lDicArray(i + 1)) Then
								sPrevPos = CInt(lDicArray(i + 1))
							End If
							Exit For
						End If
					Next
					lDicArray = Nothing

					' A missing or non-numeric /Prev leaves 0, which ends the chain.
					If sPrevPos = 0 Then
						'Prevが無い場合は即、処理を抜ける。
						Exit Do
					End If

					'正常にPrevポイントが取れた場合
					lStartPosB = sPrevPos
					GetXrefListFromPos(bPdfFile, lXrefList, lStartPosB, lEndPosB)
					lStartPosB = lEndPosB
				End If
			Loop

		End If

	End Sub

	''' <summary>
	''' Parses one classic xref section: a "start count" line followed by count lines of "offset
	''' generation n|f". Subsection "1 3" yields IDs 1, 2 and 3. If the line at the position is not
	''' "xref" but reads as an object header, the whole file is scanned instead. lXrefEndPosB
	''' returns the last line position read.
	''' </summary>
	Private Sub GetXrefListFromPos(
	   ByRef bPdfFile() As Byte,
	   ByRef lXrefList(,) As Integer,
	   ByRef lXrefStartPosB As Integer,
	   ByRef lXrefEndPosB As Integer
  )

		Dim lPosB As Integer
		Dim s As String
		Dim sLines() As String
		Dim lLoopCount As Integer
		Dim lStartObjID As Integer
		Dim lForIndex As Integer
		Dim lTmp As Integer
		Dim lIndex As Integer

		lPosB = lXrefStartPosB

		If lPosB < 0 Then
			Exit Sub
		ElseIf lPosB > bPdfFile.Length - 1 Then
			Exit Sub
		End If

		s = Trim$(PosToLineB(bPdfFile, lPosB))

		' An xref stream starts with an object header rather than the keyword, so the byte scan in
		' GetXrefListFromPdfStream rebuilds the list from scratch.
		If s <> "xref" Then
			If CheckObjectID(s, 1) > 0 Then
				GetXrefListFromPdfStream(bPdfFile, lXrefList)
			End If
			Exit Sub
		End If

		lPosB = GetPosNextLineB(bPdfFile, lPosB)

		Do While lPosB >= -1
			s = Trim$(PosToLineB(bPdfFile, lPosB))
			sLines = Split(s, " ")
			If UBound(sLines) <> 1 Then
				Exit Sub
			End If
			' A header line with two fields that are not both numeric keeps the previous
			' subsection's start and count.
			If IsNumeric(sLines(0)) And IsNumeric(sLines(1)) Then
				lStartObjID = CInt(sLines(0))
				lLoopCount = CInt(sLines(1))
			End If
			For lForIndex = 0 To lLoopCount - 1
				lPosB = GetPosNextLineB(bPdfFile, lPosB)
				If lPosB < 0 Then
					Exit For
				End If
				s = Trim$(PosToLineB(bPdfFile, lPosB))
				sLines = Split(s, " ")
				If UBound(sLines) <> 2 Then
					Exit For
				End If
				If Not IsNumeric(sLines(0)) Then
					Exit For
				ElseIf Not IsNumeric(sLines(1)) Then
					Exit For
				ElseIf sLines(2) <> "n" And sLines(2) <> "f" Then
					Exit For
				End If
				lTmp = lStartObjID + lForIndex
				' ID 0 is never stored, and a malformed entry line ends the subsection.
				If lTmp > 0 Then
					For lIndex = 0 To UBound(lXrefList, 2)
						If lXrefList(0, lIndex) = lTmp Then
							Exit For
						End If
					Next
					' The list keeps a spare last column: a new ID is written into it and a fresh
					' spare is appended. Free entries, and in-use entries with generation 65535 or
					' more, get offset -1.
					If lIndex > UBound(lXrefList, 2) Then
						lIndex = UBound(lXrefList, 2)
						lXrefList(0, lIndex) = lStartObjID + lForIndex
						lXrefList(1, lIndex) = -1
						ReDim Preserve lXrefList(1, lIndex + 1)
						If sLines(2) = "n" Then
							If CInt(sLines(1)) < 65535 Then
								lXrefList(1, lIndex) = CInt(sLines(0))
							End If
						End If
					End If
				End If
			Next
			' Stops when the next line starts with "trailer"; otherwise parsing continues with the
			' next subsection header.
			lTmp = GetPosNextLineB(bPdfFile, lPosB)
			If lTmp >= -1 Then
				s = Trim$(PosToLineB(bPdfFile, lTmp).ToString)
				If s Like "trailer*" Then
					Exit Do
				End If
			End If
			lPosB = lTmp
		Loop

		sLines = Nothing
		lXrefEndPosB = lPosB

	End Sub

	Private Sub GetXrefListFromStreamData(
									 ByRef bPdfFile() As Byte,
									 ByRef lXrefList() As Integer,
									 ByVal lPosB As Integer
  )

		'ADD 20170904 restore function by PDF Decrypt after 2010/03/01 -----------------------S
		Dim bSrc() As Byte = Nothing
		'ADD 20170904 restore function by PDF Decrypt after 2010/03/01 -----------------------E
		Dim i, j As Integer

		Dim lPW(4) As Integer
		Dim lMulti(4) As Integer
		Dim lVal(,) As Integer
		Dim k As Integer

		ReDim gtObj(0)
		gtObj(0) = New GTypeObj
		gtObj(0).Init()
		gtObj(0).StartPosB = lPosB

		If gbOutputStream Then
			gnOutputStreamFileNumber = FreeFile()
			FileOpen(gnOutputStreamFileNumber, My.Application.Info.DirectoryPath & "\StreamDictinoary.txt", OpenMode.Binary)
		End If

		GetStream(0, bSrc)

		lPW(0) = 0
		lPW(1) = 1
		lPW(2) = 2
		lPW(3) = 2
		lPW(4) = 3

		lMulti(0) = 1
		lMulti(1) = 1
		lMulti(2) = 256 '  65536
		lMulti(3) = 1
		lMulti(4) = 1

		ReDim lVal(lPW.Length - 1 - 1, 0)

		k = 1
		j = 0

		For i = 0 To UBound(bSrc)

			lVal(lPW(j), k - 1) = lVal(lPW(j), k - 1) + (bSrc(i) * lMulti(j))
			j = j + 1

			If j > UBound(lPW) Then
				j = 0
				k = k + 1
				ReDim Preserve lVal(lPW.Length - 1 - 1, k - 1)
			End If

		Next i

		If gbOutputStream Then
			FileClose(gnOutputStreamFileNumber)
		End If

		lPosB = CalcZokuseiValue(0, "/Prev", 0)

		Do While lPosB > 0

			ReDim gtObj(0)
			gtObj(0) = New GTypeObj
			gtObj(0).Init()
			gtObj(0).StartPosB = lPosB

			If gbOutputStream Then
				gnOutputStreamFileNumber = FreeFile()
				FileOpen(gnOutputStreamFileNumber, My.Application.Info.DirectoryPath & "\Stream2.txt", OpenMode.Binary)
			End If

			GetStream(0, bSrc)

			ReDim lPW(5)
			lPW(0) = 0
			lPW(1) = 1
			lPW(2) = 2
			lPW(3) = 2
			lPW(4) = 2
			lPW(5) = 3

			ReDim lMulti(5)
			lMulti(0) = 1
			lMulti(1) = 1
			lMulti(2) = 65536
			lMulti(3) = 256
			lMulti(4) = 1
			lMulti(5) = 1

			ReDim lVal(3, 0)

			k = 1
			j = 0

			For i = 0 To UBound(bSrc)

				lVal(lPW(j), k - 1) = lVal(lPW(j), k - 1) + (bSrc(i) * lMulti(j))
				j = j + 1

				If j > UBound(lPW) Then
					j = 0
					k = k + 1
					ReDim Preserve lVal(3, k - 1)
				End If

			Next i

			If gbOutputStream Then
				FileClose(gnOutputStreamFileNumber)
			End If

			lPosB = CalcZokuseiValue(0, "/Prev", 0)

		Loop

	End Sub

	''' <summary>
	''' Fallback that finds objects by scanning the raw bytes for "obj". For each hit, it tries
	''' windows starting 9 down to 4 bytes before the "o" and ending at the "j". The first window
	''' CheckObjectID accepts gives the ID (the text before its first space) and the offset where
	''' that window starts.
	''' </summary>
	Private Sub GetXrefListFromPdfStream(
											  ByRef bPdfFile() As Byte,
												ByRef lXrefList(,) As Integer
  )

		ReDim lXrefList(1, 0)

		Dim iPos As Integer
		Dim iSearchCount As Integer
		Dim sTmp As String
		Dim p As Integer
		Dim lIndex As Integer = 0
		Dim bVal As Byte = Asc("o")

		For iPos = 0 To bPdfFile.Length - 1 - 2
			iPos = Array.IndexOf(bPdfFile, bVal, iPos)
			If iPos = -1 Then Exit For
			If bPdfFile(iPos + 1) <> Asc("b") Then Continue For
			If bPdfFile(iPos + 2) <> Asc("j") Then Continue For
			iSearchCount = 9
			Do
				sTmp = ""
				For p = iPos - iSearchCount To iPos + 2
					sTmp = sTmp & Chr(bPdfFile(p))
				Next
				If CheckObjectID(sTmp, 1) <> 0 Then
					lIndex = lIndex + 1
					ReDim Preserve lXrefList(1, lIndex - 1)
					lXrefList(0, lIndex - 1) = Left(sTmp, InStr(sTmp, " ") - 1)
					lXrefList(1, lIndex - 1) = iPos - iSearchCount
					Exit Do
				End If
				iSearchCount = iSearchCount - 1
			Loop While iSearchCount >= 4
		Next

	End Sub

	''' <summary>
	''' Returns False at once when the file contains no "/ObjStm". Otherwise each object packed in
	''' an object stream is appended to the end of bPdfFile as "&lt;id&gt; 0 obj" + body + "endobj",
	''' with a new xref entry pointing at it. Later lookups then treat packed objects like ordinary
	''' ones.
	''' </summary>
	Private Function ExpandObjStream(ByRef bPdfFile() As Byte, ByRef lXrefList(,) As Integer) As Boolean

		If InStrB(bPdfFile, "/ObjStm") = 0 Then
			Return False
		End If

		If gbOutputStream Then
			gnOutputStreamFileNumber = FreeFile()
			FileOpen(gnOutputStreamFileNumber, My.Application.Info.DirectoryPath & "\StreamObjStm.txt", OpenMode.Output)
			PrintLine(gnOutputStreamFileNumber, vbCrLf & " ObjStm -------------------------" & vbCrLf & vbCrLf)
		End If

		Dim bSrc() As Byte				 'このバッファにオブジェクトストリームを読む。
		Dim i As Integer
		Dim j As Integer
		Dim jj As Integer
		Dim s As String

		Dim k As Integer
		Dim objCon As Object
		Dim lN As Integer
		Dim lFirst As Integer
		Dim arrObjData() As String
		Dim sObjId As String
		Dim lObjStart As Integer
		Dim x As Integer
		Dim y As Integer
		Dim lObjLast As Integer

		' A scratch slot after the last object is reused to read each xref entry's dictionary
		' without touching real slots; it is removed at the end.
		lObjLast = gtObj.Length - 1
		'PDF 1.5 XrefStream
		ReDim Preserve gtObj(lObjLast + 1)
		gtObj(lObjLast + 1) = New GTypeObj
		gtObj(lObjLast + 1).Init()

		Dim bHasObjStream As Boolean = False

		i = 0
		Do While i <= lXrefList.GetUpperBound(1)

			gtObj(lObjLast + 1).Compile = False
			gtObj(lObjLast + 1).Dic = ""
			gtObj(lObjLast + 1).DicBinary = New Byte() {0}
			gtObj(lObjLast + 1).StartPosB = lXrefList(1, i)
			gtObj(lObjLast + 1).StreamLenB = 0
			gtObj(lObjLast + 1).Zokusei = Nothing

			objCon = CalcZokuseiValue(lObjLast + 1, "/Type", 0)

			If Not IsNothing(objCon) Then
				If Not IsArray(objCon) Then
					If objCon = "/ObjStm" Then

						bHasObjStream = True

						' /N is the number of packed objects and /First the byte offset of the
						' first body within the decoded stream.
						lN = CalcZokuseiValue(lObjLast + 1, "/N", 0)
						lFirst = CalcZokuseiValue(lObjLast + 1, "/First", 0)

						bSrc = Nothing
						GetStream(lXrefList(0, i), bSrc)
						s = LeftB(bSrc, lFirst - 1)
						If Len(Trim$(s)) > 1 Then
							arrObjData = Split(s, " ")
							k = lFirst
							' The header before /First holds "id offset" pairs. With /First 20 and
							' header "5 0 6 30", object 5 spans bytes 20..49 (20 + 30 - 1) and
							' object 6 runs from 50 to the end of the stream.
							For j = 0 To lN - 1
								If j * 2 > UBound(arrObjData) Then Exit For
								sObjId = arrObjData(j * 2)
								If Not IsNumeric(sObjId) Then
									lObjStart = -999999
								ElseIf j < lN - 1 Then
									If (j + 1) * 2 + 1 > UBound(arrObjData) Then Exit For
									lObjStart = CInt(lFirst + CDbl(arrObjData((j + 1) * 2 + 1)) - 1)
								Else
									lObjStart = UBound(bSrc)
								End If
								If lObjStart <> -999999 Then
									' Stops at an offset that goes backwards or past the stream
									' end, keeping the copy inside bSrc.
									If lObjStart < k OrElse lObjStart > UBound(bSrc) Then Exit For
									x = bPdfFile.Length - 1 + 1
									' The new size fits exactly: ID digits, 6 bytes " 0 obj",
									' lObjStart - k + 1 body bytes and 6 bytes "endobj".
									ReDim Preserve bPdfFile(bPdfFile.Length - 1 _
																  + Len(sObjId) + Len(" 0 obj") + lObjStart - k + Len("endobj") + 1)
									For y = 0 To Len(sObjId) - 1
										bPdfFile(x + y) = Asc(Mid$(sObjId, y + 1, 1))
									Next
									bPdfFile(x + y + 0) = &H20 ': " "
									bPdfFile(x + y + 1) = &H30 ': "0"
									bPdfFile(x + y + 2) = &H20 ': " "
									bPdfFile(x + y + 3) = &H6F ': "o"
									bPdfFile(x + y + 4) = &H62 ': "b"
									bPdfFile(x + y + 5) = &H6A ': "j"
									y = x + y + 6
									For jj = 0 To lObjStart - k
										bPdfFile(y + jj) = bSrc(k + jj)
									Next
									bPdfFile(y + jj + 0) = &H65 ': "e"
									bPdfFile(y + jj + 1) = &H6E ': "n"
									bPdfFile(y + jj + 2) = &H64 ': "d"
									bPdfFile(y + jj + 3) = &H6F ': "o"
									bPdfFile(y + jj + 4) = &H62 ': "b"
									bPdfFile(y + jj + 5) = &H6A ': "j"
									' The appended entry stores the offset where its ID digits
									' start; the loop condition re-reads the upper bound, so
									' appended entries are visited too.
									ReDim Preserve lXrefList(1, UBound(lXrefList, 2) + 1)
									lXrefList(0, UBound(lXrefList, 2)) = CInt(sObjId)
									lXrefList(1, UBound(lXrefList, 2)) = x
									If gbOutputStream Then
										PrintLine(gnOutputStreamFileNumber, vbCrLf & sObjId & " 0 obj -------------------------" & vbCrLf & vbCrLf)

										Dim sTmp() As Byte
										ReDim sTmp(lObjStart - k)
										For y = 0 To lObjStart - k
											sTmp(y) = bSrc(k + y)
										Next
										PrintLine(gnOutputStreamFileNumber, System.Text.Encoding.GetEncoding(932).GetString(sTmp))
									End If
									' The next object's body starts right after this one.
									k = lObjStart + 1
								End If
							Next
						End If
					End If
				End If
			End If
			i = i + 1
		Loop

		' Restores the original length and re-initializes the last original slot.
		ReDim Preserve gtObj(lObjLast)
		gtObj(lObjLast) = New GTypeObj
		gtObj(lObjLast).Init()

		ExpandObjStream = bHasObjStream

		If gbOutputStream Then
			FileClose(gnOutputStreamFileNumber)
		End If

	End Function

	''' <summary>
	''' Turns the xref pairs into tObj indexed directly by object ID, sized to the largest valid ID
	''' plus one spare. IDs that are negative or larger than the file's byte count are ignored. Each
	''' listed ID is marked Exist with its offset, including entries whose offset is -1.
	''' </summary>
	Private Sub XrefListToObjList(
					bPdfFile() As Byte,
	   ByRef lXref(,) As Integer,
	   ByRef tObj() As GTypeObj
  )

		Dim i As Integer
		Dim lID As Integer
		Dim lIDMin As Integer
		Dim lIDMax As Integer

		lIDMin = lXref(0, 0)
		lIDMax = lXref(0, 0)
		If lIDMax < 0 OrElse lIDMax > bPdfFile.Length Then
			lIDMax = 0
		End If

		' The spare last column of the list is left out when finding the largest ID.
		For i = 0 To UBound(lXref, 2) - 1
			If lXref(0, i) < 0 OrElse lXref(0, i) > bPdfFile.Length Then
				Continue For
			End If
			If lIDMin > lXref(0, i) Then
				lIDMin = lXref(0, i)
			End If
			If lIDMax < lXref(0, i) Then
				lIDMax = lXref(0, i)
			End If
		Next i

		ReDim tObj(lIDMax + 1)

		For i = 0 To lXref.GetUpperBound(1)
			lID = lXref(0, i)
			If lID < 0 OrElse lID > UBound(tObj) Then
				Continue For
			End If
			tObj(lID).Exist = True
			tObj(lID).StartPosB = lXref(1, i)
		Next

	End Sub

	''' <summary>
	''' Searches from the first xref position for a "trailer" line and stores its dictionary in
	''' tObj(lTrailerID). When no trailer exists, the first object containing "/Type/XRef" or "/Type
	''' /XRef" is used. Its ID, read up to the next space, replaces lTrailerID, so the caller reads
	''' trailer keys from that object.
	''' </summary>
	Private Sub GetFirstTrailer(
				  bPdfFile() As Byte,
	   ByRef tObj() As GTypeObj,
	   ByRef lTrailerID As Integer
  )

		On Error Resume Next

		Dim lPosB As Integer
		Dim sLine As String
		Dim s As String
		Dim bExistTrailer As Boolean

		lPosB = GetFirstXrefPosB(bPdfFile)

		If lPosB < 0 Then
			Exit Sub
		End If

		s = ""

		Do
			lPosB = GetPosNextLineB(bPdfFile, lPosB)
			sLine = PosToLineB(bPdfFile, lPosB)
			s = Trim$(sLine.ToString)
			If lPosB < 0 Then Exit Do
			If s = "startxref" Then Exit Do

			If s Like "trailer*" Then
				bExistTrailer = True
				tObj(lTrailerID).StartPosB = lPosB
				tObj(lTrailerID).Dic = GetDic(bPdfFile, tObj(lTrailerID).StartPosB, tObj(lTrailerID).DicBinary)
				Exit Do
			End If

		Loop

		If bExistTrailer = False Then
			lPosB = InStrB(bPdfFile, "/Type/XRef")
			If lPosB > 0 Then
				lPosB = GetPosCurrentObj(bPdfFile, lPosB)
				lTrailerID = MidB(bPdfFile, lPosB, InStrB(lPosB + 1, bPdfFile, " ") - lPosB)
			Else
				lPosB = InStrB(bPdfFile, "/Type /XRef")
				If lPosB > 0 Then
					lPosB = GetPosCurrentObj(bPdfFile, lPosB)
					lTrailerID = MidB(bPdfFile, lPosB, InStrB(lPosB + 1, bPdfFile, " ") - lPosB)
				End If
			End If
		End If

		If Err.Number <> 0 Then
			Err.Clear()
		End If

	End Sub

	'----------------------------------------------------------------------------------------
	'	MODULE    : LoadPdfDefInitValue
	'
	'	DESCRIPTION  : 定義ファイルから初期値を読み込む.
	'
	'	PARAMETERS   :
	'   sDefFileName as string  [I  ] 定義ファイル
	'----------------------------------------------------------------------------------------
	Private Sub LoadPdfDefInitValue(sDefFileName As String)

		On Error Resume Next

		' Defaults are reset on every call, even when the definition file is missing;
		' DONTGETLINELENGTH defaults to 25, the square of 5.
		gbInitValueGetLine = False
		gcInitValueLineYUp = 0
		gcInitValueLineXLeft = 0
		gbInitValueDeleteTjTrimNull = False
		gbInitValueDeleteTjSamePoint = False
		gsInitValueDeleteTjWord = ""
		gbInitValueDeleteTjNullChar = False
		gbInitValueDeleteTjCrLf = False
		gbInitValueCheckMultiDoc = False
		glInitValueRoundTjY = -1
		glInitValueRotate = 0
		gbInitValuePreCheckRangeBody = False
		gbInitValueCheckRangePaintWhite = False
		gwInitValueHorizontalLineXLonger = 0.5
		gcInitValueIntensiveRoundY = 0
		gbInitValueAskAnalyzePage = False
		gbInitValueCmapDontAdd = False
		gbInitValueNotDeleteCrAfterSpace = False
		gbInitValueAnalyzeAsGrid = False
		gbInitValueAnalyzeAsGridNotTrim = False
		gbInitValueAnalyzeAsGridCheckHrzX = False
		gwInitValueDontGetLineLength = 25
		gcInitValueAnalyzeRowHLineSpanY = 2
		ReDim gsInitValueFiles(0)
		ReDim gsGaijiConvert(1, 0)

		If System.IO.File.Exists(sDefFileName) = False Then
			Exit Sub
		End If

		Dim lPdfFileNumber As Integer
		lPdfFileNumber = FreeFile()
		FileOpen(lPdfFileNumber, sDefFileName, OpenMode.Input)

		Dim sRecord As String

		Dim tmp_ As String()
		Dim word As String()
		Dim i As Integer
		Dim tmp2_ As String()
		Dim iWork As Integer

		' Blank lines are skipped and reading ends at the first line not starting with ";". Fields
		' are tab-separated and the first field selects the record type, case-insensitively.
		Do Until EOF(lPdfFileNumber)

			'''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
			'レコードチェック(1レコード取得)
			'''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
			sRecord = LineInput(lPdfFileNumber)
			If Len(sRecord) <= 0 Then
				Continue Do
			End If

			'''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
			'１文字目が;以外の時は終了
			'''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
			If Not Left$(sRecord, 1) = ";" Then
				Exit Do
			End If

			tmp_ = Split(sRecord, vbTab)
			Select Case UCase(tmp_(0))
				Case ";INITVALUE"
					'PDFデータまでの経路を解析
					'2016-07-22 add modulename -----  +++++

					For i = 1 To UBound(tmp_)
						word = Split(tmp_(i), "=")
						' Padding to two elements lets bare flags such as GETLINE run through the
						' same code as key=value entries; unknown keys are ignored.
						ReDim Preserve word(1)
						Select Case UCase(word(0))
							Case "GETLINE"
								gbInitValueGetLine = True
							Case "LINEYUP"
								gcInitValueLineYUp = ThatsNullNum(word(1), 0)
							Case "LINEXLEFT"
								gcInitValueLineXLeft = ThatsNullNum(word(1), 0)
							Case "DELETETJTRIMNULL"
								gbInitValueDeleteTjTrimNull = True
							Case "DELETETJSAMEPOINT"
								gbInitValueDeleteTjSamePoint = True
							Case "DELETETJWORD"
								gsInitValueDeleteTjWord = word(1)
							Case "DELETETJNULLCHAR"
								gbInitValueDeleteTjNullChar = True
							Case "DELETETJCRLF"
								gbInitValueDeleteTjCrLf = True
							Case "ROUNDTJY"
								glInitValueRoundTjY = ThatsNullNum(word(1), 0)
							' Colon-separated patterns, e.g. "rep<no>_a.pdf:rep<no>_b.pdf", later
							' expanded by GetFileNames.
							Case "FILES"
								tmp2_ = Split(word(1), ":")
								ReDim gsInitValueFiles(UBound(tmp2_))
								For iWork = 0 To UBound(tmp2_)
									gsInitValueFiles(iWork) = tmp2_(iWork)
								Next
							Case "CHECKMULTIDOC"
								gbInitValueCheckMultiDoc = True
							Case "ROTATE"
								glInitValueRotate = ThatsNullNum(word(1), 0)
							Case "PRECHECKRANGEBODY"
								gbInitValuePreCheckRangeBody = True
							Case "CHECKRANGEPAINTWHITE"
								gbInitValueCheckRangePaintWhite = True
							Case "HORIZONTALLINEXLONGER"
								gwInitValueHorizontalLineXLonger = ThatsNullNum(word(1), 0)
							Case "ASKANALYZEPAGE"
								gbInitValueAskAnalyzePage = True
							Case "INTENSIVEROUNDY"
								gcInitValueIntensiveRoundY = ThatsNullNum(word(1), 0)
							Case "ANALYZEASGRID"
								gbInitValueAnalyzeAsGrid = True
								' Grid analysis also turns on segment extraction.
								gbInitValueGetLine = True
								gbInitValueAnalyzeAsGridNotTrim = False
							Case "ANALYZEASGRIDNOTTRIM"
								gbInitValueAnalyzeAsGrid = True
								gbInitValueGetLine = True
								gbInitValueAnalyzeAsGridNotTrim = True
							Case "ANALYZEASGRIDCHECKHRZX"
								gbInitValueAnalyzeAsGridCheckHrzX = True
							Case "CMAPDONTADD"
								gbInitValueCmapDontAdd = True
							Case "NOTDELETECRAFTERSPACE"
								gbInitValueNotDeleteCrAfterSpace = True
							Case "DONTGETLINELENGTH"
								' Stored squared to match the squared-length test in
								' SetMdbStreamToMdbStreamTj: 5 becomes 25.
								gwInitValueDontGetLineLength = ThatsNullNum(word(1), 0) ^ 2
							Case "ANALYZEROWHLINESPANY"
								gcInitValueAnalyzeRowHLineSpanY = ThatsNullNum(word(1), 0)
							Case "CONVERTPACKAGENAME"
								' Takes everything after the first "=", so values may themselves
								' contain "=".
								gsConvertPackageName = tmp_(i).Substring(tmp_(i).IndexOf("=") + 1)
							Case "CONVERTSPECIALNAME"
								gsConvertSpecialName = tmp_(i).Substring(tmp_(i).IndexOf("=") + 1)
						End Select
					Next

				Case ";GAIJICONVERT"
					'外字の変換情報       2017.04.24
					For i = 1 To UBound(tmp_)
						word = Split(tmp_(i), "=")
						ReDim Preserve word(1)
						' Each pair is appended as a new column; column 0 stays as created by
						' ReDim.
						iWork = UBound(gsGaijiConvert, 2) + 1
						ReDim Preserve gsGaijiConvert(1, iWork)
						gsGaijiConvert(0, iWork) = word(0)
						gsGaijiConvert(1, iWork) = word(1)
					Next


			End Select

		Loop

		FileClose(lPdfFileNumber)

	End Sub

	''' <summary>
	''' Deletes text rows whose text is empty or whitespace only.
	''' </summary>
	Private Sub DeleteTjTrimNull()

		On Error Resume Next

		Dim rReturn As DataRow()

		rReturn = gdtTj.Select("Operator = 'Tj' Or Operator = 'TJ'", "")
		If Not (rReturn Is Nothing) AndAlso rReturn.Length > 0 Then
			Dim i As Integer
			For i = 0 To rReturn.Length - 1
				If ThatsNull(rReturn(i).Item("Text")).Trim.Length = 0 Then
					rReturn(i).Delete()
				End If
			Next
		End If

	End Sub

	'----------------------------------------------------------------------------------------
	'	MODULE    : DeleteTjSamePoint
	'
	'	DESCRIPTION  :ＤＢのTjから重なっている文字を削除.
	'----------------------------------------------------------------------------------------
	Private Sub DeleteTjSamePoint()

		On Error Resume Next

		Dim i As Integer
		Dim rReturn As DataRow()
		Dim oldPageNo As Integer
		Dim oldX1 As Decimal
		Dim oldY1 As Decimal

		' Sorted so that, for each point, the row with the highest ObjOrder comes first. Later
		' rows with the same page, the same X1 rounded to 2 places and the same Y1 are deleted.
		' Two rows at (100, 50) with ObjOrder 105 and 203 keep only 203.
		rReturn = gdtTj.Select("Operator = 'Tj' Or Operator = 'TJ'", "PageNo DESC, X1 DESC, Y1 DESC, ObjOrder DESC")
		If Not (rReturn Is Nothing) AndAlso rReturn.Length > 0 Then
			For i = 0 To rReturn.Length - 1
				If oldPageNo = rReturn(i)("PageNo") And _
					  oldX1 = Math.Round(rReturn(i).Item("x1"), 2) And _
					  oldY1 = rReturn(i).Item("y1") Then
					rReturn(i).Delete()
				Else
					oldPageNo = rReturn(i)("PageNo")
					oldX1 = Math.Round(rReturn(i).Item("x1"), 2)
					oldY1 = rReturn(i).Item("y1")
				End If
			Next
		End If

	End Sub

	'----------------------------------------------------------------------------------------
	'	MODULE    : DeleteTjWord
	'
	'	DESCRIPTION  :ＤＢのTjから指定された文字の行を削除.
	'
	'	PARAMETERS   : sText as string 文字
	'----------------------------------------------------------------------------------------
	Private Sub DeleteTjWord(sText As String)

		Dim i As Integer
		Dim rReturn As DataRow()

		sText = ThatsNull(ThatsNull(sText))
		If sText.Length > 0 Then
			' Single quotes are doubled for the filter expression; the loop then deletes only rows
			' whose text equals sText exactly, whatever rows the filter returns.
			rReturn = gdtTj.Select("Operator = 'Tj' Or Operator = 'TJ' AND Text='" & Replace(sText, "'", "''") & "'", "")
			If Not (rReturn Is Nothing) AndAlso rReturn.Length > 0 Then
				For i = rReturn.Length - 1 To 0 Step -1
					If ThatsNull(rReturn(i).Item("Text")) = sText Then
						rReturn(i).Delete()
					End If
				Next
			End If
		End If

		If Err.Number <> 0 Then
			Err.Clear()
		End If

	End Sub

	'----------------------------------------------------------------------------------------
	'	MODULE    : DeleteTjNullChar
	'
	'	DESCRIPTION  :ＤＢのTjからnullを削除.
	'----------------------------------------------------------------------------------------
	Private Sub DeleteTjNullChar()

		On Error Resume Next

		Dim i As Integer
		Dim rReturn As DataRow()
		Dim w As String

		rReturn = gdtTj.Select("Operator = 'Tj' Or Operator = 'TJ'", "")
		If Not (rReturn Is Nothing) AndAlso rReturn.Length > 0 Then
			For i = 0 To rReturn.Length - 1
				w = ThatsNull(rReturn(i).Item("Text"))
				' NUL characters are removed and the row is deleted when nothing but whitespace
				' remains.
				If w.IndexOf(vbNullChar) > -1 Then
					w = w.Replace(vbNullChar, "")
					rReturn(i).Item("Text") = w
				End If
				If w.Trim().Length = 0 Then
					rReturn(i).Delete()
				End If
			Next
		End If

	End Sub

	'----------------------------------------------------------------------------------------
	'	MODULE    : DeleteTjCrLf
	'
	'	DESCRIPTION  :ＤＢのTjからCrlfを削除.
	'----------------------------------------------------------------------------------------
	Private Sub DeleteTjCrLf()

		On Error Resume Next

		Dim i As Integer
		Dim rReturn As DataRow()
		Dim w As String

		rReturn = gdtTj.Select("Operator = 'Tj' Or Operator = 'TJ'", "")
		If Not (rReturn Is Nothing) AndAlso rReturn.Length > 0 Then
			For i = 0 To rReturn.Length - 1
				w = ThatsNull(rReturn(i).Item("Text"))
				' CR and LF are removed separately; the row is deleted when nothing but whitespace
				' remains.
				If w.IndexOf(vbCr) > -1 Then
					w = w.Replace(vbCr, "")
					rReturn(i).Item("Text") = w
				End If
				If w.IndexOf(vbLf) > -1 Then
					w = w.Replace(vbLf, "")
					rReturn(i).Item("Text") = w
				End If
				If w.Trim().Length = 0 Then
					rReturn(i).Delete()
				End If
			Next
		End If

	End Sub

	''' <summary>
	''' Builds the list of files to load from the FILES patterns. The first pattern that matches the
	''' original name (lower-cased, each &lt;name&gt; treated as *) is found. The text each
	''' &lt;name&gt; covers in the original name is captured, and every pattern is resolved with
	''' those values through Directory.GetFiles. With patterns rep&lt;no&gt;_a.pdf and
	''' rep&lt;no&gt;_b.pdf and original rep12_a.pdf, "12" is captured and both rep12_a.pdf and
	''' rep12_b.pdf in the same folder are looked up.
	''' </summary>
	Private Sub GetFileNames(ByRef sInitValueFiles() As String, ByRef sPdfFileNames() As String, sOrginalFileName As String)

		On Error Resume Next

		Dim i, j, k As Integer
		Dim jj As Integer
		Dim jjj As Integer
		Dim j2, jj2 As Integer
		Dim b As Integer
		Dim m() As String
		Dim wk() As String
		Dim kk() As String
		Dim s1 As String = ""
		Dim sPath As String
		Dim spos As Integer
		Dim ispos As Integer
		Dim iFoundCount As Integer
		Dim bReplaced As Boolean

		sOrginalFileName = LCase(sOrginalFileName)
		sPath = Left$(sOrginalFileName, InStrRev(sOrginalFileName, "\"))
		sOrginalFileName = Mid$(sOrginalFileName, InStrRev(sOrginalFileName, "\") + 1)

		For i = 0 To UBound(sInitValueFiles)
			s1 = ""
			b = 0
			' Text inside angle brackets is skipped and each closing bracket becomes "*", so
			' "rep<no>_a.pdf" is matched as "rep*_a.pdf".
			For j = 1 To Len(sInitValueFiles(i))
				Select Case Mid$(sInitValueFiles(i), j, 1)
					Case "<"
						b = 1
					Case ">"
						s1 = s1 & "*"
						b = 0
					Case Else
						If b = 0 Then
							s1 = s1 & Mid$(sInitValueFiles(i), j, 1)
						End If
				End Select
			Next
			If (sOrginalFileName Like LCase(s1)) Then
				Exit For
			End If
		Next

		' When no pattern matches, only the original file (folder plus lower-cased name) is
		' returned.
		If i > UBound(sInitValueFiles) Then
			ReDim sPdfFileNames(0)
			sPdfFileNames(0) = sPath & sOrginalFileName
		Else
			jjj = 0
			ReDim kk(0)
			s1 = ""
			' Splits the matched pattern into literal, "<name" and "*" tokens: "rep<no>_a.pdf"
			' gives "rep", "<no", "_a.pdf".
			For j = 1 To Len(sInitValueFiles(i))
				Select Case Mid$(sInitValueFiles(i), j, 1)
					Case "<"
						If Len(s1) > 0 Then
							jjj = jjj + 1
							ReDim Preserve kk(jjj - 1)
							kk(jjj - 1) = s1
							s1 = ""
						End If
					Case ">"
						If Len(s1) > 0 Then
							jjj = jjj + 1
							ReDim Preserve kk(jjj - 1)
							kk(jjj - 1) = "<" & s1
							s1 = ""
						End If
					Case "*"
						If Len(s1) > 0 Then
							jjj = jjj + 1
							ReDim Preserve kk(jjj - 1)
							kk(jjj - 1) = s1
						End If
						jjj = jjj + 1
						ReDim Preserve kk(jjj - 1)
						kk(jjj - 1) = "*"
						s1 = ""
					Case Else
						s1 = s1 & Mid$(sInitValueFiles(i), j, 1)
				End Select
			Next
			If Len(s1) > 0 Then
				jjj = jjj + 1
				ReDim Preserve kk(jjj - 1)
				kk(jjj - 1) = s1
			End If

			If jjj = 0 Then
				ReDim sPdfFileNames(0)
				sPdfFileNames(0) = sOrginalFileName
				Exit Sub
			End If

			' Walks the tokens over the original name: a literal advances spos by its length, and
			' a placeholder captures text up to where the next token is found, case-insensitively.
			' With "rep12_a.pdf", "<no>" captures "12".
			spos = 1
			k = 0
			ReDim m(0)
			ReDim wk(0)
			For jj = 0 To jjj - 1
				If Left$(kk(jj), 1) = "<" Then
					k = k + 1
					ReDim Preserve m(k - 1)
					ReDim Preserve wk(k - 1)
					m(k - 1) = kk(jj) & ">"
					If jj + 1 <= UBound(kk) Then
						ispos = InStr(spos, UCase(sOrginalFileName), UCase(kk(jj + 1)))
						If ispos - spos > 0 Then
							wk(k - 1) = Mid$(sOrginalFileName, spos, ispos - spos)
							spos = ispos
						ElseIf ispos - spos = 0 Then
							wk(k - 1) = ""
						Else
							' When the next token is not found after spos, the literal text "NG"
							' is substituted for that placeholder.
							wk(k - 1) = "NG"
						End If
					Else
						wk(k - 1) = Mid$(sOrginalFileName, spos)
					End If
				ElseIf kk(jj) = "*" Then
					If jj + 1 <= UBound(kk) Then
						spos = InStr(spos, UCase(sOrginalFileName), UCase(kk(jj + 1)))
					End If
				Else
					spos = spos + Len(kk(jj))
				End If
			Next

			iFoundCount = 0
			ReDim sPdfFileNames(0)
			bReplaced = False

			' Each pattern becomes a path with the captured values substituted, and may contain
			' wildcards.
			For jj = 0 To UBound(sInitValueFiles)
				iFoundCount = iFoundCount + 1
				ReDim Preserve sPdfFileNames(iFoundCount - 1)
				sPdfFileNames(iFoundCount - 1) = sPath & sInitValueFiles(jj)

				For j = 0 To k - 1
					sPdfFileNames(iFoundCount - 1) = _
					  Replace(sPdfFileNames(iFoundCount - 1), m(j), wk(j))
				Next

				'       get FilePath
				Dim FilePath As String = _
				  sPdfFileNames(iFoundCount - 1).Substring(0, sPdfFileNames(iFoundCount - 1).LastIndexOf("\"))
				'       get FileName
				Dim FileName As String = _
				  sPdfFileNames(iFoundCount - 1).Substring(sPdfFileNames(iFoundCount - 1).LastIndexOf("\") + 1)

				Dim ary As String()
				'       get Path
				ary = System.IO.Directory.GetFiles(FilePath, FileName)
				'       equals numbers
				If ary.Length > 0 Then
					'         set Return
					For j2 = 0 To iFoundCount - 2
						' The first file found replaces the entry unless an earlier entry already
						' names it; further matches are appended when not already listed.
						If sPdfFileNames(j2) = ary(0) Then
							Exit For
						End If
					Next j2
					If j2 > iFoundCount - 2 Then
						sPdfFileNames(iFoundCount - 1) = ary(0)
						bReplaced = True
					End If
					'   like "*"
					For jj2 = 1 To ary.Length - 1
						For j2 = 0 To iFoundCount - 2
							If sPdfFileNames(j2) = ary(jj2) Then
								Exit For
							End If
						Next j2
						If j2 > iFoundCount - 2 Then
							iFoundCount = iFoundCount + 1
							ReDim Preserve sPdfFileNames(iFoundCount - 1)
							sPdfFileNames(iFoundCount - 1) = ary(jj2)
						End If
					Next jj2
				Else
					' A pattern that finds no file leaves an empty name, which PdfToMdb skips.
					sPdfFileNames(iFoundCount - 1) = ""
				End If

			Next jj

			' If no file was found at all, the result is the bare lower-cased file name without
			' its folder.
			If Not bReplaced Then
				ReDim sPdfFileNames(0)
				sPdfFileNames(0) = sOrginalFileName
			Else
				' Later duplicates are blanked rather than removed, so the array length stays the
				' same.
				For jj = 0 To UBound(sPdfFileNames)
					For jj2 = jj + 1 To UBound(sPdfFileNames)
						If Len(sPdfFileNames(jj)) > 0 Then
							If sPdfFileNames(jj) = sPdfFileNames(jj2) Then
								sPdfFileNames(jj2) = ""
							End If
						End If
					Next jj2
				Next jj
			End If

		End If

	End Sub

	''' <summary>
	''' Reads the /Encrypt dictionary (Filter, Length, V, R, P, O, U) and the first /ID element,
	''' converting string values to hex. It then asks gclsDecrypt whether the file can be decrypted
	''' with empty password inputs. Only the /Standard filter with revision 2, 3 or 4 is passed on;
	''' any other returns False.
	''' </summary>
	Private Function CheckPossibleDecrypt(lObjIdTrailer As Integer) As Boolean
		'プロパティstrID、そしてdecryptlib型のtKeyをセット(復号キーセット)する。

		Dim lCon As Object
		Dim lEncrypt As Integer = 0
		Dim sFilter As String
		Dim lLength As Integer = 40
		Dim lV As Integer
		Dim lR As Integer
		Dim sO As String
		Dim sU As String
		Dim lP As Integer
		Dim sID As String = ""

		Dim sCF As String = ""
		Dim sStmF As String
		Dim sStrF As String
		Dim tmp As Long
		Dim sStdCF As String
		Dim CF_ As String = ""
		Dim lFlag As Integer

		Dim sAuthEvent As String
		Dim lLengthStdCF As Long


		CheckPossibleDecrypt = False

		lCon = CalcZokuseiValue(lObjIdTrailer, "/Encrypt", 0)
		If IsNothing(lCon) Then
			Exit Function
		End If

		lEncrypt = RtoID(lCon)

		sFilter = ThatsNull(CalcZokuseiValue(lEncrypt, "/Filter", 0))
		lLength = ThatsNullNum(CalcZokuseiValue(lEncrypt, "/Length", 0), 0)

		lV = ThatsNullNum(CalcZokuseiValue(lEncrypt, "/V", 0), 0)
		lR = ThatsNullNum(CalcZokuseiValue(lEncrypt, "/R", 0), 0)
		lP = ThatsNullNum(CalcZokuseiValue(lEncrypt, "/P", 0), 0)
		sO = ThatsNull(CalcZokuseiValue(lEncrypt, "/O", 0))

		' A literal string "(...)" is read as raw bytes to avoid text conversion, then
		' hex-encoded; a hex string only loses its brackets.
		If Left$(sO, 1) = "(" Then
			Dim b As Byte() = GetZokuseiValueBinary(gtObj, lEncrypt, "/O")
			sO = ArrayToHexWord(b)
		Else
			sO = ToHexWord(sO)
		End If

		sU = ThatsNull(CalcZokuseiValue(lEncrypt, "/U", 0))
		If Left$(sU, 1) = "(" Then
			Dim b As Byte() = GetZokuseiValueBinary(gtObj, lEncrypt, "/U")
			sU = ArrayToHexWord(b)
		Else
			sU = ToHexWord(sU)
		End If

		lCon = CalcZokuseiValue(lObjIdTrailer, "/ID", 0)
		If Not IsNothing(lCon) Then
			Dim s As String
			If IsArray(lCon) Then
				s = ThatsNull(lCon(0))
				sID = ToHexWord(s)
			Else
				s = ThatsNull(lCon)
				sID = ToHexWord(s)
			End If
		End If

		' For V 4 the crypt filter is reached through /CF, then /StdCF; its /CFM decides AES mode
		' for revision 4.
		If lV = 4 Then
			sCF = ThatsNull(CalcZokuseiValue(lEncrypt, "/CF", 0))
			sStmF = ThatsNull(CalcZokuseiValue(lEncrypt, "/StmF", 0))
			sStrF = ThatsNull(CalcZokuseiValue(lEncrypt, "/StrF", 0))

			tmp = RtoID(sCF)

			sStdCF = ThatsNull(CalcZokuseiValue(tmp, "/StdCF", 0))

			tmp = RtoID(sStdCF)

			sAuthEvent = ThatsNull(CalcZokuseiValue(tmp, "/AuthEvent", 0))

			CF_ = ThatsNull(CalcZokuseiValue(tmp, "/CFM", 0))
			lLengthStdCF = ThatsNullNum(CalcZokuseiValue(tmp, "/Length", 0), 0)

		End If

		lFlag = 0
		If LCase(sFilter) = "/standard" Then
			If lR = 2 Or lR = 3 Then
				lFlag = 1
			ElseIf lR = 4 Then
				gbDecryptAesMode = (CF_ = "/AESV2")
				lFlag = 1
			End If
		End If

		If lFlag = 1 Then
			'   Set Into Local Variable New Object For Decrypt
			gclsDecrypt.OwnerPassInput = ""
			gclsDecrypt.OwnerPassCrypted = sO
			gclsDecrypt.UserPassInput = ""
			gclsDecrypt.UserPassCrypted = sU
			gclsDecrypt.Permission = lP
			gclsDecrypt.Revision = lR
			gclsDecrypt.KeyLength = lLength
			gclsDecrypt.FileID = sID
			CheckPossibleDecrypt = gclsDecrypt.IsPossibleDecrypt()
		Else
			CheckPossibleDecrypt = False
		End If

	End Function

	''' <summary>
	''' Returns the hex digits of a PDF string value: "&lt;0A1B&gt;" gives "0A1B" and "(AB)" gives
	''' "4142". Any other first character, or an empty string, gives "".
	''' </summary>
	Private Function ToHexWord(ByRef s As String) As String

		Dim i As Integer
		Dim rc As String
		Dim c1 As String

		rc = ""

		If Len(s) > 0 Then
			c1 = Left$(s, 1)

			Select Case c1
				Case "<"
					rc = Mid$(s, 2, Len(s) - 2)
				Case "("
					For i = 2 To Len(s) - 1
						rc = rc & Right$("00" & Hex(Asc(Mid$(s, i, 1))), 2)
					Next
			End Select
		End If

		ToHexWord = rc

	End Function

	''' <summary>
	''' Two upper-case hex digits per byte: {&amp;H0A, &amp;HFF} gives "0AFF".
	''' </summary>
	Private Function ArrayToHexWord(ByRef byteArray() As Byte) As String

		Dim i As Integer
		Dim rc As String

		rc = ""

		For i = 0 To UBound(byteArray)
			rc = rc & Right$("00" & Hex(byteArray(i)), 2)
		Next

		ArrayToHexWord = rc

	End Function

	''' <summary>
	''' On one page, handles F rows whose Tfs equals 16777215 and whose text holds the full path
	''' (three or more segments), starting from the highest ObjOrder. Each path is rebuilt as a
	''' closed polygon. Tj/TJ rows drawn before it (lower ObjOrder) whose point (X1 + 2, Y1 + 2)
	''' lies in the bounding box and inside the polygon are deleted.
	''' </summary>
	Private Sub CheckRangePaintWhite(lPageNo As Integer)

		On Error Resume Next

		Dim rReturn As DataRow()
		Dim i As Integer
		Dim j As Integer
		Dim s() As String
		Dim ss() As String
		Dim xx1, yy1, xmin, ymin, xmax, ymax As Double
		Dim tLine() As TypeLinePoints
		Dim cnt As Integer
		Dim xload, yload As Double
		Dim tjx2, tjy2 As Double

		rReturn = gdtTj.Select("PageNo=" & lPageNo & " AND Operator='F' AND Tfs=16777215", "ObjOrder DESC")
		If Not (rReturn Is Nothing) AndAlso rReturn.Length > 0 Then
			For i = 0 To rReturn.Length - 1
				s = Split(ThatsNull(rReturn(i)("text")), ";")
				If UBound(s) >= 2 Then
					ReDim tLine(0)
					cnt = 1
					ss = Split(s(0), ",")
					tLine(cnt - 1).x1 = ThatsNullNum(ss(0), 0)
					tLine(cnt - 1).y1 = ThatsNullNum(ss(1), 0)
					tLine(cnt - 1).x2 = ThatsNullNum(ss(2), 0)
					tLine(cnt - 1).y2 = ThatsNullNum(ss(3), 0)
					' The polygon starts at the first segment and then adds an edge to each later
					' segment's end point.
					xx1 = tLine(cnt - 1).x2
					yy1 = tLine(cnt - 1).y2

					xmin = xx1
					ymin = yy1
					xmax = xx1
					ymax = yy1

					If xmin < xload Then
						xmin = xload
					End If
					If ymin < yload Then
						ymin = yload
					End If
					If xmax > xload Then
						xmax = xload
					End If
					If ymax > yload Then
						ymax = yload
					End If

					' xmin ends up holding the largest X and xmax the smallest (likewise for Y),
					' which is why the box test below reads xmax <= x <= xmin.
					For j = 1 To UBound(s)
						ss = Split(s(j), ",")
						xload = ThatsNullNum(ss(2), 0)
						yload = ThatsNullNum(ss(3), 0)
						cnt = cnt + 1
						ReDim Preserve tLine(cnt - 1)
						tLine(cnt - 1).x1 = xx1
						tLine(cnt - 1).y1 = yy1
						tLine(cnt - 1).x2 = xload
						tLine(cnt - 1).y2 = yload
						xx1 = xload
						yy1 = yload

						If xmin < xx1 Then
							xmin = xx1
						End If
						If ymin < yy1 Then
							ymin = yy1
						End If
						If xmax > xx1 Then
							xmax = xx1
						End If
						If ymax > yy1 Then
							ymax = yy1
						End If

					Next
					' An edge back to the first segment's start closes the polygon when the last
					' point differs from it.
					If xx1 <> tLine(0).x1 Or yy1 <> tLine(0).y1 Then
						cnt = cnt + 1
						ReDim Preserve tLine(cnt - 1)
						tLine(cnt - 1).x1 = xx1
						tLine(cnt - 1).y1 = yy1
						tLine(cnt - 1).x2 = tLine(0).x1
						tLine(cnt - 1).y2 = tLine(0).y1
					End If

					Dim rtj As DataRow()
					rtj = gdtTj.Select("PageNo=" & lPageNo & " AND (Operator='Tj' OR Operator='TJ') AND ObjOrder<" & rReturn(i)("ObjOrder"), "ObjOrder DESC")
					Dim j1 As Integer
					If Not (rtj Is Nothing) AndAlso rtj.Length > 0 Then
						For j1 = 0 To rtj.Length - 1
							' The text point is offset by 2 in X and Y before testing.
							tjx2 = ThatsNullNum(rtj(j1)("x1"), 0) + 2
							tjy2 = ThatsNullNum(rtj(j1)("y1"), 0) + 2
							If xmax <= tjx2 And tjx2 <= xmin And ymax <= tjy2 And tjy2 <= ymin Then
								If IsInnerPoint(tLine, xmin, ymin, tjx2, tjy2) = True Then
									rtj(j1).Delete()
								End If
							End If
						Next
					End If
				End If

			Next

		End If

		If Err.Number <> 0 Then
			Err.Clear()
		End If

	End Sub

	''' <summary>
	''' Sorted by Y1, each text row lying above the previous row's Y, possibly already adjusted, by
	''' no more than INTENSIVEROUNDY is moved to that Y. With threshold 1, values 100, 100.6 and
	''' 101.4 become 100, 100 and 101.4, because 101.4 - 100 = 1.4.
	''' </summary>
	Private Sub CheckIntensiveRoundY(lPageNo As Long)

		Dim rReturn As DataRow()
		rReturn = gdtTj.Select("PageNo=" & lPageNo & " AND (Operator='Tj' OR Operator='TJ')", "Y1")
		If Not (rReturn Is Nothing) AndAlso rReturn.Length > 0 Then
			Dim y1_old As Decimal = ThatsNullNum(rReturn(0).Item("y1"), 0)
			Dim sabun As Decimal
			Dim i As Integer
			For i = 0 To rReturn.Length - 1
				sabun = ThatsNullNum(rReturn(i).Item("y1"), 0) - y1_old
				If sabun <> 0 And sabun <= gcInitValueIntensiveRoundY Then
					rReturn(i).Item("y1") = y1_old
				End If
				y1_old = ThatsNullNum(rReturn(i).Item("y1"), 0)
			Next
		End If

		If Err.Number <> 0 Then
			Err.Clear()
		End If

	End Sub

	''' <summary>
	''' Endpoints of one polygon edge or test ray.
	''' </summary>
	Private Structure TypeLinePoints
		Dim x1 As Double
		Dim y1 As Double
		Dim x2 As Double
		Dim y2 As Double
	End Structure

	''' <summary>
	''' Even-odd test: casts a segment from the point to (2 * wXMax, 2 * wYMax) and counts the
	''' polygon edges it crosses; an odd count means inside. Edges parallel to the ray are not
	''' counted.
	''' </summary>
	Private Function IsInnerPoint(ByRef tLine() As TypeLinePoints, wXMax As Double, wYMax As Double, cSrcX1 As Decimal, cSrcY1 As Decimal) As Boolean

		Dim i As Integer
		Dim targetcnt As Integer
		Dim t As TypeLinePoints
		Dim h As Boolean

		t.x1 = cSrcX1
		t.y1 = cSrcY1
		t.x2 = wXMax * 2
		t.y2 = wYMax * 2

		For i = 0 To UBound(tLine)
			h = FindCrossPoint(tLine(i), t)
			If h = True Then
				targetcnt = targetcnt + 1
			End If
		Next

		If targetcnt Mod 2 = 1 Then
			IsInnerPoint = True
		Else
			IsInnerPoint = False
		End If

	End Function

	''' <summary>
	''' Solves A + SA * AV = B + SB * BV; the segments meet when both parameters lie in 0..1,
	''' endpoints included. For A (0,0)-(2,0) and B (1,-1)-(1,1): D = -4, SA = 0.5, SB = 0.5, so
	''' they cross at (1,0). Parallel segments (D = 0) return False.
	''' </summary>
	Private Function FindCrossPoint(ByRef tLineA As TypeLinePoints, ByRef tLineB As TypeLinePoints) As Boolean

		Dim AX, AY, AVX, AVY As Double
		Dim BX, BY, BVX, BVY As Double

		AX = tLineA.x1
		AY = tLineA.y1
		AVX = tLineA.x2 - tLineA.x1
		AVY = tLineA.y2 - tLineA.y1
		BX = tLineB.x1
		BY = tLineB.y1
		BVX = tLineB.x2 - tLineB.x1
		BVY = tLineB.y2 - tLineB.y1

		Dim D, SA, SB As Double
		D = BVX * AVY - AVX * BVY

		If D = 0 Then
			Return False
		End If
		SA = (BVX * (BY - AY) - BVY * (BX - AX)) / D
		SB = (AVX * (BY - AY) - AVY * (BX - AX)) / D

		Return 0 <= SA And SA <= 1 And 0 <= SB And SB <= 1

	End Function

	''' <summary>
	''' Replaces the caller's variable with a new table whose schema is set by InitWorkDataSetTj.
	''' </summary>
	Public Sub InitDataTj(ByRef targetDt As DataTable)
		targetDt = New DataTable
		targetDt.Clear()
		ModuleDataBase.InitWorkDataSetTj(targetDt)
	End Sub

	''' <summary>
	''' Creates the working tables once, with the same guard PdfToMdb uses.
	''' </summary>
	Public Sub InitDataTable()
		If mbInitialized = False Then
			ModuleDataBase.InitWorkDataSet()
			mbInitialized = True
		End If
	End Sub

	''' <summary>
	''' Records, in order, every position InStrB returns for "trailer", "startxref" and "%%EOF".
	''' Each search resumes one byte after the last hit and stops when InStrB returns 0.
	''' </summary>
	Private Sub GetMainKeywordPos(bPdfFile() As Byte)

		Dim i As Integer

		gdicPosTrailer.Clear()
		i = InStrB(bPdfFile, "trailer")
		Do While i <> 0
			gdicPosTrailer.Add(i)
			i = InStrB(i + 1, bPdfFile, "trailer")
		Loop

		gdicPosStartXref.Clear()
		i = InStrB(bPdfFile, "startxref")
		Do While i <> 0
			gdicPosStartXref.Add(i)
			i = InStrB(i + 1, bPdfFile, "startxref")
		Loop

		gdicPosEOF.Clear()
		i = InStrB(bPdfFile, "%%EOF")
		Do While i <> 0
			gdicPosEOF.Add(i)
			i = InStrB(i + 1, bPdfFile, "%%EOF")
		Loop

	End Sub
End Class
