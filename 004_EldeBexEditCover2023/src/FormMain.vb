' Drives the main window of the cover editor. Selections in the document-type, page and zoom
' combos are written into shared globals (gclsCover, gcZoomEditPer, geWorkMode) and passed to
' frmTop, which draws the page. Load sets gbNowLoading while it fills the combos so their change
' handlers skip redrawing, then fixes the work mode to design and shows frmTop. Resize lays
' frmTop, frmBar, frmTool, frmProp and frmPrint across the MDI client area. Closing asks to save
' when either glNeedSave counter is positive, and unless cancelled closes all forms and releases
' the database. Most handlers run under On Error Resume Next and clear Err at the end.
Imports C1.C1Preview
Partial Friend Class FormMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Stores the chosen index as the cover document type, then refreshes control texts before
    ''' redrawing the paper. Skipped while gbNowLoading is set, so the index 0 that Load selects is
    ''' not written into CoverSyorui.
    ''' </summary>
    Private Sub cboSyoruiCover_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboSyoruiCover.SelectedIndexChanged

        ' Any failing statement is skipped and execution continues with the next one; the check at
        ' the end only clears Err.
        On Error Resume Next

        If gbNowLoading = False Then

            gclsCover.CoverSyorui = cboSyoruiCover.SelectedIndex
            frmTop.SetCtrText()
            frmTop.RefreshPaper()

        End If

        If Err.Number <> 0 Then Err.Clear()

    End Sub

    ''' <summary>
    ''' Each entry is a ClassComboBoxItem whose ItemData is the page passed to
    ''' frmTop.ShowCurrentPage. In preview mode the handler exits without touching the step buttons;
    ''' in other modes it skips showing the page but still updates them.
    ''' </summary>
    Private Sub cboMovePage_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboMovePage.SelectedIndexChanged

        On Error Resume Next

        If gbNowLoading = False Then

            Select Case geWorkMode
                Case genumWorkMode.eDesign, genumWorkMode.eInput
                    frmTop.ShowCurrentPage(TryCast(cboMovePage.Items(cboMovePage.SelectedIndex), ClassComboBoxItem).ItemData)
                Case genumWorkMode.ePreview
                    Exit Sub
            End Select

            ' The back button is disabled on the first entry and the forward button on the last,
            ' so with a single page both are disabled.
            If cboMovePage.SelectedIndex = 0 Then
                cmdMovePage0.Enabled = False
            Else
                cmdMovePage0.Enabled = True
            End If

            If cboMovePage.SelectedIndex = cboMovePage.Items.Count - 1 Then
                cmdMovePage1.Enabled = False
            Else
                cmdMovePage1.Enabled = True
            End If

        End If

        If Err.Number <> 0 Then Err.Clear()

    End Sub

    Private Sub cboZoom_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboZoom.SelectedIndexChanged

        ' Items.Clear in Load can leave the index at -1, which would otherwise make the item
        ' lookup below fail.
        If cboZoom.SelectedIndex = -1 Then Exit Sub

        ' ItemData holds a percentage, so 125 becomes 1.25. The factor is stored even while
        ' loading, so Load's choice of index 2 sets 0.8 without redrawing.
        gcZoomEditPer = CType(TryCast(cboZoom.Items(cboZoom.SelectedIndex), ClassComboBoxItem).ItemData * 0.01, Decimal)
        If gbNowLoading = False Then
            ' picPaper stays hidden while ZoomEditPage rescales it, so the page is not painted
            ' halfway through; afterwards it is shown again and the current control refreshed.
            frmTop.picPaper.Visible = False
            frmTop.ZoomEditPage()
            frmTop.picPaper.Visible = True
            frmTop.RefreshCurrentCtr()
        End If
        ' The zoom menu items are disabled at either end of the list of ten steps.
        mnuViewZoom0.Enabled = cboZoom.SelectedIndex > 0
        mnuViewZoom1.Enabled = cboZoom.SelectedIndex < cboZoom.Items.Count - 1

    End Sub

    ''' <summary>
    ''' cmdMovePage0 steps back one entry and cmdMovePage1 forward one. Setting SelectedIndex raises
    ''' the page combo's change handler, which shows the page and updates both buttons. Stepping
    ''' past either end throws; the error is ignored and the selection stays unchanged.
    ''' </summary>
    Private Sub cmdMovePage_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdMovePage1.Click, cmdMovePage0.Click

        On Error Resume Next

        Dim I As Integer

        If sender.Equals(cmdMovePage0) Then
            I = -1
        Else
            I = 1
        End If

        cboMovePage.SelectedIndex = cboMovePage.SelectedIndex + I

        If Err.Number <> 0 Then Err.Clear()

    End Sub

    Private Sub FormMain_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown

    End Sub

    Private Sub FormMain_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load

        On Error Resume Next

        Dim sSyoruiList() As String

        ' The help file sits in a Help folder under the application path, and the form opens on
        ' the topic for genumHelpId.eNone.
        hlp.HelpNamespace = gsAppPath & "Help\EditCover.chm"
        hlp.SetHelpNavigator(Me, HelpNavigator.TopicId)
        hlp.SetHelpKeyword(Me, ThatsNullNum(genumHelpId.eNone).ToString)

        Me.Text = gsTitle

        Using dt = gclsDbCover.DataTable("SELECT * FROM 印刷")
            ' The maximum length of the Data column in the 印刷 table is copied to
            ' frmProp.MaxLength.
            frmProp.MaxLength = dt.Columns("Data").MaxLength
        End Using

        mnuViewTool_Click(mnuViewTool, New EventArgs)

        ' The cover object is created before the combos are filled, because GetCoverSyoruiList
        ' supplies their entries.
        gclsCover = New ClassCover
        gclsCover.Ptn3 = 1
        fraSyorui.Visible = False

        ' Set only around filling the combos, so the selections at index 0 and index 2 below do
        ' not trigger redraws.
        gbNowLoading = True

        gclsCover.GetCoverSyoruiList(sSyoruiList)
        cboSyoruiCover.Items.Clear()
        For I = 0 To UBound(sSyoruiList)
            cboSyoruiCover.Items.Add(sSyoruiList(I))
        Next
        cboSyoruiCover.SelectedIndex = 0

        cboZoom.Items.Clear()
        For I = 1 To 10
            ' Choose picks the I-th of ten percentages, so index 2 is 80%.
            Dim iPer As Integer = CType(Choose(I, 50, 70, 80, 90, 100, 125, 150, 200, 300, 400), Integer)
            cboZoom.Items.Add(New ClassComboBoxItem(iPer.ToString & "%", iPer))
        Next
        cboZoom.SelectedIndex = 2

        gbNowLoading = False

        gbExistHead = False
        gclsCover(0) = genumHeadSyoruiType.eHyojyun
        gclsCover(1) = genumHeadSyoruiType.eNothing
        ShowSyorui(True)

        ' ChangeMenuTlb runs while the mode is eKidou. Design mode is set only afterwards, without
        ' a second ChangeMenuTlb call.
        geWorkMode = genumWorkMode.eKidou
        ChangeMenuTlb()
        geWorkMode = genumWorkMode.eDesign

        ' frmTop is shown with its paper hidden.
        frmTop.picPaper.Visible = False
        frmTop.Show()

        If Err.Number <> 0 Then Err.Clear()

    End Sub

    Private Sub FormMain_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing

        On Error Resume Next

        ' In preview, a close by the user is cancelled and turned into a return to design mode.
        ' Other close reasons go on to the save prompt.
        If geWorkMode = genumWorkMode.ePreview AndAlso e.CloseReason = CloseReason.UserClosing Then
            e.Cancel = True
            mnuFileReturn_Click(mnuFileReturn, New EventArgs)
            Exit Sub
        End If

        Dim iRet As Windows.Forms.DialogResult
        ' If the two change counters sum to a positive value, the user is asked whether to save.
        ' Otherwise the answer is treated as No and the forms close without a prompt.
        If glNeedSave0 + glNeedSave1 > 0 Then
            iRet = MessageBox.Show("表紙の内容は変更されています。" & vbCrLf & vbCrLf & "変更を保存しますか？", gsTitle, MessageBoxButtons.YesNoCancel)
        Else
            iRet = Windows.Forms.DialogResult.No
        End If

        If iRet = Windows.Forms.DialogResult.Cancel Then
            e.Cancel = True
            Exit Sub
        End If

        ' Yes saves first and then falls through to the same closing steps as No.
        If iRet = Windows.Forms.DialogResult.Yes Then
            mnuFileSave_Click(mnuFileSave, New EventArgs)
        End If

        If iRet = Windows.Forms.DialogResult.Yes OrElse iRet = Windows.Forms.DialogResult.No Then
            ' All forms are closed before HandleDatabase(False) runs.
            CloseAllForm(Me)
            HandleDatabase(False)
            e.Cancel = False
        End If

        If Err.Number <> 0 Then Err.Clear()

    End Sub

    Friend Sub FormMain_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Resize

        On Error Resume Next

        ' Layout is skipped until frmTop exists and while the window is minimized.
        If frmTop Is Nothing Then Exit Sub
        If Me.WindowState = FormWindowState.Minimized Then Exit Sub

        Dim X As Integer    '格子の左上Ｘ座標
        Dim Y As Integer    '格子の左上Ｙ座標
        Dim W As Integer    '格子の横幅
        Dim H As Integer    '格子の高さ(Single)

        Dim l As Integer    'フォーム幅/高さ
        Dim iRight As Integer
        Dim iWidthTool, iWidthProp, iWidth As Integer

        l = GetMdiClientWidth()
        H = picButton.Height
        ' The option buttons are vertically centred in picButton; for example, a bar 30 high and a
        ' button 20 high give a top of 5.
        optWorkMode0.SetBounds(0, (H - optWorkMode0.Height) / 2, 0, 0, BoundsSpecified.Location)
        optWorkMode1.SetBounds(0, optWorkMode0.Top, 0, 0, BoundsSpecified.Location)
        optWorkMode2.SetBounds(optWorkMode1.Left + optWorkMode1.Width + 5, optWorkMode0.Top, 0, 0, BoundsSpecified.Location)

        If fraMovePage.Visible Then
            fraMovePage.SetBounds(l - fraMovePage.Width, 0, fraMovePage.Width, H)
        Else
            ' A hidden page frame is placed with its left edge at the client's right edge, which
            ' puts it just outside the visible area.
            fraMovePage.SetBounds(GetMdiClientWidth(), 0, fraMovePage.Width, H)
        End If
        cboMovePage.Top = (fraMovePage.Height - cboMovePage.Height) / 2
        cmdMovePage0.Top = (fraMovePage.Height - cmdMovePage0.Height) / 2
        cmdMovePage1.Top = (fraMovePage.Height - cmdMovePage1.Height) / 2

        fraSyorui.SetBounds(tlb.Width - fraSyorui.Width, tlb.Top, fraSyorui.Width, tlb.Height)
        lblInfo.SetBounds(lblSyoruiCover.Left, cboZoom.Top + cboZoom.Height + (cboZoom.Top + cboZoom.Height - lblInfo.Height) / 2, 0, 0, BoundsSpecified.Location)

        If frmTool.Visible Then
            iWidthTool = frmTool.Width
        End If
        If frmProp.Visible Then
            iWidthProp = frmProp.Width
        End If
        ' iWidth becomes the wider of the visible tool and property panels. With a client width of
        ' 1000 and a tool width of 300, frmTop gets 1000-300-5 = 695. With neither panel visible
        ' it gets the full 1000, and a negative result is clamped to 0.
        If iWidthTool > iWidthProp Then
            iWidth = iWidthTool
            iWidthProp = iWidthTool
        Else
            iWidth = iWidthProp
            iWidthTool = iWidthProp
        End If
        If iWidth = 0 Then
            iWidth = l
        Else
            iWidth = l - iWidth - 5
            If iWidth < 0 Then iWidth = 0
        End If

        frmTop.SetBounds(0, 0, iWidth, GetMdiClientHeight())

        ' A 5-pixel frmBar sits right of frmTop at full height whenever either panel is shown.
        If frmTool.Visible OrElse frmProp.Visible Then
            X = frmTop.Width
            Y = 0
            W = 5
            H = GetMdiClientHeight()
            frmBar.SetBounds(X, Y, W, H)
        End If

        If frmTool.Visible Then
            X = frmTop.Width + frmBar.Width
            Y = 0
            ' The panel fills the space from the bar to the client edge, so with the example above
            ' it is 1000-695-5 = 300 wide.
            W = l - frmBar.Left - frmBar.Width
            H = frmTool.Height
            ' Size and top are applied with the form placed 10000 to the right, then Left moves it
            ' to its final X.
            frmTool.SetBounds(X + 10000, Y, W, H)      '※処理上OK
            frmTool.Left = X
        End If

        If frmProp.Visible Then
            X = frmTop.Width + frmBar.Width
            W = l - frmBar.Left - frmBar.Width
            ' When the tool menu is checked, frmProp sits below frmTool and takes the remaining
            ' height, clamped to 0.
            If mnuViewTool.Checked Then
                Y = frmTool.Height
                H = GetMdiClientHeight() - Y
                If H < 0 Then H = 0
            Else
                Y = 0
                H = GetMdiClientHeight()
            End If
            frmProp.SetBounds(X + 1000, Y, W, H)
            frmProp.Left = X
        End If

        If Not frmPrint Is Nothing Then
            ' frmPrint covers the whole client area and is sent behind the other child forms.
            frmPrint.SetBounds(0, 0, GetMdiClientWidth(), GetMdiClientHeight())
            frmPrint.SendToBack()
        End If

        If Err.Number <> 0 Then Err.Clear()

    End Sub

#Region "<編集>"
    Friend Sub mnuEditCenter_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuEditCenter.Click

        On Error Resume Next

        frmTop.SetCtrCenter()

        If Err.Number <> 0 Then Err.Clear()

    End Sub

    Friend Sub mnuEditDel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuEditDel.Click

        On Error Resume Next

        ' Deletion is only forwarded when frmTop is the active MDI child.
        If Not ActiveMdiChild Is frmTop Then Exit Sub

        frmTop.SetCtrDel()

        If Err.Number <> 0 Then Err.Clear()

    End Sub

    Friend Sub mnuEditItemCopy_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuEditItemCopy.Click

        On Error Resume Next

        ' Copy is immediately followed by a paste at offset 0,0, so the item is duplicated in one
        ' step.
        frmTop.EditItemCopy()
        frmTop.EditItemPaste(0, 0)

        If Err.Number <> 0 Then Err.Clear()

    End Sub

    Friend Sub mnuEditLock_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuEditLock.Click

        On Error Resume Next

        ' The menu check is toggled first and its new state becomes the lock state passed to
        ' frmTop.
        mnuEditLock.Checked = Not mnuEditLock.Checked
        frmTop.SetEditLock(mnuEditLock.Checked)

        If Err.Number <> 0 Then Err.Clear()

    End Sub

    Friend Sub mnuEditUndo_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuEditUndo.Click

        ' Unlike the other handlers, this one has no error trap.
        frmTop.Undo()

    End Sub
#End Region

#Region "<ファイル>"
    Friend Sub mnuFileNew_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuFileNew.Click

        On Error Resume Next

        ' Only available in input mode.
        If geWorkMode <> genumWorkMode.eInput Then Exit Sub

        Dim iRet As Integer
        iRet = MsgBox(gsOyaTitleY & "の表紙や内訳書のデータを読み直して印刷物を新規作成します。" & vbCrLf & vbCrLf & _
                      "編集中のデータは破棄されますがよろしいですか？", _
                      MsgBoxStyle.YesNo, "確認メッセージ")
        ' MsgBox returns 6 for Yes. After reloading and recounting pages, the page handler is
        ' called directly when the index is already 0, because setting the same index raises no
        ' change event.
        If iRet = 6 Then
            Me.Cursor = Cursors.WaitCursor
            frmTop.LoadCover()
            frmTop.CountEditPages(True, True)
            If cboMovePage.SelectedIndex = 0 Then
                cboMovePage_SelectedIndexChanged(cboMovePage, New EventArgs)
            Else
                cboMovePage.SelectedIndex = 0
            End If
            Me.Cursor = Cursors.Default
        End If

        If Err.Number <> 0 Then Err.Clear()

    End Sub

    Friend Sub mnuFilePrinterSetting_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuFilePrinterSetting.Click

        On Error Resume Next

        Dim sPrinter As String
        Dim PaperSize1 As Printing.PaperSize
        Dim Landscape1 As Boolean
        Dim bChangePrinter As Boolean
        Dim sText As String

        ' The printer name, paper size and orientation are saved before the dialog so they can be
        ' compared afterwards.
        sPrinter = frmPrint.prev.PreviewPane.PrinterSettings.PrinterName
        PaperSize1 = frmPrint.prev.PreviewPane.PrinterSettings.DefaultPageSettings.PaperSize
        Landscape1 = frmPrint.prev.PreviewPane.PrinterSettings.DefaultPageSettings.Landscape

        Using dlgSetting As New DialogPrinterSetting
            dlgSetting.PreviewPane = frmPrint.prev.PreviewPane
            If dlgSetting.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                ' A changed paper size kind or orientation is reverted to the saved values and the
                ' user is told.
                If frmPrint.prev.PreviewPane.PrinterSettings.DefaultPageSettings.PaperSize.Kind <> PaperSize1.Kind OrElse _
                   frmPrint.prev.PreviewPane.PrinterSettings.DefaultPageSettings.Landscape <> Landscape1 Then
                    frmPrint.prev.PreviewPane.PrinterSettings.DefaultPageSettings.PaperSize = PaperSize1
                    frmPrint.prev.PreviewPane.PrinterSettings.DefaultPageSettings.Landscape = Landscape1
                    sText = "用紙サイズと用紙の向きは変更できません。" & vbCrLf & _
                            "次の値に戻します。" & vbCrLf & vbCrLf & _
                            "　　用紙サイズ：A4" & vbCrLf & _
                            "　　用紙の向き：" & IIf(Landscape1, "横", "縦").ToString()
                    MsgBox(sText)
                End If

                ' Only a change of printer rebuilds the print output and the page list.
                If frmPrint.prev.PreviewPane.PrinterSettings.PrinterName <> sPrinter Then
                    frmPrint.PrintCover(True)
                    ShowMovePage()
                End If
            End If
        End Using

        If Err.Number <> 0 Then Err.Clear()

    End Sub

    Friend Sub mnuFileClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuFileClose.Click

        On Error Resume Next

        Me.Close()

        If Err.Number <> 0 Then Err.Clear()

    End Sub

    Friend Sub mnuFilePrint_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuFilePrint.Click

        On Error Resume Next

        Select Case geWorkMode
            Case genumWorkMode.ePreview
                Dim i As Integer

                ' An empty printer name means there is no printer, so nothing is printed.
                If Len(frmPrint.prev.PreviewPane.PrinterSettings.PrinterName) = 0 Then
                    MsgBox("プリンタが接続されていません。", MsgBoxStyle.Critical, gsTitle)
                    Exit Sub
                End If

                If geWorkMode <> genumWorkMode.ePreview Then
                    Me.Cursor = Cursors.WaitCursor
                    frmTop.CheckEditingUTxt()
                    frmPrint.PrintCover(False)
                    Me.Cursor = Cursors.Default
                    Exit Sub
                End If

                ' With more than one page the user chooses between all pages, the page on screen,
                ' or cancel; a single page prints all at once.
                If frmPrint.prev.PreviewPane.Pages.Count > 1 Then
                    Using dlgButtons As New DialogButtons
                        i = dlgButtons.ShowForm("印刷", "", "全ページを印刷する,表示中のページを印刷する,印刷しない")
                    End Using
                Else
                    i = 0
                End If
                Select Case i
                    Case 0
                        ' -1, 0 prints every page; choice 1 passes StartPageIdx as both the first
                        ' and last page.
                        frmPrint.PrintPreview(-1, 0)
                    Case 1
                        frmPrint.PrintPreview(frmPrint.prev.PreviewPane.StartPageIdx, frmPrint.prev.PreviewPane.StartPageIdx)
                    Case 2
                End Select
            Case Else
                ' Outside preview, Print first switches to preview mode.
                ChangeForm(genumWorkMode.ePreview)
        End Select

        If Err.Number <> 0 Then Err.Clear()

    End Sub

    Friend Sub mnuFileReturn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuFileReturn.Click

        On Error Resume Next

        ' Also called from FormClosing when the user closes the window in preview.
        ChangeForm(genumWorkMode.eDesign) 'プレビューを終了する

        If Err.Number <> 0 Then Err.Clear()

    End Sub
#End Region

End Class
