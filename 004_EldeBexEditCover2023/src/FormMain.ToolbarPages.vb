' Routes toolbar clicks to the existing menu handlers or to work-mode changes, and rebuilds the
' two header-document combo boxes and the page-navigation combo box to match the current work mode
' held in geWorkMode. ChangeAppMode is the central path: it sets visibility for each mode, calls
' ShowSyorui in input mode, then calls ShowMovePage, and finally reruns the resize handler. The
' shared flag gbNowLoading is raised while combo contents are rebuilt, and glReturnPage carries a
' 1-based page number to restore after a rebuild. Each routine suppresses runtime errors and
' clears Err before returning.
Option Strict On
Option Explicit On
Partial Friend Class FormMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Dispatches on the upper-cased Tag of the clicked item, passed through ThatsNull, so toolbar
    ''' buttons run the same handlers as the matching menu items. PRINT in design mode only switches
    ''' to preview, so printing takes a second press once in preview. STAFF opens DialogStaff only
    ''' when dlgStyle.Normal is set.
    ''' </summary>
    Private Sub tlb_ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles tlbButton1.Click, tlbButton2.Click, tlbButton3.Click, tlbButton4.Click, tlbButton5.Click, tlbButton6.Click _
                                        , tlbButton7.Click, tlbButton8.Click, tlbButton9.Click, tlbButton10.Click _
                                        , tlbButton11.Click, tlbButton12.Click, tlbButton13.Click, tlbButton14.Click, tlbButton15.Click _
                                        , tlbButton16.Click, tlbButton17.Click, tlbButton18.Click, tlbButton19.Click, tlbButton20.Click _
                                        , tlbButton21.Click
        On Error Resume Next

        Dim tlbBTN As ToolStripItem = TryCast(sender, ToolStripItem)

        Select Case UCase$(ThatsNull(tlbBTN.Tag))
            Case "SAVE"
                Me.mnuFileSave_Click(Me.mnuFileSave, New System.EventArgs())
            Case "PRINT"
                Select Case geWorkMode
                    Case genumWorkMode.eDesign
                        ChangeForm(genumWorkMode.ePreview)
                    Case genumWorkMode.ePreview
                        Me.mnuFilePrint_Click(Me.mnuFilePrint, New System.EventArgs())
                End Select
            Case "STYLE"
                Me.mnuFileStyle_Click(Me.mnuFileStyle, New System.EventArgs())
            Case "TOOL"
                Me.mnuViewTool_Click(Me.mnuViewTool, New System.EventArgs())
            Case "ZOOMDOWN"
                Me.mnuViewZoom_Click(Me.mnuViewZoom0, New System.EventArgs())
            Case "ZOOMUP"
                Me.mnuViewZoom_Click(Me.mnuViewZoom1, New System.EventArgs())
            Case "EDITNEW"
                Me.mnuFileNew_Click(Me.mnuFileNew, New System.EventArgs())
            Case "RETURN"
                ChangeForm(genumWorkMode.eDesign)
            Case "HELP"
                ' HELP sends an F1 keystroke and waits for it to be processed, so help is reached
                ' through the F1 handling rather than through a direct call.
                SendKeys.SendWait("{F1}")
            Case "STAFF"
                If dlgStyle.Normal Then
                    Using frmDlg As New DialogStaff
                        frmDlg.ShowDialog()
                    End Using
                Else
                    MsgBox("表紙（控）やユーザー設定向けの機能は作成していません。")
                End If
        End Select

        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub
    ''' <summary>
    ''' Applies geWorkMode to the form; callers set geWorkMode first and then call this.
    ''' </summary>
    Friend Sub ChangeAppMode()
        On Error Resume Next

        Select Case geWorkMode
            Case genumWorkMode.eDesign
                Me.optWorkMode0.Visible = True
                Me.optWorkMode1.Visible = False
                Me.lblSyoruiHead0.Visible = False
                Me.lblSyoruiHead1.Visible = False
                Me.cboSyoruiHead0.Visible = False
                Me.cboSyoruiHead1.Visible = False
                Me.fraSyorui.Visible = True
                ' The zoom handler is run with gbNowLoading raised, and the flag is lowered right
                ' after it returns.
                gbNowLoading = True
                Me.cboZoom_SelectedIndexChanged(Me.cboZoom, New System.EventArgs())
                gbNowLoading = False
                frmTool.SetCoverType()

            Case genumWorkMode.eInput
                Me.optWorkMode0.Visible = False
                Me.optWorkMode1.Visible = True
                ' ShowSyorui is called with its default bSelected of True, so the header combos
                ' keep their current choices where those are still offered.
                Me.ShowSyorui()
                Me.fraSyorui.Visible = True

            Case genumWorkMode.ePreview
                ' Preview hides only the header frame; the combo contents are left as they were.
                Me.fraSyorui.Visible = False
        End Select

        ' The page combo is rebuilt after the visibility changes, and the resize runs last so the
        ' layout uses the final set of visible controls.
        Me.ShowMovePage()

        Me.FormMain_Resize(Me, New System.EventArgs())

        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds cboSyoruiHead0 and cboSyoruiHead1 and writes the chosen ItemData back into
    ''' gclsCover(0) and gclsCover(1). With bSelected True the wanted value comes from each combo's
    ''' current item; with False it comes from gclsCover. Items 0 and 1 are always listed, while 2
    ''' and 3 are added only when MoveWay(20) or MoveWay(21) equals 1. If the wanted value is not
    ''' listed, the first item (data 0) is chosen.
    ''' </summary>
    Friend Sub ShowSyorui(Optional bSelected As Boolean = True)
        On Error GoTo ErrorHandler

        ' Re-entry guard: while gbNowLoading is already set, nothing is rebuilt and the flag is
        ' left as it was.
        If gbNowLoading = True Then Exit Sub
        gbNowLoading = True

        Dim iSelectedData As Integer
        Dim i As Integer
        Dim iCnt As Integer

        ' When neither slot is in use, both combos are hidden and control jumps to ExitSub, which
        ' still updates the eGridDB button and clears the flag.
        If (gclsCover(0) = genumHeadSyoruiType.eNothing And gclsCover(1) = genumHeadSyoruiType.eNothing) Then
            Me.lblSyoruiHead0.Visible = False
            Me.cboSyoruiHead0.Visible = False
            Me.lblSyoruiHead1.Visible = False
            Me.cboSyoruiHead1.Visible = False
            GoTo ExitSub
        End If

        If gclsCover(0) <> genumHeadSyoruiType.eNothing Then
            With cboSyoruiHead0
                Me.lblSyoruiHead0.Visible = True
                .Visible = True

                If bSelected = True Then
                    If (.Items.Count > 0) Then
                        ' A SelectedIndex of -1 is mapped to 0 before ItemData is read, so a combo
                        ' with items but no selection yields the first item's data.
                        iSelectedData = CInt(IIf(.SelectedIndex < 0, 0, .SelectedIndex))
                        iSelectedData = TryCast(Me.cboSyoruiHead0.Items.Item(iSelectedData), ClassComboBoxItem).ItemData
                    Else
                        iSelectedData = 0
                    End If
                Else
                    iSelectedData = CInt(gclsCover(0))
                End If

                .Items.Clear()
                .Items.Add(New ClassComboBoxItem("標準見積書", 0))
                .Items.Add(New ClassComboBoxItem("実行予算書", 1))

                ' Example: the wanted data is 2 and MoveWay(20) is 0, so the item is not added and
                ' the wanted value drops to 0. For any MoveWay value other than 0 or 1, the value
                ' is kept but is not listed, so the search below still lands on index 0.
                If gclsCover.MoveWay(20) = 1 Then
                    .Items.Add(New ClassComboBoxItem("予備見積書.1", 2))
                ElseIf gclsCover.MoveWay(20) = 0 And iSelectedData = 2 Then
                    iSelectedData = 0
                End If

                If gclsCover.MoveWay(21) = 1 Then
                    .Items.Add(New ClassComboBoxItem("予備見積書.2", 3))
                ElseIf gclsCover.MoveWay(21) = 0 And iSelectedData = 3 Then
                    iSelectedData = 0
                End If

                If .Items.Count < 1 Then GoTo ErrorHandler
                ' Selects the first item whose ItemData matches. On the last pass with no match,
                ' index 0 and data 0 are used instead.
                For i = 0 To .Items.Count - 1
                    If TryCast(Me.cboSyoruiHead0.Items.Item(i), ClassComboBoxItem).ItemData = iSelectedData Then
                        .SelectedIndex = i
                        Exit For
                    ElseIf i = .Items.Count - 1 Then
                        .SelectedIndex = 0
                        iSelectedData = 0
                    End If

                Next i
            End With
        Else
            ' With slot 0 unused, cboSyoruiHead0 and gclsCover(0) are left untouched.
            GoTo SyoruiHead1
        End If

