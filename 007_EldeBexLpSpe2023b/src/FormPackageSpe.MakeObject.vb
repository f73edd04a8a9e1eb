' Builds the dialog's input area at run time from the mudObjects entries and the dtSpe rows.
' MakeObject first measures the item texts with a throw-away auto-size label to get the label
' column and value column widths. It then walks mudObjects in order, creating each kind's controls
' through the MakeObject helpers and stacking them downward. The helpers all parent their controls
' to picScrollBase and share the mlObjectIndex counter for control names. After the stack it
' places the OK and Cancel buttons, the separator line, the reference text and the back-menu
' button, switches to a scrolling area when the result is taller than the screen's working area,
' then sizes and centres the form.
Imports EldeBex.LpSpeInfo2023
Imports C1.Win.C1FlexGrid

Partial Public Class FormPackageSpe
    Inherits System.Windows.Forms.Form

    ' メニュー項目一覧

    ' メニュー項目構造体

    ''' <summary>
    ''' コントロール配置
    ''' </summary>
    Private Sub MakeObject()
        ' With Resume Next, any statement that raises a runtime error is skipped and layout goes
        ' on with the next one; the error is cleared at the end, so a failure shows only as a
        ' missing or misplaced control.
        On Error Resume Next

        '項目幅の最小値
        Dim lMinJikoWidth As Integer = 100
        '値・追加幅の最小値
        Dim lMinValueWidth As Integer = 200

        '説明ラベルの最長部の幅
        Dim lLblHelpMaxWidth As Integer = 0

        Dim lLeftLbl As Integer   'ラベルのx座標
        Dim lLeftValue As Integer 'コンボボックス等のx座標
        Dim lTopObj As Integer    'コントロールのy座標
        ' Set to the bottom edge of each control as it is placed; because rows stack downward this
        ' is the lowest point so far, and after the loop it becomes the height of picScrollBase.
        Dim lMaxLastTop As Integer '各コントロールの最大Top
        Dim lLineLast As Integer '行間隔

        Dim lMaxWidth As Integer    'コントロールの最大幅

        ' Set only when an eCriGridHosei item is laid out, and it alone decides whether the
        ' favourite button is created after the loop.
        Dim lLineCount As Boolean   '一行の次アイテムがあるかどうか


        Dim lTemp As Integer

        '項目幅の最大を求める
        Using lblTemp As Label = MakeObjectLabel("", 0, 0, 10)
            ' With AutoSize on, Width follows Text, so assigning each J text and reading Width
            ' measures it in the label's font.
            lblTemp.AutoSize = True
            For lRow As Integer = 0 To dtSpe.Rows.Count - 1
                ' DataOrder 1 rows hold item name texts and rows above 100 hold value texts;
                ' column Jn belongs to mudObjects(n-1). A null DataOrder counts as 0 and the row
                ' is skipped.
                Select Case ThatsNullNum(dtSpe.Rows(lRow)("DataOrder"), 0)
                    Case 1
                        '項目幅の最小値を求める
                        For lCol As Integer = 0 To mnObjectCount - 1
                            '合算値以外は、ヘルプテキストを除いて、ヘルプテキスト以外の最大テキスト幅を求める
                            If mudObjects(lCol).eKind <> menumObjectKind.eLabelHelp Then
                                lblTemp.Text = ThatsNull(dtSpe.Rows(lRow)("J" & CStr(lCol + 1)))
                                If lMinJikoWidth < lblTemp.Width Then
                                    lMinJikoWidth = lblTemp.Width
                                End If
                            Else
                                ' Help texts do not widen the label column; their widest one only
                                ' widens the whole form in the check after this loop.
                                lblTemp.Text = ThatsNull(dtSpe.Rows(lRow)("J" & CStr(lCol + 1)))
                                If lLblHelpMaxWidth < lblTemp.Width Then
                                    lLblHelpMaxWidth = lblTemp.Width
                                End If
                            End If
                        Next

                    ' eCriGrid2 texts are left out here because that grid is laid out with its own
                    ' fixed width of 500.
                    Case Is > 100
                        '値・追加幅の最小値を求める
                        For lCol As Integer = 0 To mnObjectCount - 1
                            '合算値以外は、ヘルプテキスト、合算行を除いて、ヘルプテキスト以外の最大テキスト幅を求める
                            If mudObjects(lCol).eKind <> menumObjectKind.eLabelHelp _
                                    AndAlso mudObjects(lCol).eKind <> menumObjectKind.eCriGrid2 Then
                                lblTemp.Text = ThatsNull(dtSpe.Rows(lRow)("J" & CStr(lCol + 1)))
                                If lMinValueWidth < lblTemp.Width Then
                                    lMinValueWidth = lblTemp.Width
                                End If
                            End If
                        Next
                    Case Else
                End Select
            Next
        End Using

        '値・追加幅の最小値に、スクロールバーの幅を加算する
        lMinValueWidth = lMinValueWidth + SystemInformation.VerticalScrollBarWidth + 10

        lLeftLbl = 8
        ' Example: with both minimums untouched and a 17-pixel scrollbar, the value width is
        ' 200+17+10=227, the value column starts at 8+100+8=116 and the content width is
        ' 116+227=343.
        lLeftValue = 8 + lMinJikoWidth + 8
        lTopObj = 8
        lMaxWidth = lLeftValue + lMinValueWidth
        lMaxLastTop = 0
        lLineLast = 10

        lLineCount = False

        ' A help label is drawn from the label x, so its right end is 8 plus its width.
        If lLeftLbl + lLblHelpMaxWidth > lMaxWidth Then
            '説明ラベルの最大長がはみだす場合は
            lMaxWidth = lLeftLbl + lLblHelpMaxWidth
        End If

        For lCol As Integer = 0 To mnObjectCount - 1
            '各項目の幅を加算する
            If mudObjects(lCol).cWidth = 0 Then
                lTemp = lMinValueWidth
            Else
                lTemp = CInt(mudObjects(lCol).cWidth)
            End If
            Select Case mudObjects(lCol).eKind
                Case menumObjectKind.eComboBox
                    '項目名ラベル作成
                    Dim lblTemp As Label = MakeObjectLabel(mudObjects(lCol).sLabelText, lLeftLbl, lTopObj + 4, 0)
                    mudObjects(lCol).objLabel = lblTemp
                    '入力コンボボックス
                    Dim cboTemp As ComboBox = MakeObjectComboBox(lLeftValue, lTopObj, lTemp)
                    mudObjects(lCol).objSelf = cboTemp
                    lTopObj = lTopObj + cboTemp.Height + lLineLast
                    lMaxLastTop = cboTemp.Top + cboTemp.Height
                Case menumObjectKind.eOptionButton
                    '項目名ラベル作成
                    Dim lblTemp As Label = MakeObjectLabel(mudObjects(lCol).sLabelText, lLeftLbl, lTopObj + 4, 0)
                    mudObjects(lCol).objLabel = lblTemp
                    '入力オプションボタン
                    Dim optTemp As userOptionBox = MakeObjectOptionBox(lLeftValue, lTopObj, lTemp)
                    mudObjects(lCol).objSelf = optTemp
                    lTopObj = lTopObj + optTemp.Height + lLineLast
                    lMaxLastTop = optTemp.Top + optTemp.Height
                Case menumObjectKind.eCriGrid, menumObjectKind.eCriGridHosei
                    '項目名ラベル作成
                    Dim lblTemp As Label = MakeObjectLabel(mudObjects(lCol).sLabelText, lLeftLbl, lTopObj + 4, 0)
                    mudObjects(lCol).objLabel = lblTemp
                    '入力グリッド
                    Dim c1grdTemp As C1FlexGrid = MakeObjectGridCri(lLeftLbl, lblTemp.Top + lblTemp.Height + 4, 500, mudObjects(lCol).nCriRows)
                    mudObjects(lCol).objSelf = c1grdTemp
                    '「計上する」チェックボックス
                    Dim chkTemp As CheckBox = MakeObjectCheckCri("計上する", lLeftValue, lTopObj + 4, lTemp)
                    mudObjects(lCol).objCheckCri = chkTemp
                    chkTemp.Visible = mudObjects(lCol).bCriShowCheckAdd
                    ' The helper creates the box checked with its handler already attached, so
                    ' setting Unchecked here raises CheckCri_CheckStateChanged.
                    chkTemp.CheckState = If(mudObjects(lCol).bCriShowCheckAddValue, CheckState.Checked, CheckState.Unchecked)

                    '画廊最小幅の最大長がはみだす場合は
                    If lMaxWidth < (lLeftLbl + 500) Then
                        lMaxWidth = lLeftLbl + 500
                    End If

                    ' Runs only after the grid and the check box have been stored in this item's
                    ' entry.
                    Call LoadCriList(lCol)

                    '項目幅を加算する
                    lTopObj = lTopObj + 4 + lblTemp.Height + 4 + c1grdTemp.Height + lLineLast
                    lMaxLastTop = c1grdTemp.Top + c1grdTemp.Height


                    ' Only the hosei grid kind turns on the favourite button.
                    If mudObjects(lCol).eKind = menumObjectKind.eCriGridHosei Then
                        lLineCount = True
                    End If

                ' Same grid layout as above, but with no check box and no LoadCriList call.
                Case menumObjectKind.eCriGrid2
                    '項目名ラベル作成
                    Dim lblTemp As Label = MakeObjectLabel(mudObjects(lCol).sLabelText, lLeftLbl, lTopObj + 4, 0)
                    mudObjects(lCol).objLabel = lblTemp
                    '入力グリッド
                    Dim c1grdTemp As C1FlexGrid = MakeObjectGridCri(lLeftLbl, lblTemp.Top + lblTemp.Height + 4, 500, mudObjects(lCol).nCriRows)
                    mudObjects(lCol).objSelf = c1grdTemp


                    '項目幅を加算する
                    lTopObj = lTopObj + 4 + lblTemp.Height + 4 + c1grdTemp.Height + lLineLast
                    If lMaxWidth < lLeftLbl + 500 Then
                        lMaxWidth = lLeftLbl + 500
                    End If
                    lMaxLastTop = c1grdTemp.Top + c1grdTemp.Height
                Case menumObjectKind.eInputBox
                    '項目名ラベル作成
                    Dim lblTemp As Label = MakeObjectLabel(mudObjects(lCol).sLabelText, lLeftLbl, lTopObj + 4, 0)
                    mudObjects(lCol).objLabel = lblTemp
                    '入力テキストボックス
                    Dim txtTemp As TextBox = MakeObjectTextBox(lLeftValue, lTopObj, lTemp)
                    mudObjects(lCol).objSelf = txtTemp
                    ' With the default width the unit label is fitted inside the value width by
                    ' shrinking the text box; with a fixed cWidth it goes to the right of the box.
                    ' Example: value width 227 and unit label 30 give a text box of 227-30-10=187
                    ' and the unit at 116+187+10=313.
                    If mudObjects(lCol).sUnitText.Length > 0 Then
                        '単位ラベル
                        Dim lblTemp2 As Label = MakeObjectLabel(mudObjects(lCol).sUnitText, 0, lTopObj + 4, 0)
                        If mudObjects(lCol).cWidth = 0 Then
                            txtTemp.Width = txtTemp.Width - lblTemp2.Width - lLineLast
                            lblTemp2.Left = txtTemp.Left + txtTemp.Width + lLineLast
                        Else
                            lblTemp2.Left = lLeftValue + mudObjects(lCol).cWidth + lLineLast
                        End If
                        mudObjects(lCol).objLabelUnit = lblTemp2
                    End If
                    lTopObj = lTopObj + txtTemp.Height + lLineLast
                    lMaxLastTop = txtTemp.Top + txtTemp.Height
                Case menumObjectKind.eLabel
                    '項目名ラベル作成
                    Dim lblTemp As Label = MakeObjectLabel(mudObjects(lCol).sLabelText, lLeftLbl, lTopObj + 4, 0)
                    mudObjects(lCol).objLabel = lblTemp
                    '値ラベル
                    Dim lblTemp2 As Label = MakeObjectLabel("　", lLeftValue, lTopObj, lTemp)
                    mudObjects(lCol).objSelf = lblTemp2
                    If mudObjects(lCol).sUnitText.Length > 0 Then
                        '単位ラベル
                        Dim lblUnit As Label = MakeObjectLabel(mudObjects(lCol).sUnitText, 0, lTopObj + 4, 0)
                        If mudObjects(lCol).cWidth = 0 Then
                            lblTemp2.Width = lblTemp2.Width - lblUnit.Width - lLineLast
                            ' The unit here is placed half the gap (5 pixels) after the value
                            ' label, unlike the full 10 used for text boxes.
                            lblUnit.Left = lblTemp2.Left + lblTemp2.Width + lLineLast / 2
                        Else
                            lblUnit.Left = lLeftValue + mudObjects(lCol).cWidth + lLineLast / 2
                        End If
                        mudObjects(lCol).objLabelUnit = lblUnit
                    End If
                    lTopObj = lTopObj + lblTemp2.Height + lLineLast
                    lMaxLastTop = lblTemp2.Top + lblTemp2.Height
                Case menumObjectKind.eLabelHelp
                    '項目名ラベル作成
                    Dim lblTemp As Label = MakeObjectLabel(mudObjects(lCol).sLabelText, lLeftLbl, lTopObj - 4, 0)
                    mudObjects(lCol).objLabel = lblTemp
                    '値ラベル
                    Dim lblTemp2 As Label = MakeObjectLabel("", lLeftValue, lTopObj - 4, 0)
                    mudObjects(lCol).objSelf = lblTemp2
                    lTopObj = lTopObj + lblTemp.Height + lLineLast
                    lMaxLastTop = lblTemp.Top + lblTemp.Height
                Case Else
                    '何もしない。

            End Select

        Next

        If lLineCount Then
            '複数行の一行に項目がある場合は、「お気に入りに追加」ボタンを作成する
            MakeObjectButtonFavorite()
        End If


        'メニュー移動ボタンの表示・非表示
        ButtonShowBeforeVal.Visible = (gsBeforeValCode.Length > 0)

        'フォームサイズ更新
        picScrollBase.SetBounds(0, 0, lMaxWidth, lMaxLastTop)

        'キャンセルボタンの再配置
        ButtonCancel.Left = lMaxWidth - ButtonCancel.Width
        ' Cancel is right-aligned to the content width and OK sits 10 pixels to its left, both 10
        ' pixels under the last control.
        ButtonCancel.Top = lMaxLastTop + lLineLast
        'OKボタンの再配置
        ButtonOK.Left = ButtonCancel.Left - lLineLast - ButtonOK.Width
        ButtonOK.Top = lMaxLastTop + lLineLast
        ' From here lMaxLastTop tracks the bottom of the footer items, each placed 10 pixels below
        ' the previous one.
        lMaxLastTop = ButtonOK.Top + ButtonOK.Height

        'グラフィカルラインの作成
        If ThatsNull(lblBookCondition.Text).Length > 0 OrElse gsBeforeValCode.Length > 0 Then
            ' The separator appears when either the reference text or the back-menu button will be
            ' shown.
            lblLine.Visible = True
            lblLine.BringToFront()
            lblLine.SetBounds(lLeftLbl, lMaxLastTop + lLineLast, lMaxWidth, 1)
            lMaxLastTop = lblLine.Top + lblLine.Height
        End If
        '参考資料作成
        If ThatsNull(lblBookCondition.Text).Length > 0 Then
            lblSanko.Visible = True
            ' BoundsSpecified.Location moves the label without changing its size.
            lblSanko.SetBounds(lLeftLbl, lMaxLastTop + lLineLast, 0, 0, BoundsSpecified.Location)
            lMaxLastTop = lblSanko.Top + lblSanko.Height
            lblBookCondition.Font = New System.Drawing.Font("ＭＳ ゴシック", 9)
            lblBookCondition.BorderStyle = BorderStyle.FixedSingle
            lblBookCondition.BackColor = SystemColors.Window
            Dim lblLabelWidth As Integer
            Dim lblLabelHeight As Integer
            ' Single-line text: measure its natural size without padding, then estimate the
            ' wrapped line count against the content width less 6. Example: 800 wide in a width of
            ' 508 gives 800/502+0.5, about 2.09, so CInt gives 2 and the height is 2 line heights
            ' plus 10 for 5 pixels of padding top and bottom.
            If lblBookCondition.Text.IndexOf(vbCrLf) = -1 Then
                lblBookCondition.Padding = New System.Windows.Forms.Padding(0)
                lblBookCondition.AutoSize = True
                lblLabelWidth = lblBookCondition.Width
                lblLabelHeight = lblBookCondition.Height
                lblBookCondition.AutoSize = False
                lblBookCondition.Padding = New System.Windows.Forms.Padding(5)
                lblLabelHeight = lblLabelHeight * CInt(lblLabelWidth / (lMaxWidth - 6) + 0.5) + 10
            Else
                ' Text with explicit line breaks is measured with the padding already on, so its
                ' auto-size height is used as is.
                lblBookCondition.Padding = New System.Windows.Forms.Padding(5)
                lblBookCondition.AutoSize = True
                lblLabelHeight = lblBookCondition.Height
                lblBookCondition.AutoSize = False
            End If
            ' This item uses half the gap, 5 pixels, as its offset.
            lblBookCondition.SetBounds(lLeftLbl, CInt(lMaxLastTop + lLineLast * 0.5), lMaxWidth, lblLabelHeight)
            lMaxLastTop = lblBookCondition.Top + lblBookCondition.Height
            lblBookCondition.Visible = True
        End If

        'メニュー移動ボタンの再配置
        If gsBeforeValCode.Length > 0 Then
            ButtonShowBeforeVal.SetBounds(lLeftLbl, lMaxLastTop + lLineLast, 0, 0, System.Windows.Forms.BoundsSpecified.Location)
            lMaxLastTop = ButtonShowBeforeVal.Top + ButtonShowBeforeVal.Height
        End If

        '最終Topを取得する
        Dim lDisplaySpace As Integer = Screen.GetWorkingArea(Me).Bottom - Screen.GetWorkingArea(Me).Top - (lMaxLastTop + lLineLast + SystemInformation.CaptionHeight + (SystemInformation.Border3DSize.Height * 2))
        If lDisplaySpace < 0 Then
            '画面サイズより、処理部のコントロール量が大きい場合

            'スクロール領域の設定
            picScrollBase.AutoScroll = True
            ' The scroll area turns on auto scroll, widens for its scrollbar and shrinks by the
            ' overflow, and each footer item below it is moved up by the same amount so the footer
            ' stays on screen.
            picScrollBase.Width = picScrollBase.Width + SystemInformation.VerticalScrollBarWidth + lLineLast
            lMaxWidth = lMaxWidth + SystemInformation.VerticalScrollBarWidth
            lMaxLastTop = lMaxLastTop + lDisplaySpace
            picScrollBase.Height = picScrollBase.Height + lDisplaySpace

            'キャンセルボタンの再配置
            ButtonCancel.Top = ButtonCancel.Top + lDisplaySpace
            'OKボタンの再配置
            ButtonOK.Top = ButtonOK.Top + lDisplaySpace

            If ThatsNull(lblBookCondition.Text).Length > 0 OrElse gsBeforeValCode.Length > 0 Then
                'グラフィカルラインの作成
                lblLine.Top = lblLine.Top + lDisplaySpace
                lblLine.Width = lblLine.Width + SystemInformation.VerticalScrollBarWidth

            End If

            '参考資料作成
            If ThatsNull(lblBookCondition.Text).Length > 0 Then
                lblSanko.Top = lblSanko.Top + lDisplaySpace
                lblBookCondition.Top = lblBookCondition.Top + lDisplaySpace
            End If

            'メニュー移動ボタンの再配置
            If gsBeforeValCode.Length > 0 Then
                ButtonShowBeforeVal.Top = ButtonShowBeforeVal.Top + lDisplaySpace
            End If
        End If
        'フォーム高さをセット
        Height = lMaxLastTop + lLineLast + Height - ClientRectangle.Height
        '幅をセット
        Width = lMaxWidth + lLeftLbl * 2 + (Width - ClientRectangle.Width)

        'フォームを中央位置にセットしなおし
        Left = Screen.GetBounds(Me).Left + (Screen.GetBounds(Me).Width - Width) / 2
        ' The form is centred on the screen's full bounds, not its working area; the / division
        ' yields a Double that is converted when assigned.
        Top = Screen.GetBounds(Me).Top + (Screen.GetBounds(Me).Height - Height) / 2

        If Err.Number <> 0 Then Err.Clear()
    End Sub

    ''' <summary>
    ''' Width 0 gives an auto-size label at the given top; a positive width fixes the width and
    ''' moves the label 4 pixels down. Each call uses one mlObjectIndex value for its name.
    ''' </summary>
    Private Function MakeObjectLabel(ByVal sText As String, ByVal lLeft As Integer, ByVal lTop As Integer, ByVal lWidth As Integer) As Label
        On Error Resume Next

        Dim lblTemp As New Label
        lblTemp.AutoSize = (lWidth = 0)
        lblTemp.Name = "lbl" & CStr(mlObjectIndex)
        lblTemp.Parent = picScrollBase
        lblTemp.Text = sText
        lblTemp.Left = lLeft
        lblTemp.Top = lTop + IIf(lWidth = 0, 0, 4)
        If lWidth > 0 Then
            lblTemp.Width = lWidth
        End If
        lblTemp.Visible = True

        ' mlObjectIndex is shared by all the helpers, so the numeric name suffixes do not repeat
        ' across prefixes within one build.
        mlObjectIndex += 1

        If Err.Number <> 0 Then Err.Clear()

        Return lblTemp

    End Function

    ''' <summary>
    ''' DropDownList limits the combo to its list items, and selection changes go to
    ''' Combo_SelectedIndexChanged.
    ''' </summary>
    Private Function MakeObjectComboBox(ByVal lLeft As Integer, ByVal lTop As Integer, ByVal lWidth As Integer) As ComboBox
        On Error Resume Next

        Dim cboTemp As New ComboBox
        cboTemp.AutoSize = True
        cboTemp.DropDownStyle = ComboBoxStyle.DropDownList
        cboTemp.Name = "cbo" & CStr(mlObjectIndex)
        cboTemp.Parent = picScrollBase
        cboTemp.Left = lLeft
        cboTemp.Top = lTop
        cboTemp.Width = lWidth
        cboTemp.Visible = True
        AddHandler cboTemp.SelectedIndexChanged, AddressOf Combo_SelectedIndexChanged

        mlObjectIndex += 1

        If Err.Number <> 0 Then Err.Clear()

        Return cboTemp

    End Function

    ''' <summary>
    ''' The option box's ButtonClick event is routed to userOpt_Click.
    ''' </summary>
    Private Function MakeObjectOptionBox(ByVal lLeft As Integer, ByVal lTop As Integer, ByVal lWidth As Integer) As userOptionBox
        On Error Resume Next

        Dim optTemp As New userOptionBox
        optTemp.AutoSize = True
        optTemp.Name = "opt" & CStr(mlObjectIndex)
        optTemp.Parent = picScrollBase
        optTemp.Left = lLeft
        optTemp.Top = lTop
        optTemp.Width = lWidth
        optTemp.Visible = True
        AddHandler optTemp.ButtonClick, AddressOf userOpt_Click

        mlObjectIndex += 1

        If Err.Number <> 0 Then Err.Clear()

        Return optTemp

    End Function

    ''' <summary>
    ''' Each text box is wired to the shared txt_ handlers for enter, key press, mouse click and
    ''' text change.
    ''' </summary>
    Private Function MakeObjectTextBox(ByVal lLeft As Integer, ByVal lTop As Integer, ByVal lWidth As Integer) As TextBox
        On Error Resume Next

        Dim txtTemp As New TextBox
        txtTemp.AutoSize = True
        txtTemp.Name = "txt" & CStr(mlObjectIndex)
        txtTemp.Parent = picScrollBase
        txtTemp.Left = lLeft
        txtTemp.Top = lTop
        txtTemp.Width = lWidth
        txtTemp.Visible = True
        AddHandler txtTemp.Enter, AddressOf txt_Enter
        AddHandler txtTemp.KeyPress, AddressOf txt_KeyPress
        AddHandler txtTemp.MouseClick, AddressOf txt_MouseClick
        AddHandler txtTemp.TextChanged, AddressOf txt_TextChanged
        mlObjectIndex += 1

        If Err.Number <> 0 Then Err.Clear()

        Return txtTemp
    End Function

    ''' <summary>
    ''' The check box starts Checked; a caller that wants it unchecked changes it after the handler
    ''' is attached.
    ''' </summary>
    Private Function MakeObjectCheckCri(ByVal sText As String, ByVal lLeft As Integer, ByVal lTop As Integer, ByVal lWidth As Integer) As CheckBox
        On Error Resume Next

        Dim chkTemp As New CheckBox
        chkTemp.AutoSize = True
        chkTemp.CheckState = CheckState.Checked
        chkTemp.Name = "chkCri" & CStr(mlObjectIndex)
        chkTemp.Parent = picScrollBase
        chkTemp.Text = sText
        chkTemp.Left = lLeft
        chkTemp.Top = lTop
        chkTemp.Width = lWidth
        chkTemp.Visible = True
        AddHandler chkTemp.CheckStateChanged, AddressOf CheckCri_CheckStateChanged
        mlObjectIndex += 1

        If Err.Number <> 0 Then Err.Clear()

        Return chkTemp

    End Function

End Class
