' Switches the cover editing surface between design, input and preview work modes, and handles the
' text-box, resize-handle and selection commands used in those modes. ShowDispInput hides the tool
' windows and, unless gbLoadedInputText is already True, builds one UserTextBox per cover item
' through DispInputC or DispInputT depending on gclsCover.Ptn3. uTextBox_Change then writes typed
' text back into the matching uCovers entry and raises the save flags. ShowDispDesign unloads
' those boxes and re-enables the cover items for moving, while ShowDispPreview ends any drag and
' hands rendering to frmPrint. The routines share uCovers, uTextBoxs, mtSelectCtrNo,
' mnCurrentUCover and the global mode values, and most of them skip failing statements with On
' Error Resume Next.
Partial Friend Class FormTop
    Inherits System.Windows.Forms.Form
    '================================================================================
    '   Member Variable
    '================================================================================

    '================================================================================
    '   (d) Timer event / Control event / Original event
    '================================================================================
    Private Sub uTextBox_Change(Sender As Object, e As UserTextChangeEventArgs)
        ' Any failing statement is skipped and the error is cleared at the end. If the sender is
        ' not a UserTextBox, reading Index fails and nIndex keeps its initial value of 0.
        On Error Resume Next
        Dim nIndex As Integer, nControlIndex As Integer, nCtrlTextIndex As Integer, sText As String
        Dim nKind As Integer, nFlg As Integer, nHeight As Integer

        ' nIndex is the box's slot in uTextBoxs, and e carries which of the box's two text slots
        ' changed together with its new text.
        nIndex = (TryCast(Sender, UserTextBox)).Index
        nCtrlTextIndex = e.nTextIndex
        sText = e.sText

        ' mbLoading is True while DispInputT or DispInputC fill the boxes, so text assigned from
        ' cover data is not written back and does not mark the document as changed.
        If mbLoading = False Then
            If geWorkMode = genumWorkMode.eInput Then
                ' The box finds its cover item through ParentControlIndex, which the builders set
                ' to the cover index.
                nControlIndex = uTextBoxs(nIndex).ParentControlIndex

                nKind = uCovers(nControlIndex).Kind
                nFlg = uCovers(nControlIndex).Flg
                ' The height is read before Data is written so the check below can tell whether
                ' the new data resized the cover item.
                nHeight = uCovers(nControlIndex).Height

                ' Plain text items take the box's slot 0 text, and DB-backed text items take the
                ' text carried by the event. Items of other classes keep their Data unchanged, but
                ' the save flags are still raised.
                Select Case ClassifyKind(nKind)
                    Case genumCoverItemKind.eText
                        uCovers(nControlIndex).Data = uTextBoxs(nIndex).Text(0)
                    Case genumCoverItemKind.eTextDB
                        uCovers(nControlIndex).Data = sText
                End Select

                ' If storing the data changed the item's height, the box's source height is
                ' updated to match, so the box and its item stay the same size.
                If nHeight <> uCovers(nControlIndex).Height Then
                    uTextBoxs(nIndex).SourceCtrHeight = uCovers(nControlIndex).Height
                End If

                glNeedSave1 = 1
                glNeedSave2 = 1
            End If
        End If
        If Err.Number Then Err.Clear()
    End Sub

    ''' <summary>
    ''' The edit menu state is re-evaluated when the box gets focus, and the box is brought to the
    ''' front so overlapping boxes do not cover it.
    ''' </summary>
    Private Sub uTextBox_GotFocus(sender As Object, e As System.EventArgs)
        On Error Resume Next
        Dim nIndex As Integer

        nIndex = (TryCast(sender, UserTextBox)).Index
        CheckEnabledMenuEdit()

        uTextBoxs(nIndex).BringToFront()
        If Err.Number Then Err.Clear()
    End Sub

    ''' <summary>
    ''' Only the box index is resolved here; leaving a box changes no state.
    ''' </summary>
    Private Sub uTextBox_Leave(sender As Object, e As System.EventArgs)
        On Error Resume Next
        Dim nIndex As Integer

        nIndex = (TryCast(sender, UserTextBox)).Index

        If Err.Number Then Err.Clear()
    End Sub

    ''' <summary>
    ''' Ends a drag or selection. The mode-dependent cleanup runs only when geWorkMode is 0, while
    ''' the selection reset after it always runs.
    ''' </summary>
    Private Sub DragEnd()
        On Error Resume Next
        If geWorkMode <> 0 Then
        Else
            ' When there is no current cover item and uTextBoxs holds exactly two slots, box 1 is
            ' taken out of design mode before UnloadUTextboxs(0) is called.
            If (mnCurrentUCover = 0) And (uTextBoxs.Length = 2) Then
                If uTextBoxs(1).Mode = genumUserTextMode.eDesign Then
                    uTextBoxs(1).Mode = genumUserTextMode.eNone
                End If

                UnloadUTextboxs(0)
            End If

            mFormProp.RefreshSyubetu(-1, 0)

            GetItems(True)
            ' The drag rectangle is hidden and the drag-timer flag is cleared, so later timer or
            ' mouse handling no longer treats a drag as active.
            shpDrag.Visible = False
            mbDragTimerOn = False
        End If
        ' ShowEdge(0) passes an empty bit mask, which hides all eight resize handles.
        mnCurrentUCover = 0
        ClearSelectCtr()
        ShowEdge(0)
        RefreshLine()

        CheckEnabledMenuEdit()
        Refresh()
        If Err.Number Then Err.Clear()
    End Sub

    '================================================================================
    '   (f) Function
    '================================================================================

    Private Sub DispInputT()
        ' Builds the two-slot input boxes. The loop starts at cover index 1, and box index t
        ' always equals cover index i, so uTextBoxs(i) belongs to uCovers(i). Items of kind eBuf,
        ' eText, eZenhanText or eKouhanText get no box here.
        On Error Resume Next
        Dim i, t, n As Integer
        Dim s(1) As String
        t = 1
        mbLoading = True
        '座標データ(uCovers)分ループ
        For i = 1 To uCovers.Length - 1
            ' Each cover item is disabled while its box sits over it with the same bounds.
            uCovers(i).Enabled = False

            Select Case uCovers(i).Kind
                Case genumCoverItemKind.eBuf, genumCoverItemKind.eText, genumCoverItemKind.eZenhanText, genumCoverItemKind.eKouhanText
                Case Else
                    t = i
                    ' If the cover index is past the end of uTextBoxs, MakeUTextBoxInstance is
                    ' called for that index before the box is used.
                    If t >= uTextBoxs.Length Then
                        MakeUTextBoxInstance(t)
                    End If
                    With uTextBoxs(t)
                        .Index = t
                        ' An empty FontName falls back to msDefaultFont. A font size of 0 or less
                        ' leaves the box's current size unchanged.
                        If Len(uCovers(i).FontName) > 0 Then .FontName = uCovers(i).FontName Else .FontName = msDefaultFont
                        If uCovers(i).FontSize > 0 Then .FontSize = uCovers(i).FontSize
                        .FontBold = uCovers(i).FontBold
                        .ParentControlIndex = i

                        ' Both slot texts are reset for each item so that values from the previous
                        ' item are not carried over.
                        s(0) = ""
                        s(1) = ""
                        Select Case ThatsNullInt(uCovers(i).Kind)
                            Case genumCoverItemKind.eText
                                ' Slot 1 is set to False through the box's default indexed
                                ' property, and only slot 0 is filled, from gclsCover.Value with a
                                ' fourth argument of 1.
                                uTextBoxs(t)(1) = False
                                s(0) = gclsCover.Value(uCovers(i).Kind, uCovers(i).Flg, 0, 1, genumCoverSyoruiType.eNothing, genumHeadSyoruiType.eNothing)

                            ' For DB-backed and grid-number kinds, slot 0 is set to False and slot
                            ' 1 receives the value fetched with a fourth argument of 0.
                            Case genumCoverItemKind.eTextDB, genumCoverItemKind.eGridH, genumCoverItemKind.eGridP,
                                 genumCoverItemKind.eSyuruiDef1, genumCoverItemKind.eSyuruiDef2, genumCoverItemKind.eDpfNo,
                                 genumCoverItemKind.eSyukanNo
                                uTextBoxs(t)(0) = False
                                s(1) = gclsCover.Value(uCovers(i).Kind, uCovers(i).Flg, 0, 0, genumCoverSyoruiType.eNothing, genumHeadSyoruiType.eNothing)

                            ' eGridT fills slot 0 with the value for argument 1 and slot 1 with
                            ' the value for argument 2. Slot 1 is disabled only when Flg is 1.
                            Case genumCoverItemKind.eGridT
                                If uCovers(i).Flg = 1 Then
                                    .TextEnabled(1) = False
                                End If
                                s(0) = gclsCover.Value(uCovers(i).Kind, uCovers(i).Flg, 0, 1, genumCoverSyoruiType.eNothing, genumHeadSyoruiType.eNothing)
                                s(1) = gclsCover.Value(uCovers(i).Kind, uCovers(i).Flg, 0, 2, genumCoverSyoruiType.eNothing, genumHeadSyoruiType.eNothing)

                            ' eOption shows the item's stored Data rather than a gclsCover lookup.
                            Case genumCoverItemKind.eOption
                                uTextBoxs(t)(1) = False
                                s(0) = uCovers(i).Data

                            Case Else
                                s(0) = gclsCover.Value(uCovers(i).Kind, uCovers(i).Flg, 0, 1, genumCoverSyoruiType.eNothing, genumHeadSyoruiType.eNothing)
                                s(1) = gclsCover.Value(uCovers(i).Kind, uCovers(i).Flg, 0, 2, genumCoverSyoruiType.eNothing, genumHeadSyoruiType.eNothing)
                        End Select

                        ' Both slots are always assigned, so a blank value clears any earlier
                        ' text.
                        .Text(0) = s(0)
                        .Text(1) = s(1)

                        ' The source size is stored alongside the bounds, and uTextBox_Change
                        ' later keeps SourceCtrHeight in step with the item's height.
                        .SourceCtrWidth = uCovers(i).Width
                        .SourceCtrHeight = uCovers(i).Height
                        .SetBounds(uCovers(i).Left, uCovers(i).Top, uCovers(i).Width, uCovers(i).Height)
                        ' The box is parented to picPaper, so the cover's Left and Top values are
                        ' applied in picPaper coordinates.
                        .Parent = picPaper
                        .Visible = True
                        .BringToFront()
                    End With
            End Select
        Next i
        ' mbLoading is cleared only after every box has been filled.
        mbLoading = False
        If Err.Number Then Err.Clear()
    End Sub

    Friend Sub ShowDispPreview()
        ' The drag is ended first. The design-only flush and page count must run before geWorkMode
        ' is overwritten, or the design check would never match. Then this form is disabled, the
        ' tool, property and bar windows are hidden, and frmPrint draws the cover with
        ' PrintCover(True).
        On Error Resume Next
        frmMain.Cursor = Cursors.WaitCursor
        DragEnd()

        If geWorkMode = genumWorkMode.eDesign Then
            CheckEditingUTxt()
            CountEditPages(True, False)
        End If
        geWorkMode = genumWorkMode.ePreview
        Enabled = False

        frmTool.Visible = False
        frmTool.Enabled = False
        frmProp.Visible = False
        frmProp.Enabled = False
        frmBar.Visible = False

        frmPrint.BringToFront()
        frmPrint.PrintCover(True)

        geWorkMode = genumWorkMode.ePreview
        frmMain.ChangeMenuTlb()

        frmMain.Cursor = Cursors.Default
        If Err.Number Then Err.Clear()
    End Sub

    Private Sub DispInputC()
        ' Single-slot variant used when Ptn3 is 1. It uses the same skip list and the same rule
        ' that box index equals cover index as DispInputT, but fills only slot 0, sets slot 1 to
        ' False for every box, and copies the item's alignment.
        On Error Resume Next
        Dim i, t As Integer
        t = 1
        mbLoading = True
        '座標データ(uCovers)分ループ
        For i = 1 To uCovers.Length - 1
            uCovers(i).Enabled = False

            Select Case uCovers(i).Kind
                Case genumCoverItemKind.eBuf, genumCoverItemKind.eText, genumCoverItemKind.eZenhanText, genumCoverItemKind.eKouhanText
                Case Else
                    t = i
                    If t >= uTextBoxs.Length Then
                        MakeUTextBoxInstance(t)
                    End If
                    With uTextBoxs(t)
                        If Len(uCovers(i).FontName) > 0 Then .FontName = uCovers(i).FontName Else .FontName = msDefaultFont
                        If uCovers(i).FontSize > 0 Then .FontSize = uCovers(i).FontSize
                        .FontBold = uCovers(i).FontBold
                        .ParentControlIndex = i

                        If uCovers(i).Kind <> genumCoverItemKind.eText Then
                            .Text(0) = gclsCover.Value(uCovers(i).Kind, uCovers(i).Flg, 0, 0, genumCoverSyoruiType.eNothing, genumHeadSyoruiType.eNothing)
                        Else
                            .Text(0) = uCovers(i).Data
                        End If

                        .SourceCtrWidth = uCovers(i).Width
                        .SourceCtrHeight = uCovers(i).Height
                        .SetBounds(uCovers(i).Left, uCovers(i).Top, uCovers(i).Width, uCovers(i).Height)
                        ' Align 0 maps to left, 1 to right, and 2 or 3 to centre. Any other value
                        ' leaves the box's alignment as it was.
                        Select Case uCovers(i).Align
                            Case 0
                                .Alignment = HorizontalAlignment.Left
                            Case 1
                                .Alignment = HorizontalAlignment.Right
                            Case 2, 3
                                .Alignment = HorizontalAlignment.Center
                        End Select

                        uTextBoxs(t)(1) = False

                        .Parent = picPaper
                        .Visible = True
                        .BringToFront()
                    End With
            End Select
        Next i
        mbLoading = False
        If Err.Number Then Err.Clear()
    End Sub

    Friend Sub ShowDispInput()
        ' The form stays hidden while input mode is set up and is shown again at the end, so boxes
        ' being built are not drawn one by one.
        On Error Resume Next
        frmMain.Cursor = Cursors.WaitCursor
        Dim i As Integer
        Dim nZPos As Integer
        nZPos = 2
        geWorkMode = genumWorkMode.eInput
        Visible = False
        frmTool.IconEnabled = True
        Enabled = True

        frmTool.Visible = False
        frmProp.Visible = False
        frmBar.Visible = False
        frmMain.FormMain_Resize(Nothing, New EventArgs)
        DragEnd()
        frmProp.ClearProp()

        frmTool.IconEnabled = False

        ' Boxes are rebuilt only while gbLoadedInputText is False. Setting the flag afterwards
        ' means a later switch into input mode reuses the existing boxes and their text until the
        ' flag is False again.
        If gbLoadedInputText = False Then
            '文字ボックスのアンロード
            UnloadUTextboxs(0)

            '表紙部品のON/OFF
            For i = 1 To uCovers.Length - 1
                ' Every cover item is disabled and given the default cursor. The eGridT case is
                ' empty, so all kinds are treated the same here.
                uCovers(i).Enabled = False
                uCovers(i).MousePointer = Cursors.Default
                Select Case uCovers(i).Kind
                    Case genumCoverItemKind.eGridT
                End Select
            Next i

            ' A Ptn3 value of 1 selects the single-slot DispInputC; any other value uses
            ' DispInputT.
            If gclsCover.Ptn3 = 1 Then
                DispInputC()
            Else
                DispInputT()
            End If
            gbLoadedInputText = True
        End If
        frmMain.ChangeMenuTlb()

        Visible = True
        frmMain.Cursor = Cursors.Default
        If Err.Number Then Err.Clear()
    End Sub

    Friend Sub SetCtrText()
        ' Refreshes item data for every index, including 0. eText items keep their Data, eBuf,
        ' eZenhanText and eKouhanText are left alone, and all other items reload through
        ' LoadCoverNormalData. In input mode, the result is copied into slot 0 of the box with the
        ' same index, which relies on the builders pairing box i with cover i.
        On Error Resume Next
        Dim i As Integer
        For i = 0 To uCovers.Length - 1
            Select Case uCovers(i).Kind
                Case mdlMain.genumCoverItemKind.eText
                    If geWorkMode = genumWorkMode.eInput Then uTextBoxs(i).Text(0) = uCovers(i).Data
                Case mdlMain.genumCoverItemKind.eBuf, mdlMain.genumCoverItemKind.eZenhanText, mdlMain.genumCoverItemKind.eKouhanText
                Case Else
                    LoadCoverNormalData(uCovers(i))
                    If geWorkMode = genumWorkMode.eInput Then uTextBoxs(i).Text(0) = uCovers(i).Data
            End Select
        Next i
        ' The property window shows the added data only in design application mode.
        If geAppMode = genumAppMode.eDesign Then
            frmProp.ShowAddData()
        End If
        If Err.Number Then Err.Clear()
    End Sub

    Friend Sub ShowDispDesign()
        ' Unlike the other routines here, this one has no On Error Resume Next, so an exception
        ' from any call it makes reaches the caller.
        frmMain.Cursor = Cursors.WaitCursor
        Dim i As Integer
        geWorkMode = genumWorkMode.eDesign
        Visible = True
        Enabled = True

        ' The bar, tool and property windows are enabled regardless, but they are visible only
        ' while mnuViewTool is checked. They are explicitly refreshed only in that case.
        frmBar.Visible = frmMain.mnuViewTool.Checked
        frmTool.IconEnabled = True
        frmTool.Enabled = True
        frmTool.Visible = frmMain.mnuViewTool.Checked
        frmProp.Enabled = True
        frmProp.Visible = frmMain.mnuViewTool.Checked

        BringToFront()
        frmPrint.Visible = False
        frmMain.FormMain_Resize(Nothing, New EventArgs)

        If frmMain.mnuViewTool.Checked Then
            Refresh()
            frmBar.Refresh()
            frmTool.Refresh()
            frmProp.Refresh()
        End If

        RefreshPaper()

        '文字ボックスを全てアンロード
        UnloadUTextboxs(0)

        ' After the input boxes are unloaded, every cover item from index 1 is re-enabled for
        ' moving. eGridT keeps the default cursor, and all other items show the move cursor.
        For i = 1 To uCovers.Length - 1
            uCovers(i).Enabled = True
            If uCovers(i).Kind = genumCoverItemKind.eGridT Then
                uCovers(i).MousePointer = Cursors.Default
            Else
                uCovers(i).MousePointer = Cursors.SizeAll
            End If
        Next
        frmMain.ChangeMenuTlb()

        frmMain.Cursor = Cursors.Default
        If Err.Number Then Err.Clear()
    End Sub

    Private Sub DragInit()
        ' Creates the eight 6×6 resize handles on picPaper the first time it is called. The
        ' Nothing check means repeated calls create no duplicate labels or handlers, and each
        ' label's Tag holds its index.
        On Error Resume Next
        Dim i As Integer
        For i = 0 To 7
            If lblEdges(i) Is Nothing Then
                lblEdges(i) = New Label
                lblEdges(i).Width = 6
                lblEdges(i).Height = 6
                lblEdges(i).BringToFront()
                lblEdges(i).Tag = i
                lblEdges(i).AutoSize = False
                lblEdges(i).BackColor = SystemColors.Highlight
                lblEdges(i).BorderStyle = BorderStyle.FixedSingle
                lblEdges(i).Visible = False
                lblEdges(i).Parent = picPaper

                AddHandler lblEdges(i).MouseDown, AddressOf lblEdge_MouseDown
                AddHandler lblEdges(i).MouseMove, AddressOf lblEdge_MouseMove
                AddHandler lblEdges(i).MouseUp, AddressOf lblEdge_MouseUp
            End If
        Next i

        ' The handles run clockwise from the top-left: 0 top-left, 1 top-middle, 2 top-right, 3
        ' right-middle, 4 bottom-right, 5 bottom-middle, 6 bottom-left, 7 left-middle. This
        ' matches the positions set in ShowEdge.
        lblEdges(0).Cursor = Cursors.SizeNWSE
        lblEdges(1).Cursor = Cursors.SizeNS
        lblEdges(2).Cursor = Cursors.SizeNESW
        lblEdges(3).Cursor = Cursors.SizeWE
        lblEdges(4).Cursor = Cursors.SizeNWSE
        lblEdges(5).Cursor = Cursors.SizeNS
        lblEdges(6).Cursor = Cursors.SizeNESW
        lblEdges(7).Cursor = Cursors.SizeWE

        If Err.Number Then Err.Clear()
    End Sub

    Private Sub ShowEdge(ByVal nVisible As Integer)
        ' nVisible is a bit mask in which handle i is shown when the bit with value 2^(i+1) is
        ' set. So 511 shows all eight handles, 4 shows only handle 1, and 0 hides all of them. The
        ' unchanged mask is also passed on to ShowEdgeOther.
        On Error Resume Next
        Dim i As Integer
        Dim nW As Integer
        Dim nH As Integer
        Dim nPos As Integer
        Dim rcDrag As ClassRect
        ' Handles are moved only when some are requested and a current item exists. Corner handles
        ' sit just outside the rectangle. For example, with Left 100, Top 50, Width 200 and Height
        ' 80, handle 1 goes to (197, 44) and handle 3 to (300, 87).
        If (nVisible > 0) And (mnCurrentUCover > 0) Then
            rcDrag = mcDragRect
            nW = lblEdges(0).Width
            nH = lblEdges(0).Height
            lblEdges(0).SetBounds(rcDrag.LeftPos - nW, rcDrag.Top - nH, 0, 0, BoundsSpecified.Location)
            lblEdges(1).SetBounds(rcDrag.LeftPos + (rcDrag.Width - nW) / 2, rcDrag.Top - nH, 0, 0, BoundsSpecified.Location)
            lblEdges(2).SetBounds(rcDrag.LeftPos + rcDrag.Width, rcDrag.Top - nH, 0, 0, BoundsSpecified.Location)
            lblEdges(3).SetBounds(rcDrag.LeftPos + rcDrag.Width, rcDrag.Top + (rcDrag.Height - nH) / 2, 0, 0, BoundsSpecified.Location)
            lblEdges(4).SetBounds(rcDrag.LeftPos + rcDrag.Width, rcDrag.Top + rcDrag.Height, 0, 0, BoundsSpecified.Location)
            lblEdges(5).SetBounds(rcDrag.LeftPos + (rcDrag.Width - nW) / 2, rcDrag.Top + rcDrag.Height, 0, 0, BoundsSpecified.Location)
            lblEdges(6).SetBounds(rcDrag.LeftPos - nW, rcDrag.Top + rcDrag.Height, 0, 0, BoundsSpecified.Location)
            lblEdges(7).SetBounds(rcDrag.LeftPos - nW, rcDrag.Top + (rcDrag.Height - nH) / 2, 0, 0, BoundsSpecified.Location)
            rcDrag = Nothing
        End If

        ' In design application mode, a line item keeps only mask bits 2 and 32 (handles 0 and 4)
        ' when Align is 0, and bits 8 and 128 (handles 2 and 6) otherwise, so only the two ends of
        ' its diagonal show. An eGridT item keeps only bit 4, which is the top-middle handle.
        ' Print mode hides every handle.
        nPos = nVisible
        Select Case geAppMode
            Case genumAppMode.eDesign
                If mnCurrentUCover > 0 Then
                    If uCovers(mnCurrentUCover).IsLine() = genumCoverItemLineFlg.eLine Then
                        If uCovers(mnCurrentUCover).Align = 0 Then
                            nPos = (nVisible And 2) + (nVisible And 32)
                        Else
                            nPos = (nVisible And 8) + (nVisible And 128)
                        End If
                    Else
                        If uCovers(mnCurrentUCover).Kind = genumCoverItemKind.eGridT Then
                            nPos = nVisible And 4
                        End If
                    End If
                End If
            Case genumAppMode.ePrint
                nPos = 0
        End Select
        For i = 0 To 7
            ' The And expression yields an integer, and any nonzero result becomes True for
            ' Visible.
            lblEdges(i).Visible = nPos And CInt(2 ^ (i + 1))
            lblEdges(i).BringToFront()
        Next i
        ShowEdgeOther(nVisible)

        If Err.Number Then Err.Clear()
    End Sub

    Friend Sub SetCtrCenter()
        ' An undo step is recorded before anything moves. mtSelectCtrNo slot 0 is not used, so a
        ' length above 2 means several selected entries, and a length of 2 falls back to the
        ' current item alone.
        On Error Resume Next
        Dim nX As Integer
        Dim bChg As Boolean
        Dim i As Integer
        Dim currentUCover As UserCover = Nothing

        Cursor = Cursors.WaitCursor
        SetUndoData(genumUndoFlag.eUndoMove)

        If mtSelectCtrNo.Length > 2 Then
            For i = mtSelectCtrNo.Length - 1 To 1 Step -1
                If mtSelectCtrNo(i).IsUCovers Then
                    currentUCover = uCovers(mtSelectCtrNo(i).Index)
                End If
                With currentUCover
                    If currentUCover.Kind <> genumCoverItemKind.eGridT Then
                        ' For example, with a picPaper width of 800 and an X2ShowPos of 200, nX is
                        ' (800 − 200) / 2 = 300. eGridT items are never moved.
                        nX = (picPaper.Width - .X2ShowPos) / 2
                        .X1ShowPos = nX
                        .Left = .X1ShowPos
                    End If
                End With
            Next i
            bChg = True
        Else

            If mnCurrentUCover > 0 Then
                If uCovers(mnCurrentUCover).Kind <> genumCoverItemKind.eGridT Then
                    nX = (picPaper.Width - uCovers(mnCurrentUCover).X2ShowPos) / 2
                    uCovers(mnCurrentUCover).X1ShowPos = nX
                    uCovers(mnCurrentUCover).Left = uCovers(mnCurrentUCover).X1ShowPos
                    bChg = True
                End If
            End If
        End If

        ' The redraw, the property refresh and glNeedSave0 happen only when bChg was set. After a
        ' multi-selection, bChg is set even if every entry was skipped.
        If bChg = True Then
            RefreshCurrentCtr()
            Me.Refresh()

            ShowProp()
            glNeedSave0 = 1
        End If
        Cursor = Cursors.Default
        If Err.Number Then Err.Clear()
    End Sub

    Friend Sub SetCtrDel()
        ' Runs only in design work mode. If CheckNoDeleteSelCtr reports undeletable items, a
        ' single selection gets a notice and the routine exits, while a multiple selection gets
        ' the confirmation with an added note. The default button is No.
        On Error Resume Next
        Dim i As Integer, res As Integer
        Const sMsg As String = "選択中の項目を削除してよろしいですか？"
        Const sMsg2 As String = vbCrLf + vbCrLf + "※削除できない項目が含まれています。"
        If geWorkMode = genumWorkMode.eDesign Then
            If CheckNoDeleteSelCtr() Then
                If mtSelectCtrNo.Length = 2 Then
                    MsgBox("選択中の項目は削除できません", MsgBoxStyle.OkOnly, "確認メッセージ")
                    Exit Sub
                Else
                    res = MsgBox(sMsg & sMsg2, vbYesNo + vbDefaultButton2, "確認メッセージ")
                End If
            Else
                res = MsgBox(sMsg, vbYesNo + vbDefaultButton2, "確認メッセージ")
            End If

            If res = vbYes Then
                If mtSelectCtrNo.Length > 1 Then

                    Cursor = Cursors.WaitCursor
                    ' picPaper is hidden while items are removed so that each change is not
                    ' painted separately. An undo snapshot is taken before the first deletion.
                    picPaper.Visible = False

                    SetUndoData(genumUndoFlag.eUndoDelCtr)

                    For i = mtSelectCtrNo.Length - 1 To 1 Step -1
                        If mtSelectCtrNo(i).IsUCovers Then
                            SetCtrDelUCover(mtSelectCtrNo(i).Index)
                        End If
                    Next i

                    picPaper.Visible = True
                    glNeedSave0 = 1

                    DragEnd()
                    frmProp.ClearProp()
                    ShowZOrderItems()
                    Cursor = Cursors.Default
                End If
                ' ShowSyorui runs whenever the user answered Yes, even if no entries were
                ' selected.
                frmMain.ShowSyorui(True)
            End If

        End If
        If Err.Number Then Err.Clear()
    End Sub

    Private Sub SetCtrDelUCover(ByVal nDelIndex As Integer)
        ' Protected items and eGridT items are left in place. Otherwise the item is removed by
        ' moving the last array element into its slot, then disposing the last slot and shrinking
        ' the array by one, so array order is not kept.
        On Error Resume Next
        Dim nLast As Integer

        If uCovers(nDelIndex).Protect Then Exit Sub
        If uCovers(nDelIndex).Kind = genumCoverItemKind.eGridT Then Exit Sub

        ' For example, with uCovers holding slots 0 to 5, deleting index 2 copies item 5 into slot
        ' 2, disposes slot 5, and resizes the array to 0–4.
        nLast = uCovers.Length - 1
        '最終データでない場合
        If nDelIndex <> nLast Then
            uCovers(nDelIndex).Kind = uCovers(nLast).Kind
            uCovers(nDelIndex).Flg = uCovers(nLast).Flg
            uCovers(nDelIndex).BorderStyle = uCovers(nLast).BorderStyle
            uCovers(nDelIndex).BackColor = uCovers(nLast).BackColor
            uCovers(nDelIndex).SetBounds(uCovers(nLast).Left, uCovers(nLast).Top, uCovers(nLast).Width, uCovers(nLast).Height)
            uCovers(nDelIndex).TableColText = uCovers(nLast).TableColText
            uCovers(nDelIndex).TableColWidth = uCovers(nLast).TableColWidth
            uCovers(nDelIndex).ID = uCovers(nLast).ID
            uCovers(nDelIndex).MousePointer = uCovers(nLast).MousePointer
            Dim i As Integer
            ' Property values are copied by index from 0 through 50 through genumCovProp.
            For i = 0 To 50
                uCovers(nDelIndex).Value(CType(i, mdlMain.genumCovProp)) = uCovers(nLast).Value(CType(i, mdlMain.genumCovProp))
            Next i

            ' The image passes through the form's imgBuf together with the source BmpFile.
            uCovers(nLast).GetImage(imgBuf)
            uCovers(nDelIndex).SetImage(imgBuf, uCovers(nLast).BmpFile)
        End If
        uCovers(nLast).Dispose()
        uCovers(nLast) = Nothing
        ' When the last slot is 0, the array is not shrunk and keeps one Nothing entry.
        If nLast > 0 Then
            ReDim Preserve uCovers(nLast - 1)
        End If

        If Err.Number Then Err.Clear()
    End Sub

    Friend Sub SetCtrZorder(ByRef lOrder As Integer)
        ' Nothing happens without a current item. Otherwise an undo step is recorded, and every
        ' selected item gets an extreme ItemZOrder, which ShowZOrderItems then applies.
        On Error Resume Next
        Dim currentUCover As UserCover = Nothing
        Dim i, j As Integer
        If mnCurrentUCover = 0 Then
            Exit Sub
        End If

        SetUndoData(genumUndoFlag.eUndoOrder)

        ' Order 0 gives selected items −1 and the current item −2, while order 1 gives them 10000
        ' and the current item 10001, so the current item ends one step beyond the rest. Any other
        ' order leaves the values unchanged.
        Select Case lOrder
            Case 0
                For i = 1 To mtSelectCtrNo.Length - 1
                    If mtSelectCtrNo(i).IsUCovers Then
                        currentUCover = uCovers(mtSelectCtrNo(i).Index)
                    End If

                    If mtSelectCtrNo(i).IsCurrent Then
                        currentUCover.ItemZOrder = -2
                        j = i
                    Else
                        currentUCover.ItemZOrder = -1
                    End If
                Next i
            Case 1
                For i = 1 To mtSelectCtrNo.Length - 1
                    If mtSelectCtrNo(i).IsUCovers Then
                        currentUCover = uCovers(mtSelectCtrNo(i).Index)
                    End If

                    If mtSelectCtrNo(i).IsCurrent Then
                        currentUCover.ItemZOrder = 10001
                        j = i
                    Else
                        currentUCover.ItemZOrder = 10000
                    End If
                    currentUCover = Nothing
                Next i
        End Select


        ShowZOrderItems()

        ' j holds the selection slot of the current item, which decides the handles to show: bit 4
        ' (top-middle only) for eGridT, and 511 (all handles) otherwise.
        If mtSelectCtrNo(j).IsUCovers Then
            currentUCover = uCovers(mtSelectCtrNo(j).Index)
        End If


        If currentUCover.Kind = genumCoverItemKind.eGridT Then
            ShowEdge(4)
        Else
            ShowEdge(511)
        End If
        currentUCover = Nothing
        If Err.Number Then Err.Clear()
    End Sub

    Friend Sub SetCtrBorder(ByVal nCtrNo As Integer)
        ' An nCtrNo of 0 means every item from 0 to the last; any other value means only that
        ' item, for example 3 touches only uCovers(3). In other application modes, nothing
        ' changes.
        On Error Resume Next
        Dim i As Integer, nBorderStyle As Integer, nMax As Integer
        Select Case geAppMode
            Case genumAppMode.eDesign
                If dlgOption.ItemBorder Then
                    nBorderStyle = 1
                Else
                    nBorderStyle = 0
                End If

                ' In design mode, the border follows dlgOption.ItemBorder (1 or 0), but eBuf items
                ' always get 0.
                If nCtrNo = 0 Then
                    nMax = uCovers.Length - 1
                Else
                    nMax = nCtrNo
                End If

                For i = nCtrNo To nMax
                    Select Case uCovers(i).Kind
                        Case genumCoverItemKind.eBuf
                            uCovers(i).BorderStyle = 0
                        Case Else
                            uCovers(i).BorderStyle = nBorderStyle
                    End Select
                Next i
            ' Print mode removes every border in the range.
            Case genumAppMode.ePrint
                If nCtrNo = 0 Then
                    nMax = uCovers.Length - 1
                Else
                    nMax = nCtrNo
                End If

                For i = nCtrNo To nMax
                    uCovers(i).BorderStyle = 0
                Next i
        End Select

        If Err.Number Then Err.Clear()
    End Sub

    Friend Sub SetDefaultFont(ByRef sFont As String)
        ' Acts only when the font actually changes. Every item's DefaultFont is updated, but only
        ' items classed as eTextDB or eGridT also have FontName replaced; the others keep their
        ' explicit font.
        On Error Resume Next
        Dim i As Integer
        If msDefaultFont <> sFont Then
            For i = 0 To uCovers.Length - 1
                Select Case ClassifyKind(uCovers(i).Kind)
                    Case genumCoverItemKind.eTextDB, genumCoverItemKind.eGridT
                        uCovers(i).DefaultFont = sFont
                        uCovers(i).FontName = sFont
                    Case Else
                        uCovers(i).DefaultFont = sFont
                End Select
            Next i
            ' msDefaultFont is what the builders use for items whose FontName is empty.
            msDefaultFont = sFont
        End If
        If Err.Number Then Err.Clear()
    End Sub

End Class