' Reached both by falling through and by a runtime error. Only on an error is the list rebuilt
' with the two fixed items and index 0 selected. In either case gclsCover(0) takes the selected
' item's ItemData.
ErrorHandler:
        With cboSyoruiHead0
            If Err.Number <> 0 Then
                Err.Clear()

                .Items.Clear()
                .Items.Add(New ClassComboBoxItem("標準見積書", 0))
                .Items.Add(New ClassComboBoxItem("実行予算書", 1))
                .SelectedIndex = 0
                iSelectedData = 0
            End If
            gclsCover(0) = CType(TryCast(Me.cboSyoruiHead0.Items.Item(.SelectedIndex), ClassComboBoxItem).ItemData, genumHeadSyoruiType)
        End With

SyoruiHead1:
        ' From here on, errors skip the failing statement instead of jumping back to ErrorHandler.
        On Error Resume Next

        If (gclsCover(1) <> genumHeadSyoruiType.eNothing) Then
            With cboSyoruiHead1
                Me.lblSyoruiHead1.Visible = True
                .Visible = True

                If bSelected = True Then
                    If (.Items.Count > 0) Then
                        iSelectedData = CInt(IIf(.SelectedIndex < 0, 0, .SelectedIndex))
                        iSelectedData = TryCast(Me.cboSyoruiHead1.Items.Item(iSelectedData), ClassComboBoxItem).ItemData
                    Else
                        iSelectedData = 0
                    End If
                Else
                    iSelectedData = CInt(gclsCover(1))
                End If

                .Items.Clear()
                .Items.Add(New ClassComboBoxItem("標準見積書", 0))
                .Items.Add(New ClassComboBoxItem("実行予算書", 1))
                If gclsCover.MoveWay(20) = 1 Then
                    Me.cboSyoruiHead1.Items.Add(New ClassComboBoxItem("予備見積書.1", 2))
                ElseIf gclsCover.MoveWay(20) = 0 And iSelectedData = 2 Then
                    iSelectedData = 0
                End If

                If gclsCover.MoveWay(21) = 1 Then
                    Me.cboSyoruiHead1.Items.Add(New ClassComboBoxItem("予備見積書.2", 3))
                ElseIf gclsCover.MoveWay(21) = 0 And iSelectedData = 3 Then
                    iSelectedData = 0
                End If

                ' Removes the entry that matches cboSyoruiHead0's current ItemData, so the two
                ' combos never offer the same document. Example: head0 shows 1, so head1 lists 0,
                ' 2 and 3 (as enabled); if head1 wanted 1, the search below falls back to data 0.
                For i = 0 To .Items.Count - 1
                    If TryCast(Me.cboSyoruiHead0.Items.Item(Me.cboSyoruiHead0.SelectedIndex), ClassComboBoxItem).ItemData = TryCast(Me.cboSyoruiHead1.Items.Item(i), ClassComboBoxItem).ItemData Then
                        .Items.RemoveAt(i)
                        Exit For
                    End If
                Next i

                For i = 0 To .Items.Count - 1
                    If TryCast(Me.cboSyoruiHead1.Items.Item(i), ClassComboBoxItem).ItemData = iSelectedData Then
                        .SelectedIndex = i
                        Exit For
                    ElseIf .Items.Count - 1 = i Then
                        .SelectedIndex = 0
                        iSelectedData = 0
                    End If
                Next i


                gclsCover(1) = CType(TryCast(Me.cboSyoruiHead1.Items.Item(Me.cboSyoruiHead1.SelectedIndex), ClassComboBoxItem).ItemData, genumHeadSyoruiType)

                ' Places head0's combo and then its label to the left of head1's label, with a
                ' 6-pixel gap between each.
                Me.cboSyoruiHead0.Left = Me.lblSyoruiHead1.Left - Me.cboSyoruiHead0.Width - 6
                Me.lblSyoruiHead0.Left = Me.cboSyoruiHead0.Left - Me.lblSyoruiHead0.Width - 6
            End With
        Else
            Me.lblSyoruiHead1.Visible = False
            Me.cboSyoruiHead1.Visible = False

            ' With only slot 0 in use, head0's label and combo move into the positions of the
            ' hidden head1 controls.
            Me.cboSyoruiHead0.Left = Me.cboSyoruiHead1.Left
            Me.lblSyoruiHead0.Left = Me.lblSyoruiHead1.Left
        End If

