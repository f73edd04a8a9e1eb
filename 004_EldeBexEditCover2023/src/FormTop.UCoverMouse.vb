' Handles mouse and keyboard input for the cover items laid out on picPaper: rubber-band selection
' on the paper, adding a new item where the paper is clicked, dragging the current item, in-place
' text editing, and a right-click menu built from the main form's Edit menu items. A drag runs in
' three steps that share form state: MouseDown records the press point in mlCtrMouseDownX/Y and
' fills mcDragRect, MouseMove moves the shpDrag outline and sets mbDragTimerOn and mwDragTime, and
' MouseUp places the item, records undo and clears the drag flags. The band selection uses
' mlSelectCtrClickX/Y in the same way, with -1 meaning no band. When text editing ends,
' uTextBox_AfterModeChange writes the text back and replays a left press and release on the item
' to select it again.
Partial Friend Class FormTop
    Inherits System.Windows.Forms.Form

    'コントロール選択開始位置

    '処理高速モード

    '入力項目

    '選択中コントロールの境界線

    'メニュー関連

    Private Sub picPaper_MouseMove(ByVal Sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picPaper.MouseMove
        ' With On Error Resume Next a failing statement is skipped and the handler carries on; the
        ' closing Err.Clear keeps that error from still being set after the handler returns.
        On Error Resume Next
        ' Holds left, top, width and height of the selection band, in the order that SetBounds
        ' takes them.
        Dim nRect(3) As Integer

        'ドラッグ時
        If (e.Button And MouseButtons.Left) = MouseButtons.Left AndAlso meToolButton = genumToolButton.ePointer Then
            ' A negative value means no press was recorded on the paper, because mouse up resets
            ' it to -1, so moves without a press draw no band.
            If mlSelectCtrClickX >= 0 Then
                ' If the cursor is back on the press point, the band keeps its last bounds.
                If mlSelectCtrClickX <> e.X Or mlSelectCtrClickY <> e.Y Then
                    ' Each axis is normalised so the band can grow in any direction: a press at
                    ' x=100 with the cursor at x=60 gives left 60 and width 40, and the cursor at
                    ' x=130 gives left 100 and width 30.
                    If mlSelectCtrClickX > e.X Then
                        nRect(0) = e.X
                        nRect(2) = mlSelectCtrClickX - e.X
                    Else
                        nRect(0) = mlSelectCtrClickX
                        nRect(2) = e.X - mlSelectCtrClickX
                    End If
                    If mlSelectCtrClickY > e.Y Then
                        nRect(1) = e.Y
                        nRect(3) = mlSelectCtrClickY - e.Y
                    Else
                        nRect(1) = mlSelectCtrClickY
                        nRect(3) = e.Y - mlSelectCtrClickY
                    End If
                    shpSelect.SetBounds(nRect(0), nRect(1), nRect(2), nRect(3))
                    ' The band is shown and raised above the items only on the first move that
                    ' needs it.
                    If shpSelect.Visible = False Then
                        shpSelect.Visible = True
                        shpSelect.BringToFront()
                    End If
                    ' The start time is stored only once per drag, so mwDragTime keeps the time
                    ' the drag began; DateAndTime.Timer counts seconds since midnight.
                    If mbDragTimerOn = False Then
                        mbDragTimerOn = True
                        mwDragTime = DateAndTime.Timer
                    End If
                End If
            End If
        End If

        ' uCover_MouseMove also sets this flag, so this call runs for a band drag and for an item
        ' drag alike.
        If mbDragTimerOn Then
            MoveScreenDrag()
        End If

        If Err.Number <> 0 Then Err.Clear()
    End Sub

    Private Sub picPaper_MouseUp(ByVal Sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picPaper.MouseUp
        On Error Resume Next
        If (e.Button And MouseButtons.Left) = MouseButtons.Left AndAlso meToolButton = genumToolButton.ePointer Then
            ' The band is visible only after the mouse moved while held, so a plain click on the
            ' paper does not reach SelectCtrRange.
            If shpSelect.Visible Then
                If mlSelectCtrClickX >= 0 Then
                    SelectCtrRange(e.X, e.Y)
                End If
            End If
            ' Resetting to -1 ends the band, so later moves without a new press draw nothing.
            mlSelectCtrClickX = -1
            mlSelectCtrClickY = -1
            mbDragTimerOn = False
            ' When the selection array holds only slot 0, no item is selected, and RefreshSyubetu
            ' is called with -1.
            If mtSelectCtrNo.Length = 1 Then
                mFormProp.RefreshSyubetu(-1, 0)
            End If
        End If
        ' Runs for any button, so the Edit menu state follows the result of every release.
        CheckEnabledMenuEdit()
        If Err.Number <> 0 Then Err.Clear()
    End Sub

    ''' <summary>
    ''' Builds a new item in the next uCovers slot at (x, y), takes its three patterns from
    ''' dlgStyle, and sets size and content from the active tool; lKind and lFlg are used only by
    ''' the eTextDB tool. The item is then put on picPaper, made current, and recorded for undo.
    ''' </summary>
    Private Sub AddUCover(ByVal x As Integer, ByVal y As Integer, Optional ByVal lKind As Integer = -1, Optional ByVal lFlg As Integer = -1)
        On Error Resume Next
        Dim nPtn1 As Integer
        Dim nPtn2 As Integer
        Dim nPtn3 As Integer
        With dlgStyle
            nPtn1 = .Ptn1
            nPtn2 = .Ptn2
            nPtn3 = .Ptn3
        End With
        ' The new index is the current array length, so MakeUCoverInstance has to create exactly
        ' that slot, which also becomes the current item.
        mnCurrentUCover = uCovers.Length
        MakeUCoverInstance(mnCurrentUCover)
        Dim xPos As Integer
        Dim yPos As Integer
        ' The click point goes through dlgOption.RoundUnit, the same call used for drag positions,
        ' so new and moved items are placed by one rule.
        xPos = dlgOption.RoundUnit(x, 0)
        yPos = dlgOption.RoundUnit(y, 0)
        With uCovers(mnCurrentUCover)
            ' Redraw stays off until every property below is set, and is turned back on just
            ' before the item is shown.
            .Redraw = False

            .ID = GetCtrMaxID()
            .Value(genumCovProp.ePtn1) = nPtn1
            .Value(genumCovProp.ePtn2) = nPtn2
            .Value(genumCovProp.ePtn3) = nPtn3

            .PaperWidth = picPaper.Width
            .PaperHeight = picPaper.Height
            .ZoomPer = gcZoomEditPer

            .DefaultFont = ThatsNull(dlgOption.GetOption(genumPrintOption.eFontName))
            .X1ShowPos = xPos
            .Y1ShowPos = yPos
            .FontSize = 11

            ' -1 is set here and ShowZOrderItems is called once the item is on the paper.
            .ItemZOrder = -1

            Select Case meToolButton
                Case genumToolButton.eText
                    .Kind = genumCoverItemKind.eText
                    .X2mm = 50
                    .Y2mm = 0
                    .FontName = msDefaultFont
                    .Data = "テキスト"
                    .SData5 = 0
                    .Syubetu99Text = ThatsNull(.Data)
                Case genumToolButton.eTextDB
                    ' For a database-bound text, the caller's kind and flag pick the value and
                    ' title stored in gclsCover, and LoadCoverNormalData then receives the
                    ' finished item.
                    .Kind = lKind
                    .Flg = lFlg
                    .X2mm = 50
                    .Y2mm = 0
                    .FontName = msDefaultFont
                    .Data = gclsCover.Value(lKind, lFlg, 0, 0, genumCoverSyoruiType.eNothing, genumHeadSyoruiType.eNothing)
                    .SData5 = 0
                    .Value(genumCovProp.eItemTitle) = gclsCover.Title(ThatsNullInt(.Kind), ThatsNullInt(.Flg))
                    .Value(genumCovProp.eShowTextMode) = dlgOption.ShowTextMode
                    .Syubetu99Text = ThatsNull(.Data)
                    LoadCoverNormalData(uCovers(mnCurrentUCover))
                Case genumToolButton.eLine
                    .Kind = genumCoverItemKind.eLine
                    .Flg = genumCoverItemLineFlg.eLine
                    .X2mm = 30
                    .Y2mm = 0
                    .SData5 = 0
                Case genumToolButton.eRect
                    .Kind = genumCoverItemKind.eLine
                    .Flg = genumCoverItemLineFlg.eBox
                    .X2mm = 30
                    .Y2mm = 30
                    .SData5 = 0
                Case genumToolButton.ePicture
                    .Kind = genumCoverItemKind.ePicture
                    .X2mm = 15
                    .Y2mm = 15
                    .BmpFile = ""
                Case genumToolButton.ePage
                    .Kind = genumCoverItemKind.eText
                    .X2mm = 30
                    .Y2mm = 0
                    .FontName = msDefaultFont
                    ' Align 2 is the code that uCover_DblClick maps to centred text.
                    .Data = "- #Page# / #Pages# -"
                    .Align = 2
                    .SData5 = 0
                    .Syubetu99Text = ThatsNull(.Data)
            End Select

            If .IsLine = genumCoverItemLineFlg.eNone Then
                .SetBounds(ThatsNullInt(.X1ShowPos), ThatsNullInt(.Y1ShowPos), 0, 0, BoundsSpecified.Location)
            Else
                .SetBounds(ThatsNullInt(.X1ShowPos), ThatsNullInt(.Y1ShowPos), 0, 0, BoundsSpecified.Location)
            End If
            GetItems(False)
            .MousePointer = Cursors.SizeAll
            ' The item joins picPaper only after all its properties and its location are set;
            ' border and colour are applied by index after that.
            .Parent = picPaper
            SetCtrBorder(mnCurrentUCover)
            SetCtrColor(mnCurrentUCover)

            .Redraw = True

            .Visible = True
            .BringToFront()

        End With
        ShowZOrderItems()
        ' The tool window goes back to the pointer after every add.
        frmTool.ButtonIndex = genumToolButton.ePointer
        RefreshCurrentCtr()
        ' Undo is recorded only after the item is fully built and shown.
        SetUndoData(genumUndoFlag.eUndoAddCtr)
        If Err.Number <> 0 Then Err.Clear()
    End Sub

    ''' <summary>
    ''' Writes an input box's text back to an item. The Tag packs three 3-digit fields: characters
    ''' 1–3 are the kind, 4–6 the flag and 7–9 the item index, so Tag "005002013" gives kind 5, flag
    ''' 2, index 13.
    ''' </summary>
    Private Sub txtInput_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        On Error Resume Next
        Dim v As TextBox
        Dim nKind As Integer
        Dim nFlg As Integer
        Dim lSelect As Integer
        Dim i As Integer
        Dim l As Integer
        v = TryCast(sender, TextBox)
        ' Returns before any item exists.
        If uCovers Is Nothing Then
            Exit Sub
        End If
        ' mbLoading is True while uCover_DblClick builds the editor, so text set during that setup
        ' is not written back.
        If mbLoading = False Then
            nKind = ThatsNullInt(Strings.Left(ThatsNull(v.Tag), 3))
            nFlg = ThatsNullInt(Mid(ThatsNull(v.Tag), 4, 3))
            lSelect = ThatsNullInt(Mid(ThatsNull(v.Tag), 7, 3))
            ' For kinds other than eText, only the first item from index 1 with the same kind and
            ' flag gets the text directly. The text is also stored in gclsCover under that kind
            ' and flag, so other items with the same pair can read it from there.
            If nKind <> genumCoverItemKind.eText Then
                l = uCovers.Length - 1
                For i = 1 To l
                    If ThatsNullInt(uCovers(i).Kind) = nKind Then
                        If uCovers(i).Flg = nFlg Then
                            uCovers(i).Data = v.Text
                            Exit For
                        End If
                    End If
                Next
                gclsCover.Value(nKind, nFlg, 0, 0, genumCoverSyoruiType.eNothing, genumHeadSyoruiType.eNothing) = v.Text
            Else
                ' Plain text items are found by the index packed in the Tag, not by searching.
                uCovers(lSelect).Data = v.Text
            End If
            ' Set to 1 on every written change, whatever the kind.
            glNeedSave1 = 1
        End If
        If Err.Number <> 0 Then Err.Clear()
    End Sub

    ''' <summary>
    ''' Selects all of the text on entry, so typing replaces the old text.
    ''' </summary>
    Private Sub txtInput_Enter(ByVal sender As Object, ByVal e As System.EventArgs)
        On Error Resume Next
        Dim tb As TextBox
        tb = TryCast(sender, TextBox)
        tb.BringToFront()
        tb.SelectionStart = 0
        tb.SelectionLength = Len(tb.Text)
        If Err.Number <> 0 Then Err.Clear()
    End Sub

    Private Sub uCover_KeyDown(ByVal Sender As Object, ByVal e As KeyEventArgs)
        On Error Resume Next
        Dim nSelect As Integer
        ' The item's Tag holds its index in uCovers.
        nSelect = ThatsNullInt(TryCast(Sender, UserCover).Tag)
        If geWorkMode = genumWorkMode.eDesign Then
            Select Case e.KeyCode
                Case Keys.Up, Keys.Down, Keys.Left, Keys.Right
                ' In design mode, F2 opens the same in-place editor as a double-click.
                Case Keys.F2
                    uCover_DblClick(uCovers(nSelect), Nothing)
            End Select
        End If
        If Err.Number <> 0 Then Err.Clear()
    End Sub

    ''' <summary>
    ''' Opens a text editor over the item. Only items that ClassifyKind maps to eText can be edited,
    ''' and a protected item shows a message instead.
    ''' </summary>
    Private Sub uCover_DblClick(ByVal Sender As Object, ByVal e As System.EventArgs)
        On Error Resume Next
        Dim nSelectCtr As Integer
        Dim nKind As genumCoverItemKind
        Dim bOK As Boolean
        Dim nSelect As Integer
        nSelectCtr = ThatsNullInt(TryCast(Sender, UserCover).Tag)
        If geWorkMode = genumWorkMode.eDesign Then
            nKind = ClassifyKind(uCovers(nSelectCtr).Kind)
            Select Case nKind
                Case genumCoverItemKind.eText
                    bOK = True
                Case Else
                    bOK = False
            End Select
            If bOK Then
                If ThatsNullBln(uCovers(nSelectCtr).Protect, False) = True Then
                    MsgBox("この項目は編集できません", , gsTitle)
                    bOK = False
                End If
            End If
            If bOK Then
                ' mbLoading stays True until the editor is shown, and txtInput_TextChanged checks
                ' this flag before writing text back.
                mbLoading = True
                DragEnd()

                ' The editor always uses slot 1 of uTextBoxs; if that slot is loaded,
                ' UnloadUTextboxs(0) runs before a new instance is made.
                nSelect = 1
                If IsLoadedCtr(uTextBoxs, nSelect) Then
                    UnloadUTextboxs(0)
                End If
                MakeUTextBoxInstance(nSelect)
                With uTextBoxs(nSelect)
                    If Len(ThatsNull(uCovers(nSelectCtr).FontName)) > 0 Then
                        .FontName = ThatsNull(uCovers(nSelectCtr).FontName)
                    Else
                        .FontName = msDefaultFont
                    End If
                    ' The font size is multiplied by gcZoomEditPer, the zoom used for the paper; a
                    ' size of 0 or missing keeps the editor's own size.
                    If ThatsNullNum(uCovers(nSelectCtr).FontSize) > 0 Then
                        .FontSize = uCovers(nSelectCtr).FontSize * gcZoomEditPer
                    End If
                    .FontBold = ThatsNullBln(uCovers(nSelectCtr).FontBold, False)
                    .ParentControlIndex = nSelectCtr
                    ' Non-eText kinds show the value stored in gclsCover for their kind and flag;
                    ' eText shows the item's own Data.
                    If uCovers(nSelectCtr).Kind <> genumCoverItemKind.eText Then
                        .Text(0) = gclsCover.Value(uCovers(nSelectCtr).Kind, uCovers(nSelectCtr).Flg, 0, 0, genumCoverSyoruiType.eNothing, genumHeadSyoruiType.eNothing)
                    Else
                        .Text(0) = uCovers(nSelectCtr).Data
                    End If

                    .SourceCtrWidth = uCovers(nSelectCtr).Width
                    .SourceCtrHeight = uCovers(nSelectCtr).Height
                    .MultiLine = uCovers(nSelectCtr).MulitiLine
                    ' The editor sits 2 pixels up and left of the item, the same margin the drag
                    ' outline uses.
                    .Left = uCovers(nSelectCtr).Left - 2
                    .Top = uCovers(nSelectCtr).Top - 2
                    ' Align codes: 0 is left, 1 right, 2 centre, and any other value falls back to
                    ' left.
                    Select Case uCovers(nSelectCtr).Align
                        Case 0
                            .Alignment = HorizontalAlignment.Left
                        Case 1
                            .Alignment = HorizontalAlignment.Right
                        Case 2
                            .Alignment = HorizontalAlignment.Center
                        Case Else
                            .Alignment = HorizontalAlignment.Left
                    End Select
                    .TextVisible(1) = False
                    ' uTextBox_AfterModeChange acts when this mode later changes to eNone or
                    ' eCancel.
                    .Mode = genumUserTextMode.eDesign
                    .Parent = picPaper
                    .Visible = True
                    .BringToFront()
                    .Focus()
                End With
                mbLoading = False
            Else

            End If
        End If
        If Err.Number <> 0 Then Err.Clear()
    End Sub

    Private Sub uCover_MouseDown(ByVal Sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        On Error Resume Next
        Dim nSelectCtr As Integer
        nSelectCtr = ThatsNullInt(TryCast(Sender, UserCover).Tag)
        ' In print mode items ignore the mouse.
        If geAppMode = genumAppMode.ePrint Then Exit Sub
        ' A right press also selects the item before uCover_MouseUp shows the context menu.
        If (e.Button And MouseButtons.Left) = MouseButtons.Left Or (e.Button And MouseButtons.Right) = MouseButtons.Right Then
            If meToolButton = genumToolButton.ePointer Then
                mbDragState = True
                'ドラッグ終了時不要な変形中のUコントロールを消去(メニューから来る場合のみ)
                CheckEditingUTxt()
                ' The fourth argument is True when Shift or Ctrl is held.
                SetSelectCtr(True, nSelectCtr, (Control.ModifierKeys And Keys.Shift) = Keys.Shift Or (Control.ModifierKeys And Keys.Control) = Keys.Control, e.Button)
                ' 0 means no current item, so nothing below runs.
                If mnCurrentUCover > 0 Then
                    ' The press point is kept only if the clicked item became current; otherwise
                    ' -1 tells uCover_MouseUp not to move anything.
                    If mnCurrentUCover = nSelectCtr Then
                        mlCtrMouseDownX = e.X
                        mlCtrMouseDownY = e.Y
                    Else
                        mlCtrMouseDownX = -1
                        mlCtrMouseDownY = -1
                    End If

                    If uCovers(mnCurrentUCover).IsLine = genumCoverItemLineFlg.eNone Then

                        mcDragRect.LeftPos = uCovers(mnCurrentUCover).X1ShowPos
                        mcDragRect.Top = uCovers(mnCurrentUCover).Y1ShowPos
                        mcDragRect.Width = uCovers(mnCurrentUCover).X2ShowPos
                        mcDragRect.Height = uCovers(mnCurrentUCover).Y2ShowPos
                    Else
                        mcDragRect.LeftPos = uCovers(mnCurrentUCover).X1ShowPos
                        mcDragRect.Top = uCovers(mnCurrentUCover).Y1ShowPos
                        mcDragRect.Width = uCovers(mnCurrentUCover).X2ShowPos + 1
                        mcDragRect.Height = uCovers(mnCurrentUCover).Y2ShowPos + 1
                    End If
                    ' A left press on an item that is not eGridT hides any old outline and stops
                    ' the drag timer, so each drag starts fresh.
                    If (e.Button And MouseButtons.Left) = MouseButtons.Left Then
                        Select Case uCovers(mnCurrentUCover).Kind
                            Case genumCoverItemKind.eGridT
                            Case Else
                                shpDrag.Visible = False
                                mbDragTimerOn = False
                        End Select
                    End If
                    ' When mbNoRefreshMode is set, the property display is not refreshed on press.
                    If mbNoRefreshMode = False Then ShowProp()
                End If
            End If
        End If
        If Err.Number <> 0 Then Err.Clear()
    End Sub

    Private Sub uCover_MouseMove(ByVal Sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        On Error Resume Next
        Dim nSelect As Integer
        nSelect = ThatsNullInt(TryCast(Sender, UserCover).Tag)
        If geAppMode = genumAppMode.ePrint Then Exit Sub
        ' Only the current item drags, and only with the left button, the pointer tool and no edit
        ' lock.
        If ((e.Button And MouseButtons.Left) = MouseButtons.Left And meToolButton = genumToolButton.ePointer And
            mbEditLock = False And mnCurrentUCover > 0) And (mnCurrentUCover = nSelect) Then
            If uCovers(mnCurrentUCover).Kind <> genumCoverItemKind.eGridT Then
                'ドラッグ中

                If Math.Abs(e.X - mlCtrMouseDownX) > 4 Then
                    mcDragRect.LeftPos = dlgOption.RoundUnit(uCovers(mnCurrentUCover).X1ShowPos + e.X - mlCtrMouseDownX, 0)
                Else
                    mcDragRect.LeftPos = uCovers(mnCurrentUCover).X1ShowPos
                End If
                If Math.Abs(e.Y - mlCtrMouseDownY) > 4 Then
                    mcDragRect.Top = dlgOption.RoundUnit(uCovers(mnCurrentUCover).Y1ShowPos + e.Y - mlCtrMouseDownY, 0)
                Else
                    mcDragRect.Top = uCovers(mnCurrentUCover).Y1ShowPos
                End If
                mcDragRect.Width = uCovers(mnCurrentUCover).X2ShowPos
                mcDragRect.Height = uCovers(mnCurrentUCover).Y2ShowPos
                mcDragRect.CheckPos()
                ' After CheckPos, width and height are kept at 1 or more so the outline can still
                ' be seen.
                If mcDragRect.Width = 0 Then mcDragRect.Width = 1
                If mcDragRect.Height = 0 Then mcDragRect.Height = 1
                If uCovers(mnCurrentUCover).IsLine() = genumCoverItemLineFlg.eNone Then
                    ' The outline is drawn 2 pixels outside each edge, so 4 is added to width and
                    ' height.
                    shpDrag.SetBounds(mcDragRect.LeftPos - 2, mcDragRect.Top - 2, mcDragRect.Width + 4,
                                      mcDragRect.Height + 4)
                    shpDrag.Mode = genumCoverItemLineFlg.eNone
                Else
                    shpDrag.SetBounds(mcDragRect.LeftPos - 2, mcDragRect.Top - 2, mcDragRect.Width + 4,
                                      mcDragRect.Height + 4)
                    shpDrag.Mode = uCovers(mnCurrentUCover).Flg
                End If
                ' Length-1 = 1 means exactly one item is selected (slot 0 is not used), so the
                ' outline appears on the first move; with several items selected it waits until
                ' the cursor passes the 4-pixel threshold.
                If mtSelectCtrNo.Length - 1 = 1 Then
                    If Not shpDrag.Visible Then
                        shpDrag.Muki = uCovers(mnCurrentUCover).Align
                        shpDrag.Visible = True
                        shpDrag.BringToFront()
                        shpDrag.Refresh()
                        ShowEdge(0)
                        mbDragTimerOn = True
                        mwDragTime = DateAndTime.Timer
                    End If
                Else
                    If Not shpDrag.Visible Then
                        If Math.Abs(e.X - mlCtrMouseDownX) > 4 Or Math.Abs(e.Y - mlCtrMouseDownY) > 4 Then
                            shpDrag.Muki = uCovers(mnCurrentUCover).Align
                            shpDrag.Visible = True
                            shpDrag.BringToFront()
                            ShowEdge(0)
                            mbDragTimerOn = True
                            mwDragTime = DateAndTime.Timer
                        End If
                    End If
                End If
                ' The position is divided by gcZoomEditPer to undo the zoom before it is converted
                ' to millimetres and shown with one decimal.
                ShowInfo("左位置 = " &
                         FormatNumericDecimal(
                             GetScalePixelsToMm(CInt(mcDragRect.LeftPos / gcZoomEditPer)), "0.0") & "㎜ , 上位置 = " &
                         FormatNumericDecimal(
                             GetScalePixelsToMm(CInt(mcDragRect.Top / gcZoomEditPer)), "0.0") & "㎜")
                ' The form repaints before MoveScreenDrag so the outline is drawn at its new
                ' place.
                Refresh()
                If mbDragTimerOn Then MoveScreenDrag()
            End If
        End If
        If Err.Number <> 0 Then Err.Clear()
    End Sub

    Private Sub uCover_MouseUp(ByVal Sender As Object, ByVal e As MouseEventArgs)
        On Error Resume Next
        Dim nSelect As Integer
        Dim bMoved As Boolean
        Dim i As Integer
        nSelect = ThatsNullInt(TryCast(Sender, UserCover).Tag)
        If geAppMode = genumAppMode.ePrint Then Exit Sub
        If meToolButton = genumToolButton.ePointer And mnCurrentUCover > 0 Then
            If (e.Button And MouseButtons.Left) = MouseButtons.Left Then
                ' Under edit lock nothing moves; only the edge markers and the outline are reset.
                If mbEditLock Then
                    If uCovers(mnCurrentUCover).Kind = genumCoverItemKind.eGridT Then
                        ShowEdge(4)
                    Else
                        If uCovers(mnCurrentUCover).Visible Then
                            ShowEdge(511)
                        Else
                            ShowEdge(0)
                        End If
                        shpDrag.Visible = False
                        mbDragTimerOn = False
                    End If
                Else
                    If uCovers(mnCurrentUCover).Kind = genumCoverItemKind.eGridT Then
                        ShowEdge(4)
                    Else
                        ' -1 means the press was on a different item, so no move is applied.
                        If mlCtrMouseDownX >= 0 Then
                            If Math.Abs(e.X - mlCtrMouseDownX) > 4 Then
                                mcDragRect.LeftPos = dlgOption.RoundUnit(uCovers(mnCurrentUCover).X1ShowPos + e.X -
                                                                         mlCtrMouseDownX, 0)
                                bMoved = True
                            Else
                                mcDragRect.LeftPos = uCovers(mnCurrentUCover).X1ShowPos
                            End If
                            If Math.Abs(e.Y - mlCtrMouseDownY) > 4 Then
                                mcDragRect.Top = dlgOption.RoundUnit(uCovers(mnCurrentUCover).Y1ShowPos + e.Y -
                                                                     mlCtrMouseDownY, 0)
                                bMoved = True
                            Else
                                mcDragRect.Top = uCovers(mnCurrentUCover).Y1ShowPos
                            End If

                            ' Undo is recorded before SetBounds, while the item still has its old
                            ' position.
                            If bMoved Then
                                'Undo設定
                                SetUndoData(genumUndoFlag.eUndoMove)
                                If uCovers(mnCurrentUCover).IsLine() = genumCoverItemLineFlg.eNone Then
                                    mcDragRect.Width = uCovers(mnCurrentUCover).Width
                                    mcDragRect.Height = uCovers(mnCurrentUCover).Height
                                    mcDragRect.CheckPos()
                                    uCovers(mnCurrentUCover).SetBounds(mcDragRect.LeftPos, mcDragRect.Top,
                                                                       0,
                                                                       0,
                                                                       BoundsSpecified.Location)
                                Else
                                    mcDragRect.Width = uCovers(mnCurrentUCover).Width + 1
                                    mcDragRect.Height = uCovers(mnCurrentUCover).Height + 1

                                    mcDragRect.CheckPos()
                                    uCovers(mnCurrentUCover).SetBounds(mcDragRect.LeftPos, mcDragRect.Top,
                                                                       0,
                                                                       0,
                                                                       BoundsSpecified.Location)
                                End If
                                '複数選択時、他も移動する
                                MoveSelectCtrOther(e.X, e.Y)
                            End If
                        End If
                        If uCovers(mnCurrentUCover).Visible Then
                            ShowEdge(511)
                        Else
                            ShowEdge(0)
                        End If
                        shpDrag.Visible = False
                        shpSelect.Visible = False
                        mbDragTimerOn = False
                        ' The stored show positions follow the dragged rectangle, so the next drag
                        ' starts from the new place; an axis still inside the dead zone keeps its
                        ' old value.
                        If Math.Abs(e.X - mlCtrMouseDownX) > 4 OrElse Math.Abs(e.Y - mlCtrMouseDownY) > 4 Then
                            If uCovers(mnCurrentUCover).IsLine() = genumCoverItemLineFlg.eNone Then
                                uCovers(mnCurrentUCover).X1ShowPos = mcDragRect.LeftPos
                                uCovers(mnCurrentUCover).Y1ShowPos = mcDragRect.Top
                            Else
                                uCovers(mnCurrentUCover).X1ShowPos = mcDragRect.LeftPos
                                uCovers(mnCurrentUCover).Y1ShowPos = mcDragRect.Top
                            End If
                        End If
                        ' The save flag is set only when a press on this item started the drag and
                        ' the item actually moved.
                        If mbDragState = True And bMoved = True Then
                            glNeedSave0 = 1
                        End If
                    End If
                End If
                ' The eight edge labels are raised after the edges are reset, so they stay above
                ' the item.
                For i = 0 To 7
                    lblEdges(i).BringToFront()
                Next
                uCovers(mnCurrentUCover).Refresh()
                RefreshLine()
                ShowProp()

                ' mbDragState is cleared only after the item is placed, the edges are reset and
                ' the properties are shown.
                mbDragState = False
                ShowInfo("")
                Focus()
            Else
                ' A right release resets the edges as a left release does, then builds and shows
                ' the context menu.
                If (e.Button And MouseButtons.Right) = MouseButtons.Right Then
                    If uCovers(mnCurrentUCover).Kind = genumCoverItemKind.eGridT Then
                        ShowEdge(4)
                    Else
                        If uCovers(mnCurrentUCover).Visible Then
                            ShowEdge(511)
                        Else
                            ShowEdge(0)
                        End If
                        shpDrag.Visible = False
                        mbDragTimerOn = False
                    End If
                    For i = 0 To 7
                        lblEdges(i).BringToFront()
                    Next
                    mbDragState = False
                    CheckEnabledMenuEdit()
                    menuRightClick.TopLevel = True
                    ' If items are still in the menu from an earlier show, the after-menu tick
                    ' handler runs directly before the Edit items are moved in again.
                    If menuRightClick.Items.Count > 0 Then
                        timerMenuRightAfterProc_Tick(timerMenuRightAfterProc, New EventArgs())
                    End If
                    For nMenuIndex As Integer = 0 To frmMain.mnuEdit.DropDownItems.Count - 1
                        ' Inserting a ToolStripItem into another collection takes it away from its old
                        ' owner (Mono's Add doesn't). Index 0 is therefore always the next item still left
                        ' in the edit menu, and the loop count is read once at the start.
                        menuRightClick.Items.Insert(nMenuIndex, frmMain.mnuEdit.DropDownItems(0))
                    Next
                    If menuRightClick.Items.Count > 0 Then
                        ' The click is converted from item coordinates to form coordinates: item
                        ' Left 200, e.X 10 and scrH.Value 50 give x = 160.
                        menuRightClick.Show(Me, New Point(uCovers(mnCurrentUCover).Left + e.X - scrH.Value,
                                                          uCovers(mnCurrentUCover).Top + e.Y - scrV.Value),
                                            ToolStripDropDownDirection.Default)
                        menuRightClick.Focus()
                        ' The after-menu timer starts only when there was something to show, with
                        ' mbMenuRightClickClose reset.
                        mbMenuRightClickClose = False
                        timerMenuRightAfterProc.Enabled = True
                    End If
                    Focus()
                End If
            End If
        End If
        ' Runs for every release, so Edit menu state matches the new selection.
        CheckEnabledMenuEdit()
        If Err.Number <> 0 Then Err.Clear()
    End Sub

    ''' <summary>
    ''' Handles the end of in-place editing for the editor in slot 1 in design mode. Leaving to
    ''' eNone stores the text and records undo; eCancel drops the editor without storing. Both cases
    ''' select the item again.
    ''' </summary>
    Private Sub uTextBox_AfterModeChange(ByVal Sender As Object, e As UserTextAfterModeChangeEventArgs)
        On Error Resume Next
        Dim nSelect As Integer
        Dim eOldMode As genumUserTextMode
        Dim eNewMode As genumUserTextMode
        Dim nKind As Integer
        Dim nFlg As Integer
        Dim nSelectCtr As Integer
        nSelect = TryCast(Sender, UserTextBox).Index
        eOldMode = e.OldMode
        eNewMode = e.NewMode

        Select Case eNewMode
            Case genumUserTextMode.eNone         'テキストボックス選択解除時
                If geWorkMode = genumWorkMode.eDesign AndAlso nSelect = 1 Then
                    nSelectCtr = uTextBoxs(nSelect).ParentControlIndex
                    nKind = uCovers(nSelectCtr).Kind
                    nFlg = uCovers(nSelectCtr).Flg
                    ' A temporary one-item selection makes SetUndoData record the property undo
                    ' for the edited item; the selection is then emptied.
                    ReDim mtSelectCtrNo(1)
                    With mtSelectCtrNo(1)
                        .Index = nSelectCtr
                        .IsUCovers = True
                        .IsCurrent = True
                    End With
                    SetUndoData(genumUndoFlag.eUndoProp)
                    ReDim mtSelectCtrNo(0)
                    Select Case ClassifyKind(nKind)
                        Case genumCoverItemKind.eTextDB
                            ' The edited text is stored under the eNothing type, and Data is then
                            ' read back under eNothing.
                            gclsCover.Value(nKind, nFlg, 0, 0, genumCoverSyoruiType.eNothing, genumHeadSyoruiType.eNothing) = uTextBoxs(nSelect).Text(0)
                            uCovers(nSelectCtr).Data = gclsCover.Value(nKind, nFlg, 0, 0, genumCoverSyoruiType.eNothing, genumHeadSyoruiType.eNothing)
                        Case genumCoverItemKind.eText
                            ' Plain text keeps Data and Syubetu99Text equal, as AddUCover does for
                            ' a new text item.
                            uCovers(nSelectCtr).Data = uTextBoxs(nSelect).Text(0)
                            uCovers(nSelectCtr).Syubetu99Text = uTextBoxs(nSelect).Text(0)
                    End Select
                    glNeedSave1 = 1
                    ' A synthetic left press and release at (0, 0) select the item again. The
                    ' press records 0 and 0 as the press point, so the release is within the
                    ' 4-pixel dead zone and nothing moves.
                    If IsLoadedCtr(uCovers, nSelectCtr) Then
                        uCover_MouseDown(uCovers(nSelectCtr),
                                         New MouseEventArgs(MouseButtons.Left, 0, 0, 0, 0))
                        uCover_MouseUp(uCovers(nSelectCtr),
                                       New MouseEventArgs(MouseButtons.Left, 0, 0, 0, 0))
                    End If
                End If
            Case genumUserTextMode.eCancel
                If geWorkMode = genumWorkMode.eDesign AndAlso nSelect = 1 Then
                    nSelectCtr = uTextBoxs(nSelect).ParentControlIndex
                    ' On cancel the editor is unloaded without its text being written back, then
                    ' the item is selected again in the same way.
                    UnloadUTextboxs(0)
                    If IsLoadedCtr(uCovers, nSelectCtr) Then
                        uCover_MouseDown(uCovers(nSelectCtr),
                                         New MouseEventArgs(MouseButtons.Left, 0, 0, 0, 0))
                        uCover_MouseUp(uCovers(nSelectCtr),
                                       New MouseEventArgs(MouseButtons.Left, 0, 0, 0, 0))
                    End If
                End If
        End Select
        If Err.Number <> 0 Then Err.Clear()
    End Sub

End Class
