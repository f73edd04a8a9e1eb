' Splits scanned pages into import groups and lets the user pick which groups and lower documents
' to import. CheckMultipleBook reads gdtHead in page order, opens a new group at each boundary,
' and builds a two-level tree in vsg. It then moves the rows FindRowUserData matches with "4" into
' vsgHead and shows the form modally. After the dialog closes, it turns the unchecked rows into a
' comma-separated exclusion string. The AfterEdit handlers keep parent and child check states in
' step, and CheckError marks lower documents that are checked more than once.
Option Strict Off
Option Explicit On

Imports C1.Win.C1FlexGrid

Friend Class FormCheckMultipleBook
    '複数設計書に対応
    Private msDocumentName(,) As String
    ''' <summary>
    ''' Fills both grids, shows the dialog unless the debug auto-select says to start automatically,
    ''' and returns the unchecked items. With fewer than two data rows in vsgHead, no dialog is
    ''' shown and the result is an empty string.
    ''' </summary>
    Friend Function CheckMultipleBook(ByRef sDocumentName(,) As String) As String
        On Error Resume Next

        Dim i As Integer
        Dim lPdfStartNo, lPdfEndNo, lOldReportId As Integer
        Dim bNewBook, bDelimiter As Boolean
        Dim lCheckBox As Integer
        Dim sSplitText() As String
        Dim sUserCodeList As String = ""
        Dim sUnResolvedBooks As String
        ' Counts the groups built so far for each report id, so that headers read "name - 1つ目",
        ' "name - 2つ目" and so on.
        Dim lReportNo() As Integer
        Dim lDelimiterIX As Integer
        Dim lPDFStartPage As Integer
        Dim lHeadReportId As Integer
        Dim iRow As Integer
        Dim lOldReportNo As Integer
        Dim rngChk As C1.Win.C1FlexGrid.CellRange
        Dim lOldDPageNo, lDPageNoLastYusenl As Integer

        CheckMultipleBook = ""
        sUnResolvedBooks = ""

        '内訳書すべてのヘッダー名、フッダー名を変更する。
        _lbl_0.Text = "取り込む" & sDocumentName(0, 4) & "の選択："
        _lbl_1.Text = "上表で選択した" & sDocumentName(0, 4) & "で使用している下位書類の選択： (赤字がなければ、すべて選択しても正常に取り込めます。)"

        '内訳書用と下位書類用とのグリッドの初期化
        InitGrid()

        With vsg
            '描画を停止する
            .BeginUpdate()
            msDocumentName = sDocumentName
            'スキャンされた内訳書と下位書類データ毎の枚数
            ReDim lReportNo(UBound(sDocumentName, 2))
            ' The sort order matters: every boundary test compares a row with the row before it in
            ' this order.
            Dim drPages() As DataRow = gdtHead.Select("PageNo>=0", "PageNo,ReportId,ReportNo,LineNo")

            If Not (drPages Is Nothing) AndAlso drPages.Length > 0 Then
                ' lPdfEndNo actually holds the first page of the open group, and lPDFStartPage
                ' holds the page of the previous row. The -1 start means the first boundary only
                ' records state and emits no header.
                lPdfEndNo = -1
                '初期化
                lOldReportId = 0
                lHeadReportId = .Rows.Fixed
                lOldDPageNo = -1
                bDelimiter = False

                Dim saDelimiter_yusen() As Integer
                Dim lDelimiterIX_Yusen As Integer
                '優先格納
                ReDim saDelimiter_yusen(1000)
                lDelimiterIX_Yusen = 0
                lDelimiterIX = 0

                For i = 0 To drPages.Length - 1
                    lPdfStartNo = drPages(i)("PageNo")
                    ' A flag-4 row arms this value, and the first later row on a different page
                    ' then starts a new group.
                    If lDPageNoLastYusenl > 0 AndAlso (lDPageNoLastYusenl <> drPages(i)("PageNo")) Then
                        bDelimiter = True
                        lDPageNoLastYusenl = 0
                    End If

                    ' The bDelimiter value carried in here was set by the previous row (flag 2) or
                    ' by the flag-4 check just above. So a flag-2 row ends its group, and the
                    ' following row starts the next one.
                    bNewBook = bDelimiter
                    bDelimiter = False
                    If lOldReportId <> drPages(i)("ReportId") Then
                        bNewBook = True
                    End If
                    Select Case ThatsNullNum(drPages(i)("BodyDelimiter"), 0)
                        Case 1, 3 '内訳書の区切りと判定されている場合
                            bNewBook = True
                            If saDelimiter_yusen(0) = 0 Then
                                saDelimiter_yusen(0) = lPdfStartNo
                            Else
                                lDelimiterIX_Yusen = lDelimiterIX_Yusen + 1
                                saDelimiter_yusen(lDelimiterIX_Yusen) = lPdfStartNo
                            End If
                        Case 2 '内訳書の途中ページと判定されている場合
                            bDelimiter = True
                        Case 4
                            lDPageNoLastYusenl = drPages(i)("PageNo")
                    End Select
                    '下位書類が頭に存在
                    If drPages(i)("LineNo") = 0 AndAlso ThatsNullNum(drPages(i)("UserCode"), 0) < lOldDPageNo Then
                        bNewBook = True
                    End If
                    If lPdfStartNo > 1000 And (lPdfStartNo - 1000) = saDelimiter_yusen(lDelimiterIX) Then
                        bNewBook = True
                        lDelimiterIX = lDelimiterIX + 1
                    End If
                    ' Closes the previous group before opening the new one.
                    If bNewBook Then
                        If lPdfEndNo > 0 Then
                            lReportNo(lOldReportId) = lReportNo(lOldReportId) + 1

                            '内訳書のデータ
                            With vsg
                                ' The header is inserted at the row index recorded when its group
                                ' opened, so it lands above its child rows. Example: the group
                                ' starts on page 3 and the previous row was page 5, which gives
                                ' "P.3 ～ P.5". Pages above 1000 are shown with 1000 subtracted.
                                .AddItem("", lHeadReportId)
                                If lPdfEndNo < 1000 Then
                                    .Item(lHeadReportId, 1) = "P." & lPdfEndNo & IIf(lPdfEndNo = lPDFStartPage, "", " ～ P." & lPDFStartPage)
                                Else
                                    .Item(lHeadReportId, 1) = "P." & lPdfEndNo - 1000 & IIf(lPdfEndNo = lPDFStartPage, "", " ～ P." & lPDFStartPage - 1000)
                                End If
                                .Item(lHeadReportId, 2) = sDocumentName(0, lOldReportId) & " - " & lReportNo(lOldReportId) & "つ目"
                                .Item(lHeadReportId, 3) = ""
                                .Item(lHeadReportId, 4) = sUserCodeList
                                ' Hidden columns 6, 8 and 9 keep the report id, first page and
                                ' first LineNo of the group. The result builder reads them back
                                ' for the rows in vsgHead.
                                .Item(lHeadReportId, 6) = lOldReportId
                                .Item(lHeadReportId, 7) = ""
                                .Item(lHeadReportId, 8) = lPdfEndNo
                                .Item(lHeadReportId, 9) = lOldReportNo
                                sUserCodeList = ""
                                .Rows(lHeadReportId).UserData = ThatsNull(lOldReportId)
                                SetGridBackColorOLE(vsg, lHeadReportId, 0, lHeadReportId, 3, 16699859)

                                .Rows(lHeadReportId).IsNode = True
                                .Rows(lHeadReportId).Node.Level = 0
                            End With
                        End If

                        lPdfEndNo = drPages(i)("PageNo")
                        lOldReportId = drPages(i)("ReportId")
                        lOldReportNo = drPages(i)("LineNo")
                        ' Records where this group's header will be inserted once the group
                        ' closes.
                        lHeadReportId = .Rows.Count
                        lOldDPageNo = -1
                    End If
                    If ThatsNullNum(drPages(i)("UserCodeType"), 0) > 0 Then
                        ' A LineNo 0 row adds a level-1 child for a lower document. Later lines of
                        ' the same code only add "type-code|" to the group's list and to the last
                        ' child's column 4.
                        If drPages(i)("LineNo") = 0 Then
                            '行に新規データを追加するする
                            .Rows.Count = .Rows.Count + 1

                            ' Row 1 of the name table holds "prefix,suffix" per UserCodeType.
                            ' ReDim Preserve to two elements keeps index 1 valid when there is no
                            ' comma.
                            sSplitText = Split(sDocumentName(1, drPages(i)("UserCodeType")), ",")
                            ReDim Preserve sSplitText(1)

                            Dim sUserCode As String = sSplitText(0) & drPages(i)("UserCode") & sSplitText(1)

                            'Ｐ．７　土工下位者の書類
                            If lPdfStartNo < 1000 Then
                                .Item(.Rows.Count - 1, 1) = "P." & lPdfStartNo & "　" & sUserCode & "　" & ThatsNull(drPages(i)("hName")) & "　" & ThatsNull(drPages(i)("hStand"))
                            Else
                                .Item(.Rows.Count - 1, 1) = "P." & lPdfStartNo - 1000 & "　" & sUserCode & "　" & ThatsNull(drPages(i)("hName")) & "　" & ThatsNull(drPages(i)("hStand"))
                            End If

                            .Item(.Rows.Count - 1, 2) = .Item(.Rows.Count - 1, 1)
                            .Item(.Rows.Count - 1, 3) = .Item(.Rows.Count - 1, 1)
                            .Item(.Rows.Count - 1, 6) = drPages(i)("ReportId")
                            .Item(.Rows.Count - 1, 7) = drPages(i)("UserCode")
                            .Item(.Rows.Count - 1, 8) = lPdfStartNo
                            .Rows(.Rows.Count - 1).AllowMerging = True
                            .Rows(.Rows.Count - 1).IsNode = True
                            .Rows(.Rows.Count - 1).Node.Level = 1
                            ' Child UserData "|type-code|" is the key CheckError searches for to
                            ' find the same lower document in other groups.
                            .Rows(.Rows.Count - 1).UserData = "|" & drPages(i)("UserCodeType") & "-" & drPages(i)("UserCode") & "|"
                            lOldDPageNo = drPages(i)("UserCode")
                        Else
                            sUserCodeList = sUserCodeList & drPages(i)("UserCodeType") & "-" & drPages(i)("UserCode") & "|"
                            If .Rows(.Rows.Count - 1).IsNode Then
                                If .Rows(.Rows.Count - 1).Node.Level = 1 Then
                                    .Item(.Rows.Count - 1, 4) = .Item(.Rows.Count - 1, 4) & drPages(i)("UserCodeType") & "-" & drPages(i)("UserCode") & "|"
                                End If
                            End If

                        End If
                    End If

                    lPDFStartPage = lPdfStartNo

                Next i


                ' Flushes the last open group, which the loop never closed because no later row
                ' started another group.
                If lPdfEndNo > 0 Then
                    vsg.AddItem("", lHeadReportId)
                    lReportNo(lOldReportId) = lReportNo(lOldReportId) + 1

                    If lPdfEndNo < 1000 Then
                        vsg.Item(lHeadReportId, 1) = "P." & lPdfEndNo & IIf(lPdfEndNo = lPDFStartPage, "", " ～ P." & lPDFStartPage)
                    Else
                        vsg.Item(lHeadReportId, 1) = "P." & lPdfEndNo - 1000 & IIf(lPdfEndNo = lPDFStartPage, "", " ～ P." & lPDFStartPage - 1000)
                    End If
                    vsg.Item(lHeadReportId, 2) = sDocumentName(0, lOldReportId) & " - " & lReportNo(lOldReportId) & "つ目"
                    vsg.Item(lHeadReportId, 3) = ""
                    vsg.Item(lHeadReportId, 4) = sUserCodeList
                    vsg.Item(lHeadReportId, 6) = lOldReportId
                    vsg.Item(lHeadReportId, 7) = ""
                    vsg.Item(lHeadReportId, 8) = lPdfEndNo
                    vsg.Item(lHeadReportId, 9) = lOldReportNo
                    sUserCodeList = ""
                    vsg.Rows(lHeadReportId).UserData = ThatsNull(lOldReportId)
                    SetGridBackColorOLE(vsg, lHeadReportId, 0, lHeadReportId, 3, 16699859)
                    vsg.Rows(lHeadReportId).IsNode = True
                    vsg.Rows(lHeadReportId).Node.Level = 0
                End If

            End If
            ' These widths replace the ones set in InitGrid. They are then copied to vsgHead so
            ' that both grids line up.
            vsg.Cols(0).Width = 40
            vsg.Cols(1).Width = 120
            vsg.Cols(2).Width = 120

            'VerSion2 下位書類と内訳書を分ける
            For i = 0 To vsg.Cols.Count - 1
                vsgHead.Cols(i).Width = vsg.Cols(i).Width
            Next
            ' Each matched row is copied cell by cell into vsgHead and then removed. The search
            ' restarts from row 0 because removing a row shifts the indices.
            iRow = FindRowUserData(vsg, "4", 0, True, True, False)
            Do While iRow > -1
                vsgHead.Rows.Count = vsgHead.Rows.Count + 1
                Dim iCol As Integer = 0
                For iCol = 0 To vsg.Cols.Count - 1
                    vsgHead.Item(vsgHead.Rows.Count - 1, iCol) = vsg.Item(iRow, iCol)
                Next
                vsg.RemoveItem(iRow)
                iRow = FindRowUserData(vsg, "4", 0, True, True, False) '必要な処理を繰り返す。
            Loop
            ' Needs at least two data rows. vsg children start checked and their groups start
            ' collapsed, while vsgHead rows start unchecked.
            If vsg.Rows.Count - 1 > vsg.Rows.Fixed Then
                rngChk = vsg.GetCellRange(vsg.Rows.Fixed, 0, vsg.Rows.Count - 1, 0)
                rngChk.Checkbox = CheckEnum.Checked
                rngChk = vsg.GetCellRange(vsg.Rows.Fixed, 0, vsg.Rows.Count - 1, 0)
                rngChk.StyleNew.ImageAlign = ImageAlignEnum.CenterCenter

                Dim iCnt As Integer
                For iCnt = vsg.Rows.Count - 1 To vsg.Rows.Fixed Step -1
                    If vsg.Rows(iCnt).Node.Level = 0 Then
                        vsg.Rows(iCnt).Node.Collapsed = True
                    End If
                Next iCnt


            End If
            If vsgHead.Rows.Count - 1 > vsgHead.Rows.Fixed Then
                rngChk = vsgHead.GetCellRange(vsgHead.Rows.Fixed, 0, vsgHead.Rows.Count - 1, 0)
                rngChk.Checkbox = CheckEnum.Unchecked
                rngChk = vsgHead.GetCellRange(vsgHead.Rows.Fixed, 0, vsgHead.Rows.Count - 1, 0)
                rngChk.StyleNew.ImageAlign = ImageAlignEnum.CenterCenter
            End If
            ' Runs before EndUpdate so that the duplicate colouring is visible when the form first
            ' paints.
            CheckError()
            .EndUpdate()
        End With
        If vsgHead.Rows.Count - 1 > vsgHead.Rows.Fixed Then
            Dim iAutoHead As Integer
            Dim iEndPageHead As Integer
            Dim lBodyDelimiterHead As Integer
            Dim iStartPageHead As Integer
            If gbDebugMultiBookAutoSelect Then
                ' CInt(True) is -1, so a True AutoStart makes iAutoHead nonzero and the dialog is
                ' skipped.
                iAutoHead = CInt(DebugMultiBookAutoSelect())
            Else
                iAutoHead = 0

            End If
            If iAutoHead = 0 Then
                Me.ShowDialog(gfrmParent)
            End If
            For iAutoHead = vsgHead.Rows.Fixed To vsgHead.Rows.Count - 1
                ' Each unchecked header row becomes ",4;startPage.startLine;endPage.endLine",
                ' where the end comes from the next row in vsgHead. Example: the row has columns 8
                ' and 9 set to 3 and 0, and the next row has 7 and 0. The next line number minus 1
                ' is below 1, so the entry is ",4;3.0;6.10000". The last row always ends at
                ' 9999.10000.
                If vsgHead.GetCellCheck(iAutoHead, 0) = CheckEnum.Unchecked Then
                    lBodyDelimiterHead = ThatsNullNum(vsgHead.Item(iAutoHead, 8), 0)
                    iEndPageHead = ThatsNullNum(vsgHead.Item(iAutoHead, 9), 0)
                    If (iAutoHead + 1) <= (vsgHead.Rows.Count - 1) Then

                        If ThatsNullNum(vsgHead.Item(iAutoHead + 1, 9), 0) - 1 < 1 Then
                            iStartPageHead = ThatsNullNum(vsgHead.Item(iAutoHead + 1, 8), 0) - 1
                            lCheckBox = 10000
                        Else
                            iStartPageHead = ThatsNullNum(vsgHead.Item(iAutoHead + 1, 8), 0)
                            lCheckBox = ThatsNullNum(vsgHead.Item(iAutoHead + 1, 9), 0) - 1
                        End If
                    Else
                        iStartPageHead = 9999
                        lCheckBox = 10000
                    End If
                    sUnResolvedBooks = sUnResolvedBooks & ",4;" & lBodyDelimiterHead & "." & iEndPageHead & ";" & iStartPageHead & "." & lCheckBox
                End If
            Next iAutoHead
            For iAutoHead = vsg.Rows.Fixed To vsg.Rows.Count - 1
                ' Only child rows carry a UserCode in column 7, because headers get "" there. Each
                ' unchecked child adds ",reportId;userCode;page".
                If ThatsNullNum(vsg.Item(iAutoHead, 7), 0) > 0 Then

                    If vsg.GetCellCheck(iAutoHead, 0) = CheckEnum.Unchecked Then
                        sUnResolvedBooks = sUnResolvedBooks & "," & vsg.Item(iAutoHead, 6) & ";" & vsg.Item(iAutoHead, 7) & ";" & vsg.Item(iAutoHead, 8)

                    End If

                End If
            Next iAutoHead

            If Len(sUnResolvedBooks) > 0 Then
                ' Drops the leading comma left by the first appended entry.
                sUnResolvedBooks = Mid(sUnResolvedBooks, 2)
            End If
            CheckMultipleBook = sUnResolvedBooks
        End If

        If Err.Number Then Err.Clear()
    End Function

    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        On Error Resume Next

        Dim i As Integer

        '選択されている内訳書があるか確認する
        With vsgHead
            ' If the loop finishes without finding a checked row, i ends at Rows.Count, which
            ' means no row in vsgHead is checked.
            For i = .Rows.Fixed To .Rows.Count - 1
                If .GetCellCheck(i, 0) = CheckEnum.Checked Then
                    Exit For
                End If
            Next i
            If i > (.Rows.Count - 1) Then
                MsgBox("取り込む内訳書を上表から選択してください", , "確認メッセージ")
                Exit Sub
            End If
        End With

        '書類番号重複チェック
        With vsg
            ' Warns only once, at the first checked row whose column 3 is drawn red. Answering Yes
            ' closes the dialog without checking the remaining rows.
            For i = .Rows.Fixed To .Rows.Count - 1
                If .GetCellCheck(i, 0) = CheckEnum.Checked Then
                    If .GetCellRange(i, 3).Style.ForeColor = Color.Red Then
                        Select Case MsgBox("取り込む書類の書類番号が重複しています。" & vbNewLine &
                               "片方の情報しか取り込むことができませんが、処理を続けてよろしいですか？", MsgBoxStyle.YesNo, "確認メッセージ")
                            Case MsgBoxResult.Yes
                            Case MsgBoxResult.No
                                Exit Sub
                        End Select
                        Exit For
                    End If
                End If
            Next i
        End With

        Me.Hide()
        ' Mono re-enables the forms its ShowDialog disabled only when DialogResult is set.
        DialogResult = DialogResult.OK
        If Err.Number Then Err.Clear()
    End Sub

    Private Sub cmdOpenPDFViewer_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOpenPDFViewer.Click
        ' Opens the first PDF through the shell "Open" verb, so the associated viewer is used.
        ' Nothing happens if the file does not exist.
        If System.IO.File.Exists(gsPdfFileNames(0)) Then
            Using p As New Process()
                Try
                    p.StartInfo.FileName = gsPdfFileNames(0)
                    p.StartInfo.Verb = "Open"
                    p.StartInfo.WindowStyle = ProcessWindowStyle.Normal
                    p.Start()

                Catch ex As Exception
                    MsgBox("PDF文書の表示に失敗しました。" & vbNewLine & vbNewLine & "エラー№" & Err.Number & vbNewLine & "エラー№" & Err.Description, , "確認メッセージ")
                    Err.Clear()
                End Try
            End Using

        End If

    End Sub

    Private Sub vsg_AfterEdit(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1FlexGrid.RowColEventArgs) Handles vsg.AfterEdit
        Dim lCheckRow As Integer
        On Error Resume Next

        Dim i, lCheckBox As Integer
        Dim rngChk As C1.Win.C1FlexGrid.CellRange

        With vsg
            ' Checking or unchecking a header pushes the same state to every level-1 row up to the
            ' next header.
            If .Rows(eventArgs.Row).Node.Level = 0 Then
                lCheckBox = .GetCellCheck(eventArgs.Row, 0)

                For i = eventArgs.Row + 1 To .Rows.Count - 1
                    Select Case .Rows(i).Node.Level
                        Case 0
                            Exit For
                        Case 1
                            rngChk = .GetCellRange(i, 0)
                            rngChk.Checkbox = lCheckBox
                    End Select

                Next i
            Else
                ' A child was edited, so this scans upward for its header. If none is found,
                ' lCheckRow stays 0.
                For i = eventArgs.Row - 1 To vsg.Rows.Fixed Step -1
                    If .Rows(i).Node.Level = 0 Then
                        lCheckRow = i
                        Exit For
                    End If

                Next i
                ' -1 means no child has been seen yet. All children checked gives Checked, all
                ' unchecked gives Unchecked, and the first mismatch gives Grayed and stops the
                ' scan.
                lCheckBox = -1
                For i = (lCheckRow + 1) To .Rows.Count - 1
                    Select Case .Rows(i).Node.Level
                        Case 0
                            Exit For
                        Case 1
                            Select Case lCheckBox
                                Case -1
                                    lCheckBox = .GetCellCheck(i, 0)
                                Case CheckEnum.Checked
                                    If .GetCellCheck(i, 0) = CheckEnum.Unchecked Then
                                        lCheckBox = CheckEnum.Grayed
                                        Exit For

                                    End If
                                Case CheckEnum.Unchecked
                                    If .GetCellCheck(i, 0) = CheckEnum.Checked Then
                                        lCheckBox = CheckEnum.Grayed
                                        Exit For

                                    End If
                            End Select
                    End Select

                Next i
                rngChk = vsg.GetCellRange(lCheckRow, 0)
                rngChk.Checkbox = lCheckBox
            End If

        End With

        ' Recomputes the duplicates, because the set of checked children may have changed.
        CheckError()

        vsg_RowColChange(vsg, New System.EventArgs())
        If Err.Number Then Err.Clear()
    End Sub

    Private Sub vsg_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles vsg.Enter
        On Error Resume Next
        vsg_RowColChange(vsg, New System.EventArgs())
        If Err.Number Then Err.Clear()
    End Sub

    Private Sub vsg_RowColChange(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles vsg.RowColChange
        On Error Resume Next

        With vsg
            ' Limits editing to the checkbox column, so the text cells cannot be changed.
            .AllowEditing = IIf(.Col = 0, True, False)
        End With
        If Err.Number Then Err.Clear()
    End Sub
    Private Sub vsgHead_AfterEdit(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1FlexGrid.RowColEventArgs) Handles vsgHead.AfterEdit
        On Error Resume Next

        vsgHead_RowColChange(vsgHead, New System.EventArgs())
        If Err.Number Then Err.Clear()
    End Sub

    Private Sub vsgHead_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles vsgHead.Enter
        On Error Resume Next
        vsgHead_RowColChange(vsgHead, New System.EventArgs())
        If Err.Number Then Err.Clear()
    End Sub

    Private Sub vsgHead_RowColChange(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles vsgHead.RowColChange
        On Error Resume Next

        With vsgHead
            .AllowEditing = IIf(.Col = 0, True, False)
        End With
        If Err.Number Then Err.Clear()
    End Sub

    ''' <summary>
    ''' Marks checked lower documents that are also checked in another group. It then writes a
    ''' summary on each affected header. Like the other grid routines, it does nothing unless vsg
    ''' has at least two data rows.
    ''' </summary>
    Private Sub CheckError()
        Dim i, iHead, iFind As Integer
        Dim sUserData As String
        Dim sSplitText1(), sSplitText2() As String
        Dim sName() As String
        With vsg
            If .Rows.Count - 1 > .Rows.Fixed Then


                ' Resets columns 1 to 3 to the grid colour and clears column 5 before recounting,
                ' so that duplicates that have been resolved lose their marking.
                SetGridForeColor(vsg, .Rows.Fixed, 1, .Rows.Count - 1, 3, .ForeColor)
                '未解決書類をチェックする
                For i = .Rows.Fixed To .Rows.Count - 1
                    .Item(i, 5) = ""
                Next i
                'チェックされている内訳書と同じ番号の下位書類が未解決書類に存在したら色をつける
                For i = .Rows.Fixed To .Rows.Count - 1
                    If .Rows(i).Node.Level = 0 Then
                        .Item(i, 3) = ""
                        iHead = i
                    Else
                        If .GetCellCheck(i, 0) = CheckEnum.Checked Then
                            sUserData = .Rows(i).UserData
                            iFind = 0
                            Do
                                ' Searches forward for rows with the same "|type-code|" key. It
                                ' stops at the end (-1) or at a different row that is also
                                ' checked, and skips the row itself by moving on one row.
                                iFind = FindRowUserData(vsg, sUserData, iFind, True, True, False)
                                If iFind = -1 OrElse (iFind <> i AndAlso .GetCellCheck(iFind, 0) = CheckEnum.Checked) Then
                                    Exit Do

                                End If
                                iFind = iFind + 1
                            Loop
                            If iFind >= .Rows.Fixed Then
                                '重複する未解決書類名
                                SetGridForeColor(vsg, i, 1, Color.Red)
                                ' Column 5 of the current group's header collects ", |type-code|"
                                ' for each duplicated child.
                                .Item(iHead, 5) = .Item(iHead, 5) & ", " & sUserData

                            End If

                        End If

                    End If

                Next i
                For i = .Rows.Fixed To .Rows.Count - 1

                    If Len(.Item(i, 5)) > 0 Then
                        ' Example: column 5 is ", |3-12|, |3-15|". Splitting on "," gives "", "
                        ' |3-12|" and " |3-15|", and UBound is 2. The first entry yields type " 3"
                        ' and code "12", which Option Strict Off converts to index 3. The text
                        ' then reads prefix + "12" + suffix + "など、2個の" + name + "が重複しています。".
                        sSplitText1 = Split(.Item(i, 5), ",")
                        sSplitText2 = Split(Replace(sSplitText1(1), "|", ""), "-")
                        ReDim Preserve sSplitText2(1)

                        sName = Split(msDocumentName(1, sSplitText2(0)), ",")
                        ReDim Preserve sName(1)

                        'VerSion2 重複書類をチェックし内訳書の摘要に出力する
                        .Item(i, 3) = sName(0) & sSplitText2(1) & sName(1) & "など、" & UBound(sSplitText1) & "個の" &
                                                msDocumentName(0, sSplitText2(0)) & "が重複しています。"

                        SetGridForeColor(vsg, i, 3, Color.Red)

                    End If

                Next i

            End If

        End With

    End Sub

    ''' <summary>
    ''' Resets both grids to only their fixed header row, and gives both the same ten columns and
    ''' tree settings.
    ''' </summary>
    Private Sub InitGrid()
        On Error Resume Next

        Dim iCnt As Integer
        Dim wk As C1.Win.C1FlexGrid.C1FlexGrid

        'Initialize
        'Create columns
        For iCnt = 0 To 1
            If iCnt = 0 Then
                wk = vsg
            Else
                wk = vsgHead
            End If
            With wk
                .Rows.Count = .Rows.Fixed
                .Cols.Count = 10
                .Item(0, 0) = "選択"
                .Item(0, 1) = "ページ番号"
                .Item(0, 2) = "書類名"
                .Item(0, 3) = "摘要"
                ' Columns 4 to 9 are hidden data columns: the used code list, the duplicate list,
                ' report id, UserCode, page and LineNo.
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
                SetGridAllColTextAlignFixed(.Cols, TextAlignEnum.CenterCenter)
                .AllowMerging = AllowMergingEnum.Free
                ' The tree is drawn in column 1, the page text column, using the level 0 and 1
                ' nodes set by CheckMultipleBook.
                .Tree.Style = TreeStyleFlags.CompleteLeaf
                .Tree.Column = 1
            End With
        Next iCnt
        If Err.Number Then Err.Clear()

    End Sub

    ''' <summary>
    ''' Reads a settings XML named after the original PDF and sets the checkboxes from it, without
    ''' user input. It returns whether AutoStart is "TRUE", in any case.
    ''' </summary>
    Private Function DebugMultiBookAutoSelect() As Boolean
        On Error Resume Next
        Dim bResult As Boolean
        Dim strTestFilePdfXml As String
        Dim sHeadList() As String
        Dim rngChk As C1.Win.C1FlexGrid.CellRange
        Dim iAuto As Integer
        Dim iHit As Integer
        ' Replaces the last four characters of the file name, so "a.pdf" becomes "a.xml".
        strTestFilePdfXml = gsPdfFileNameOriginal.Substring(0, gsPdfFileNameOriginal.Length - 4) & ".xml"
        bResult = UCase(GetXmlSettingStr(strTestFilePdfXml, "MultiBook", "AutoStart")) = "TRUE"
        '内訳書自動選択
        sHeadList = Split(GetXmlSettingStr(strTestFilePdfXml, "MultiBook", "Checked"), ";")
        For iAuto = 0 To UBound(sHeadList)
            If Len(sHeadList(iAuto)) > 0 Then
                ' Matches the full, case-sensitive text of column 2 and changes only the first
                ' matching row. The AfterEdit handlers are called so that parent states and
                ' duplicate marks update just as if the user had clicked.
                iHit = vsgHead.FindRow(sHeadList(iAuto), 0, 2, True, True, False)
                If iHit > -1 Then
                    rngChk = vsgHead.GetCellRange(iHit, 0)
                    rngChk.Checkbox = CheckEnum.Checked
                    vsgHead_AfterEdit(vsgHead, New C1.Win.C1FlexGrid.RowColEventArgs(iHit, 0))
                End If
                iHit = vsg.FindRow(sHeadList(iAuto), 0, 2, True, True, False)
                If iHit > -1 Then
                    rngChk = vsg.GetCellRange(iHit, 0)
                    rngChk.Checkbox = CheckEnum.Checked
                    vsg_AfterEdit(vsg, New C1.Win.C1FlexGrid.RowColEventArgs(iHit, 0))
                End If
            End If
        Next iAuto
        ' The Unchecked list is applied after the Checked list, so a name that appears in both
        ' ends up unchecked.
        sHeadList = Split(GetXmlSettingStr(strTestFilePdfXml, "MultiBook", "Unchecked"), ";")
        For iAuto = 0 To UBound(sHeadList)
            If Len(sHeadList(iAuto)) > 0 Then
                iHit = vsgHead.FindRow(sHeadList(iAuto), 0, 2, True, True, False)
                If iHit > -1 Then
                    rngChk = vsgHead.GetCellRange(iHit, 0)
                    rngChk.Checkbox = CheckEnum.Unchecked
                    vsgHead_AfterEdit(vsgHead, New C1.Win.C1FlexGrid.RowColEventArgs(iHit, 0))
                End If
                iHit = vsg.FindRow(sHeadList(iAuto), 0, 2, True, True, False)
                If iHit > -1 Then
                    rngChk = vsg.GetCellRange(iHit, 0)
                    rngChk.Checkbox = CheckEnum.Unchecked
                    vsg_AfterEdit(vsg, New C1.Win.C1FlexGrid.RowColEventArgs(iHit, 0))
                End If
            End If
        Next iAuto
        DebugMultiBookAutoSelect = bResult

        If Err.Number Then Err.Clear()

    End Function


End Class
