' Builds the form's input controls at run time from the rows of the `mcCtr` table and later shows,
' hides and re-stacks them. `LoadControl` walks the rows once. For each frame row it creates a
' frame. Every other row gets its own control inside the most recent frame, plus four companion
' labels. `ProcSlidTop` walks the same rows in the same order, with the same per-type counters, so
' its indexes land on the controls `LoadControl` made; it must run only after `LoadControl`.
' `CheckInputErr` scans the rows for a flag conflict, and the two width helpers turn a comma list
' into column widths and their running left edges.
Option Strict Off
Option Explicit On
Imports EldeBex.LpSpeInfo2023

Partial Friend Class FormSpe
    Inherits System.Windows.Forms.Form

#Region "動的コントロール"

#End Region

    '------------------------------------------------------------------------------------------------------------------------------------------
    '    コントロール設置
    '
    '------------------------------------------------------------------------------------------------------------------------------------------
    Private Sub LoadControl()
        Dim i As Integer
        Dim lResult As Integer
        Dim lHead As Integer
        Dim lTitle As Integer
        Dim lHip As Integer
        Dim lInfo1 As Integer
        Dim lCtrType As genmControl
        ' Per-type counters indexed directly by the `genmControl` value, so any type value above
        ' 13 would fall outside the array; each counter is bumped before use, so the first control
        ' of a type is addressed at index 1.
        Dim lControlCnt(13) As Integer

        gsProcName = "formSpe.LoadControl"

        '-- フレーム、コマンドボタードの配置
        gClsSpe.RaiseEventProgress(gsSpeCode, "コントロールをロード中...")

        For i = 1 To UBound(mcCtr)
            ' The control type is the first element stored in the row's control column.
            lCtrType = mcCtr(i, genm.genmControl)(0)
            Select Case lCtrType
                Case genmControl.eForm
                    Continue For

                Case genmControl.eFrame
                    lControlCnt(genmControl.eFrame) += 1
                    ' A row whose space value calculates to 0 gets a bordered `GroupBox`; any
                    ' other value gets a plain `Panel`.
                    If ThatsNullInt(ProcCalc(mcCtr(i, genm.genmSpace)(0)), 0) = 0 Then
                        Frames.Add(New GroupBox())
                    Else
                        Frames.Add(New Panel())
                    End If
                    ' The frame just added is reached through the frame counter, so the nth frame
                    ' made here must sit at index n of `Frames`, with slot 0 already taken before
                    ' this loop.
                    Frames(lControlCnt(genmControl.eFrame)).Name = "_fra_" & lControlCnt(genmControl.eFrame).ToString()
                    picScrollData.Controls.Add(Frames(lControlCnt(genmControl.eFrame)))
                    Frames(lControlCnt(genmControl.eFrame)).Visible = False
                    ' `Tag` keeps the `mcCtr` row number, the link that event handlers and layout
                    ' code can follow back to the table; every control below does the same.
                    Frames(lControlCnt(genmControl.eFrame)).Tag = i

                    'フレームタイトルの作成
                    Dim item As New Label
                    With item
                        .Name = "lblFraTitle_" & i.ToString()
                        .Tag = i
                        ' The frame title is a sibling on the scroll area rather than a child of
                        ' the frame, so it must be moved separately whenever its frame moves, as
                        ' `ProcSlidTop` does.
                        .Parent = picScrollData
                        .Visible = True
                        .Font = _lblFraTitle_0.Font.Clone()
                        .BackColor = gcolorBackSoftGray
                        .BorderStyle = BorderStyle.Fixed3D
                        .ForeColor = System.Drawing.SystemColors.Window
                        .Height = _lblFraTitle_0.Height
                        AddHandler .Click, AddressOf LabelFraTitle_Click
                    End With
                    LabelFraTitles.Add(item)

                ' These rows get no control and no companion labels, which keeps the label lists
                ' aligned with the non-frame rows counted in `ProcSlidTop`.
                Case genmControl.eValInfo, genmControl.eValContent

                Case Else
                    Select Case lCtrType
                        Case genmControl.eCboList
                            lControlCnt(genmControl.eCboList) += 1
                            Dim item As New ComboBox
                            With item
                                .Name = "cboList_" & i.ToString()
                                .Tag = i
                                ' Children attach to the latest frame created, so a control row
                                ' needs a frame row somewhere above it in the table.
                                .Parent = Frames(lControlCnt(genmControl.eFrame))
                                .Visible = False
                                .Font = _cboList_0.Font.Clone()
                                .DropDownStyle = ComboBoxStyle.DropDownList
                                AddHandler .SelectedIndexChanged, AddressOf ComboList_SelectedIndexChanged
                            End With
                            ComboLists.Add(item)
                        Case genmControl.eCboText
                            lControlCnt(genmControl.eCboText) += 1
                            Dim item As New ComboBox
                            With item
                                .Name = "cboText_" & i.ToString()
                                .Tag = i
                                .Parent = Frames(lControlCnt(genmControl.eFrame))
                                .Visible = False
                                .Font = _cboText_0.Font.Clone()
                                .DropDownStyle = ComboBoxStyle.DropDown
                                AddHandler .KeyPress, AddressOf ComboText_KeyPress
                                AddHandler .SelectedIndexChanged, AddressOf ComboText_SelectedIndexChanged
                                AddHandler .TextChanged, AddressOf ComboText_TextChanged
                                AddHandler .Validating, AddressOf ComboText_Validating
                            End With
                            SetControlnputMaxLength(item, 16)
                            ComboTexts.Add(item)

                        Case genmControl.eOptionBox
                            lControlCnt(genmControl.eOptionBox) += 1
                            ' `AddControlUserOpt` builds the option control inside the given frame
                            ' and returns its index in `UserOpts`, which is then used to tag and
                            ' hide it.
                            lResult = AddControlUserOpt(Frames(lControlCnt(genmControl.eFrame)))
                            UserOpts(lResult).Tag = i
                            UserOpts(lResult).Visible = False

                        Case genmControl.eListBox
                            lControlCnt(genmControl.eListBox) += 1
                            Dim item As New ListBox
                            With item
                                .Name = "lst_" & i.ToString()
                                .Tag = i
                                .Parent = Frames(lControlCnt(genmControl.eFrame))
                                .Visible = False
                                .Font = _lst_0.Font.Clone()
                                .Height = _lst_0.Height
                                AddHandler .SelectedIndexChanged, AddressOf List_SelectedIndexChanged
                            End With
                            Lists.Add(item)

                        Case genmControl.eCheckBox
                            lControlCnt(genmControl.eCheckBox) += 1
                            Dim item As New CheckBox
                            With item
                                .Name = "chk_" & i.ToString()
                                .Tag = i
                                .Parent = Frames(lControlCnt(genmControl.eFrame))
                                .Visible = False
                                .Font = _chk_0.Font.Clone()
                                .AutoSize = True
                                AddHandler .CheckStateChanged, AddressOf Check_CheckStateChanged
                            End With
                            Checks.Add(item)

                        Case genmControl.eLabel
                            lControlCnt(genmControl.eLabel) += 1
                            Dim item As New Label
                            With item
                                .Name = "lbl_" & i.ToString()
                                .Tag = i
                                .Parent = Frames(lControlCnt(genmControl.eFrame))
                                .Visible = False
                                .Font = _lbl_0.Font.Clone()
                                .BackColor = System.Drawing.Color.Transparent
                                .BorderStyle = BorderStyle.Fixed3D
                                .Height = _lbl_0.Height
                            End With
                            Labels.Add(item)

                        Case genmControl.eTextBox
                            lControlCnt(genmControl.eTextBox) += 1
                            Dim item As New TextBox
                            With item
                                .Name = "txt_" & i.ToString()
                                .Tag = i
                                .Parent = Frames(lControlCnt(genmControl.eFrame))
                                .Visible = False
                                .Font = _txt_0.Font.Clone()
                                .AcceptsReturn = True
                                .Height = _txt_0.Height
                                .ImeMode = Windows.Forms.ImeMode.Off
                                .MaxLength = 0
                                AddHandler .Enter, AddressOf Text_Enter
                                AddHandler .KeyPress, AddressOf Text_KeyPress
                                AddHandler .MouseClick, AddressOf Text_MouseClick
                                AddHandler .TextChanged, AddressOf Text_TextChanged
                                AddHandler .Validating, AddressOf Text_Validating
                            End With
                            SetControlnputMaxLength(item, 16)
                            Texts.Add(item)

                        Case genmControl.eGrid
                            lControlCnt(genmControl.eGrid) += 1
                            ' As with option controls, the grid is created by `AddControlGrid` and
                            ' addressed through the index it returns.
                            lResult = AddControlGrid(Frames(lControlCnt(genmControl.eFrame)))
                            GridCris(lResult).Tag = i
                            GridCris(lResult).Visible = False
                            ' The grid row's caption is blanked in the table itself, so any later
                            ' code reading this row's caption sees an empty string.
                            mcCtr(i, genm.genmCaption)(0) = ""

                        Case genmControl.eCommandButton
                            lControlCnt(genmControl.eCommandButton) += 1
                            Dim item As New Button
                            With item
                                .Name = "btn_" & i.ToString()
                                .Tag = i
                                .Parent = Frames(lControlCnt(genmControl.eFrame))
                                .Visible = False
                                .Font = _btn_0.Font.Clone()
                                AddHandler .Click, AddressOf Button_Click
                            End With
                            Buttons.Add(item)

                    End Select

                    'ラベル作成
                    lHead += 1
                    Dim item0 As New Label
                    With item0
                        .Name = "lblHead_" & i.ToString()
                        .Tag = i
                        .Parent = Frames(lControlCnt(genmControl.eFrame))
                        .Visible = False
                        .Font = _lblHead_0.Font.Clone()
                        .BackColor = gcolorBackGray
                        'これがないと黒色がつく
                        .BorderStyle = BorderStyle.Fixed3D
                        .ForeColor = System.Drawing.SystemColors.Window
                        .Height = _lblHead_0.Height
                    End With

                    LabelHeads.Add(item0)

                    lTitle += 1
                    Dim item1 As New Label
                    With item1
                        .Name = "lblTitle_" & i.ToString()
                        .Tag = i
                        .Parent = Frames(lControlCnt(genmControl.eFrame))
                        .Visible = False
                        .Font = _lblTitle_0.Font.Clone()
                        .BackColor = System.Drawing.Color.Transparent
                        .Height = _lblTitle_0.Height
                        ' Brought to the front so the caption text is drawn over any sibling it
                        ' overlaps in the frame.
                        .BringToFront()
                        AddHandler .Click, AddressOf LabelTitle_Click
                    End With
                    LabelTitles.Add(item1)

                    lHip += 1
                    Dim item2 As New Label
                    With item2
                        .Name = "lblHip_" & i.ToString()
                        .Tag = i
                        .Parent = Frames(lControlCnt(genmControl.eFrame))
                        .Visible = False
                        .Font = _lblHip_0.Font.Clone()
                        .AutoSize = True
                        .BackColor = System.Drawing.Color.Transparent
                        .BringToFront()
                    End With
                    LabelHips.Add(item2)

                    lInfo1 += 1
                    Dim item3 As New Label
                    With item3
                        .Name = "lblInfo1_" & i.ToString()
                        .Tag = i
                        .Parent = Frames(lControlCnt(genmControl.eFrame))
                        .Visible = False
                        .Font = _lblInfo1_0.Font.Clone()
                        .AutoSize = True
                        .BackColor = System.Drawing.Color.Transparent
                        .BringToFront()
                    End With
                    LabelInfo1s.Add(item3)
            End Select
        Next i

    End Sub

    ''' <summary>
    ''' 整合性チェック
    ''' </summary>
    Private Function CheckInputErr() As Integer

        ' Rows whose control type equals this value open a group whose flags are checked together
        ' with those of the rows under it.
        Const cSE_CON As Integer = 2
        Dim nCount As Integer
        Dim nError As Integer
        Dim nFrmNo As Integer

        gsProcName = "formSpe.CheckInputErr"

        '-- ｖｖｐファイル内の設定チェック
        For nCount = 1 To mnAlready

            ' The type column holds text, so the constant is compared as a string.
            If mcCtr(nCount, genm.genmControl)(0) = CStr(cSE_CON) Then

                ' Remembers the most recent group row; before the first one is met, `nFrmNo` is
                ' still 0 and row 0 of the table is consulted.
                nFrmNo = nCount

            End If

            '非表示項目はチェックしない
            If GetToBln(mcCtr(nCount, genm.genmNoEdit).TrueValue) = False Then
                ' A conflict is a row where the group row and the current row both have the `VvP`
                ' and `ColNo` flags set.
                If GetToBln(mcCtr(nFrmNo, genm.genmVvP).TrueValue) And _
                   GetToBln(mcCtr(nFrmNo, genm.genmColNo).TrueValue) And _
                   GetToBln(mcCtr(nCount, genm.genmVvP).TrueValue) And _
                   GetToBln(mcCtr(nCount, genm.genmColNo).TrueValue) Then

                    ' The loop stops at the first conflicting row and returns its number; 0 comes
                    ' back when no row conflicts.
                    nError = nCount
                    Exit For
                End If
            End If
        Next nCount

        Return nError

    End Function

    ''' <summary>
    ''' Shows or hides the control of row `nCtrNo` and shifts everything below it by the height it
    ''' gains or loses. Its own frame grows or shrinks, and the following frames move down or up, so
    ''' the scroll area stays stacked without gaps. Neither argument is changed.
    ''' </summary>
    Private Sub ProcSlidTop(ByRef nCtrNo As Integer, ByRef bVisible As Boolean)

        Dim nVvpCnt As Integer
        Dim nHeight As Integer
        Dim nFrmMoveNow As Integer
        Dim nCount As Integer
        Dim bNoView As Boolean
        Dim bVisibleChk As Boolean
        Dim nCntSpace As Integer
        Dim sCtrType As genmControl
        Dim nControlCnt(13) As Integer

        ' Any runtime error, such as an index past the end of a list, is skipped silently. The
        ' pending error is cleared at the end of the method.
        On Error Resume Next

        gClsSpe.RaiseEventProgress(gsSpeCode, "フォームをリサイズ中...")
        '-- 指定されたコントロールの親まで下に移動する
        Dim lMarginH As Integer = Me.Texts(0).Height
        If lMarginH < Me.ComboLists(0).Height Then lMarginH = Me.ComboLists(0).Height
        If lMarginH < Me.Labels(0).Height Then lMarginH = Me.Labels(0).Height
        If lMarginH < Me.Checks(0).Height Then lMarginH = Me.Checks(0).Height
        lMarginH += 8

        ' Rows above the target only advance the counters; the target row changes its own control;
        ' rows below it are shifted.
        For nCount = 1 To mnAlready
            sCtrType = mcCtr(nCount, genm.genmControl)(0)

            '非表示項目はチェックしない
            If sCtrType = genmControl.eForm Or sCtrType = genmControl.eValInfo Or sCtrType = genmControl.eValContent Then
                Continue For
            End If
            bNoView = False

            nControlCnt(sCtrType) += 1

            '対象コントロールがフレーム以外の場合はフレームの子をカウントする
            If sCtrType <> genmControl.eFrame Then
                ' `nVvpCnt` numbers non-frame rows exactly as the four companion-label lists were
                ' filled.
                nVvpCnt += 1
            End If

            If nCount = nCtrNo Then
                Select Case sCtrType
                    Case genmControl.eFrame
                        Frames(nControlCnt(genmControl.eFrame)).Visible = bVisible
                        ' Extra spacing from the table. A space value of s becomes `(s - 1) *
                        ' lMarginH \ 2` pixels; for example, s = 3 with a pitch of 29 gives 2 * 29
                        ' \ 2 = 29.
                        nCntSpace = ThatsNullInt(mcCtr(nCount, genm.genmSpace).TrueValue, 0)
                        If nCntSpace <> 0 Then
                            nCntSpace = ((nCntSpace - 1) * lMarginH) \ 2
                        End If

                        ' A frame with a caption also gains or loses one pitch for its title line.
                        ' The title moves only by the spacing, while the frame itself moves by
                        ' pitch plus spacing.
                        If Len(mcCtr(nCount, genm.genmCaption).TrueValue) Then
                            nHeight = Frames(nControlCnt(genmControl.eFrame)).Height + lMarginH + nCntSpace + 8
                            'フレームのタイトルを移動する
                            LabelFraTitles(nControlCnt(genmControl.eFrame)).Visible = bVisible
                            If bVisible Then
                                LabelFraTitles(nControlCnt(genmControl.eFrame)).Top += nCntSpace
                                Frames(nControlCnt(genmControl.eFrame)).Top = Frames(nControlCnt(genmControl.eFrame)).Top + lMarginH + nCntSpace
                            Else
                                LabelFraTitles(nControlCnt(genmControl.eFrame)).Top -= nCntSpace
                                Frames(nControlCnt(genmControl.eFrame)).Top = Frames(nControlCnt(genmControl.eFrame)).Top - lMarginH - nCntSpace
                            End If
                        Else
                            nHeight = Frames(nControlCnt(genmControl.eFrame)).Height + 8 + nCntSpace
                        End If
                        ' Once a whole frame is toggled, the rows below it only need their frames
                        ' moved, because their children move with their parents.
                        nFrmMoveNow = 1
                    Case genmControl.eCboList
                        ComboLists(nControlCnt(genmControl.eCboList)).Visible = bVisible
                        nHeight = lMarginH
                    Case genmControl.eCboText
                        ComboTexts(nControlCnt(genmControl.eCboText)).Visible = bVisible
                        nHeight = lMarginH
                    Case genmControl.eOptionBox
                        UserOpts(nControlCnt(genmControl.eOptionBox)).Visible = bVisible
                        nHeight = UserOpts(nControlCnt(genmControl.eOptionBox)).Height + 8
                    Case genmControl.eCheckBox
                        Checks(nControlCnt(genmControl.eCheckBox)).Visible = bVisible
                        nHeight = lMarginH
                    Case genmControl.eGrid
                        GridCris(nControlCnt(genmControl.eGrid)).Visible = bVisible
                        ' Grid height depends on the grid mode; a mode not listed leaves `nHeight`
                        ' at 0, so nothing below moves.
                        Select Case ThatsNullInt(mcCtr(nCtrNo, genm.genmGrid).TrueValue, 0)
                            Case genmGridMode.eDiagCheck, genmGridMode.eModeDefn, _
                                    genmGridMode.eUserData1, genmGridMode.eUserData2
                                nHeight = GridCris(nControlCnt(genmControl.eGrid)).Height + 8
                            Case genmGridMode.eUserTitle1, genmGridMode.eUserTitle2, genmGridMode.eUserTitle3
                                nHeight = 16 + GridCris(nControlCnt(genmControl.eGrid)).Height + 16
                            Case genmGridMode.eDiagTitle1, genmGridMode.eDiagTitle2
                                nHeight = GridCris(nControlCnt(genmControl.eGrid)).Height
                        End Select
                    Case genmControl.eLabel
                        ' A label row with a nonzero space value is never shown itself; it only
                        ' reserves vertical room.
                        bNoView = ThatsNullInt(mcCtr(nCtrNo, genm.genmSpace).TrueValue, 0) <> 0
                        Labels(nControlCnt(genmControl.eLabel)).Visible = bVisible And Not bNoView
                        nCntSpace = ThatsNullInt(mcCtr(nCount, genm.genmSpace).TrueValue, 0)
                        If nCntSpace <> 0 Then
                            ' For labels the spacing is `(s - 2) * lMarginH \ 2`; for example, s =
                            ' 4 with a pitch of 29 gives 2 * 29 \ 2 = 29, so the row takes 29 + 29
                            ' = 58.
                            nCntSpace = ((nCntSpace - 2) * lMarginH) \ 2
                        End If
                        If bNoView Then
                            nHeight = lMarginH + nCntSpace
                            If bVisible Then
                                Labels(nControlCnt(genmControl.eLabel)).Top = Labels(nControlCnt(genmControl.eLabel)).Top + lMarginH + nCntSpace
                            Else
                                Labels(nControlCnt(genmControl.eLabel)).Top = Labels(nControlCnt(genmControl.eLabel)).Top - lMarginH - nCntSpace
                            End If
                        Else
                            nHeight = lMarginH
                        End If
                    Case genmControl.eListBox
                        Lists(nControlCnt(genmControl.eListBox)).Visible = bVisible
                        nHeight = Lists(nControlCnt(genmControl.eListBox)).Height + 8
                    Case genmControl.eTextBox
                        Texts(nControlCnt(genmControl.eTextBox)).Visible = bVisible
                        nHeight = lMarginH
                    Case genmControl.eCommandButton
                        Buttons(nControlCnt(genmControl.eCommandButton)).Visible = bVisible
                        nHeight = lMarginH
                End Select

                ' Hiding uses the same height with a minus sign, so hiding and then showing the
                ' same row restores every position.
                If bVisible = False Then
                    nHeight = -nHeight
                End If

                If sCtrType <> genmControl.eFrame Then
                    'フレームが移動するかをチェックする
                    bVisibleChk = Frames(nControlCnt(genmControl.eFrame)).Visible
                    LabelTitles(nVvpCnt).Visible = bVisible
                    LabelInfo1s(nVvpCnt).Visible = bVisible And Not bNoView
                    LabelHips(nVvpCnt).Visible = bVisible And Not bNoView
                    ' With `Option Strict` off, `bVisible And Len(...)` is nonzero only when
                    ' showing and the head text is non-empty, so empty heads stay hidden.
                    LabelHeads(nVvpCnt).Visible = bVisible And Len(mcCtr(nCtrNo, genm.genmLabel).TrueValue)
                    ' The containing frame grows or shrinks by the row's height so the siblings
                    ' shifted below stay inside it.
                    Frames(nControlCnt(genmControl.eFrame)).Height = Frames(nControlCnt(genmControl.eFrame)).Height + nHeight
                End If
            End If

            If nCount > nCtrNo Then
                ' After a frame was toggled, only frames and their titles move; child rows are
                ' skipped.
                If nFrmMoveNow Then
                    If sCtrType = genmControl.eFrame Then
                        LabelFraTitles(nControlCnt(genmControl.eFrame)).Top = LabelFraTitles(nControlCnt(genmControl.eFrame)).Top + nHeight
                        Frames(nControlCnt(genmControl.eFrame)).Top = Frames(nControlCnt(genmControl.eFrame)).Top + nHeight
                    End If
                Else
                    Select Case sCtrType
                        Case genmControl.eFrame
                            'フレームが移動するかをチェックする
                            If bVisibleChk Then
                                LabelFraTitles(nControlCnt(genmControl.eFrame)).Top = LabelFraTitles(nControlCnt(genmControl.eFrame)).Top + nHeight
                                Frames(nControlCnt(genmControl.eFrame)).Top = Frames(nControlCnt(genmControl.eFrame)).Top + nHeight
                                nFrmMoveNow = 1
                            Else
                                ' If the target's frame is hidden, nothing below changes and the
                                ' scan ends here.
                                Exit For
                            End If
                        Case genmControl.eCboList
                            ComboLists(nControlCnt(genmControl.eCboList)).Top = ComboLists(nControlCnt(genmControl.eCboList)).Top + nHeight
                        Case genmControl.eCboText
                            ComboTexts(nControlCnt(genmControl.eCboText)).Top = ComboTexts(nControlCnt(genmControl.eCboText)).Top + nHeight
                        Case genmControl.eOptionBox
                            UserOpts(nControlCnt(genmControl.eOptionBox)).Top = UserOpts(nControlCnt(genmControl.eOptionBox)).Top + nHeight
                        Case genmControl.eCheckBox
                            Checks(nControlCnt(genmControl.eCheckBox)).Top = Checks(nControlCnt(genmControl.eCheckBox)).Top + nHeight
                        Case genmControl.eGrid
                            GridCris(nControlCnt(genmControl.eGrid)).Top = GridCris(nControlCnt(genmControl.eGrid)).Top + nHeight
                        Case genmControl.eLabel
                            Labels(nControlCnt(genmControl.eLabel)).Top = Labels(nControlCnt(genmControl.eLabel)).Top + nHeight
                        Case genmControl.eListBox
                            Lists(nControlCnt(genmControl.eListBox)).Top = Lists(nControlCnt(genmControl.eListBox)).Top + nHeight
                        Case genmControl.eTextBox
                            Texts(nControlCnt(genmControl.eTextBox)).Top = Texts(nControlCnt(genmControl.eTextBox)).Top + nHeight
                        Case genmControl.eCommandButton
                            Buttons(nControlCnt(genmControl.eCommandButton)).Top = Buttons(nControlCnt(genmControl.eCommandButton)).Top + nHeight
                    End Select

                    'フレームでない場合
                    If sCtrType <> genmControl.eFrame Then
                        LabelTitles(nVvpCnt).Top = LabelTitles(nVvpCnt).Top + nHeight
                        LabelInfo1s(nVvpCnt).Top = LabelInfo1s(nVvpCnt).Top + nHeight
                        LabelHips(nVvpCnt).Top = LabelHips(nVvpCnt).Top + nHeight
                        LabelHeads(nVvpCnt).Top = LabelHeads(nVvpCnt).Top + nHeight
                    End If

                End If

            End If

        Next nCount

        '-- スクロールバーのサイズを決定する
        For nCount = Frames.Count - 1 To 1 Step -1
            If Frames(nCount).Visible Then
                picScrollData.Height = Frames(nCount).Top + Frames(nCount).Height
                Exit For
            End If
        Next nCount

        gClsSpe.RaiseEventProgress(gsSpeCode, "")
        If Err.Number Then
            Err.Clear()
        End If

    End Sub

    ''' <summary>
    ''' Turns a comma list into up to 11 column widths, each divided by 15. For example, "300,450"
    ''' gives 20 and 30, with every other slot left at 0. A list of more than 11 items runs past the
    ''' fixed array.
    ''' </summary>
    Private Function GetVvpWidth(ByRef sOther As String) As Integer()
        Dim nCount As Integer
        Dim sBuf() As String
        Dim sBuf2(10) As Integer

        ' `GetInsideChon` first extracts the part of the text that holds the comma list, which is
        ' then split.
        sBuf = Split(GetInsideChon(sOther), ",")
        For nCount = 0 To UBound(sBuf)
            ' An entry that does not convert to a number becomes 0 before the division.
            sBuf2(nCount) = ThatsNullInt(ThatsNullInt(sBuf(nCount), 0) / 15, 0)
        Next nCount

        Return sBuf2

    End Function

    '桁の境界を出す
    Private Function GetVvpWidthToLeft(ByRef lVvpWidth() As Integer) As Integer()
        Dim nCount As Integer
        Dim sBuf(10) As Integer

        ' Running sums give each column's left edge. Slot 0 stays 0 and slot k is the sum of
        ' widths 0 to k-1; for example, widths 20, 30, 25 give edges 0, 20, 50, 75, and the later
        ' slots stay at 75 because their widths are 0.
        For nCount = 0 To UBound(lVvpWidth) - 1
            sBuf(nCount + 1) = sBuf(nCount) + lVvpWidth(nCount)
        Next nCount

        Return sBuf

    End Function

End Class
