' Main window that opens a price database file, shows its entries in an index combo and a value
' grid, and lets the user move a row by giving it a new code. Edits set mdlMain.gbNeedSave, and
' only SaveFile clears it: SaveFile commits the transaction on gclsDbVal and starts a new one, so
' later edits stay inside an open transaction until the next save. Opening another file and
' closing the window both ask about unsaved changes first. If the user answers Yes and the save
' fails, the action stops. Otherwise GL_Mdb(2) closes the database, and GL_Mdb(1) reopens it after
' gsMdbDir has been replaced. The draggable border lblBorder splits the window, and the value grid
' fills the space below it.
Partial Friend Class frmMain
    Inherits Form

    ' 境界線移動

    Private WithEvents menuRightClick As ContextMenuStrip

    'フィルター

    Private WithEvents PicTip As Panel
    Private WithEvents LabelTip As Label
    Private WithEvents TimerTip As Timer

    ''' <summary>
    ''' Asks about unsaved changes, lets the user pick a file, then closes and reopens the database
    ''' on the new gsMdbDir and refreshes the title and grid; any error jumps to PROC_ERR.
    ''' </summary>
    Friend Sub mnuFileOpen_Click(eventSender As Object, e As EventArgs) Handles mnuFileOpen.Click
        On Error GoTo PROC_ERR
        '------------------------------------------
        '   数量計算ファイルを開く
        '------------------------------------------
        Dim nResponse As Integer
        ' Starts as No so that, with nothing unsaved, the flow continues as if the user chose not
        ' to save.
        nResponse = vbNo
        '更新されていれば問い合わせる
        If mdlMain.gbNeedSave Then
            nResponse = MsgBox("内容が変更されています。" & vbCrLf & vbCrLf &
                               "変更を保存しますか？",
                   MsgBoxStyle.YesNoCancel + MsgBoxStyle.Exclamation, "確認メッセージ")
        End If
        '保存
        If nResponse = vbYes Then
            Call mnuFileSave_Click(mnuFileSave, New System.EventArgs())
            ' A failed save leaves gbNeedSave True, so the switch stops here and the unsaved edits
            ' are not thrown away.
            If mdlMain.gbNeedSave Then Exit Sub
        ElseIf nResponse = vbCancel Then
            Exit Sub
        End If
        ' The dialog gets the current file as its starting value, returns the choice in MdbDir and
        ' sets Cancel when dismissed.
        Using dlgFileOpenTemp As New dlgFileOpen
            dlgFileOpenTemp.MdbDir = mdlMain.gsMdbDir
            dlgFileOpenTemp.ShowDialog()
            If dlgFileOpenTemp.Cancel Then
                Exit Sub
            End If
            '帳票ファイルが同じなら
            If mdlMain.gsMdbDir.ToString.ToUpper = dlgFileOpenTemp.MdbDir.ToString.ToUpper Then
                ' The comparison ignores case, so picking a.mdb while A.MDB is open keeps the
                ' current connection and skips the reopen.
                Exit Sub
            End If
            '開く帳票ファイル
            mdlMain.gsMdbDir = dlgFileOpenTemp.MdbDir
        End Using
        '一旦閉じる
        mdlMain.GL_Mdb(2)

        '開く、Accessファイルを開く
        mdlMain.GL_Mdb(1)

        '------------------------------------------------------
        'フォーム タイトル
        '------------------------------------------------------
        Me.Text = IIf(gbStaffMode, "代価管理2023 - スタッフモード", "代価管理2023") & " - " & mdlMain.gsAppPath & "File\" & mdlMain.gsMdbDir
        ' The grid is reloaded only after GL_Mdb(1) has opened the new file.
        RefreshValList()
        Exit Sub
        '------------------------------------------------------
        ' エラーの場合
        '------------------------------------------------------
