' Handles page switching, the property panel for the selected cover items, paper sizing and
' drag-time helpers on the top form. ShowCurrentPage keeps the page combo in step, updates
' glCurrentPage and rebuilds the item controls only when the two-page other-style layout crosses
' between page 1 and a later page. ShowProp merges the values of every item in mtSelectCtrNo into
' mFormProp and uses GetItems to fill the item combo. ChangePaperSize must run CheckPaperSize
' first, because the clamping of items reads the gtPrintStyle sizes it writes. Each routine
' swallows runtime errors and clears Err before returning.
#Region "トップフォーム"

Partial Friend Class FormTop
    Inherits System.Windows.Forms.Form


    '
    '-------------------------------------------------------------------------------
    '       一旦全部のコントロールを初期化して、ページ表示
    '       IN:lPage:ページ番号
    '          
    '-------------------------------------------------------------------------------
    Friend Sub ShowCurrentPage(ByVal lPage As Integer)
        On Error Resume Next
        ' mbLoading is raised below while the combo selection is changed by code, so any path that
        ' re-enters this method during that change returns here at once.
        If mbLoading Then Exit Sub

        Dim i As Integer
        Dim bRefreshCtr As Boolean
        'コマンドバーの選択を変更イベントが重複する為の回避処理Start
        With frmMain.cboMovePage
            If .SelectedIndex >= 0 Then
                ' The combo is only touched when its selected page differs from lPage; if no item
                ' carries lPage as ItemData, the selection is left as it was.
                If CType(frmMain.cboMovePage.Items(.SelectedIndex), ClassComboBoxItem).ItemData <> lPage Then
                    With frmMain.cboMovePage
                        For i = 0 To .Items.Count - 1
                            If CType(frmMain.cboMovePage.Items(i), ClassComboBoxItem).ItemData = lPage Then
                                mbLoading = True
                                .SelectedIndex = i
                                mbLoading = False
                                Exit For
                            End If
                        Next i
                    End With
                End If
            End If
        End With
        'コマンドバーの選択を変更イベントが重複する為の回避処理End

        Select Case lPage
            ' bRefreshCtr is set only under e2PageOtherStyle and only when the move crosses the
            ' page 1 boundary: current 1 to lPage 2 rebuilds, current 3 to lPage 2 does not. An
            ' lPage of 0 or below matches no case and leaves glCurrentPage unchanged.
            Case 1
                If glCurrentPage > 1 And gtPrintStyle.ePrintPageType = genumPrintPage.e2PageOtherStyle Then bRefreshCtr = True
                glCurrentPage = 1
            Case Is >= 2
                If glCurrentPage = 1 And gtPrintStyle.ePrintPageType = genumPrintPage.e2PageOtherStyle Then bRefreshCtr = True
                glCurrentPage = lPage
        End Select

        'パレット更新
        RefreshPaper()

        ' In design work mode the text boxes are always unloaded, even when the page style does
        ' not change.
        If geWorkMode = genumWorkMode.eDesign Then UnloadUTextboxs(0)

        ' Rebuild: the text boxes and covers are unloaded, the drag ends, then the control set for
        ' page 1, or set 2 for every later page, is loaded; in print mode the input text is shown
        ' and selected again.
        If bRefreshCtr = True Then
            UnloadUTextboxs(0)
            UnloadUCovers(0)

            Call DragEnd()

            If glCurrentPage = 1 Then
                LoadCtr(1)
                If geAppMode = genumAppMode.ePrint Then
                    DispInputC() '文字表示
                    SetCtrText() '文字選択
                End If
            Else
                LoadCtr(2)
                If geAppMode = genumAppMode.ePrint Then
                    DispInputC() '文字表示
                    SetCtrText() '文字選択
                End If
            End If
            ' Index 0 is skipped; every later cover is enabled after the reload.
            For i = 1 To uCovers.Length - 1
                uCovers(i).Enabled = True
                If uCovers(i).Kind = genumCoverItemKind.eGridT Then
                End If
            Next i
            ' Design mode refills the item list without selecting an entry, print mode calls
            ' frmMain.ShowSyorui(True).
            Select Case geAppMode
                Case genumAppMode.eDesign
                    GetItems(True)
                Case genumAppMode.ePrint
                    frmMain.ShowSyorui(True)
            End Select
        End If

        Select Case geAppMode
            Case genumAppMode.eDesign, genumAppMode.ePrint
                ' bEnable is always True here, so in design and print modes the grid tool button
                ' is enabled on every page change.
                Dim bEnable As Boolean = True
                frmTool.GetOptionObject(genumToolButton.eGridDB).Enabled = bEnable
        End Select

        frmMain.ChangeMenuTlb()

        ' Reached even after an error, because Resume Next carries on to these lines.
        frmMain.Cursor = Cursors.Default
        If Err.Number <> 0 Then Err.Clear()
    End Sub

    '
    '-------------------------------------------------------------------------------
    '       編集ページ数のカウント
    '       返り値=編集ページ数 1 or 2
    '       呼び出し元:なし
    '-------------------------------------------------------------------------------
    Friend Function CountEditPages(ByVal bInit As Boolean, bCheckCboPage As Boolean) As Integer
        On Error Resume Next

        ' The edit page count is fixed at 1; the checks below only compare it with the page combo.
        CountEditPages = 1
        '入力モード時
        If geWorkMode = genumWorkMode.eInput Then
            '入力時に２面あったが、１面指定の場合の対応
            If bCheckCboPage Then
                ' When the combo lists a different number of pages than 1, the currently selected
                ' page number is kept in glReturnPage before the combo is switched by
                ' ShowMovePageInputMode(False).
                If CountEditPages <> frmMain.cboMovePage.Items.Count Then
                    If frmMain.cboMovePage.SelectedIndex >= 0 Then
                        glReturnPage = CType(frmMain.cboMovePage.Items(frmMain.cboMovePage.SelectedIndex), ClassComboBoxItem).ItemData
                    End If
                    frmMain.ShowMovePageInputMode(False)
                End If
            End If
        End If

        If Err.Number <> 0 Then Err.Clear()
    End Function

    ''' <summary>
    ''' Returns the zero-based first data row of a page. Page 1 is always 0; a print page type other
    ''' than the two cases below also gives 0, the function's default.
    ''' </summary>
    Friend Function GetHeadRowFromPage(ByVal lPage As Integer) As Integer
        On Error Resume Next
        With gtPrintStyle
            If lPage = 1 Then
                GetHeadRowFromPage = 0
            Else
                Select Case gtPrintStyle.ePrintPageType
                    Case genumPrintPage.e2PageSameStyle
                        ' Every page has l1stPageRows rows: with 20 rows, page 3 starts at row 40.
                        GetHeadRowFromPage = .l1stPageRows * (lPage - 1)
                    Case genumPrintPage.e2PageOtherStyle
                        ' With l2ndPageRows of 0 or below the result stays 0 for every later page.
                        If .l2ndPageRows > 0 Then
                            ' With the same data mode the later pages continue after page 1: 20
                            ' first-page rows and 30 later rows put page 3 at 20 + 30 = 50. With
                            ' differing modes page 1's rows are not counted, so page 3 starts at
                            ' 30.
                            If .l1stDataMode = .l2ndDataMode Then
                                If .l1stPageRows > 0 Then GetHeadRowFromPage = .l1stPageRows
                                GetHeadRowFromPage = GetHeadRowFromPage + .l2ndPageRows * (lPage - 2)
                            Else
                                GetHeadRowFromPage = GetHeadRowFromPage + .l2ndPageRows * (lPage - 2)
                            End If
                        End If
                End Select
            End If
        End With
        If Err.Number <> 0 Then Err.Clear()
    End Function
    '
    '-------------------------------------------------------------------------------
    '       プロパティフォームの中身を新しく作りなおす
    '       呼び出し元：SelectCtr
    '-------------------------------------------------------------------------------
    Friend Sub ShowProp()
        On Error Resume Next
        Dim uCover As UserCover = Nothing
        Dim nSelectCtrCount As Integer
        With mFormProp
            Dim i As Integer
            Dim j As Integer
            Dim sValue() As String
            Dim bVisible() As Boolean
            Dim wLongSyubetu As Integer
            ' Slot 0 of mtSelectCtrNo is not used, so the selection count is Length - 1 and the
            ' first selected item is at index 1.
            nSelectCtrCount = mtSelectCtrNo.Length - 1
            If nSelectCtrCount = 0 Then
                .ClearProp()
            Else
                ' 51 value slots, 0 to 50, matching the property indices read from each cover.
                ReDim sValue(50)
                ReDim bVisible(.grid.Rows.Count - 1)
                If mtSelectCtrNo(1).IsUCovers Then
                    uCover = uCovers(mtSelectCtrNo(1).Index)
                Else
                End If
                ' RefreshSyubetu sets the grid rows for this item's kind; the row heights it
                ' leaves are then read to find which rows the first item shows.
                .RefreshSyubetu(uCover.Kind, uCover.Flg)

                For i = .grid.Rows.Fixed To .grid.Rows.Count - 1
                    bVisible(i) = .grid.Rows(i).HeightDisplay > 0
                Next i

                'データがなければ空白を、複数選択であればどのコントロールにもついてる同じ値
                For i = 0 To 50
                    sValue(i) = mdlProc.ThatsNull(uCover.Value(i))
                Next

                '共通の種別がなければセット－１の状態に戻す
                wLongSyubetu = uCover.Kind * 10 + uCover.Flg
                ' For each further selected item the rows are rechecked for its kind: a row stays
                ' visible only if it is visible for every item, and any value that differs between
                ' items is blanked.
                For j = 2 To mtSelectCtrNo.Length - 1
                    If mtSelectCtrNo(j).IsUCovers Then
                        uCover = uCovers(mtSelectCtrNo(j).Index)
                    Else
                    End If
                    .RefreshSyubetu(uCover.Kind, uCover.Flg)

                    For i = .grid.Rows.Fixed To .grid.Rows.Count - 1
                        If .grid.Rows(i).HeightDisplay = 0 Then bVisible(i) = False
                    Next i

                    For i = 0 To 50
                        If mdlProc.ThatsNull(sValue(i)) <> mdlProc.ThatsNull(uCover.Value(i)) Then sValue(i) = ""
                    Next i

                    ' Kind and Flg are folded into one number, e.g. Kind 3 and Flg 1 give 31; if
                    ' any item gives a different number the result becomes -1, meaning mixed
                    ' kinds.
                    If wLongSyubetu <> uCover.Kind * 10 + uCover.Flg Then wLongSyubetu = -1
                Next
                ' Rows hidden for any selected item are given height 0, after RefreshSyubetu has
                ' been run for the last item.
                For i = .grid.Rows.Fixed To .grid.Rows.Count - 1
                    If bVisible(i) = False Then
                        .grid.Rows(i).Height = 0
                    End If
                Next i
                For i = 0 To 50
                    ' The eKind slot is not copied from the merged values; Kind is set separately
                    ' below.
                    If i <> mdlMain.genumCovProp.eKind Then
                        .Value(i) = mdlProc.ThatsNull(sValue(i))
                    End If
                Next

                ' A multiple selection of mixed kinds shows Kind -1, sets eSData5 to -1 and uses
                ' the general edit help topic.
                If mtSelectCtrNo.Length - 1 > 1 And wLongSyubetu = -1 Then
                    .Kind = -1
                    .Value(genumCovProp.eSData5) = -1
                    frmProp.SetHelpContextID(genumHelpId.eEdit)
                Else
                    ' Slot 5 of the merged values decides the kind: a numeric value is used
                    ' directly as Kind, otherwise the classified kind is used, and the help topic
                    ' follows the classified kind.
                    Dim eKind As genumCoverItemKind = mdlProc.ClassifyKind(sValue(5))
                    If IsNumeric(sValue(5)) Then
                        .Kind = mdlProc.ThatsNullInt(sValue(5))
                    Else
                        .Kind = eKind
                    End If
                    Select Case eKind
                        Case genumCoverItemKind.eTextDB
                            frmProp.SetHelpContextID(genumHelpId.ePropData)
                        Case genumCoverItemKind.eText
                            frmProp.SetHelpContextID(genumHelpId.ePropText)
                        Case genumCoverItemKind.eLine
                            frmProp.SetHelpContextID(genumHelpId.ePropLine)
                        Case genumCoverItemKind.ePicture
                            frmProp.SetHelpContextID(genumHelpId.ePropPic)
                    End Select
                End If

                ' With several items selected the item combo is emptied; with one item it is
                ' filled when empty and the entry whose ItemData equals the cover's ID is
                ' selected.
                If mtSelectCtrNo.Length - 1 > 1 Then
                    .cboItem.Items.Clear()
                Else
                    If .cboItem.Items.Count = 0 Then
                        ' Tag is "NO" only while the combo is filled and selected by code, and is
                        ' reset to empty right after.
                        .cboItem.Tag = "NO"
                        GetItems(False)
                        .cboItem.Tag = ""
                    End If
                    For i = 0 To .cboItem.Items.Count - 1
                        If CType(.cboItem.Items(i), ClassComboBoxItem).ItemData = uCover.ID Then
                            .cboItem.Tag = "NO"
                            .cboItem.SelectedIndex = i
                            .cboItem.Tag = ""
                            Exit For
                        End If
                    Next i
                End If
            End If
        End With

        ' Line items are repainted after the panel is rebuilt.
        RefreshLine()

        If Err.Number <> 0 Then Err.Clear()
    End Sub
    '
    '-------------------------------------------------------------------------------
    '       プロパティフォームにカスタムボタンの選択
    '-------------------------------------------------------------------------------
    Private Sub GetItems(Optional ByVal bNoSelectMode As Boolean = False)
        On Error Resume Next
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        ' Row 0 holds each item's cover ID and row 1 its sort key; both arrays are sized to
        ' uCovers so that every cover can take a slot.
        Dim wItems(1, uCovers.Length - 1) As Integer
        Dim wSwap As Integer
        Dim sSwap As String
        Dim sItem(uCovers.Length - 1) As String
        Dim lLastVisibleItems As Integer
        i = 0
        For Each uCover As UserCover In uCovers
            ' Only covers whose Tag is above 0 are listed; i counts the listed covers, so it is
            ' both the slot and the position used in the keys.
            If mdlProc.ThatsNullInt(uCover.Tag) > 0 Then
                Select Case mdlProc.ClassifyKind(uCover.Kind)
                    Case genumCoverItemKind.eLine
                        wItems(0, i) = uCover.ID
                        wItems(1, i) = 4000 + i
                        If uCover.Flg = genumCoverItemLineFlg.eLine Then
                            sItem(i) = "線（直線）"
                        Else
                            sItem(i) = "線（四角）"
                        End If
                    Case genumCoverItemKind.eTextDB
                        wItems(0, i) = uCover.ID
                        ' Data items sort by Kind * 10 - Flg rather than by position.
                        wItems(1, i) = (uCover.Kind * 10) - uCover.Flg
                        sItem(i) = "表紙データ　" & gclsCover.Title(uCover.Kind, uCover.Flg)
                    Case genumCoverItemKind.eGridT
                        wItems(0, i) = uCover.ID
                        wItems(1, i) = 6000 + i
                        sItem(i) = "内訳書"
                    Case genumCoverItemKind.ePicture
                        wItems(0, i) = uCover.ID
                        wItems(1, i) = 5000 + i
                        sItem(i) = "ピクチャー"
                    Case genumCoverItemKind.eText
                        wItems(0, i) = uCover.ID
                        wItems(1, i) = 1000 + i
                        sItem(i) = "テキスト　" & uCover.Data
                End Select
                i = i + 1
            End If
        Next

        ' -1 when no cover is listed, which leaves the sort and fill loops empty.
        lLastVisibleItems = i - 1

        'ソート
        For i = 0 To lLastVisibleItems - 1
            For j = i + 1 To lLastVisibleItems
                If wItems(1, i) > wItems(1, j) Then
                    For k = 0 To 1
                        wSwap = wItems(k, i)
                        wItems(k, i) = wItems(k, j)
                        wItems(k, j) = wSwap
                    Next k
                    sSwap = sItem(i)
                    sItem(i) = sItem(j)
                    sItem(j) = sSwap
                End If
            Next j
        Next i

        With frmProp.cboItem
            ' The ItemData of the current selection, or -1 when nothing is selected, is kept so
            ' the same cover can be selected again after the list is rebuilt.
            If .SelectedIndex >= 0 Then
                wSwap = CType(frmProp.cboItem.Items(.SelectedIndex), ClassComboBoxItem).ItemData
            Else
                wSwap = -1
            End If
            .Items.Clear()
            For i = 0 To lLastVisibleItems
                .Items.Add(New ClassComboBoxItem(mdlProc.ThatsNull(sItem(i)), wItems(0, i)))
                If wItems(0, i) = wSwap And bNoSelectMode = False Then .SelectedIndex = i
            Next i
            ' When the previous item is gone and selection is allowed, the first entry is chosen;
            ' with bNoSelectMode True no entry is selected.
            If .SelectedIndex < 0 And bNoSelectMode = False Then .SelectedIndex = 0
        End With
        If Err.Number <> 0 Then Err.Clear()
    End Sub

    ''' <summary>
    ''' Selects the listed cover with the given ID as if it had been clicked, by sending a left
    ''' button down and up to its handlers.
    ''' </summary>
    Friend Sub SelectCtrID(ByVal nCtrID As Integer)
        On Error Resume Next

        Dim idx As Integer
        For Each uCover As UserCover In uCovers
            ' The Tag value is used as the index into uCovers for the simulated click and is
            ' compared with mnCurrentUCover, so an already current cover is not clicked again.
            idx = mdlProc.ThatsNullInt(uCover.Tag)
            If idx > 0 And uCover.ID = nCtrID Then
                If idx <> mnCurrentUCover Then
                    uCover_MouseDown(uCovers(idx), New System.Windows.Forms.MouseEventArgs(Windows.Forms.MouseButtons.Left, 0, 0, 0, 0))
                    uCover_MouseUp(uCovers(idx), New System.Windows.Forms.MouseEventArgs(Windows.Forms.MouseButtons.Left, 0, 0, 0, 0))
                End If
                Exit For
            End If
        Next
        If Err.Number <> 0 Then Err.Clear()
    End Sub

    ''' <summary>
    ''' Returns the first listed cover with the given ID, or Nothing when none has it.
    ''' </summary>
    Private Function GetCtrID2Object(ByVal nCtrID As Integer) As UserCover
        On Error Resume Next
        GetCtrID2Object = Nothing
        Dim idx As Integer
        For Each uCover As UserCover In uCovers
            idx = mdlProc.ThatsNullInt(uCover.Tag)
            If idx > 0 And uCover.ID = nCtrID Then
                GetCtrID2Object = uCover
                Exit For
            End If
        Next
        If Err.Number <> 0 Then Err.Clear()
    End Function

    ''' <summary>
    ''' Returns one more than the highest Tag among listed covers: Tags 1, 2 and 5 give 6, and no
    ''' listed cover gives 1. It reads Tag, not ID.
    ''' </summary>
    Private Function GetCtrMaxID() As Integer
        On Error Resume Next
        Dim nMax As Integer = 0
        Dim idx As Integer
        For Each uCover As UserCover In uCovers
            idx = mdlProc.ThatsNullInt(uCover.Tag)
            If idx > 0 Then
                If nMax < idx Then nMax = idx
            End If
        Next
        GetCtrMaxID = nMax + 1
        If Err.Number <> 0 Then Err.Clear()
    End Function

    '
    '-------------------------------------------------------------------------------
    '       呼ばれた時点で編集中のカスタムボタンを保存してから消す
    '       編集中＝uActiveIndexが-1以外
    '       呼ばれる場所:ボタンのクリック直後、表示切替ボタン(編集ページ数が1の時)
    '-------------------------------------------------------------------------------
    Friend Sub CheckEditingUTxt()
        On Error Resume Next
        ' Only text box 1 is checked; its design mode is dropped to eNone before all text boxes
        ' are unloaded.
        If IsLoadedCtr(uTextBoxs, 1) Then
            If uTextBoxs(1).Mode = genumUserTextMode.eDesign Then uTextBoxs(1).Mode = genumUserTextMode.eNone
            UnloadUTextboxs(0)
        End If
        If Err.Number <> 0 Then Err.Clear()
    End Sub
    '
    '-------------------------------------------------------------------------------
    '       用紙を整え、プリンタに設定、拡大率を必要に応じて変更
    '       呼び出し:btnSize_Click
    '-------------------------------------------------------------------------------
    Friend Sub ChangePaperSize()
        On Error Resume Next
        Dim lR As Integer
        Dim lB As Integer
        Dim uCover As UserCover
        Dim lBounds(3) As Integer

        ' CheckPaperSize comes first because it writes the page sizes in gtPrintStyle and picPaper
        ' that the paper redraw and the item clamping below use.
        Call CheckPaperSize()

        RefreshPaper()
        RefreshScrollBase()

        Call DragEnd()

        dlgStyle.Ptn2 = gtPrintStyle.ePrintOrientation

        ' Every cover takes the new orientation, and its bounds are fitted to the new page.
        For Each uCover In uCovers
            With uCover
                .Value(mdlMain.genumCovProp.ePtn2) = gtPrintStyle.ePrintOrientation
                Select Case .Kind
                    Case genumCoverItemKind.eGridT
                        ' A grid item stretches to the right margin: X2mm is the page width less
                        ' its left edge and the right margin, floored at 0.
                        lR = gtPrintStyle.nPageWidthRealMm - .X1mm - mdlProc.ThatsNullNum(dlgOption.GetOption(genumPrintOption.eMarginRight))
                        If lR < 0 Then lR = 0
                        .X2mm = lR
                        lB = gtPrintStyle.nPageHeightRealMm - .Y1mm - mdlProc.ThatsNullNum(dlgOption.GetOption(genumPrintOption.eMarginBottom))
                        ' The bottom is cut down to a whole number of 40-pixel steps in mm; if
                        ' that step were 10 mm, a space of 257 would become 250.
                        lB = Int(lB / mdlProc.GetScalePixelsToMm(40)) * mdlProc.GetScalePixelsToMm(40) '40ピクセルの桁で切り捨て
                        If lB < 0 Then lB = 0
                        .Y2mm = lB
                        ' Only the location is applied; the width and height passed as 0 are
                        ' ignored with BoundsSpecified.Location.
                        .SetBounds(.X1ShowPos, .Y1ShowPos, 0, 0, BoundsSpecified.Location)
                    Case Else
                        lBounds(0) = .X1Twip
                        lBounds(1) = .Y1Twip
                        lBounds(2) = .X2Twip
                        lBounds(3) = .Y2Twip
                        ' CheckPosTwips adjusts the four twip bounds through the array, which are
                        ' then written back to the cover.
                        CheckPosTwips(lBounds(0), lBounds(1), lBounds(2), lBounds(3))
                        .X1Twip = lBounds(0)
                        .Y1Twip = lBounds(1)
                        .X2Twip = lBounds(2)
                        .Y2Twip = lBounds(3)
                        .SetBounds(.X1ShowPos, .Y1ShowPos, 0, 0, BoundsSpecified.Location)
                End Select
            End With
        Next
        If Err.Number <> 0 Then Err.Clear()
    End Sub
    '
    '-------------------------------------------------------------------------------
    '       拡大縮小率の計算
    '-------------------------------------------------------------------------------
    Private Sub CheckPaperSize()
        ' An error in the printer setup jumps to L0, so the page sizes below are still written.
        On Error GoTo L0
        Dim nHeightPix As Integer = 0
        Dim nWidthPix As Integer = 0
        Select Case gtPrintStyle.ePrintSize
            Case mdlMain.genumPrintSize.eA4
                ' Sizes in pixels are the paper's mm converted at the edit zoom; a size other than
                ' A4 or B5 leaves both at 0.
                nHeightPix = mdlProc.GetScaleMmToPixels(297) * gcZoomEditPer
                nWidthPix = mdlProc.GetScaleMmToPixels(210) * gcZoomEditPer
            Case mdlMain.genumPrintSize.eB5
                nHeightPix = mdlProc.GetScaleMmToPixels(257) * gcZoomEditPer
                nWidthPix = mdlProc.GetScaleMmToPixels(182) * gcZoomEditPer
        End Select

        Select Case gtPrintStyle.ePrintSize
            Case mdlMain.genumPrintSize.eA4
                ' The print document and, when present, the preview printer are set to the same
                ' paper kind.
                frmPrint.doc.PageLayout.PageSettings.PaperKind = Printing.PaperKind.A4
                If frmPrint.prev.PreviewPane.PrinterSettings IsNot Nothing Then
                    frmPrint.prev.PreviewPane.PrinterSettings.DefaultPageSettings.PaperSize = frmPrint.GetPaperSizeFromKind(Printing.PaperKind.A4)
                End If
            Case mdlMain.genumPrintSize.eB5
                frmPrint.doc.PageLayout.PageSettings.PaperKind = Printing.PaperKind.B5
                If frmPrint.prev.PreviewPane.PrinterSettings IsNot Nothing Then
                    frmPrint.prev.PreviewPane.PrinterSettings.DefaultPageSettings.PaperSize = frmPrint.GetPaperSizeFromKind(Printing.PaperKind.B5)
                End If
        End Select
L0:
        On Error Resume Next
        ' eTate keeps the short side as width (210 by 297 for A4); eYoko swaps the pixel and mm
        ' sizes.
        Select Case gtPrintStyle.ePrintOrientation
            Case mdlMain.genumPrintOrientation.eTate
                gtPrintStyle.nPageWidth = nWidthPix
                gtPrintStyle.nPageHeight = nHeightPix
                gtPrintStyle.nPhysicalPageWidth = nWidthPix
                gtPrintStyle.nPhysicalPageHeight = nHeightPix
                Select Case gtPrintStyle.ePrintSize
                    Case mdlMain.genumPrintSize.eA4
                        gtPrintStyle.nPageWidthRealMm = 210
                        gtPrintStyle.nPageHeightRealMm = 297
                    Case mdlMain.genumPrintSize.eB5
                        gtPrintStyle.nPageWidthRealMm = 182
                        gtPrintStyle.nPageHeightRealMm = 257
                End Select
            Case mdlMain.genumPrintOrientation.eYoko
                gtPrintStyle.nPageWidth = nHeightPix
                gtPrintStyle.nPageHeight = nWidthPix
                gtPrintStyle.nPhysicalPageWidth = nHeightPix
                gtPrintStyle.nPhysicalPageHeight = nWidthPix
                Select Case gtPrintStyle.ePrintSize
                    Case mdlMain.genumPrintSize.eA4
                        gtPrintStyle.nPageWidthRealMm = 297
                        gtPrintStyle.nPageHeightRealMm = 210
                    Case mdlMain.genumPrintSize.eB5
                        gtPrintStyle.nPageWidthRealMm = 257
                        gtPrintStyle.nPageHeightRealMm = 182
                End Select
        End Select

        ' The paper box and the drag rectangle are given the new page size so dragging is limited
        ' to it.
        picPaper.Width = gtPrintStyle.nPageWidth
        picPaper.Height = gtPrintStyle.nPageHeight
        mcDragRect.PaperWidth = gtPrintStyle.nPageWidth
        mcDragRect.PaperHeight = gtPrintStyle.nPageHeight

        If Err.Number <> 0 Then Err.Clear()
    End Sub
    
    ''' <summary>
    ''' Repaints each listed line item, unless mbNoRefreshMode is set.
    ''' </summary>
    Private Sub RefreshLine()
        On Error Resume Next

        If mbNoRefreshMode = False Then
            For Each uCover As UserCover In uCovers
                If mdlProc.ThatsNullInt(uCover.Tag) > 0 Then
                    If uCover.Kind = genumCoverItemKind.eLine Then
                        uCover.Refresh()
                    End If
                End If
            Next
        End If
        If Err.Number <> 0 Then Err.Clear()
    End Sub

    Private Sub MoveScreenDrag()
        On Error Resume Next
        Dim nX As Integer
        Dim nY As Integer
        ' Runs at most once every 0.1 s of DateAndTime.Timer, so a drag held near an edge scrolls
        ' at a steady rate.
        If DateAndTime.Timer - mwDragTime > 0.1 Then
            mwDragTime = DateAndTime.Timer
            If mdlProc.GetMousePos(nX, nY) Then
                Dim bMove As Boolean = False
                ' The scroll zone is within two scroll bar widths of the right or bottom edge, and
                ' within one width of the left or top edge.
                Dim wSB As Integer = SystemInformation.VerticalScrollBarWidth
                Dim p As Point = PointToClient(New Point(nX, nY))
                nX = p.X
                nY = p.Y
                With scrH
                    If nX > ClientSize.Width - wSB * 2 Then
                        ' Maximum - LargeChange + 1 is the highest value a user can reach with the
                        ' bar, so a step by SmallChange is clamped to it and a step back is
                        ' clamped to 0.
                        If .Value < .Maximum - .LargeChange + 1 Then
                            If .Value + .SmallChange <= .Maximum - .LargeChange + 1 Then
                                .Value = .Value + .SmallChange
                            Else
                                .Value = .Maximum - .LargeChange + 1
                            End If
                            bMove = True
                        End If
                    Else
                        If nX < wSB Then
                            If .Value > 0 Then
                                If .Value - .SmallChange >= 0 Then
                                    .Value = .Value - .SmallChange
                                Else
                                    .Value = 0
                                End If
                                bMove = True
                            End If
                        End If
                    End If
                End With
                With scrV
                    If nY > ClientSize.Height - wSB * 2 Then
                        If .Value < .Maximum - .LargeChange + 1 Then
                            If .Value + .SmallChange < .Maximum - .LargeChange + 1 Then
                                .Value = .Value + .SmallChange
                                bMove = True
                            Else
                                .Value = .Maximum - .LargeChange + 1
                            End If
                        End If
                    Else
                        If nY < wSB Then
                            If .Value > 0 Then
                                If .Value - .SmallChange > 0 Then
                                    .Value = .Value - .SmallChange
                                Else
                                    .Value = 0
                                End If
                                bMove = True
                            End If
                        End If
                    End If
                End With
            End If
        End If
        If Err.Number <> 0 Then Err.Clear()
    End Sub


    ''' <summary>
    ''' Sets an item's height so its bottom stays above the bottom margin, in whole steps of EG
    ''' pixels, 20 at the edit zoom.
    ''' </summary>
    Private Sub Check97Height(ByVal uCoverTarget As UserCover, ByVal bY1Mode As Boolean)
        On Error Resume Next
        Dim nY As Integer
        Dim nY2 As Integer
        Dim EG As Integer


        ' bY1Mode takes the top from the item itself; otherwise the top is taken from the drag
        ' rectangle.
        If bY1Mode = True Then
            nY = uCoverTarget.Y1ShowPos
        Else
            nY = mcDragRect.Top
        End If
        EG = 20 * gcZoomEditPer

        ' nY2 is the space from the top down to the bottom margin line.
        nY2 = picPaper.ClientRectangle.Height - mdlProc.GetScaleMmToPixels(mdlProc.ThatsNullNum(dlgOption.GetOption(genumPrintOption.eMarginBottom))) * gcZoomEditPer
        nY2 = nY2 - nY
        ' Too little space fixes the height at EG and moves the item up: paper 1000, margin 50 and
        ' top 940 leave 10, so the height becomes 20 and the top 930.
        If nY2 < EG Then
            nY2 = EG
            uCoverTarget.Y1ShowPos = picPaper.ClientRectangle.Height - mdlProc.GetScaleMmToPixels(mdlProc.ThatsNullNum(dlgOption.GetOption(genumPrintOption.eMarginBottom))) * gcZoomEditPer - nY2
            uCoverTarget.Top = uCoverTarget.Y1ShowPos
            mcDragRect.Top = uCoverTarget.Y1ShowPos
        Else
            ' Otherwise the space is floored to a whole step: 50 pixels with EG 20 gives a height
            ' of 40.
            nY2 = Int(nY2 / EG) * EG    '20ピクセルの桁で切り捨て
        End If
        uCoverTarget.Y2ShowPos = nY2
        If Err.Number <> 0 Then Err.Clear()
    End Sub

End Class

#End Region
