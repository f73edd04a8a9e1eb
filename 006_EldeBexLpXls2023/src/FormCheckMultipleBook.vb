' Lets the user choose which books of one document kind, and which sub-documents used inside them,
' to take in from the PdfStreamHead table, and returns the unticked ones as a text list.
' CheckMultipleBook reads the table in report, page and line order and splits it into books at
' delimiter, report and code-restart boundaries. It fills gridLower with a level-0 row per book
' and level-1 rows for its sub-documents, then moves the books whose UserData is "4" to gridHead.
' The dialog is shown modally unless the gbDebugMultiBookAutoSelect settings file sets the ticks
' and asks for auto-start; the check boxes are read back afterwards. The edit handlers keep book
' and child ticks in step and rerun CheckError, which paints duplicates red so cmdOK can warn
' before closing.
Option Strict Off
Option Explicit On

Imports C1.Win.C1FlexGrid
Imports System.IO

Friend Class FormCheckMultipleBook
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Copy of the name table passed to CheckMultipleBook. CheckError reads row 0 (document names)
	''' and row 1 ("prefix,suffix" label formats) by type number, so it must be set before
	''' CheckError first runs.
	''' </summary>
	Dim msDocumentName(,) As String


	''' <summary>
	''' Returns a comma-joined list of what was left unticked: ",4;page.line;page.line" ranges for
	''' gridHead books first, then "ReportId;UserCode;PageNo" for gridLower sub-documents. Column k
	''' of sDocumentName serves as both ReportId and UserCodeType k. The result is empty when
	''' gridHead ends with fewer than two data rows, because then no dialog is shown.
	''' </summary>
	Friend Function CheckMultipleBook(ByRef sDocumentName(,) As String) As String

		' Any failing statement is skipped and the next one runs, so a bad index or a null cell
		' leaves only that step undone instead of ending the call.
		On Error Resume Next
		Dim sSQL As String
		Dim i As Integer
		Dim j As Integer
		Dim iReportIDOld As Integer
		Dim iPageNo As Integer
		Dim iPageNoBegin As Integer = Nothing
		Dim iPageNoOld As Integer
		Dim iPageNoEnd As Integer = Nothing
		Dim iLineNoOld As Integer
		Dim iBodyDelimiterOld As Boolean
		Dim iUserCodeOld As Integer
		Dim iPageCount() As Integer
		Dim pUserCodeRowIndexEnd As Integer
		Dim pUserCodeIgnore As String = ""
		Dim sTemp As String = ""
		Dim sParts() As String
		Dim sLineNoBegin As String
		Dim bSetSubItem As Boolean
		Dim iLineNo As Integer
		' HEADTOP pages in the order met. Slot 0 is filled while it is still 0, and later pages go
		' to slots 1, 2 and so on through iCount.
		Dim ignorePageNo() As Integer = New Integer(1000) {}
		Dim iCount As Integer
		Dim iIgnoreIndex As Integer
		Dim cRange As CellRange
		Dim bAutoselect As Boolean


		_lbl_0.Text = "取り込む" & sDocumentName(0, 4) & "の選択："
		_lbl_1.Text = "上表で選択した" & sDocumentName(0, 4) & "で使用している下位書類の選択： (赤字がなければ、すべて選択しても正常に取り込めます。)"

		InitGrid()


		With gridLower
			' Repainting stays suspended until EndUpdate, after CheckError has run.
			.BeginUpdate()

			' Kept for CheckError, which runs from this method and again from the edit handlers.
			msDocumentName = sDocumentName.Clone

			' One book counter per document type, indexed by ReportId, giving each book its "Nつ目"
			' ordinal.
			ReDim iPageCount(UBound(sDocumentName, 2))

			' The boundary tests below rely on this ordering, so each report's pages and lines
			' arrive in sequence.
			sSQL = "SELECT * FROM PdfStreamHead WHERE PageNo>=0 ORDER BY ReportId,PageNo,ReportNo,LineNo;"
			Using dt = gclsDbWork.DataTable(sSQL)

                If (Not (dt Is Nothing)) AndAlso (dt.Rows.Count > 0) Then
                    ' iPageNoOld = -1 means no book is open yet, so the first boundary writes no
                    ' header. pUserCodeRowIndexEnd is the grid row where the open book's rows
                    ' begin.
                    iPageNoOld = -1 : iReportIDOld = 0 : pUserCodeRowIndexEnd = .Rows.Fixed : iUserCodeOld = -1 : iBodyDelimiterOld = False : iCount = 0 : iIgnoreIndex = 0

                    For i = 0 To dt.Rows.Count - 1
                        ' A HEADEND row seen on the previous pass makes this row start a new book.
                        ' The flag is then cleared so this row can set it again.
                        iPageNo = ThatsNullInt(dt.Rows(i).Item("PageNo")) : bSetSubItem = iBodyDelimiterOld : iBodyDelimiterOld = False

                        If ThatsNullInt(dt.Rows(i).Item("ReportId")) <> iReportIDOld Then
                            bSetSubItem = True
                        End If

                        Select Case ThatsNullNum(dt.Rows(i).Item("BodyDelimiter"))
                            ' A HEADTOP row starts a book at itself and records its page for the
                            ' over-1000 test below.
                            Case glBODYDELIMITER_HEADTOP
                                bSetSubItem = True
                                If ignorePageNo(0) = 0 Then
                                    ignorePageNo(0) = iPageNo
                                Else
                                    iCount = iCount + 1
                                    ignorePageNo(iCount) = iPageNo
                                End If
                            Case glBODYDELIMITER_HEADEND
                                iBodyDelimiterOld = True
                        End Select

                        ' Within a book, each code's first line has a rising UserCode, so a
                        ' smaller one means the numbering restarted. iUserCodeOld is -1 after each
                        ' book start, so a book's first code never triggers this.
                        If ThatsNullInt(dt.Rows(i).Item("LineNo")) = 0 And ThatsNullInt(dt.Rows(i).Item("UserCode")) < iUserCodeOld Then
                            bSetSubItem = True
                        End If

                        ' Pages above 1000, less 1000, are matched in order against the recorded
                        ' HEADTOP pages. For example, with 3 and 8 recorded, the first row on page
                        ' 1003 starts a book and moves the index on to 8, so later rows on 1003 do
                        ' not.
                        If iPageNo > 1000 And (iPageNo - 1000) = ignorePageNo(iIgnoreIndex) Then
                            bSetSubItem = True
                            iIgnoreIndex = iIgnoreIndex + 1
                        End If

                        '新しい設計書に切り替わった。
                        If bSetSubItem Then

                            ' Closes the previous book by inserting its level-0 header at the row
                            ' where its children began, so the header sits above them.
                            If iPageNoOld > 0 Then
                                iPageCount(iReportIDOld) = iPageCount(iReportIDOld) + 1
                                .AddItem("", pUserCodeRowIndexEnd)

                                ' Pages above 1000 are shown less 1000. iPageNoEnd still holds the
                                ' previous row's page because it is only set at the end of each
                                ' pass. For example, first page 1003 and last page 1005 give "P.3
                                ' ～ P.5", and a one-page book shows just "P.3".
                                If iPageNoOld < 1000 Then
                                    .Item(pUserCodeRowIndexEnd, 1) = "P." & CStr(iPageNoOld) & ThatsNull(IIf(iPageNoOld = iPageNoEnd, "", " ～ P." & iPageNoEnd))
                                Else
                                    .Item(pUserCodeRowIndexEnd, 1) = "P." & CStr(iPageNoOld - 1000) & ThatsNull(IIf(iPageNoOld = iPageNoEnd, "", " ～ P." & iPageNoEnd - 1000))
                                End If
                                ' The per-report ordinal, so a report's second book reads "name -
                                ' 2つ目".
                                .Item(pUserCodeRowIndexEnd, 2) = sDocumentName(0, iReportIDOld) & " - " & iPageCount(iReportIDOld) & "つ目"
                                .Item(pUserCodeRowIndexEnd, 3) = ""
                                ' Column 4 receives the "type-code|" keys referenced by the book's
                                ' non-zero lines, and the accumulator is then emptied for the next
                                ' book.
                                .Item(pUserCodeRowIndexEnd, 4) = pUserCodeIgnore
                                .Item(pUserCodeRowIndexEnd, 6) = iReportIDOld
                                .Item(pUserCodeRowIndexEnd, 7) = ""
                                .Item(pUserCodeRowIndexEnd, 8) = iPageNoOld
                                .Item(pUserCodeRowIndexEnd, 9) = iLineNo
                                pUserCodeIgnore = ""
                                ' The report id as text is the UserData key that later moves
                                ' report-4 books into gridHead.
                                .Rows(pUserCodeRowIndexEnd).UserData = ThatsNull(iReportIDOld)
                                SetGridBackColorOLE(gridLower, pUserCodeRowIndexEnd, 0, pUserCodeRowIndexEnd, 3, 16699859)

                                .Rows(pUserCodeRowIndexEnd).IsNode = True
                                .Rows(pUserCodeRowIndexEnd).Node.Level = 0

                            End If

                            ' Opens the next book at this row. Its first grid row is where its
                            ' header will be inserted when the book closes.
                            iPageNoOld = ThatsNullInt(dt.Rows(i).Item("PageNo"))
                            iReportIDOld = ThatsNullInt(dt.Rows(i).Item("ReportId"))
                            iLineNo = ThatsNullInt(dt.Rows(i).Item("LineNo"))
                            pUserCodeRowIndexEnd = .Rows.Count
                            iUserCodeOld = -1
                        End If

                        '使用しているデータの最後に行を追加する
                        If ThatsNullInt(dt.Rows(i).Item("UserCodeType")) > 0 Then

                            ' A code's first line (LineNo 0) gets its own level-1 row, while its
                            ' later lines only add to the usage lists.
                            If ThatsNullInt(dt.Rows(i).Item("LineNo")) = 0 Then

                                .Rows.Count = .Rows.Count + 1

                                ' The type's "prefix,suffix" pair wraps the code number. The ReDim
                                ' keeps two parts even without a comma, so "第,号" with UserCode 12
                                ' gives "第12号".
                                sParts = Split(sDocumentName(1, ThatsNullInt(dt.Rows(i).Item("UserCodeType"))), ",")
                                ReDim Preserve sParts(1)
                                sLineNoBegin = sParts(0) & ThatsNull(dt.Rows(i).Item("UserCode")) & sParts(1)
                                If iPageNo < 1000 Then
                                    cRange = .GetCellRange(.Rows.Count - 1, 1, .Rows.Count - 1, 3)
                                    cRange.Clip = "P." & CStr(iPageNo) & "　" & sLineNoBegin & "　" & ThatsNull(dt.Rows(i).Item("hName")) & "　" & ThatsNull(dt.Rows(i).Item("hStand"))
                                Else
                                    cRange = .GetCellRange(.Rows.Count - 1, 1, .Rows.Count - 1, 3)
                                    cRange.Clip = "P." & CStr(iPageNo - 1000) & "　" & sLineNoBegin & "　" & ThatsNull(dt.Rows(i).Item("hName")) & "　" & ThatsNull(dt.Rows(i).Item("hStand"))

                                End If


                                ' Hidden columns 6 to 8 carry the ids that become
                                ' "ReportId;UserCode;PageNo" in the result if this row is
                                ' unticked.
                                .Item(.Rows.Count - 1, 6) = dt.Rows(i).Item("ReportId")

                                .Item(.Rows.Count - 1, 7) = dt.Rows(i).Item("UserCode")
                                .Item(.Rows.Count - 1, 8) = iPageNo 'ページ番号
                                .Rows(.Rows.Count - 1).AllowMerging = True
                                .Rows(.Rows.Count - 1).IsNode = True
                                .Rows(.Rows.Count - 1).Node.Level = 1
                                ' The "|type-code|" key is what CheckError searches for to find
                                ' the same sub-document ticked in two places.
                                .Rows(.Rows.Count - 1).UserData = "|" & ThatsNull(dt.Rows(i).Item("UserCodeType")) & "-" & ThatsNull(dt.Rows(i).Item("UserCode")) & "|"
                                iUserCodeOld = ThatsNullInt(dt.Rows(i).Item("UserCode"))


                            Else
                                ' A later line is recorded as a reference for the open book. When
                                ' the grid's last row is a level-1 row, it is also added to that
                                ' row's column 4; a book header that happens to be last is level 0
                                ' and is passed over.
                                pUserCodeIgnore = pUserCodeIgnore & ThatsNull(dt.Rows(i).Item("UserCodeType")) & "-" & ThatsNull(dt.Rows(i).Item("UserCode")) & "|"
                                If .Rows(.Rows.Count - 1).IsNode Then
                                    If .Rows(.Rows.Count - 1).Node.Level = 1 Then
                                        .Item(.Rows.Count - 1, 4) = ThatsNull(.Item(.Rows.Count - 1, 4)) & ThatsNull(dt.Rows(i).Item("UserCodeType")) & "-" & ThatsNull(dt.Rows(i).Item("UserCode")) & "|"
                                    End If
                                End If
                            End If
                        End If

                        ' Set last, so the next pass's boundary test still sees this row's page as
                        ' the end of the open book.
                        iPageNoEnd = iPageNo

                    Next i

                    ' Flushes the final book, since no boundary follows it.
                    If iPageNoOld > 0 Then
                        .AddItem("", pUserCodeRowIndexEnd)
                        iPageCount(iReportIDOld) = iPageCount(iReportIDOld) + 1

                        If iPageNoOld < 1000 Then
                            .Item(pUserCodeRowIndexEnd, 1) = ("P." & CStr(iPageNoOld) & ThatsNull(IIf(iPageNoOld = iPageNoEnd, "", " ～ P." & iPageNoEnd)))
                        Else
                            .Item(pUserCodeRowIndexEnd, 1) = ("P." & CStr(iPageNoOld - 1000) & ThatsNull(IIf(iPageNoOld = iPageNoEnd, "", " ～ P." & iPageNoEnd - 1000)))
                        End If
                        .Item(pUserCodeRowIndexEnd, 2) = (sDocumentName(0, iReportIDOld) & " - " & iPageCount(iReportIDOld) & "つ目")
                        .Item(pUserCodeRowIndexEnd, 3) = ("")
                        .Item(pUserCodeRowIndexEnd, 4) = (pUserCodeIgnore)
                        .Item(pUserCodeRowIndexEnd, 6) = (iReportIDOld)
                        .Item(pUserCodeRowIndexEnd, 7) = ""
                        .Item(pUserCodeRowIndexEnd, 8) = (iPageNoOld)
                        .Item(pUserCodeRowIndexEnd, 9) = (iLineNo)
                        pUserCodeIgnore = ""
                        .Rows(pUserCodeRowIndexEnd).UserData = ThatsNull(iReportIDOld)
                        SetGridBackColorOLE(gridLower, pUserCodeRowIndexEnd, 0, pUserCodeRowIndexEnd, 3, 16699859)

                        .Rows(pUserCodeRowIndexEnd).IsNode = True
                        .Rows(pUserCodeRowIndexEnd).Node.Level = 0
                    End If
                End If
            End Using

            ' Expands the first book so its sub-documents are visible on opening.
            If .Nodes.Length > 0 Then
                .Nodes(0).Expanded = True
            End If

            .AutoSizeCols(0, 2, 2)

            ' Caps column 1 at a third of the grid width so a long label cannot crowd out the
            ' other columns.
            If .Cols(1).Width > .ClientSize.Width / 3 Then .Cols(1).Width = .ClientSize.Width / 3

            ' gridHead copies gridLower's widths so the two tables line up column for column.
            For i = 0 To .Cols.Count - 1
                gridHead.Cols(i).Width = .Cols(i).Width
            Next

            'ヘッダー行にマークを再業目に移動する
            i = FindRowUserData(gridLower, "4", 0, True, True, False)
            ' Each row FindRowUserData locates for "4" (a report-4 book header) is copied cell by
            ' cell into gridHead and then removed. Each search restarts at row 0 until none is
            ' found. Only cell values move; tree level and UserData are not copied.
            Do While i > -1
                gridHead.Rows.Count = gridHead.Rows.Count + 1
                For j = 0 To .Cols.Count - 1
                    gridHead.Item(gridHead.Rows.Count - 1, j) = .Item(i, j)
                Next
                .RemoveItem(i)
                i = FindRowUserData(gridLower, "4", 0, True, True, False)
            Loop

            ' Check boxes are set only when more than one data row exists. Sub-documents start
            ' ticked and gridHead books start unticked.
            If .Rows.Count - 1 > .Rows.Fixed Then
                cRange = .GetCellRange(.Rows.Fixed, 0, .Rows.Count - 1, 0)
                cRange.Checkbox = CheckEnum.Checked
                cRange = .GetCellRange(.Rows.Fixed, 0, .Rows.Count - 1, 0)
                cRange.StyleNew.ImageAlign = C1.Win.C1FlexGrid.ImageAlignEnum.CenterCenter
            End If
            If gridHead.Rows.Count - 1 > gridHead.Rows.Fixed Then
                cRange = gridHead.GetCellRange(gridHead.Rows.Fixed, 0, gridHead.Rows.Count - 1, 0)
                cRange.Checkbox = CheckEnum.Unchecked
                cRange = gridHead.GetCellRange(gridHead.Rows.Fixed, 0, gridHead.Rows.Count - 1, 0)
                cRange.StyleNew.ImageAlign = C1.Win.C1FlexGrid.ImageAlignEnum.CenterCenter
            End If
            ' Runs once before display so duplicates already show in red.
            CheckError()
            .EndUpdate()

            If gridHead.Rows.Count - 1 > gridHead.Rows.Fixed Then
                bAutoselect = False
                ' Under the debug flag a settings file may set the ticks, and when it also asks
                ' for auto-start the dialog is skipped.
                If gbDebugMultiBookAutoSelect Then
                    bAutoselect = DebugMultiBookAutoSelect()
                End If
                If Not bAutoselect Then
                    ' Blocks until cmdOK sets DialogResult or the form is closed; the ticks are
                    ' read afterwards either way.
                    Me.ShowDialog(gfrmParent)
                End If

                With gridHead
                    For i = .Rows.Fixed To .Rows.Count - 1
                        If .GetCellCheck(i, 0) = CheckEnum.Unchecked Then
                            iPageNoOld = ThatsNullInt(.Item(i, 8))
                            iLineNoOld = ThatsNullInt(.Item(i, 9))
                            If i + 1 <= .Rows.Count - 1 Then
                                If ThatsNullNum(.Item(i + 1, 9)) - 1 < 1 Then
                                    iPageNoBegin = ThatsNullInt(.Item(i + 1, 8)) - 1
                                    iPageNoEnd = 10000
                                Else
                                    iPageNoBegin = ThatsNullInt(.Item(i + 1, 8))
                                    iPageNoEnd = ThatsNullInt(.Item(i + 1, 9)) - 1
                                End If
                            Else
                                iPageNoBegin = 9999
                                iPageNoEnd = 10000
                            End If
                            sTemp = sTemp & ",4;" & iPageNoOld & "." & iLineNoOld & _
                            ";" & iPageNoBegin & "." & iPageNoEnd
                        End If
                    Next i
                End With

                With gridLower
                    For i = .Rows.Fixed To .Rows.Count - 1
                        ' Unchecked sub-documents follow the books as ReportId;UserCode;PageNo. Book
                        ' rows hold an empty UserCode, so this test skips them.
                        If ThatsNullNum(.Item(i, 7)) > 0 Then
                            If .GetCellCheck(i, 0) = CheckEnum.Unchecked Then
                                sTemp = sTemp & "," & ThatsNull(.Item(i, 6)) & ";" & ThatsNull(.Item(i, 7)) & ";" & ThatsNull(.Item(i, 8))
                            End If
                        End If
                    Next i
                End With

                ' Drops the leading comma that every entry adds.
                If Len(sTemp) > 0 Then
                    sTemp = Mid(sTemp, 2)
                End If

            End If

            CheckMultipleBook = sTemp

        End With
        Exit Function

    End Function

	''' <summary>
	''' Closes only when at least one gridHead book is ticked. It asks once before accepting ticked
	''' rows that CheckError painted red; choosing No keeps the dialog open for changes.
	''' </summary>
	Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
		On Error Resume Next
		Dim i As Integer

		With gridHead
			For i = .Rows.Fixed To .Rows.Count - 1
				If .GetCellCheck(i, 0) = CheckEnum.Checked Then
					Exit For
				End If
			Next
		End With
		' The loop leaves i one past the last row only when no row was ticked.
		If i > gridHead.Rows.Count - 1 Then
			MsgBox("取り込む内訳書を上表から選択してください", MsgBoxStyle.OkOnly, "確認メッセージ")
			Exit Sub
		End If


		With gridLower
			For i = .Rows.Fixed To .Rows.Count - 1
				If .GetCellCheck(i, 0) = CheckEnum.Checked Then
					' Column 3 turns red on book rows that carry a duplicate summary. The first
					' Yes ends the scan, so no further prompts appear.
					If .GetCellRange(i, 3).StyleDisplay.ForeColor = Color.Red Then
						Select Case MsgBox("取り込む書類の書類番号が重複しています。" & vbNewLine & "片方の情報しか取り込むことができませんが、処理を続けてよろしいですか？", MsgBoxStyle.YesNo, "確認メッセージ")
							Case MsgBoxResult.Yes
								Exit For
							Case MsgBoxResult.No
								Exit Sub
						End Select
					End If
				End If
			Next
		End With

		Me.Hide()
		' Mono re-enables the forms its ShowDialog disabled only when DialogResult is set.
		DialogResult = DialogResult.OK

		If Err.Number <> 0 Then Err.Clear()
	End Sub

	''' <summary>
	''' Opens the first workbook with its associated program when the file exists, reporting the
	''' error number if starting it fails.
	''' </summary>
	Private Sub cmdOpenXlsViewer_Click(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles cmdOpenXlsViewer.Click
		If Len(Dir(gsXlsFileNames(0))) > 0 Then
			Using oProc As New Process
				Try
					oProc.StartInfo.FileName = gsXlsFileNames(0)
					oProc.StartInfo.Verb = "Open"
					oProc.StartInfo.WindowStyle = ProcessWindowStyle.Normal
					oProc.Start()
				Catch
					MsgBox("文書の表示に失敗しました。" & vbCrLf & vbCrLf & "エラー№" & Err.Number, MsgBoxStyle.OkOnly, "確認メッセージ")
					Err.Clear()
				End Try
			End Using
		End If


		' Runs whether or not the file was opened: it brings forward any process whose main window
		' title contains both "Excel" and the workbook's file name.
		Try

			Const TargetProcessName As String = "Excel"
			Dim targetWindowTitle As String = System.IO.Path.GetFileName(gsXlsFileNames(0))

			For Each p As Process In Process.GetProcesses()
				If p.MainWindowTitle.IndexOf(TargetProcessName) > -1 AndAlso _
						p.MainWindowTitle.IndexOf(targetWindowTitle) > -1 Then
					AppActivate(p.Id)
				End If
			Next
		Finally
			Err.Clear()
		End Try
	End Sub

	''' <summary>
	''' Keeps gridLower's tree ticks consistent after an edit in column 0, then reruns CheckError.
	''' </summary>
	Private Sub grid_AfterEdit(ByVal eventSender As Object, ByVal eventArgs As C1.Win.C1FlexGrid.RowColEventArgs) Handles gridLower.AfterEdit
		On Error Resume Next
		Dim i As Integer
		Dim iCheck As Integer
		Dim cRange As CellRange

		With gridLower
			' A book row pushes its state down to each level-1 row up to the next book row.
			If .Rows(eventArgs.Row).Node.Level = 0 Then
				iCheck = .GetCellCheck(eventArgs.Row, 0)

				For i = eventArgs.Row + 1 To .Rows.Count - 1
					Select Case .Rows(i).Node.Level
						Case 0
							Exit For
						Case 1
							cRange = .GetCellRange(i, 0)
							cRange.Checkbox = iCheck
					End Select
				Next i
			Else
				Dim iPageFirst As Integer
				' For a sub-document row, walks up to its book row.
				For i = eventArgs.Row - 1 To .Rows.Fixed Step -1
					If .Rows(i).Node.Level = 0 Then
						iPageFirst = i
						Exit For
					End If
				Next
				' The book takes its first child's state, or 6 when a later child differs: the
				' branch for 2 stops at a Checked child and the branch for 1 at an Unchecked one.
				' Children ticked, unticked and ticked therefore set the book to 6.
				iCheck = -1
				For i = iPageFirst + 1 To .Rows.Count - 1
					Select Case .Rows(i).Node.Level
						Case 0
							Exit For
						Case 1
							Select Case iCheck
								Case -1
									iCheck = .GetCellCheck(i, 0)
								Case 2
									If .GetCellCheck(i, 0) = CheckEnum.Checked Then
										iCheck = 6
										Exit For
									End If
								Case 1
									If .GetCellCheck(i, 0) = CheckEnum.Unchecked Then
										iCheck = 6
										Exit For
									End If
							End Select
					End Select
				Next i
				cRange = .GetCellRange(iPageFirst, 0)
				cRange.Checkbox = iCheck

			End If
		End With


		CheckError()

		' Re-applies the column-0-only editing rule after the ticks change.
		grid_RowColChange(gridLower, New System.EventArgs)

		If Err.Number <> 0 Then Err.Clear()
	End Sub

	Private Sub grid_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles gridLower.Enter
		On Error Resume Next
		grid_RowColChange(gridLower, New System.EventArgs)
		If Err.Number <> 0 Then Err.Clear()
	End Sub

	Private Sub grid_RowColChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles gridLower.RowColChange
		On Error Resume Next

		' Only the check-box column is editable; the other columns are for display.
		gridLower.AllowEditing = gridLower.Col = 0

		If Err.Number <> 0 Then Err.Clear()

	End Sub

	''' <summary>
	''' gridHead rows have no children, so an edit only re-applies the editing rule.
	''' </summary>
	Private Sub gridHead_AfterEdit(ByVal eventSender As Object, ByVal eventArgs As C1.Win.C1FlexGrid.RowColEventArgs) Handles gridHead.AfterEdit
		On Error Resume Next

		gridHead_RowColChange(gridHead, New System.EventArgs)
		If Err.Number <> 0 Then Err.Clear()

	End Sub

	Private Sub gridHead_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles gridHead.Enter
		On Error Resume Next

		gridHead_RowColChange(gridHead, New System.EventArgs)

		If Err.Number <> 0 Then Err.Clear()
	End Sub

	Private Sub gridHead_RowColChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles gridHead.RowColChange
		On Error Resume Next
		gridHead.AllowEditing = gridHead.Col = 0

		If Err.Number <> 0 Then Err.Clear()
	End Sub

	''' <summary>
	''' Recomputes duplicate marks in gridLower. A ticked sub-document whose "|type-code|" key is
	''' also on another ticked row turns red, and its book collects the keys in hidden column 5. The
	''' book's column 3 then gets a red summary naming the first key and the count.
	''' </summary>
	Private Sub CheckError()


		Dim i As Integer
		Dim iPageNoOld As Integer

		Dim iErrorRowIndex As Integer
		Dim sParts() As String
		Dim sKeys() As String
		Dim sInfo() As String


		Dim sUserCode As String

        With gridLower
            If .Rows.Count - 1 > .Rows.Fixed Then

                ' Clears the previous run's colours and keys, so unticking a duplicate removes its
                ' mark.
                Call SetGridForeColor(gridLower, .Rows.Fixed, 1, .Rows.Count - 1, 3, .Styles.Normal.ForeColor)
                Dim cRange As CellRange = Nothing
                cRange = .GetCellRange(.Rows.Fixed, 5, .Rows.Count - 1, 5)
                cRange.Clip = ""

                For i = .Rows.Fixed To .Rows.Count - 1
                    If .Rows(i).Node.Level = 0 Then
                        .Item(i, 3) = ""
                        ' Holds the current book's row index, not a page number.
                        iPageNoOld = i
                    Else
                        If .GetCellCheck(i, 0) = CheckEnum.Checked Then
                            sUserCode = ThatsNull(.Rows(i).UserData)
                            iErrorRowIndex = 0
                            ' Searches from row 0 for rows with the same key, passing over this
                            ' row and unticked ones. The loop ends on another ticked row's index,
                            ' or -1 when there is none.
                            Do
                                iErrorRowIndex = FindRowUserData(gridLower, sUserCode, iErrorRowIndex, True, True, False)
                                If iErrorRowIndex = -1 Then
                                    Exit Do
                                ElseIf iErrorRowIndex <> i Then
                                    If .GetCellCheck(iErrorRowIndex, 0) = CheckEnum.Checked Then
                                        Exit Do
                                    End If
                                End If
                                iErrorRowIndex = iErrorRowIndex + 1
                            Loop

                            ' -1 lies below the fixed rows, so only a real match passes. Both
                            ' copies are marked, since each finds the other.
                            If iErrorRowIndex >= .Rows.Fixed Then
                                Call SetGridForeColor(gridLower, i, 1, System.Drawing.Color.Red)
                                .Item(iPageNoOld, 5) = ThatsNull(.Item(iPageNoOld, 5)) & ", " & sUserCode
                            End If

                        End If
                    End If
                Next i


                For i = .Rows.Fixed To .Rows.Count - 1
                    If Len(.Item(i, 5)) > 0 Then
                        ' Column 5 reads like ", |2-15|, |2-20|". The first split part is empty,
                        ' so part 1 holds the first key and UBound gives the key count, 2 here.
                        ' Removing the pipes and splitting on "-" gives type " 2" and code "15".
                        sParts = Split(ThatsNull(.Item(i, 5)), ",")
                        sKeys = Split(Replace(sParts(1), "|", ""), "-")
                        ReDim Preserve sKeys(1)
                        sInfo = Split(msDocumentName(1, CInt(sKeys(0))), ",")
                        ReDim Preserve sInfo(1)
                        ' The type picks both the label format and the document name for the
                        ' summary, such as "第15号など、2個の…が重複しています。".
                        .Item(i, 3) = sInfo(0) & sKeys(1) & sInfo(1) & "など、" & UBound(sParts) & "個の" & msDocumentName(0, CInt(sKeys(0))) & "が重複しています。"
                        Call SetGridForeColor(gridLower, i, 3, System.Drawing.Color.Red)

                    End If
                Next i
            End If

        End With

	End Sub

	''' <summary>
	''' Resets both grids to the same ten-column layout, so rows copy between them by column index
	''' and widths can be mirrored. Hidden columns 4 to 9 hold the usage keys, duplicate keys,
	''' ReportId, UserCode, PageNo and LineNo that the other methods read back, and the tree is
	''' drawn in column 1.
	''' </summary>
	Private Sub InitGrid()
		On Error Resume Next

		Const iColumnsCount As Integer = 9


		For i As Integer = 0 To 1
			Dim gridTemp As C1.Win.C1FlexGrid.C1FlexGrid
			If i = 0 Then
				gridTemp = gridLower
			Else
				gridTemp = gridHead
			End If
			With gridTemp
				' Drops data rows left from any earlier call.
				.Rows.Count = .Rows.Fixed
				.Cols.Count = iColumnsCount + 1
				.Item(0, 0) = "選択"
				.Item(0, 1) = "ページ番号"
				.Item(0, 2) = "書類名"
				.Item(0, 3) = "摘要"
				.Item(0, 4) = "使用しているデータ"
				.Item(0, 5) = "エラー値"
				.Item(0, 6) = "ReportID"
				.Item(0, 7) = "UserCode"
				.Item(0, 8) = "PageNo"
				.Item(0, 9) = "LineNo"
				.Cols(0).Width = 500
				.Cols(1).Width = 1500
				.Cols(2).Width = 1500
				.Cols(4).Width = 0
				.Cols(5).Width = 0
				.Cols(6).Width = 0
				.Cols(7).Width = 0
				.Cols(8).Width = 0
				.Cols(9).Width = 0
				.Cols(4).Visible = False
				.Cols(5).Visible = False
				.Cols(6).Visible = False
				.Cols(7).Visible = False
				.Cols(8).Visible = False
				.Cols(9).Visible = False
				Call SetGridAllColTextAlignFixed(.Cols, C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter)
                .AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.Free
                .Tree.Style = C1.Win.C1FlexGrid.TreeStyleFlags.Simple Or C1.Win.C1FlexGrid.TreeStyleFlags.Leaf
				.Tree.Column = 1
			End With
		Next i

		If Err.Number <> 0 Then Err.Clear()

	End Sub

	''' <summary>
	''' Applies tick lists from an XML settings file named after gsXlsFileNameOriginal, first
	''' converting a same-named .ini when only that exists. Checked and Unchecked are ";"-separated
	''' texts matched against column 2 of both grids. Unchecked is applied after Checked, so a name
	''' in both lists ends up unticked. Each change goes through the AfterEdit handler so child rows
	''' and duplicate marks follow.
	''' </summary>
	Private Function DebugMultiBookAutoSelect() As Boolean
		On Error Resume Next
		Dim sXmlFile As String
		Dim bAutostart As Boolean
		Dim sItem() As String
		Dim i, iRow As Integer
		Dim cRange As CellRange

		sXmlFile = Path.GetDirectoryName(gsXlsFileNameOriginal) & "\" & Path.GetFileNameWithoutExtension(gsXlsFileNameOriginal) & ".xml"
		If Not File.Exists(sXmlFile) Then
			If File.Exists(sXmlFile.Substring(0, sXmlFile.Length - 4) & ".ini") Then
				Call ConvertIniToXml(sXmlFile)
			End If
		End If

		If File.Exists(sXmlFile) Then
			' Auto-start only for the text TRUE, in any letter case.
			bAutostart = UCase(GetXmlSettingStr(sXmlFile, "MultiBook", "AutoStart")) = "TRUE"
			sItem = Split(GetXmlSettingStr(sXmlFile, "MultiBook", "Checked"), ";")
			For i = 0 To UBound(sItem)
				If Len(sItem(i)) > 0 Then
					iRow = gridHead.FindRow(sItem(i), 0, 2, True, True, False)
					If iRow > -1 Then
						cRange = gridHead.GetCellRange(iRow, 0)
						cRange.Checkbox = CheckEnum.Checked
						gridHead_AfterEdit(gridHead, New RowColEventArgs(iRow, 0))
					End If

					iRow = gridLower.FindRow(sItem(i), 0, 2, True, True, False)
					If iRow > -1 Then
						cRange = gridLower.GetCellRange(iRow, 0)
						cRange.Checkbox = CheckEnum.Checked
						grid_AfterEdit(gridLower, New RowColEventArgs(iRow, 0))
					End If
				End If
			Next
			sItem = Split(GetXmlSettingStr(sXmlFile, "MultiBook", "Unchecked"), ";")
			For i = 0 To UBound(sItem)
				If Len(sItem(i)) > 0 Then
					iRow = gridHead.FindRow(sItem(i), 0, 2, True, True, False)
					If iRow > -1 Then
						cRange = gridHead.GetCellRange(iRow, 0)
						cRange.Checkbox = CheckEnum.Unchecked
						gridHead_AfterEdit(gridHead, New RowColEventArgs(iRow, 0))
					End If

					iRow = gridLower.FindRow(sItem(i), 0, 2, True, True, False)
					If iRow > -1 Then
						cRange = gridLower.GetCellRange(iRow, 0)
						cRange.Checkbox = CheckEnum.Unchecked
						grid_AfterEdit(gridLower, New RowColEventArgs(iRow, 0))
					End If
				End If
			Next
		End If

		' False when no settings file exists, so the dialog is then shown.
		DebugMultiBookAutoSelect = bAutostart

		If Err.Number <> 0 Then Err.Clear()
	End Function

	''' <summary>
	''' Rewrites the Shift_JIS .ini beside sXmlFile as UTF-8 XML, overwriting any existing file.
	''' Each [section] becomes an element under Root, and each key=value line becomes a child of the
	''' open section; other lines are dropped. A header equal to the section just open continues it
	''' rather than opening a new element.
	''' </summary>
	Private Sub ConvertIniToXml(ByVal sXmlFile As String)
		Dim sLastTag As String = ""
		Dim sLine As String
		Dim sTag As String = ""

		Using tw As New StreamWriter(sXmlFile, False, New System.Text.UTF8Encoding)
			Using xtw As New Xml.XmlTextWriter(tw)
				xtw.WriteStartDocument()
				xtw.WriteWhitespace(vbNewLine)
				xtw.WriteStartElement("Root")
				xtw.WriteWhitespace(vbNewLine)

				Dim sIniFile As String = sXmlFile.Substring(0, sXmlFile.Length - 4) & ".ini"
				Using sr As New StreamReader(sIniFile, System.Text.Encoding.GetEncoding("shift_jis"))
					'テキストが取り出せるあいだ、繰り返し取り出す
					Do While sr.Peek() > -1
						sLine = sr.ReadLine()
						If sLine.StartsWith("[") Then
							' Drops the brackets, taking the header line to end with "]".
							sTag = sLine.Substring(1, sLine.Length - 2)
							If sTag <> sLastTag Then
								If sLastTag <> "" Then
									xtw.WriteEndElement()
									xtw.WriteWhitespace(vbNewLine)
								End If
								xtw.WriteStartElement(sTag)
								xtw.WriteWhitespace(vbNewLine)
								sLastTag = sTag
							End If
						ElseIf sLine.IndexOf("=") > -1 Then
							Dim s() As String
							s = sLine.Split(New Char() {"="c})
							s(0) = ThatsNull(s(0))
							s(1) = ThatsNull(s(1))
							' A quoted value loses its first and last characters.
							If s(1).StartsWith("""") Then
								s(1) = s(1).Substring(1, s(1).Length - 2)
							End If
							xtw.WriteElementString(s(0), s(1))
							xtw.WriteWhitespace(vbNewLine)
						End If
					Loop
				End Using
				' Closes the last open section, then Root.
				If sLastTag <> "" Then
					xtw.WriteEndElement()
					xtw.WriteWhitespace(vbNewLine)
				End If
				xtw.WriteEndElement()
			End Using
		End Using
	End Sub

End Class
