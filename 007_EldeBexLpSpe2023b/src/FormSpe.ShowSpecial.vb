' Drives a specification-entry dialog. ShowSpecial seeds the form's shared fields, registers the
' first design-time control of each kind in its collections and loads control definitions into
' mcCtr through LoadCtr and LoadControl. It then either restores a stored history or fills every
' non-label row's properties from the passed arguments, and resizes the form. MakeDefaultHistory
' does the same loading with no user interaction, writes the values out with OutputHistoryVal and
' closes the form. Event handlers map the sender back to its mcCtr row, through the control's Tag
' or its position in a collection, and edits are written into every RealValue slot of the matching
' property. GetChildSpeCode walks the other forms in frmSpecials through their parent codes.
Partial Friend Class FormSpe
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Must run before the form is shown, since the handlers below read mcCtr, mnAlready and the
    ''' fields set here. Only sSpeCode, sValCode, sParentCode and bMakeVals are stored; sHistory is
    ''' used for restoring, but gsHistory is left empty.
    ''' </summary>
    Friend Sub ShowSpecial(ByRef sSpeCode As String, ByRef sValCode As String, ByRef sParentCode As String, ByRef sHistory As String, ByRef vArgv As Object, ByRef bMakeVals As Boolean, ByVal sBookCondition As String, ByVal sBookAutoCalcCondition As String)
        ' Any failure jumps to L0, which resumes layout and reports through ShowSpeError, leaving
        ' the remaining steps undone.
        On Error GoTo L0
        gsProcName = "formSpe.ShowSpecial"
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

        '現在の仕様書コードを記憶する
        gsSpeCode = sSpeCode

        '変更前の値汎用台帳コードを記憶する
        gsValCode = sValCode

        '変更後の値汎用台帳コードを記憶する（空にして、変更処理が行われたら設定する）
        gsNewValCode = ""

        '親仕様書コードを記憶する
        gsParentCode = sParentCode

        '履歴名
        gsHistory = ""

        '実行結果を初期化する
        gnResult = -2

        '値を作成するかどうか
        gbMakeVals = bMakeVals

        '仕様書の計上方法
        gsCoeffi = ""

        '港湾整備施設負担金を使用したかどうか
        mbUsedHarborLevel = False

        '既に表示されているコントロールの数を初期化する
        mnAlready = -1

        'リサイズが済んでいない
        mbResizeFinish = False

        '他のプログラムからイベント処理が呼ばれても、処理をしない
        mbEventPass = False

        '画面の再描画をさせない
        Me.SuspendLayout()
        ' Registers the design-time instance of each control kind as element 0 of its collection;
        ' handlers such as LabelFraTitle_Click and LabelTitle_Click find a control's row from its
        ' position in these collections.
        GridCris.Add(_gridCri_0)
        Frames.Add(_fra_0)
        ComboLists.Add(_cboList_0)
        ComboTexts.Add(_cboText_0)
        Checks.Add(_chk_0)
        Buttons.Add(_btn_0)
        Labels.Add(_lbl_0)
        LabelFraTitles.Add(_lblFraTitle_0)
        LabelHeads.Add(_lblHead_0)
        LabelHips.Add(_lblHip_0)
        LabelInfo1s.Add(_lblInfo1_0)
        LabelTitles.Add(_lblTitle_0)
        Lists.Add(_lst_0)
        Texts.Add(_txt_0)

        'コントロール情報を読み込む
        LoadCtr(gsSpeCode)

        '必要なコントロールを読み込む
        LoadControl()

        Dim nCtr As Integer, cIndex As genmProperty, nArgv As Integer
        Dim nArgc As Integer

        '履歴選択の場合 ＝ 元々の値
        If sHistory <> "" Then
            'どの履歴かを設定する
            SetHistory(sHistory)

            '最新RANKを求める
            RefreshRank(sHistory)
        Else
            '新しい情報の場合
            '引数を渡す
            nArgc = UBound(vArgv)
            ' Copies the caller's arguments one to one. After this loop nArgv holds nArgc + 1, so
            ' the next loop blanks only the slots not copied: with vArgv bounds 0..2 and mvArgv
            ' bounds 0..9, slots 0-2 are copied and 3-9 cleared, and no value from an earlier call
            ' survives.
            For nArgv = 0 To nArgc
                mvArgv(nArgv) = vArgv(nArgv)
            Next
            '使わない配列は、クリアする
            For nArgv = nArgv To UBound(mvArgv)
                mvArgv(nArgv) = ""
            Next

            ' mnAlready starts at -1 and rises once per row, so it tracks nCtr and ends at the
            ' last row index, which LabelTitle_Click uses as its loop bound. Rows whose type code
            ' is a spread label or summary label are skipped; each other row gets SetCtrProp for
            ' every property from eType to eFieldSize, in the order given by gePropertyOrder.
            For nCtr = 0 To mcCtr.GetUpperBound(0)

                mnAlready += 1

                'ラベル、フレーム以外のコントロールの場合
                If mcCtr(nCtr, 1)(0) <> CStr(genmCtrlType.eSprLabel) And mcCtr(nCtr, 1)(0) <> CStr(genmCtrlType.eSummLabel) Then

                    'プロパティの数だけループ
                    For cIndex = genmProperty.eType To genmProperty.eFieldSize
                        'mcCtr(mnAlready, i) に現在及び今後取るだろう、全ての値を取得する
                        SetCtrProp(nCtr, gePropertyOrder(cIndex))

                    Next

                End If

            Next

            ' Applied after all control properties are set, and only for new entries, not when a
            ' history is restored.
            If sBookAutoCalcCondition <> "" Then
                SetBookAutoCalcCondition(sBookAutoCalcCondition)
            End If

        End If

        ' A condition text starting with the OldCondition: prefix is not displayed; the label is
        ' blanked instead.
        If sBookCondition.StartsWith("OldCondition:") = False Then
            lblBookCondition.Text = sBookCondition
        Else
            lblBookCondition.Text = ""
        End If

        'FormSpe のコントロールをリサイズする
        ResizeMe()

        'リサイズ完了
        mbResizeFinish = True

        'FormSpe のコントロールを、DPIに合わせてリサイズする
        ResizeControlDpiAuto(Me)

        '改行しない
        gClsSpe.RaiseEventProgress(gsSpeCode, "")

        '再表示
        Me.ResumeLayout()

        System.Windows.Forms.Cursor.Current = Cursors.Default

        Exit Sub
L0:
        ' Layout was suspended before any step that can fail, so it is resumed before the error is
        ' reported.
        Me.ResumeLayout()
        Call ShowSpeError()
    End Sub

    ''' <summary>
    ''' Sets gnResult back to -2, the value ShowSpecial starts with, so a cancelled dialog reports
    ''' no result; the form is hidden, not closed.
    ''' </summary>
    Private Sub ButtonCancel_Click(ByVal eventSender As System.Object, ByVal e As System.EventArgs) Handles ButtonCancel.Click
        gnResult = -2
        Me.Hide()
        DialogResult = DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' Returns a tab-separated list of all descendants of sSpeCode among frmSpecials(1) to
    ''' frmSpecials(gnSpeCount), matched by gsParentCode and collected depth first. The code itself
    ''' is included only when it differs from this form's gsSpeCode. Example: this form is A, B has
    ''' parent A, C has parent B; the call for A starts empty, finds B, and the recursive call
    ''' returns B followed by a tab and C.
    ''' </summary>
    Public Function GetChildSpeCode(ByRef sSpeCode As String) As String

        Dim nCtr As Integer
        Dim sBuf As String
        sBuf = ""
        ' Each recursive call overwrites this, so afterwards it names the last code visited.
        gsProcName = "formSpe.GetChildSpeCode(" & sSpeCode & ")"

        '現在の仕様書コードと同じコードでない場合
        If sSpeCode <> gsSpeCode Then
            sBuf = sSpeCode
        End If

        For nCtr = 1 To gnSpeCount
            '指定された仕様書の子コードを取得して、返す
            If sSpeCode = frmSpecials(nCtr).gsParentCode Then
                '文字の長さがあれば、区切り文字を代入する
                If Len(sBuf) <> 0 Then sBuf = sBuf & vbTab
                sBuf = sBuf & GetChildSpeCode(frmSpecials(nCtr).gsSpeCode)

            End If
        Next
        GetChildSpeCode = sBuf

    End Function


    ''' <summary>
    ''' Builds a history for sSpeCode without showing the form: the same state as ShowSpecial but
    ''' with no parent, gnResult 0, gnHarborLevel 1 and the new value code equal to the old one. It
    ''' then fills control properties, stores GetHistoryMine in gsHistory, writes it out and closes
    ''' the form. It does not register the design-time controls in the collections, and with no
    ''' error handler any failure reaches the caller.
    ''' </summary>
    Public Sub MakeDefaultHistory(ByRef sSpeCode As String, ByRef sValCode As String)

        gsProcName = "formSpe.MakeDefaultHistory(" & sSpeCode & ")"

        gnHarborLevel = 1

        gsSpeCode = sSpeCode
        gsNewValCode = sValCode

        gsValCode = sValCode

        '値を作成するかどうか
        gbMakeVals = True

        '親仕様書コードを記憶する
        gsParentCode = ""

        '実行結果を初期化する
        gnResult = 0

        '港湾整備施設負担金を使用したかどうか
        mbUsedHarborLevel = False

        '仕様書の計上方法
        gsCoeffi = ""


        '既に表示されているコントロールの数を初期化する
        mnAlready = -1

        'リサイズが済んでいない
        mbResizeFinish = False

        '他のプログラムからイベント処理が呼ばれても、処理をしない
        mbEventPass = False


        'コントロール情報を読み込む
        LoadCtr(gsSpeCode)

        'フォームに必要なコントロールを読み込む
        LoadControl()

        Dim nCtr As Integer
        Dim cIndex As genmProperty

        '使わない配列は、クリアする
        For nArgv As Integer = 0 To UBound(mvArgv)
            mvArgv(nArgv) = ""
        Next


        ' UBound(mcCtr) is the upper bound of the first dimension, the same row range ShowSpecial
        ' walks with GetUpperBound(0).
        For nCtr = 0 To UBound(mcCtr)

            mnAlready += 1

            'ラベル、フレーム以外のコントロールの場合
            If mcCtr(nCtr, 1)(0) <> CStr(genmCtrlType.eSprLabel) And mcCtr(nCtr, 1)(0) <> CStr(genmCtrlType.eSummLabel) Then

                'プロパティの数だけループ
                For cIndex = genmProperty.eType To genmProperty.eFieldSize
                    'mcCtr(mnAlready, i) に現在及び今後取るだろう、全ての値を取得する
                    SetCtrProp(nCtr, gePropertyOrder(cIndex))

                Next

            End If

        Next

        ' Taken only after every row's properties are set, and before OutputHistoryVal writes the
        ' values to file.
        gsHistory = GetHistoryMine() '格納

        '値をファイルに書き込む
        OutputHistoryVal()
        Me.Close()
    End Sub


    ''' <summary>
    ''' Reads row 0 at column 32 + Index; for example Index 3 returns the TrueValue at column 35.
    ''' Index is not range-checked.
    ''' </summary>
    Public Function GetPropAns(ByRef Index As Integer) As Object
        gsProcName = "formSpe.GetPropAns"

        GetPropAns = mcCtr(0, 32 + Index).TrueValue

    End Function

    ''' <summary>
    ''' Has no Handles clause, so it runs only for combos it is attached to; the combo's Tag holds
    ''' its mcCtr row. For numeric boxes it rounds the stored eCoes value to the row's ePrecision
    ''' and, when the box shows something else, writes the rounded value into the row and the box.
    ''' The typed text is not read.
    ''' </summary>
    Private Sub ComboText_Validating(ByVal eventSender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs)

        ' Errors, such as a sender that is not a ComboBox, are passed over line by line and
        ' cleared at the end; e.Cancel is never set, so validation never blocks focus.
        On Error Resume Next

        Dim sText As String

        Dim cCom As ComboBox
        cCom = TryCast(eventSender, ComboBox)

        gsProcName = "formSpe.ComboText_Validating"

        Dim nCtr As Integer


        'コントロールタグから割り出す
        nCtr = cCom.Tag

        '数字入力場合
        If GetToBln(mcCtr(nCtr, genmProperty.eBoxType).TrueValue) Then

            sText = mcCtr(nCtr, genmProperty.eCoes).TrueValue

            '桁あわせ
            sText = ProcRoundValue(sText, mcCtr(nCtr, genmProperty.ePrecision).TrueValue)

            If cCom.Text <> sText Then
                Dim nNum As Integer

                ' The bound is inclusive, so slots 0 through Count are all overwritten.
                For nNum = 0 To mcCtr(nCtr, genmProperty.eCoes).Count
                    mcCtr(nCtr, genmProperty.eCoes).RealValue(nNum) = sText
                Next
                cCom.Text = sText

            End If

        End If

        If Err.Number Then Err.Clear()

    End Sub


    Private Sub ButtonVersion_Click(ByVal eventSender As System.Object, ByVal e As System.EventArgs) Handles ButtonVersion.Click

        On Error Resume Next

        Dim sUpd As String
        Dim sDir As String
        sDir = My.Application.Info.DirectoryPath
        ' Ensures the path shown ends in a backslash.
        If Strings.Right(sDir, 1) <> "\" Then sDir = sDir & "\"

        sUpd = "バージョン = " & My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision & vbCrLf & vbCrLf
        sUpd = sUpd & "パス = " & sDir

        MsgBox(sUpd, MsgBoxStyle.Information, "バージョン情報")

        If Err.Number Then Err.Clear()

    End Sub

    ''' <summary>
    ''' The clicked title's position in LabelFraTitles is the index of its frame in Frames, whose
    ''' Tag holds the mcCtr row; that row's eText2 names the Info2 entry, and nothing happens when
    ''' it is empty.
    ''' </summary>
    Private Sub LabelFraTitle_Click(ByVal eventSender As System.Object, ByVal e As System.EventArgs)

        On Error Resume Next

        Dim cLbl As Label
        cLbl = TryCast(eventSender, Label)

        Dim nIdx As Integer
        nIdx = LabelFraTitles.IndexOf(cLbl)

        Dim nCtr As Integer
        nCtr = Frames(nIdx).Tag

        Dim sInfo2 As String
        sInfo2 = mcCtr(nCtr, genmProperty.eText2).TrueValue

        Dim sBuf As String
        sBuf = cLbl.Text

        If Len(sInfo2) Then

            ' The viewer is created once and reused by later clicks here and in LabelTitle_Click,
            ' which share gbOnceInfo2 and gclsInfo. InfoDir is the Info2 folder beside the value
            ' database; TempDir is the Help folder under the program directory.
            If gbOnceInfo2 = False Then
                gClsSpe.RaiseEventProgress(gsSpeCode, "Info2を表示するためのLpSpeInfoをロード中...")
                gclsInfo = New LpSpeInfo2023.ClassInfo

                gclsInfo.InfoDir = GetFilePath(gsDbValPath) & "Info2\"
                Dim sDir As String
                sDir = My.Application.Info.DirectoryPath
                If sDir.Length > 0 Then
                    If sDir.Substring(sDir.Length - 1, 1) <> "\" Then sDir = sDir & "\"
                End If
                gclsInfo.TempDir = sDir & "Help\"

                '改行しない
                gClsSpe.RaiseEventProgress(gsSpeCode, "")

                gbOnceInfo2 = True
            End If

            'Info2を表示する
            gclsInfo.ShowForm(sInfo2, sBuf, gfrmParent)

        End If

        If Err.Number Then Err.Clear()
    End Sub

    ''' <summary>
    ''' The row is found by counting: rows 1 to mnAlready are scanned, frames counted in nFrmCntMine
    ''' and others in nCtr2, stopping once nCtr2 reaches the label's index. Example: index 2 with
    ''' rows 1 frame, 2 text, 3 frame, 4 text stops at row 4 with two frames, giving row 2 + 2 = 4.
    ''' </summary>
    Private Sub LabelTitle_Click(ByVal eventSender As System.Object, ByVal e As System.EventArgs)
        On Error Resume Next

        Dim cLbl As Label
        cLbl = TryCast(eventSender, Label)

        Dim nTitleIdx As Integer
        nTitleIdx = LabelTitles.IndexOf(cLbl)

        Dim nCtr As Integer, nCtr2 As Integer
        Dim nFrmCntMine As Integer

        For nCtr = 1 To mnAlready
            If mcCtr(nCtr, 1)(0) = CStr(genmCtrlType.eFrame) Then
                '自分がフレームの場合、カウントする
                nFrmCntMine += 1
            Else
                'フレームでない場合、ラベルをカウントする
                nCtr2 += 1
            End If
            If nCtr2 >= nTitleIdx Then
                Exit For
            End If
        Next

        nCtr = nTitleIdx + nFrmCntMine

        Dim sInfo2 As String
        sInfo2 = mcCtr(nCtr, genmProperty.eText2).TrueValue

        Dim sBuf As String
        sBuf = cLbl.Text

        If Len(sInfo2) Then

            ' Same one-time viewer setup as in LabelFraTitle_Click.
            If gbOnceInfo2 = False Then
                gClsSpe.RaiseEventProgress(gsSpeCode, "Info2を表示するためのLpSpeInfoをロード中...")
                gclsInfo = New LpSpeInfo2023.ClassInfo

                gclsInfo.InfoDir = GetFilePath(gsDbValPath) & "Info2\"
                Dim sDir As String
                sDir = My.Application.Info.DirectoryPath
                If sDir.Length > 0 Then
                    If sDir.Substring(sDir.Length - 1, 1) <> "\" Then sDir = sDir & "\"
                End If
                gclsInfo.TempDir = sDir & "Help\"

                '改行しない
                gClsSpe.RaiseEventProgress(gsSpeCode, "")

                gbOnceInfo2 = True
            End If

            'Info2を表示する
            gclsInfo.ShowForm(sInfo2, sBuf, gfrmParent)

        End If

        If Err.Number Then Err.Clear()
    End Sub

    ''' <summary>
    ''' Selects the whole text on entry and sets mbTextBoxEnter so the next mouse click selects it
    ''' again; a click that gives the box focus would otherwise leave only a caret.
    ''' </summary>
    Private Sub Text_Enter(ByVal sender As Object, ByVal e As System.EventArgs)

        On Error Resume Next

        Dim c1Txt As TextBox
        c1Txt = CType(sender, System.Windows.Forms.TextBox)

        c1Txt.SelectAll()

        'クリックで全選択を解除するフラグ
        mbTextBoxEnter = True

        If Err.Number Then Err.Clear()

    End Sub

    ''' <summary>
    ''' Acts only on the first click after Enter and then clears the flag, so later clicks place the
    ''' caret normally.
    ''' </summary>
    Private Sub Text_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

        On Error Resume Next

        Dim c1Txt As TextBox
        c1Txt = CType(sender, System.Windows.Forms.TextBox)

        'クリックで全選択を解除する
        If mbTextBoxEnter Then
            c1Txt.SelectAll()
            mbTextBoxEnter = False
        End If

        If Err.Number Then Err.Clear()

    End Sub

    ''' <summary>
    ''' Compares the edited cell with msBeforeText, which must hold the cell's text from before the
    ''' edit; when they match no data changes. HandleGridIME runs in every case, and there is no
    ''' error handler here.
    ''' </summary>
    Private Sub GridCri_AfterEdit(sender As Object, e As C1.Win.C1FlexGrid.RowColEventArgs)
        Dim c1ctr As C1.Win.C1FlexGrid.C1FlexGrid = CType(sender, C1.Win.C1FlexGrid.C1FlexGrid)
        gsProcName = "formSpe.GridCri_AfterEdit"
        Dim nRow As Integer, nCtr As Integer
        Dim sBuf As String
        Dim cProp As genmProperty

        With c1ctr
            sBuf = .Item(e.Row, e.Col)

            '内容に変更があった場合、保存する
            If msBeforeText <> sBuf Then
                ' The EDIT column is a bit set: code, name, standard and unit edits set 2 and
                ' recolor the row from eCode to eCRate with glColorHand, a price edit sets 1.
                ' Example: an empty EDIT becomes 2 after a name edit and 3 after a later price
                ' edit.
                Select Case e.Col
                    Case genGridIndex.eCode
                        ' --- コード ---
                        cProp = genmProperty.ecCode
                        .Item(e.Row, "EDIT") = ThatsNullInt(.Item(e.Row, "EDIT"), 0) Or 2

                        Call ModuleGridConvert.SetGridForeColorOLE(c1ctr, e.Row, genGridIndex.eCode, e.Row, genGridIndex.eCRate, glColorHand)

                    Case genGridIndex.eName
                        ' -- 名称 --
                        cProp = genmProperty.eCName
                        .Item(e.Row, "EDIT") = ThatsNullInt(.Item(e.Row, "EDIT"), 0) Or 2

                        Call ModuleGridConvert.SetGridForeColorOLE(c1ctr, e.Row, genGridIndex.eCode, e.Row, genGridIndex.eCRate, glColorHand)

                    Case genGridIndex.eStand
                        ' --- 規格 ---
                        cProp = genmProperty.ecStand
                        .Item(e.Row, "EDIT") = ThatsNullInt(.Item(e.Row, "EDIT"), 0) Or 2

                        Call ModuleGridConvert.SetGridForeColorOLE(c1ctr, e.Row, genGridIndex.eCode, e.Row, genGridIndex.eCRate, glColorHand)


                    Case genGridIndex.eUnit
                        ' --- 単位 ---
                        cProp = genmProperty.eCUnit
                        .Item(e.Row, "EDIT") = ThatsNullInt(.Item(e.Row, "EDIT"), 0) Or 2

                        Call ModuleGridConvert.SetGridForeColorOLE(c1ctr, e.Row, genGridIndex.eCode, e.Row, genGridIndex.eCRate, glColorHand)


                    Case genGridIndex.ePrice
                        ' --- 単価 ---
                        cProp = genmProperty.eCPrice
                        .Item(e.Row, "EDIT") = ThatsNullInt(.Item(e.Row, "EDIT"), 0) Or 1

                        ' The price is shown back in number format and stored as a currency value
                        ' through ThatsNullCur, with 0 as its default.
                        .Item(e.Row, e.Col) = GetNumFormat(FormatToString(sBuf))
                        sBuf = ThatsNullCur(sBuf, 0)

                End Select


                ' The grid's Tag holds its mcCtr row. The new value goes into every RealValue slot
                ' of the edited property and the row name from the eRow column into eRows, then
                ' RefreshCtr redraws that property.
                nCtr = .Tag
                '入力された値を内部に記録する
                '配列の数だけ取得する
                For nRow = 0 To mcCtr(nCtr, cProp).Count
                    mcCtr(nCtr, cProp).RealValue(nRow) = sBuf
                Next

                '行名セット
                For nRow = 0 To mcCtr(nCtr, genmProperty.eRows).Count
                    mcCtr(nCtr, genmProperty.eRows).RealValue(nRow) = .Item(e.Row, genGridIndex.eRow)
                Next


                '再描画
                RefreshCtr(nCtr, cProp)
            End If

        End With

        Call HandleGridIME(c1ctr)
    End Sub


End Class