ExitSub:

        ' The eGridDB tool button is enabled only when gbExistHead is False.
        frmTool.GetOptionObject(genumToolButton.eGridDB).Enabled = Not gbExistHead
        gbNowLoading = False

        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub
    ''' <summary>
    ''' Fills cboMovePage for the current mode. Design mode lists page styles, input mode lists edit
    ''' pages, and preview lists preview pages. It then enables the previous and next buttons from
    ''' the selected position.
    ''' </summary>
    Friend Sub ShowMovePage()
        On Error Resume Next
        Dim i As Integer

        Select Case geWorkMode
            Case genumWorkMode.eDesign
                ' Only the e2PageOtherStyle print type shows the frame with two style entries
                ' (data 0 and 1). Other types hide the frame and keep a single entry with data 1.
                If gtPrintStyle.ePrintPageType = genumPrintPage.e2PageOtherStyle Then
                    fraMovePage.Visible = True
                    With cboMovePage
                        gbNowLoading = True
                        .Items.Clear()
                        .Items.Add(New ClassComboBoxItem("１ページ目の書式", 0))
                        .Items.Add(New ClassComboBoxItem("２ページ目以降の書式", 1))
                        ' glReturnPage is 1-based and is clamped to the item count. Example: a
                        ' value of 5 with two entries becomes 2, which selects index 1. The flag
                        ' is lowered before this selection but stays raised for the index-0
                        ' fallback.
                        If glReturnPage > 0 Then
                            gbNowLoading = False
                            If glReturnPage > .Items.Count Then
                                glReturnPage = .Items.Count
                                .SelectedIndex = glReturnPage - 1
                            Else
                                .SelectedIndex = glReturnPage - 1
                            End If
                        Else
                            .SelectedIndex = 0
                        End If
                        gbNowLoading = False
                    End With
                Else
                    fraMovePage.Visible = False

                    With cboMovePage
                        gbNowLoading = True
                        .Items.Clear()
                        .Items.Add(New ClassComboBoxItem("１ページ目の書式", 1))
                        .SelectedIndex = 0
                        gbNowLoading = False
                    End With
                End If

            Case genumWorkMode.eInput
                fraMovePage.Visible = True
                ' Page counts are refreshed through frmTop before the list is built from
                ' gtPrintStyle.nPrintPages.
                frmTop.CountEditPages(False, False)

                Call ShowMovePageInputMode(True)

            Case genumWorkMode.ePreview
                fraMovePage.Visible = True
                With cboMovePage
                    gbNowLoading = True
                    .Items.Clear()
                    .Items.Add(New ClassComboBoxItem("1ページ", 1))

                    ' Page 1 is always listed. Each further preview page adds an entry whose
                    ' ItemData is its page number; the loop adds nothing when there is one page or
                    ' none.
                    For i = 2 To frmPrint.prev.PreviewPane.Pages.Count
                        .Items.Add(New ClassComboBoxItem(i.ToString() & "ページ", i))
                    Next i
                    .SelectedIndex = 0
                    gbNowLoading = False
                End With
        End Select

        ' cmdMovePage0 (previous) is enabled only past the first entry, and cmdMovePage1 (next)
        ' only before the last. With a single entry both are disabled.
        With cboMovePage
            If .SelectedIndex > 0 Then
                cmdMovePage0.Enabled = True
            Else
                cmdMovePage0.Enabled = False
            End If

            If .SelectedIndex < .Items.Count - 1 Then
                cmdMovePage1.Enabled = True
            Else
                cmdMovePage1.Enabled = False
            End If
        End With

        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub
    ''' <summary>
    ''' Lists pages 1 through gtPrintStyle.nPrintPages, each with ItemData equal to its page number,
    ''' and restores glReturnPage clamped to that count. Example: 3 pages and glReturnPage 7 gives
    ''' glReturnPage 3 and index 2, which disables the next button. With bInit True the flag is
    ''' lowered before that selection; with False it stays raised until the list is complete.
    ''' </summary>
    Friend Sub ShowMovePageInputMode(ByVal bInit As Boolean)
        On Error Resume Next
        Dim i As Integer

        With cboMovePage
            gbNowLoading = True

            .Items.Clear()
            For i = 1 To gtPrintStyle.nPrintPages
                .Items.Add(New ClassComboBoxItem(i.ToString() & "ページ", i))
            Next i

            If glReturnPage > 0 Then
                If bInit = True Then gbNowLoading = False
                If glReturnPage > .Items.Count Then
                    glReturnPage = .Items.Count
                    .SelectedIndex = glReturnPage - 1
                Else
                    .SelectedIndex = glReturnPage - 1
                End If
            Else
                .SelectedIndex = 0
            End If
            gbNowLoading = False

            If .SelectedIndex > 0 Then
                cmdMovePage0.Enabled = True
            Else
                cmdMovePage0.Enabled = False
            End If

            If .SelectedIndex < .Items.Count - 1 Then
                cmdMovePage1.Enabled = True
            Else
                cmdMovePage1.Enabled = False
            End If
        End With

        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub
    ''' <summary>
    ''' Returns the first ToolStripButton in toolbar order whose Tag matches s, compared after
    ''' upper-casing both in the current culture, or Nothing if none matches. Items of other types
    ''' are skipped.
    ''' </summary>
    Friend Function GetTlbButton(ByVal s As String) As ToolStripButton
        On Error Resume Next

        Dim item As Object
        Dim tlbBTN As ToolStripButton
        GetTlbButton = Nothing

        With Me.tlb.Items.GetEnumerator
            While .MoveNext
                item = .Current
                tlbBTN = TryCast(item, ToolStripButton)
                If tlbBTN IsNot Nothing Then
                    If ThatsNull(tlbBTN.Tag).ToUpper(System.Globalization.CultureInfo.CurrentCulture()) = s.ToUpper(System.Globalization.CultureInfo.CurrentCulture) Then
                        GetTlbButton = tlbBTN
                        Exit While
                    End If
                End If
            End While
        End With

        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Function

    ''' <summary>
    ''' Same search as GetTlbButton, but it matches only ToolStripSeparator items by their Tag.
    ''' </summary>
    Friend Function GetTlbButtonSep(ByVal s As String) As ToolStripSeparator
        On Error Resume Next

        Dim item As Object
        Dim tlbBTNSep As ToolStripSeparator
        GetTlbButtonSep = Nothing

        With Me.tlb.Items.GetEnumerator
            While .MoveNext
                item = .Current
                tlbBTNSep = TryCast(item, ToolStripSeparator)
                If tlbBTNSep IsNot Nothing Then
                    If ThatsNull(tlbBTNSep.Tag).ToUpper(System.Globalization.CultureInfo.CurrentCulture()) = s.ToUpper(System.Globalization.CultureInfo.CurrentCulture) Then
                        GetTlbButtonSep = tlbBTNSep
                        Exit While
                    End If
                End If
            End While
        End With

        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Function

    ''' <summary>
    ''' Returns the width of the first MdiClient among the form's controls, less 4. If there is no
    ''' MdiClient, it returns the full client-rectangle width.
    ''' </summary>
    Friend Function GetMdiClientWidth() As Integer
        On Error Resume Next
        Dim mdiCtrl As Control
        With Me.Controls.GetEnumerator
            While .MoveNext
                mdiCtrl = CType(.Current, Control)
                If TypeOf mdiCtrl Is MdiClient Then
                    Return (CType(mdiCtrl, MdiClient).Width) - 4
                End If
            End While
        End With
        If Err.Number <> 0 Then
            Err.Clear()
        End If
        Return Me.ClientRectangle.Width
    End Function
    ''' <summary>
    ''' Height counterpart of GetMdiClientWidth: the MdiClient height less 4, or else the
    ''' client-rectangle height.
    ''' </summary>
    Friend Function GetMdiClientHeight() As Integer
        On Error Resume Next
        Dim mdiCtrl As Control

        With Me.Controls.GetEnumerator
            While .MoveNext
                mdiCtrl = CType(.Current, Control)
                If TypeOf mdiCtrl Is MdiClient Then
                    Return (CType(mdiCtrl, MdiClient).Height) - 4
                End If
            End While
        End With
        If Err.Number <> 0 Then
            Err.Clear()
        End If
        Return Me.ClientRectangle.Height
    End Function

End Class