PROC_ERR:
        ' The cursor is reset because the error may occur while a wait cursor is showing.
        Me.Cursor = Cursors.Default
        Select Case Err.Number
            ' These error numbers get a fixed message asking the user to close related
            ' applications; any other error shows its own description.
            Case 3044, 3045, 3356
                MsgBox("関連アプリケーションを終了してください", MsgBoxStyle.Critical, "代価管理2023")
            Case Else
                MsgBox(Err.Description, MsgBoxStyle.Critical, "代価管理2023")
        End Select
        Err.Clear()
    End Sub

    ''' <summary>
    ''' Opens the printer and paper setup held by frmPrint, starting from a custom paper kind.
    ''' </summary>
    Friend Sub mnuFilePrinter_Click(eventSender As Object, e As EventArgs) Handles mnuFilePrinter.Click
        '------------------------------------------------------
        '印刷設定（プリンター、用紙）
        '------------------------------------------------------
        ' 印刷用紙の設定
        frmPrint.ShowPrinterSetup(Printing.PaperKind.Custom, True)
    End Sub


    ''' <summary>
    ''' Startup order matters: Main() runs first because the title uses gsAppPath and gsMdbDir, and
    ''' the selection indices, defaults and top index list are set before the first layout.
    ''' </summary>
    Private Sub frmMain_Load(eventSender As Object, e As EventArgs) Handles MyBase.Load
        On Error GoTo PROC_ERR
        Dim cntIndex As Integer
        '------------------------------------------------------
        '初期処理
        '------------------------------------------------------
        Call Main()

        '------------------------------------------------------
        'フォーム タイトル
        '------------------------------------------------------
        If gbStaffMode Then
            Me.Text = "代価管理2023 - スタッフモード"
        Else
            Me.Text = "代価管理2023"
        End If

        ' The title ends with the full path of the open file, built as application path + "File\"
        ' + file name.
        Me.Text = Me.Text & " - " & mdlMain.gsAppPath & "File\" & mdlMain.gsMdbDir

        '------------------------------------------------------
        '選択位置を初期化
        '------------------------------------------------------
        For cntIndex = LBound(mtListInd) To UBound(mtListInd)
            ' 編集されるレベルの初期値は １をセット
            mtListInd(cntIndex).Big = 1
            mtListInd(cntIndex).Mdl = 1
            mtListInd(cntIndex).Sml = 1
        Next

        '既定値の設定
        Call SetDefault()
        '　値一覧の情報
        Call ReadSuperTopIndex()

        '初期位置
        lblBorder.SetBounds(3, CInt(Me.ClientRectangle.Height * 0.35), Me.ClientRectangle.Width - 6, 3)
        ' Resize is called directly so the combos and grid fit around the border placed just
        ' above; with a client height of 600 the border top is CInt(210) = 210.
        frmMain_Resize(Me, New System.EventArgs)


        'フィルター初期化
        dlgFilterTemp = New dlgFilter

        Exit Sub
PROC_ERR:
        MsgBox(Err.Description, MsgBoxStyle.Critical, "エラーメッセージ")
    End Sub


    ''' <summary>
    ''' Lays out the combos, border, user data area and value grid, and sets each grid column width
    ''' as a share of the usable grid width; all errors are swallowed.
    ''' </summary>
    Private Sub frmMain_Resize(eventSender As Object, e As EventArgs) Handles Me.Resize
        On Error Resume Next
        '------------------------------------------------------
        '画面リサイズ
        '------------------------------------------------------
        Dim nWidth As Integer
        Dim nHeight As Integer
        Dim nColWidth As Integer

        If Me.WindowState = FormWindowState.Minimized Then
            ' A minimized window has no usable client size, so layout is skipped.
            Exit Sub
        End If

        'データグリッドが未設定なら抜ける
        If gridValList.Cols.Count < 12 Then Exit Sub

        nHeight = 22
        nWidth = CInt((Me.ClientRectangle.Width - 12) / 3)

        With cboSuperTopValIndex
            ' Only the location of the first combo is set, just below the menu and toolbar; the
            ' second combo takes the rest of the width after a 3-pixel gap.
            .SetBounds(3, mnuMain.Height + tlb.Height + 3, 0, 0, BoundsSpecified.Location)
            'コンボ　上階層
            cboTopValIndex.SetBounds(.Left + .Width + 3, .Top, Me.ClientRectangle.Width - (.Left + .Width) - 6,
                                     Nothing, BoundsSpecified.X Or BoundsSpecified.Y Or BoundsSpecified.Width)
        End With
        lblBorder.Width = Me.ClientRectangle.Width - 6
        '区分欄
        LayoutUserData()
        '値一覧
        With gridValList
            ' The grid starts directly under the border and reaches 3 pixels above the bottom of
            ' the client area.
            .SetBounds(3, lblBorder.Top + lblBorder.Height,
                       Me.ClientRectangle.Width - 6, Me.ClientRectangle.Height - (lblBorder.Top + lblBorder.Height) - 3)
            ' Usable width is the grid width minus the scroll bar and 6 pixels; for a 1000-pixel
            ' grid with a 17-pixel scroll bar this gives 977, so column 2 gets CInt(195.4) = 195.
            ' Column 1 is not sized here.
            nColWidth = (.Width - SystemInformation.VerticalScrollBarWidth) - 6
            .Cols(0).Width = CInt(nColWidth * 0.02)
            .Cols(2).Width = CInt(nColWidth * 0.2) '名称
            .Cols(3).Width = CInt(nColWidth * 0.2) '規格
            .Cols(4).Width = CInt(nColWidth * 0.05)
            .Cols(5).Width = CInt(nColWidth * 0.07) '単位
            .Cols(6).Width = CInt(nColWidth * 0.07) '労務単価
            .Cols(7).Width = CInt(nColWidth * 0.05) '地域
            .Cols(8).Width = CInt(nColWidth * 0.1) '機械損料
            .Cols(9).Width = CInt(nColWidth * 0.1)  '種別
            ' Uses the ItemData of the selected upper combo item, or 0 when nothing is selected.
            Dim nSelect As Integer = If(cboTopValIndex.SelectedIndex = -1, 0, CType(cboTopValIndex.Items(cboTopValIndex.SelectedIndex), classComboBoxItem).ItemData)
            '単価年次
            .Cols(12).Visible = (nSelect = mnUSER) 'ユーザー設定
            ' In this mode column 12 appears, and the two price columns shrink from 0.07 to 0.055
            ' each to make room for its 0.03. Both layouts therefore use 0.14 of the width for
            ' these columns.
            If nSelect = mnUSER Then 'ユーザー設定
                .Cols(10).Width = CInt(nColWidth * 0.055) '単価①
                .Cols(11).Width = CInt(nColWidth * 0.055) '単価②
                .Cols(12).Width = CInt(nColWidth * 0.03) '建設コード
            Else
                .Cols(10).Width = CInt(nColWidth * 0.07) '単価①
                .Cols(11).Width = CInt(nColWidth * 0.07) '単価②
                .Cols(12).Width = 0
            End If
        End With

        If Err.Number <> 0 Then Err.Clear()
    End Sub

    ''' <summary>
    ''' Closing continues on Yes or No, and on Yes only if the save succeeded. The database is
    ''' closed only when the window really closes; Cancel, or a failed save, keeps the window open.
    ''' </summary>
    Private Sub frmMain_FormClosing(eventSender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        '------------------------------------------------------
        'プログラムの終了
        '------------------------------------------------------
        On Error Resume Next
        Dim nResponse As Integer
        nResponse = vbNo
        '更新されていれば問い合わせる
        If mdlMain.gbNeedSave Then
            nResponse = MsgBox("内容が変更されています。" & vbCrLf & vbCrLf &
                               "変更を保存しますか？",
                   MsgBoxStyle.YesNoCancel + MsgBoxStyle.Exclamation, "確認メッセージ")
        End If
        Select Case nResponse
            Case vbYes, vbNo
                Me.Cursor = Cursors.WaitCursor
                '保存
                If nResponse = vbYes Then
                    SaveFile()
                    ' SaveFile sets gbNeedSave back to True on failure, so the close is cancelled
                    ' rather than losing edits.
                    If mdlMain.gbNeedSave Then
                        Me.Cursor = Cursors.Default
                        e.Cancel = True
                        Exit Sub
                    End If
                End If
                mdlMain.GL_Mdb(2)
                Me.Cursor = Cursors.Default
            Case vbCancel
                e.Cancel = True
        End Select
    End Sub


    ''' <summary>
    ''' Releases the print form after the window has closed, so no print form outlives the main
    ''' window.
    ''' </summary>
    Private Sub frmMain_FormClosed(eventSender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        On Error Resume Next

        '印刷フォームの開放
        If Not frmPrint Is Nothing Then
            frmPrint.Close()
            frmPrint.Dispose()
            frmPrint = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Starts a border drag: a half-height splitter preview appears at the border, and mbBorderMove
    ''' lets MouseMove follow the mouse.
    ''' </summary>
    Private Sub lblBorder_MouseDown(eventSender As Object, e As MouseEventArgs) Handles lblBorder.MouseDown
        On Error Resume Next

        'スプリッター初期位置
        picSplitter.SetBounds(lblBorder.Left, lblBorder.Top, lblBorder.Width, lblBorder.Height \ 2)
        picSplitter.Visible = True
        mbBorderMove = True
        If Err.Number <> 0 Then Err.Clear()

    End Sub

    Private Sub lblBorder_MouseMove(eventSender As Object, e As MouseEventArgs) Handles lblBorder.MouseMove
        On Error Resume Next
        Dim nTopLimit As Integer
        Dim nPos As Integer
        ' The limit applies at both ends. With gridBigValIndex.Top = 100 and a client height of
        ' 700, the splitter stays between 165 and 535.
        nTopLimit = gridBigValIndex.Top + 65
        If mbBorderMove Then
            'スプリッター移動
            picSplitter.BringToFront()
            ' e.Y is relative to the label, so adding lblBorder.Top converts it to a position in
            ' the client area.
            nPos = e.Y + lblBorder.Top
            If nPos < nTopLimit Then
                picSplitter.Top = nTopLimit
            ElseIf nPos > Me.ClientRectangle.Height - nTopLimit Then
                picSplitter.Top = Me.ClientRectangle.Height - nTopLimit
            Else
                picSplitter.Top = nPos
            End If
        End If
        If Err.Number <> 0 Then Err.Clear()
    End Sub

    ''' <summary>
    ''' Ends the drag by moving the border to the preview position and resizing the grid below it.
    ''' The grid keeps one border height free at the bottom.
    ''' </summary>
    Private Sub lblBorder_MouseUp(eventSender As Object, e As MouseEventArgs) Handles lblBorder.MouseUp
        On Error Resume Next
        '置き換える
        lblBorder.Top = picSplitter.Top
        gridValList.Top = picSplitter.Top + lblBorder.Height
        gridValList.Height = Me.ClientRectangle.Height - (picSplitter.Top + lblBorder.Height) - lblBorder.Height

        'スプリッターを消去
        picSplitter.Visible = False
        ' With the flag cleared, mouse moves without a button press no longer move the preview.
        mbBorderMove = False

        '区分欄
        LayoutUserData()

        If Err.Number <> 0 Then Err.Clear()
    End Sub

    'グリッドの先頭のセルに注意書きラベルをかぶせて表示
    'プロシージャ分割
    Private Sub lblCaution_Click(eventSender As Object, e As EventArgs) Handles lblCaution.Click
        On Error Resume Next
        ' The tag holds a code: its first three characters go in as a number with the full code to
        ' SetGridRowSearchCode. The tag is then emptied, so a second click does nothing.
        If mdlProc.ThatsNull(lblCaution.Tag) <> "" Then
            Call SetGridRowSearchCode(CShort(Strings.Left(mdlProc.ThatsNull(lblCaution.Tag), 3)), mdlProc.ThatsNull(lblCaution.Tag))
            lblCaution.Tag = ""
        End If
    End Sub

    'プロシージャ分割
    Friend Sub mnuEditLineCut_Click(eventSender As Object, e As EventArgs) Handles mnuEditLineCut.Click
        On Error Resume Next
        ' Cut only records the code in column 1 of the current data row in msClip and enables
        ' Paste; nothing changes until Paste.
        With gridValList
            If .Row >= .Rows.Fixed And .Row <= .Rows.Count - 1 Then
                msClip = mdlProc.ThatsNull(.Item(.Row, 1))
                mnuEditLinePut.Enabled = True
            End If
        End With
    End Sub

    'プロシージャ分割
    Friend Sub mnuEditLinePut_Click(eventSender As Object, e As EventArgs) Handles mnuEditLinePut.Click
        On Error Resume Next
        Dim sVal1 As String
        Dim sVal2 As String
        Dim sKey1 As Decimal
        Dim sKey2 As Decimal
        Dim sSelStr As String
        Dim sValNew As String
        Dim nLen As Integer

        Me.Cursor = Cursors.WaitCursor
        With gridValList
            '挿入
            nLen = Len(mdlProc.ThatsNull(gridSmlValIndex.Item(gridSmlValIndex.Row, 1)))
            sSelStr = Strings.Left(mdlProc.ThatsNull(gridSmlValIndex.Item(gridSmlValIndex.Row, 1)), 6)
            ' With no data row selected, the small index code itself is the lower bound.
            If .Row < .Rows.Fixed Then
                sVal1 = Strings.Left(mdlProc.ThatsNull(gridSmlValIndex.Item(gridSmlValIndex.Row, 1)), nLen)
            Else
                sVal1 = Strings.Left(mdlProc.ThatsNull(.Item(.Row, 1)), nLen)
            End If
            sVal1 = Strings.Right(sVal1, Len(sVal1) - 6)
            sKey1 = CDec(sVal1)
            '次行
            If .Row >= .Rows.Count - 1 Then
                sVal2 = Strings.Left(mdlProc.ThatsNull(gridSmlValIndex.Item(gridSmlValIndex.Row, 2)), nLen)
            Else
                sVal2 = Strings.Left(mdlProc.ThatsNull(.Item(.Row + 1, 1)), nLen)
            End If
            sVal2 = Strings.Right(sVal2, Len(sVal2) - 6)
            sKey2 = CDec(sVal2)
            'コードに変換
            sValNew = sSelStr & Format(Int((sKey1 + sKey2) / 2), New String("0"c, nLen - 6))
            mnOldTable = 0
            ' ValCodeChange renames the code held in msClip to the new code; the grid is then
            ' reloaded. msClip is cleared and Paste disabled, so one cut allows only one paste.
            Call ValCodeChange(msClip, sValNew)
            mdlMain.gbNeedSave = True '変更有りフラグON
            'リフレッシュ
            Call RefreshValList()
            'クリア
            msClip = ""
            mnuEditLinePut.Enabled = False
        End With
        Me.Cursor = Cursors.Default
    End Sub

    '印刷設定
    'プロシージャ分割
    Friend Sub mnuFilePrint_Click(eventSender As Object, e As EventArgs) Handles mnuFilePrint.Click
        On Error Resume Next
        ' Opens the print settings dialog modally and disposes it afterwards.
        Using dlgPrintTemp As New dlgPrintSet
            dlgPrintTemp.ShowDialog()
        End Using
    End Sub

    'ファイル保存
    'プロシージャ分割
    Friend Sub mnuFileSave_Click(eventSender As Object, e As EventArgs) Handles mnuFileSave.Click
        ' Shows the confirmation only when SaveFile cleared the unsaved flag; on failure SaveFile
        ' has already shown the error.
        On Error Resume Next
        'データの保存
        Me.Cursor = Cursors.WaitCursor
        SaveFile()
        Me.Cursor = Cursors.Default
        If mdlMain.gbNeedSave Then Exit Sub
        MsgBox("保存しました", MsgBoxStyle.OkOnly, "確認メッセージ")
    End Sub

    ''' <summary>
    ''' Commits the pending changes and at once begins a new transaction, so edits made after the
    ''' save are collected again until the next commit.
    ''' </summary>
    Private Sub SaveFile()
        On Error GoTo PROC_ERR
        'データの保存
        mdlMain.gclsDbVal.CommitTrans()
        Call mdlMain.gclsDbVal.BeginTrans()
        '保存したので
        mdlMain.gbNeedSave = False
        Exit Sub
        '------------------------------------------------------
        ' エラーの場合
        '-------------------------------------------------------
PROC_ERR:
        MsgBox(Err.Description, MsgBoxStyle.Critical, "エラーメッセージ")
        '保存できなかったので
        mdlMain.gbNeedSave = True
    End Sub

    ''' <summary>
    ''' One filter dialog instance is kept across calls and created only if it is missing.
    ''' </summary>
    Friend Sub mnuEditFind_Click(eventSender As Object, e As EventArgs) Handles mnuEditFind.Click
        On Error Resume Next
        'フィルター
        If dlgFilterTemp Is Nothing Then
            dlgFilterTemp = New dlgFilter
        End If
        dlgFilterTemp.ShowForm()
    End Sub

    Friend Sub mnuEditCalcPrice_Click(eventSender As Object, e As EventArgs) Handles mnuEditCalcPrice.Click
        On Error Resume Next
        ' Opens the price calculation dialog modally and disposes it afterwards.
        Using dlgCalcPriceTemp As New dlgCalcPrice
            dlgCalcPriceTemp.ShowDialog()
        End Using
    End Sub

    'プロシージャ分割
    Friend Sub mnuFileExit_Click(eventSender As Object, e As EventArgs) Handles mnuFileExit.Click
        On Error Resume Next
        ' Closing goes through FormClosing, so the unsaved-changes prompt still applies.
        Me.Close()
    End Sub

    Friend Sub mnuHelpVersion_Click(eventSender As Object, e As EventArgs) Handles mnuHelpVersion.Click
        On Error Resume Next
        dlgVersion.ShowDialog()
        dlgVersion = Nothing
    End Sub


    ''' <summary>
    ''' When the top-level selection changes, the lower index list is reloaded from the selected
    ''' item's ItemData. A cleared selection (-1) is ignored.
    ''' </summary>
    Private Sub cboSuperTopValIndex_SelectedIndexChanged(eventSender As Object, e As EventArgs) Handles cboSuperTopValIndex.SelectedIndexChanged
        On Error Resume Next
        With cboSuperTopValIndex
            If cboSuperTopValIndex.SelectedIndex > -1 Then
                ReadTopIndex(CType(cboSuperTopValIndex.Items(cboSuperTopValIndex.SelectedIndex),
                             classComboBoxItem).ItemData)
            End If
        End With
    End Sub
End Class
