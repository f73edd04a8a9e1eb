' Builds the property-entry controls that this form places on picScrollBase, and it cascades a
' choice in one control into the controls that depend on it. MakeObjectGridCri creates and sizes a
' twelve-column selection grid and wires its events. MakeObjectButtonFavorite adds a ☆ toggle
' button above some of those grids. When a combo box or option box changes, SetPropLinkObject
' gathers the current value of that control and of each control up its nLinkParent chain. It then
' refills every direct child from the dtSpe rows whose J columns match those values. All routines
' share mudObjects, mnObjectCount and mlObjectIndex, and they suppress errors with On Error Resume
' Next.
Imports C1.Win.C1FlexGrid
Imports EldeBex.LpSpe2023b.ModuleSpe
Imports EldeBex.LpSpeInfo2023

Partial Public Class FormPackageSpe
    Inherits System.Windows.Forms.Form

    '- オブジェクト関係 --------------------------------

    Private Function MakeObjectGridCri(lLeft As Integer, lTop As Integer, lWidth As Integer, nCriRows As Integer) As C1.Win.C1FlexGrid.C1FlexGrid ' Object
        ' カーソルグリッドの生成関数
        On Error Resume Next
        ' Because of On Error Resume Next, a step that fails is skipped and the partly configured
        ' grid is still returned.
        Dim objNew As C1.Win.C1FlexGrid.C1FlexGrid
        objNew = New C1.Win.C1FlexGrid.C1FlexGrid
        objNew.AutoSize = True
        ' mlObjectIndex is increased only at the end of setup, and the favorite buttons share it,
        ' so each created control gets a distinct name suffix.
        objNew.Name = "grid" & mlObjectIndex
        objNew.Parent = picScrollBase
        objNew.Left = lLeft
        objNew.Top = lTop
        objNew.Width = lWidth
        ' The height allows for the header row plus nCriRows data rows, each as tall as the header
        ' row, plus the border (Height minus ClientSize.Height) and one pixel. With nCriRows 4, a
        ' 20-pixel row and a 4-pixel border, the height is 5*20+4+1 = 105.
        objNew.Height = (nCriRows + 1) * objNew.Rows(0).HeightDisplay + (objNew.Height - objNew.ClientSize.Height) + 1
        If gbStaffMode Then
            ' Staff mode turns on the horizontal scroll bar (see below), so the grid grows by that
            ' bar's height and the last row stays visible.
            objNew.Height = objNew.Height + SystemInformation.HorizontalScrollBarHeight
        End If
        objNew.Visible = True
        objNew.StartEditing()
        objNew.FinishEditing(True)

        ' イベントマクロ
        AddHandler objNew.AfterEdit, AddressOf GridCri_AfterEdit
        AddHandler objNew.AfterRowColChange, AddressOf GridCri_AfterRowColChange
        AddHandler objNew.AfterSort, AddressOf GridCri_AfterSort
        AddHandler objNew.StartEdit, AddressOf GridCri_StartEdit
        AddHandler objNew.DoubleClick, AddressOf GridCri_DoubleClick
        AddHandler objNew.Enter, AddressOf GridCri_Enter
        AddHandler objNew.KeyDown, AddressOf GridCri_KeyDown
        AddHandler objNew.ValidateEdit, AddressOf GridCri_ValidateEdit

        '
        '  マスターグリッドの設定
        '
        With objNew
            ' Only the fixed header row is kept, so the grid starts with no data rows.
            .Rows.Count = 1
            ' Columns 7 to 11 get names but no header text. Other routines address columns by
            ' these names, for example "ANSWERTEXT" in SetPropLinkObject.
            .Cols.Count = 12

            .Item(0, 0) = "Edit"
            .Item(0, 1) = "Index"
            .Item(0, 2) = "Code"
            .Item(0, 3) = "名称"
            .Item(0, 4) = "規格"
            .Item(0, 5) = "単位"
            .Item(0, 6) = "単価"

            .Cols(0).TextAlign = TextAlignEnum.RightCenter
            .Cols(1).TextAlign = TextAlignEnum.RightCenter
            .Cols(2).TextAlign = TextAlignEnum.LeftCenter
            .Cols(3).TextAlign = TextAlignEnum.LeftCenter
            .Cols(4).TextAlign = TextAlignEnum.LeftCenter
            .Cols(5).TextAlign = TextAlignEnum.CenterCenter
            .Cols(6).TextAlign = TextAlignEnum.RightCenter

            Call SetGridAllColTextAlignFixed(.Cols, TextAlignEnum.CenterTop)

            ' Ordinary users see only the name, spec, unit and price columns (3 to 6). Staff mode
            ' also shows the edit, index and code columns and the five hidden data columns.
            .Cols(0).Visible = gbStaffMode
            .Cols(1).Visible = gbStaffMode
            .Cols(2).Visible = gbStaffMode
            .Cols(7).Visible = gbStaffMode
            .Cols(8).Visible = gbStaffMode
            .Cols(9).Visible = gbStaffMode
            .Cols(10).Visible = gbStaffMode
            .Cols(11).Visible = gbStaffMode
            .Cols(0).Width = 10
            .Cols(1).Width = 10
            .Cols(2).Width = 10
            .Cols(5).Width = 33
            .Cols(0).Name = "EDIT"
            .Cols(1).Name = "INDEX"
            .Cols(2).Name = "CODE"
            .Cols(3).Name = "NAME"
            .Cols(4).Name = "STAND"
            .Cols(5).Name = "UNIT"
            .Cols(6).Name = "PRICE"
            .Cols(7).Name = "ANSWERTEXT"
            .Cols(8).Name = "TARGETCODE"
            .Cols(9).Name = "ANSWERSTAND"
            .Cols(10).Name = "NEWSTANDARDCODE"
            .Cols(11).Name = "SORTORDER"

            .AllowEditing = True
            .AllowDragging = AllowDraggingEnum.None
            .Cols.MinSize = 10
            .ExtendLastCol = True
            .FocusRect = FocusRectEnum.Light
            .HighLight = HighLightEnum.Always
            .KeyActionEnter = KeyActionEnum.None ' flexKeyActionEnter.flexKeyActionNone
            .SelectionMode = SelectionModeEnum.Row
            If gbStaffMode = False Then
                .ScrollBars = ScrollBars.Vertical
            Else
                .ScrollBars = ScrollBars.Both
            End If
            'パフォーマンス改善 2020/01/20
            gcolorGridFocusBackColor = .Styles.Focus.BackColor
            gcolorGridFocusForeColor = .Styles.Focus.ForeColor
            gcolorGridHighlightBackColor = .Styles.Highlight.BackColor
            gcolorGridHighlightForeColor = .Styles.Highlight.ForeColor

            ' Name and spec split equally the client width left after unit and price, rounded
            ' down, with a minimum of 33. For example, a width of 400 with unit 33 and price 80
            ' gives Int(287/2) = 143 for each.
            Dim ddw As Double
            ddw = objNew.ClientSize.Width
            ddw = ddw - objNew.Cols("UNIT").WidthDisplay
            ddw = ddw - objNew.Cols("PRICE").WidthDisplay
            ddw = Int(ddw / 2)
            If ddw < 33 Then ddw = 33 ' NAME 最小幅
            objNew.Cols("NAME").Width = ddw
            objNew.Cols("STAND").Width = ddw
            ' Price is narrowed by the vertical scroll bar width only after the name and spec
            ' widths are fixed, so the scroll bar's space comes out of the price column alone.
            objNew.Cols("PRICE").Width = objNew.Cols("PRICE").WidthDisplay - SystemInformation.VerticalScrollBarWidth
        End With

        mlObjectIndex += 1

        ' Clears any error left by the skipped steps so that the caller does not see it.
        If Err.Number <> 0 Then Call Err.Clear()

        Return objNew
    End Function

    ''' <summary>
    ''' Checks every registered object and gives each eCriGrid whose sCriList holds one of three
    ''' code prefixes a toggle button above its top-right corner. sCriList is treated as a
    ''' Chr(1)-separated list: the first entry is tested with StartsWith, and later entries by
    ''' searching for the separator followed by the prefix.
    ''' </summary>
    Private Sub MakeObjectButtonFavorite() ' Object
        On Error Resume Next
        Dim i As Integer
        Dim bSw As Boolean
        Dim objNew As System.Windows.Forms.CheckBox
        Dim objPaGrid As C1.Win.C1FlexGrid.C1FlexGrid
        For i = 0 To mnObjectCount - 1
            Select Case mudObjects(i).eKind
                Case menumObjectKind.eCriGrid
                    bSw = False
                    If mudObjects(i).sCriList.StartsWith("110304") _
                            OrElse mudObjects(i).sCriList.StartsWith("110316") _
                            OrElse mudObjects(i).sCriList.StartsWith("0303") Then
                        bSw = True
                    ElseIf mudObjects(i).sCriList.IndexOf(Chr(1) & "110304") > -1 Then
                        bSw = True
                    ElseIf mudObjects(i).sCriList.IndexOf(Chr(1) & "110316") > -1 Then
                        bSw = True
                    ElseIf mudObjects(i).sCriList.IndexOf(Chr(1) & "0303") > -1 Then
                        bSw = True
                    End If
                    ' 規格マスター
                    If bSw Then
                        ' AutoSize and the button appearance make the check box look like a small
                        ' push button sized to its text. Its Width and Height are used for
                        ' positioning below.
                        objNew = New System.Windows.Forms.CheckBox
                        objNew.AutoSize = True
                        objNew.Appearance = Appearance.Button
                        objNew.CheckState = CheckState.Unchecked
                        objNew.Name = "CheckFavorite" & mlObjectIndex
                        objNew.Parent = picScrollBase
                        objNew.Text = "☆"
                        Call ToolTip1.SetToolTip(objNew, "使用頻度が高い順に並べ替えます")
                        objPaGrid = TryCast(mudObjects(i).objSelf, C1.Win.C1FlexGrid.C1FlexGrid)
                        ' The right edge lines up with the grid's right edge, and the bottom sits
                        ' 4 pixels above the grid's top.
                        objNew.Left = objPaGrid.Left + objPaGrid.Width - objNew.Width
                        objNew.Top = objPaGrid.Top - 4 - objNew.Height
                        objNew.Visible = True
                        ' Storing the button in the grid's entry lets SetPropLinkObject enable or
                        ' disable it together with the grid.
                        mudObjects(i).objCheckFavotite = objNew
                        AddHandler objNew.CheckStateChanged, AddressOf CheckFavorite_CheckStateChanged
                        mlObjectIndex += 1
                    End If
            End Select
        Next
        If Err.Number <> 0 Then Call Err.Clear()
    End Sub

    ''' <summary>
    ''' A combo box selection change starts the cascade to that combo box's dependent controls.
    ''' </summary>
    Private Sub Combo_SelectedIndexChanged(sender As Object, e As EventArgs)
        On Error Resume Next
        Call SetPropLinkObject(sender)
        If Err.Number <> 0 Then Call Err.Clear()
    End Sub

    ''' <summary>
    ''' Recomputes the contents of every control whose nLinkParent is the sender, using dtSpe as a
    ''' table of allowed combinations. It calls itself when a dependent grid's enabled state flips.
    ''' </summary>
    Private Sub SetPropLinkObject(sender As Object)
        On Error Resume Next
        Dim nThisIndex As Integer
        ' sLinks is indexed like mudObjects and holds the filter value for the sender and its
        ' ancestors. An empty entry means that column is not filtered.
        Dim sLinks(mnObjectCount - 1) As String
        nThisIndex = GetIndexFromObject(sender)
        ' A sender that is not a registered object causes no change.
        If nThisIndex = -1 Then Exit Sub
        Dim cb As System.Windows.Forms.ComboBox
        Dim ob As userOptionBox ' Object Button
        Dim ta As System.Windows.Forms.TextBox
        Dim gr As C1.Win.C1FlexGrid.C1FlexGrid
        Dim i As Integer, j As Integer
        Dim sButtonText As String
        Dim nLinkObjectIndex As Integer

        ' 対象の原因となるパラメタを選定し、セットする
        For j = 0 To sLinks.GetUpperBound(0)
            sLinks(j) = ""
        Next

        ' 自分の入力情報をセット
        Select Case mudObjects(nThisIndex).eKind
            Case menumObjectKind.eComboBox
                Dim ccb As ComboBox
                ccb = mudObjects(nThisIndex).objSelf
                sLinks(nThisIndex) = ccb.Text
            Case menumObjectKind.eOptionButton
                Dim cob As userOptionBox
                cob = mudObjects(nThisIndex).objSelf
                sLinks(nThisIndex) = cob.ItemText(cob.ListIndex)
            Case menumObjectKind.eCriGrid
                If mudObjects(nThisIndex).nCriListAnswerTextCol > -1 Then
                    Dim cgr As C1.Win.C1FlexGrid.C1FlexGrid
                    cgr = mudObjects(nThisIndex).objSelf
                    If cgr.Enabled Then
                        sLinks(nThisIndex) = ThatsNull(cgr(cgr.Row, "ANSWERTEXT"))
                    End If
                End If
        End Select

        '親オブジェクトの情報をセット
        nLinkObjectIndex = mudObjects(nThisIndex).nLinkParent
        Do While nLinkObjectIndex >= 0
            Select Case mudObjects(nLinkObjectIndex).eKind
                Case menumObjectKind.eComboBox
                    Dim ccb As ComboBox
                    ccb = TryCast(mudObjects(nLinkObjectIndex).objSelf, ComboBox)
                    If ccb.SelectedIndex > -1 Then
                        sLinks(nLinkObjectIndex) = ThatsNull(ccb.Items(ccb.SelectedIndex))
                    End If
                Case menumObjectKind.eOptionButton
                    Dim cob As userOptionBox
                    cob = TryCast(mudObjects(nLinkObjectIndex).objSelf, userOptionBox)
                    If cob.ListIndex > -1 Then
                        sLinks(nLinkObjectIndex) = cob.ItemText(cob.ListIndex)
                    End If
                Case menumObjectKind.eCriGrid
                    If mudObjects(nLinkObjectIndex).nCriListAnswerTextCol > -1 Then
                        Dim cgr As C1.Win.C1FlexGrid.C1FlexGrid
                        cgr = TryCast(mudObjects(nLinkObjectIndex).objSelf, C1.Win.C1FlexGrid.C1FlexGrid)
                        If cgr.Enabled AndAlso cgr.Row > -1 Then
                            sLinks(nLinkObjectIndex) = ThatsNull(cgr(cgr.Row, "ANSWERTEXT"))
                        End If
                    End If
            End Select
            nLinkObjectIndex = mudObjects(nLinkObjectIndex).nLinkParent
        Loop
        ' 対象オブジェクトのコンボボックスに内容をセット
        Dim bEnable As Boolean
        ' Each direct child is cleared first and then refilled. A child of any other kind is
        ' cleared of nothing and left unchanged.
        For i = 0 To mnObjectCount - 1
            If mudObjects(i).nLinkParent = nThisIndex Then
                cb = Nothing
                ob = Nothing
                ta = Nothing
                gr = Nothing
                '
                sButtonText = ""
                Dim cbChild As System.Windows.Forms.CheckBox
                Dim cbMasterReset As System.Windows.Forms.CheckBox
                cbChild = Nothing
                cbMasterReset = Nothing
                bEnable = True
                Select Case mudObjects(i).eKind
                    Case menumObjectKind.eComboBox
                        cb = mudObjects(i).objSelf
                        cb.Items.Clear()
                    Case menumObjectKind.eOptionButton
                        ob = mudObjects(i).objSelf
                        ob.Clear()
                    Case menumObjectKind.eInputBox
                        ta = mudObjects(i).objSelf
                        ta.Text = ""
                        ta.Tag = ""
                    Case menumObjectKind.eLabel
                        Dim lb As Label
                        lb = mudObjects(i).objSelf
                        lb.Text = ""
                    Case menumObjectKind.eCriGrid, menumObjectKind.eCriGrid2
                        gr = mudObjects(i).objSelf
                        sButtonText = ""
                        If mudObjects(i).objCheckFavotite IsNot Nothing Then
                            cbMasterReset = mudObjects(i).objCheckFavotite
                        End If
                    Case menumObjectKind.eCriGridHosei
                        gr = mudObjects(i).objSelf
                        sButtonText = ""
                        If mudObjects(i).bCriShowCheckAdd Then
                            cbChild = mudObjects(i).objCheckCri
                        End If
                    Case Else
                        bEnable = False
                End Select

                If bEnable Then
                    Dim sLast As String
                    sLast = ""
                    Dim j2 As Integer
                    ' Only dtSpe rows with DataOrder above 100 are candidates. Column "J"&(k+1)
                    ' holds the value for object k.
                    For j = 0 To dtSpe.Rows.Count - 1
                        If ThatsNullNum(dtSpe.Rows(j)("DataOrder"), 0D) > 100 Then
                            ' 対象行発生
                            For j2 = 0 To nThisIndex
                                If sLinks(j2).Length > 0 Then
                                    If ThatsNull(dtSpe.Rows(j)("J" & (j2 + 1))) <> sLinks(j2) Then
                                        Exit For
                                    End If
                                End If
                            Next
                            ' j2 exceeds nThisIndex only when the inner loop ran to the end
                            ' without Exit For, which means every filter matched.
                            If j2 > nThisIndex Then
                                ' 内容を追加する
                                If sLast <> ThatsNull(dtSpe.Rows(j)("J" & (i + 1))) Then
                                    sLast = ThatsNull(dtSpe.Rows(j)("J" & (i + 1)))
                                    Select Case mudObjects(i).eKind
                                        Case menumObjectKind.eComboBox
                                            For j2 = 0 To cb.Items.Count - 1
                                                If ThatsNull(cb.Items(j2)) = sLast Then Exit For
                                            Next
                                            If j2 > cb.Items.Count - 1 Then
                                                ' 追加
                                                cb.Items.Add(sLast)
                                            End If
                                        Case menumObjectKind.eOptionButton
                                            Call ob.AddItem(sLast)
                                        Case menumObjectKind.eInputBox
                                            ta.Text = sLast
                                            ta.Tag = sLast
                                        Case menumObjectKind.eLabel
                                            Dim lb As Label
                                            lb = mudObjects(i).objSelf
                                            lb.Text = sLast
                                        Case menumObjectKind.eCriGrid, menumObjectKind.eCriGrid2, menumObjectKind.eCriGridHosei
                                            ' A grid child keeps only the last distinct matched
                                            ' value. It is compared with "-" below, where "-"
                                            ' marks the grid as not applicable.
                                            sButtonText = sLast
                                    End Select
                                End If
                            End If
                        End If
                    Next
                    Select Case mudObjects(i).eKind
                        ' The first item is preselected. The control is enabled only when there is
                        ' a real choice, so a single forced value is shown but locked.
                        Case menumObjectKind.eComboBox
                            If cb.Items.Count > 0 Then
                                cb.SelectedIndex = 0
                            End If
                            cb.Enabled = cb.Items.Count > 1
                        Case menumObjectKind.eOptionButton
                            If ob.ListCount > 0 Then
                                ob.ListIndex = 0
                            End If
                            ob.Enabled = (ob.ListCount > 1)
                        Case menumObjectKind.eInputBox
                            ' Tag holds the last matched value. A "-" disables the input box and
                            ' its unit label and blanks the text.
                            ta.Enabled = ThatsNull(ta.Tag) <> "-"
                            If ThatsNull(ta.Tag) = "-" Then
                                ta.Text = ""
                            End If
                            If mudObjects(i).objLabelUnit IsNot Nothing Then
                                mudObjects(i).objLabelUnit.Enabled = ThatsNull(ta.Tag) <> "-"
                            End If
                        Case menumObjectKind.eCriGrid, menumObjectKind.eCriGridHosei
                            Dim bEnable0 As Boolean
                            ' The previous enabled state is remembered because a grid's value
                            ' counts as a filter only while it is enabled. If the state changes,
                            ' the grid's own children are recalculated by recursion.
                            bEnable0 = gr.Enabled
                            gr.Enabled = sButtonText <> "-"
                            If cbChild IsNot Nothing Then
                                cbChild.Enabled = sButtonText <> "-"
                            End If
                            If cbMasterReset IsNot Nothing Then
                                cbMasterReset.Enabled = sButtonText <> "-"
                            End If
                            Call SetGridEnabledColor(gr, gr.Enabled)
                            If gr.Enabled Then
                                If mudObjects(i).nCriListAnswerTextCol > -1 Then
                                    If gr.Row > -1 Then
                                        ' Re-runs the row-change handling for the current cell as
                                        ' if the user had just moved there.
                                        Call GridCri_AfterRowColChange(gr, New RangeEventArgs(gr.GetCellRange(gr.Row, gr.Col), gr.GetCellRange(gr.Row, gr.Col)))
                                    End If
                                End If
                                If mudObjects(i).bCriShowCheckAdd Then
                                    Dim cbCheckMaster As System.Windows.Forms.CheckBox
                                    cbCheckMaster = mudObjects(i).objCheckCri
                                    If cbCheckMaster IsNot Nothing Then
                                        ' A grid with an add check box is enabled only while that
                                        ' box is checked, which overrides the "-" result just
                                        ' applied.
                                        gr.Enabled = cbCheckMaster.CheckState = CheckState.Checked
                                        Call SetGridEnabledColor(gr, gr.Enabled)
                                    End If
                                End If
                            End If
                            If bEnable0 <> gr.Enabled Then
                                Call SetPropLinkObject(gr)
                            End If
                        Case menumObjectKind.eCriGrid2
                            ' An eCriGrid2 child is reloaded through LoadCriList2 with the matched
                            ' value and does not start recursion.
                            Call LoadCriList2(i, sButtonText)
                            gr.Enabled = sButtonText <> "-"
                            Call SetGridEnabledColor(gr, gr.Enabled)
                        Case menumObjectKind.eLabel
                            Dim lb As Label
                            lb = mudObjects(i).objSelf
                            ' A label whose text is "-" is disabled together with its unit label.
                            lb.Enabled = lb.Text <> "-"
                            If mudObjects(i).objLabelUnit IsNot Nothing Then
                                mudObjects(i).objLabelUnit.Enabled = lb.Text <> "-"
                            End If
                    End Select
                End If
            End If
        Next

        If Err.Number <> 0 Then Call Err.Clear()
    End Sub

    ''' <summary>
    ''' An option box click starts the same cascade as a combo box change.
    ''' </summary>
    Private Sub userOpt_Click(Sender As Object, e As EventArgs)
        On Error Resume Next
        Call SetPropLinkObject(Sender)
        If Err.Number <> 0 Then Call Err.Clear()
    End Sub

    ''' <summary>
    ''' Finds the grid entry that owns the clicked check box and sets that grid's enabled state and
    ''' colours to match the check state. This is the same rule that SetPropLinkObject applies after
    ''' a refill.
    ''' </summary>
    Private Sub CheckCri_CheckStateChanged(sender As Object, e As System.EventArgs)
        On Error Resume Next
        Dim nThisIndex As Integer
        Dim objCheck As System.Windows.Forms.CheckBox
        Dim objGrid As C1.Win.C1FlexGrid.C1FlexGrid
        objCheck = sender
        For nThisIndex = 0 To mnObjectCount - 1
            If mudObjects(nThisIndex).objCheckCri Is objCheck Then
                Exit For
            End If
        Next
        If nThisIndex = -1 Then Exit Sub
        objGrid = mudObjects(nThisIndex).objSelf
        objGrid.Enabled = objCheck.CheckState = CheckState.Checked
        Call SetGridEnabledColor(objGrid, objGrid.Enabled)

        If Err.Number <> 0 Then Call Err.Clear()
    End Sub

End Class
