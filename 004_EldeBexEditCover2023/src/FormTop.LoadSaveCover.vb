' Loads one cover layout pattern from the cover database into item controls placed on the paper
' picture box, colors them for the current application mode, saves them back as database rows, and
' sizes the scroll bars to the paper. LoadCover is the entry point: it resets editing state and
' calls LoadCtr to build uCovers from the pattern's rows, and each item is colored through
' SetCtrColor. It then syncs the header combos and the work-mode radio button, and lays out the
' scroll bars via RefreshScrollBase. SaveCover does the reverse: it deletes the pattern's rows and
' inserts one row per item from uCovers(1) upward, with ReadBinaryFromFile supplying image bytes.
' Both choose gclsDbCover or gclsDbCoverUser from dlgStyle.Normal, so loading and saving reach the
' same database.
Imports LpHandleDao
Imports EldeBex.EditCover2023.mdlMain
Imports EldeBex.EditCover2023.mdlProc

Partial Friend Class FormTop
    Inherits System.Windows.Forms.Form

    '選択位置

    ''
    '' コントロールの色設定
    ''
    Friend Sub SetCtrColor(ByVal nCtrNo As Integer)

        ' Colors the paper (nCtrNo = 0, which also recolors every item) or a single item. Each
        ' color is an OLE value taken from dlgOption. Because of On Error Resume Next, a failing
        ' statement is skipped and the next one runs.
        Dim nCtr As Integer
        Dim ItemColor(4) As Integer

        On Error Resume Next


        '色選択
        Select Case geAppMode
            ' Design mode gives each item category its own color from slots 0 to 4 of dlgOption.
            Case genumAppMode.eDesign
                '作成モード
                ItemColor(0) = dlgOption(0)
                ItemColor(1) = dlgOption(1)
                ItemColor(2) = dlgOption(2)
                ItemColor(3) = dlgOption(3)
                ItemColor(4) = dlgOption(4)
            ' Print mode paints everything in slot 0, the paper color, so items blend into the
            ' page.
            Case genumAppMode.ePrint
                '印刷モード
                ItemColor(0) = dlgOption(0)
                ItemColor(1) = ItemColor(0)
                ItemColor(2) = ItemColor(0)
                ItemColor(3) = ItemColor(0)
                ItemColor(4) = ItemColor(0)
        End Select

        Dim iStart As Integer
        If nCtrNo = 0 Then
            '表紙色選択
            picPaper.BackColor = System.Drawing.ColorTranslator.FromOle(ItemColor(0))
            '余白色指定
            Call Me.RefreshPaper()
            ' XOR with white's OLE value (&HFFFFFF) inverts the paper color so the drag frame
            ' stays visible on it. For example, a white paper gives 0, which is black.
            shpDrag.BorderColor = System.Drawing.ColorTranslator.FromOle((ItemColor(0) Xor System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.White)))    '枠線指定
            ' With nCtrNo = 0 the loop below covers index 0 through the last item. Otherwise it
            ' runs once, for nCtrNo only.
            iStart = uCovers.Length - 1
        Else
            iStart = nCtrNo
        End If


        For nCtr = nCtrNo To iStart
            '各項目色クリア
            Select Case ClassifyKind(uCovers(nCtr).Kind)
                ' ClassifyKind maps the raw Kind to a category, so several Kind values can share
                ' one branch.
                Case genumCoverItemKind.eLine

                    '線
                    uCovers(nCtr).BackColor = ItemColor(0)

                Case genumCoverItemKind.eTextDB
                    '見出し(枠あり/なし)
                    Select Case uCovers(nCtr).Flg
                        ' Flg picks among slots 1, 2 and 3. Any Flg other than 1, 0 or 4 leaves
                        ' the item's BackColor as it was.
                        Case 1
                            uCovers(nCtr).BackColor = ItemColor(1)
                        Case 0
                            uCovers(nCtr).BackColor = ItemColor(2)
                        Case 4
                            uCovers(nCtr).BackColor = ItemColor(3)
                    End Select

                Case genumCoverItemKind.eText
                    'コメント
                    uCovers(nCtr).BackColor = ItemColor(4)

                Case genumCoverItemKind.ePicture
                    'イメージ、ロゴマーク
                    uCovers(nCtr).BackColor = ItemColor(0)

                Case Else
                    '日付、名前、パイプ（日付１～５）、ページ等
                    uCovers(nCtr).BackColor = ItemColor(1)

            End Select

            ' Every item also records the paper color, whatever its category.
            uCovers(nCtr).BackColorBaseOle = ItemColor(0)  '場所指定アイコンの色

        Next nCtr

        If Err.Number Then Err.Clear()

    End Sub

    ''
    'プロジェクトデータフォルダの下書きデータを読み込む
    ''
    Friend Sub LoadCover()

        ' Reads the active style's pattern from the database and rebuilds the editor around it.
        ' The order matters: paper size first, then the items, then combos, mode, scroll bars and
        ' property lists.
        Dim nPtn1 As Integer
        Dim nPtn2 As Integer
        Dim nPtn3 As Integer
        Dim nCtr As Integer
        Dim nItem As Integer
        Dim objRadio As System.Windows.Forms.RadioButton
        Dim iMode As Integer

        On Error Resume Next

        Refresh()

        '印刷パターン
        nPtn1 = dlgStyle.Ptn1
        nPtn2 = dlgStyle.Ptn2
        nPtn3 = dlgStyle.Ptn3

        frmTool.lblStyleInfo.Text = dlgStyle.StyleShortName
        frmTool.txtStyleName.Text = dlgStyle.StyleTitle

        ' Runs before LoadCtr, which reads picPaper's client size and copies picPaper's Width and
        ' Height into each item.
        Call CheckPaperSize()

        gbLoadedInputText = False
        Call DragEnd()

        ' The image is detached from the control before it is disposed, so the control never holds
        ' a disposed image.
        Dim oldBackPic As Image = imgBackPic.Image
        imgBackPic.Image = Nothing
        If oldBackPic IsNot Nothing Then oldBackPic.Dispose()
        Call InitUndoEditData()

        '表紙をロード
        Call LoadCtr(0)

        ' Both header types are reset to eNothing. The loop below then selects the combo entry
        ' whose ItemData equals that value, if any exists.
        gclsCover(0) = genumHeadSyoruiType.eNothing
        gclsCover(1) = genumHeadSyoruiType.eNothing

        '種別コンボ
        For nCtr = 0 To 1
            With TryCast(Choose(nCtr + 1, frmMain.cboSyoruiHead0, frmMain.cboSyoruiHead1), System.Windows.Forms.ComboBox)
                If .Items.Count > 0 Then
                    ' Tag holds "NO" only while SelectedIndex is changed here, and is emptied
                    ' again afterwards.
                    .Tag = "NO"
                    For nItem = 0 To .Items.Count - 1
                        If TryCast(.Items.Item(nItem), ClassComboBoxItem).ItemData = gclsCover(nCtr) Then
                            .SelectedIndex = nItem
                            Exit For
                        End If
                    Next nItem
                    .Tag = ""
                End If
            End With
        Next nCtr

        'コンボクリア
        Call frmProp.cboItem.Items.Clear()
        'コンボセット
        Call GetItems(True)

        objRadio = Nothing
        Select Case geAppMode
            Case genumAppMode.eDesign
                objRadio = frmMain.optWorkMode0
                iMode = genumWorkMode.eDesign
            Case genumAppMode.ePrint
                objRadio = frmMain.optWorkMode2
                iMode = genumWorkMode.ePreview
        End Select

        If Not (objRadio Is Nothing) Then

            ' Setting Checked to a value it already has raises no change event. So when the radio
            ' button is already on, ChangeForm is called directly to apply the mode.
            If objRadio.Checked = True Then Call frmMain.ChangeForm(iMode)
            objRadio.Checked = True
        End If

        ' The scroll positions go back to the origin before RefreshScrollBase recomputes the
        ' ranges and moves picPaper to match them.
        scrH.Value = 0
        scrV.Value = 0
        Call RefreshScrollBase()

        Call frmProp.LoadComboList()
        Call frmProp.ClearProp()


        '未保存フラグ解除
        glNeedSave0 = 0
        glNeedSave1 = 0
        glNeedSave2 = 0

        ' -1 marks that no item click position is stored.
        mlSelectCtrClickX = -1
        mlSelectCtrClickY = -1

        Refresh()
        Call frmMain.FormMain_Resize(Nothing, New System.EventArgs())
        frmMain.ChangeMenuTlb()

        If Err.Number Then Err.Clear()

    End Sub

    ''
    'スクロールバーの表示調整
    ''
    Private Sub RefreshScrollBase()

        ' Sizes each scroll bar so its reachable values run from 0 to the part of picPaper that
        ' lies outside the client area, then moves picPaper to the current offsets. A WinForms
        ' scroll bar can reach at most Maximum - LargeChange + 1.
        Dim lDraw As Integer
        Dim nTotalRangeH As Integer, nTotalRangeV As Integer

        On Error Resume Next

        '横スクロール表示
        nTotalRangeH = picPaper.Width - (Me.ClientRectangle.Width - scrV.Width)
        ' Each range is the paper size minus the visible size, where the visible size excludes the
        ' opposite scroll bar. Example: paper width 1000, client width 800 and scrV width 17 give
        ' 1000 - 783 = 217.
        nTotalRangeV = picPaper.Height - (Me.ClientRectangle.Height - scrH.Height)

        '横表示スクロール範囲あり？
        If nTotalRangeH <= 0 Then

            '表示位置を原点
            scrH.Value = 0
            '表示位置を原点
            scrH.Maximum = 0 + scrH.LargeChange - 1

            ' When there is no overflow, Maximum ends as LargeChange - 1 + 1 - LargeChange = 0 and
            ' LargeChange becomes 1. So only value 0 can be reached, and the bar is disabled.
            lDraw = 1
            scrH.Maximum = scrH.Maximum + lDraw - scrH.LargeChange
            scrH.LargeChange = lDraw

            '無効とする
            scrH.Enabled = False
        Else
            '表示用には不要であるが指定倍率での表示領域計算用
            scrH.Maximum = nTotalRangeH + scrH.LargeChange - 1

            'フォームの大きさに合わせてスクロール枚数を算出
            lDraw = Me.ClientRectangle.Width - scrV.Width

            ' Maximum is raised before LargeChange is replaced so that the page size fits within
            ' the range. In the example, Maximum = 217 + LC - 1 + 783 - LC = 999, and with
            ' LargeChange 783 the highest reachable value is 999 - 783 + 1 = 217.
            scrH.Maximum = scrH.Maximum + lDraw - scrH.LargeChange
            scrH.LargeChange = lDraw

            'その前にスクロール中だったここからもどってしまう
            If scrH.Value > nTotalRangeH Then scrH.Value = nTotalRangeH

            '有効とする
            scrH.Enabled = True
        End If

        '小さい矢印クリックScroll単位
        scrH.SmallChange = 10
        'スクロールバーを最前面に指定
        scrH.BringToFront()


        '縦スクロール表示
        '縦表示スクロール範囲あり？
        If nTotalRangeV <= 0 Then

            '表示位置を原点
            scrV.Value = 0
            '表示位置を原点
            scrV.Maximum = 0 + scrV.LargeChange - 1

            ' Same collapse to the single value 0 as the horizontal bar.
            lDraw = 1
            scrV.Maximum = scrV.Maximum + lDraw - scrV.LargeChange
            scrV.LargeChange = lDraw

            '無効とする
            scrV.Enabled = False
        Else

            '表示用には不要であるが指定倍率での表示領域計算用
            scrV.Maximum = nTotalRangeV + scrV.LargeChange - 1

            'フォームの大きさに合わせてスクロール枚数を算出
            lDraw = Me.ClientRectangle.Height - scrH.Height

            ' Same arithmetic as the horizontal bar, using heights and scrH's height.
            scrV.Maximum = scrV.Maximum + lDraw - scrV.LargeChange
            scrV.LargeChange = lDraw

            'その前にスクロール中だったここからもどってしまう
            If scrV.Value > nTotalRangeV Then scrV.Value = nTotalRangeV

            '有効とする
            scrV.Enabled = True
        End If

        '小さい矢印クリックScroll単位
        scrV.SmallChange = 10
        'スクロールバーを最前面に指定
        scrV.BringToFront()

        ' Scrolling is done by moving picPaper to negative offsets. Only its location changes, and
        ' its size is kept.
        picPaper.SetBounds(0 - scrH.Value, 0 - scrV.Value, 0, 0, BoundsSpecified.Location)

        If Err.Number Then Err.Clear()

    End Sub

    ''
    'ファイルからバイナリデータを読み出す
    ''
    Private Function ReadBinaryFromFile(ByVal sFileName As String) As Byte()

        ' Returns the whole file as a byte array. It returns Nothing when the file does not exist
        ' or has zero length, because the result is only assigned inside those checks.
        Dim lFile As Integer
        Dim bBuf() As Byte

        On Error Resume Next

        If System.IO.File.Exists(sFileName) Then

            Using r2 As New System.IO.FileStream(sFileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
                If r2.Length > 0 Then
                    ' The upper bound is Length - 1, so the array holds exactly Length bytes, and
                    ' a single Read call fills it.
                    ReDim bBuf(CInt(r2.Length - 1))
                    Call r2.Read(bBuf, 0, bBuf.Length)
                    Call r2.Close()
                    ReadBinaryFromFile = bBuf
                End If
            End Using

        End If

        If Err.Number Then Err.Clear()

    End Function


    ''
    'プロジェクトデータフォルダの下書きデータに保存
    ''
    Friend Sub SaveCover(ByVal bNormal As Boolean, ByVal nPtn1 As Integer, ByVal nPtn2 As Integer, ByVal nPtn3 As Integer)

        ' Replaces every row of the given pattern with one row per current item. Item 0 is not
        ' written. Unlike the other routines, database errors here reach the caller.
        Dim nCtr As Integer
        Dim sSQL As String
        Dim eKind As genumCoverItemKind
        Dim bFlg As Boolean
        Dim clsDb As ClassHandleDatabase
        Dim nItem As genumCovProp

        On Error Resume Next

        'バックアップ保存
        Call BackupLpCover()

        ' Uses the same database choice as LoadCtr, so a save lands where the pattern was read
        ' from.
        If dlgStyle.Normal = True Then
            clsDb = gclsDbCover
        Else
            clsDb = gclsDbCoverUser
        End If

        ' Turns off resume-next, so from here on a failure stops the routine and passes to the
        ' caller.
        On Error GoTo 0
        clsDb.ClearErr()

        ' Every existing row for the Ptn1/Ptn2/Ptn3 triple is removed first, so saving does not
        ' leave duplicates. Items deleted in the editor disappear from the table as well.
        sSQL = "DELETE * "
        sSQL = sSQL & "FROM 印刷 "
        sSQL = sSQL & "WHERE [Ptn1]=" & nPtn1 & " AND " & "[Ptn2]=" & nPtn2 & " AND " & "[Ptn3]=" & nPtn3 & ";"

        clsDb.Execute(sSQL)

        sSQL = "印刷"
        ' The loop starts at 1 because index 0 is never saved as a row.
        For nCtr = 1 To uCovers.Length - 1

            clsDb.AddNew("印刷")

            eKind = ClassifyKind(uCovers(nCtr).Kind)

            ' Properties 0 to 27 are written. A property whose text form is empty is skipped, so
            ' its column stays at the database default.
            For nItem = 0 To 27 '\dat\print.mdb

                With uCovers(nCtr)
                    If Len(ThatsNull(.Value(nItem))) > 0 Then

                        Select Case nItem
                            ' The four twip coordinates go to fixed columns: X1 to 10, Y1 to 11,
                            ' X2 to 12 and Y2 to 13. LoadCtr reads them back by column position.
                            Case genumCovProp.eX1Twip
                                clsDb.AddData(10, ThatsNullNum(uCovers(nCtr).Value(genumCovProp.eX1Twip)))

                            Case genumCovProp.eX2Twip
                                clsDb.AddData(12, ThatsNullNum(uCovers(nCtr).Value(genumCovProp.eX2Twip)))

                            Case genumCovProp.eY1Twip
                                clsDb.AddData(11, ThatsNullNum(uCovers(nCtr).Value(genumCovProp.eY1Twip)))

                            Case genumCovProp.eY2Twip
                                clsDb.AddData(13, ThatsNullNum(uCovers(nCtr).Value(genumCovProp.eY2Twip)))

                            Case genumCovProp.eKind
                                clsDb.AddData(nItem, .Kind)

                            Case genumCovProp.eData 'LOGO+TEXT

                                Select Case eKind
                                    Case genumCoverItemKind.ePicture
                                        '画像フル名（メモ）からファイル名を得る
                                        If InStr(ThatsNull(.Value(nItem)), IO.Path.DirectorySeparatorChar) > 0 Then
                                            .Value(nItem) = Mid(ThatsNull(.Value(nItem)), InStrRev(ThatsNull(.Value(nItem)), IO.Path.DirectorySeparatorChar) + 1)
                                        End If
                                        clsDb.AddData(nItem, .Value(nItem))

                                        'データ（Binary）として書き込む
                                        bFlg = .OutputBmp
                                        If bFlg Then
                                            Dim sImgFile As String = System.IO.Path.GetFileName(.BmpFile)
                                            ' The image bytes are read from gsDataPath plus the
                                            ' bare file name of BmpFile. A missing file yields
                                            ' Nothing for the Logo column.
                                            clsDb.AddData("Logo", ReadBinaryFromFile(gsDataPath & sImgFile))
                                        End If


                                    Case genumCoverItemKind.eText
                                        clsDb.AddData(nItem, .Value(nItem))
                                    Case Else
                                        'テキスト名
                                        clsDb.AddData(nItem, Strings.Left(ThatsNull(.Value(nItem)), 25))
                                End Select

                            Case genumCovProp.eFont
                                Select Case eKind
                                    Case genumCoverItemKind.eTextDB
                                        clsDb.AddData(nItem, .Value(nItem))
                                    Case genumCoverItemKind.ePicture, genumCoverItemKind.eText
                                        clsDb.AddData(nItem, .Value(nItem))
                                    Case Else
                                        ' Only TextDB, picture and text items keep a font. Every
                                        ' other kind stores DBNull.
                                        clsDb.AddData(nItem, System.DBNull.Value)
                                End Select

                            Case genumCovProp.eProtect
                                clsDb.AddData(nItem, ThatsNullBln(.Value(nItem), False))
                            ' Supplementary data is stored only for text items, so other kinds
                            ' leave these columns unset.
                            Case genumCovProp.eSData1, genumCovProp.eSData2, genumCovProp.eSData3, genumCovProp.eSData4 '補完用データ
                                If eKind = genumCoverItemKind.eText Then
                                    clsDb.AddData(nItem, .Value(nItem))
                                End If
                            ' Writes nothing here, because the Logo column is filled only by the
                            ' picture branch above.
                            Case genumCovProp.eLogo
                            Case Else
                                clsDb.AddData(nItem, ThatsNull(.Value(nItem)))
                        End Select

                    End If
                End With

            Next nItem

            '表紙を固有設定に保存
            With uCovers(nCtr)
                ' A centered line (Align 1) is stored as Y1 + Y2 with Y2 negated. Example: Y1 1000
                ' and Y2 200 are saved as 1200 and -200, and LoadCtr turns the negative Y2 back
                ' into 1000 and 200. Column 15 is set to 0 for every line.
                If .IsLine = genumCoverItemLineFlg.eLine Then
                    'ラインは幅基準でなく、位置基準
                    If .Align = 1 Then
                        'とりあえず中央線のみ
                        clsDb.AddData(11, .Y1Twip + .Y2Twip)
                        clsDb.AddData(13, .Y2Twip * -1)
                    End If
                    clsDb.AddData(15, 0)    'line 幅
                End If

            End With

            ' Column 0 is overwritten with nPtn1, so the row belongs to the pattern being saved
            ' whatever its ePtn1 property held.
            clsDb.AddData(0, nPtn1)

            If ClassifyKind(uCovers(nCtr).Kind) = genumCoverItemKind.eGridT Then
            End If

            ' Commits the row. Failures are recorded inside clsDb and checked once after the loop.
            clsDb.AddUpdate()   '印刷

        Next nCtr
        ' clsDb records a failed insert instead of raising it, so it is raised here for the caller.
        If clsDb.GetLastErrNumber <> 0 Then Err.Raise(clsDb.GetLastErrNumber, , clsDb.GetLastErrDescription)

        If Err.Number Then Err.Clear()

    End Sub

    ''
    '表紙をロードする
    ''
    Private Sub LoadCtr(ByRef nTempData As Integer)
        ''
        ' nTempData=0  ...右のナンバーダイアログよりオープンされたパターン
        ' nTempData<>0 ... 指定されたパターン（下書きのみの場合：下書き作成用）
        ''

        Dim nPtn1 As Integer
        ' Rebuilds uCovers from index 1 upward, one control per accepted row. With nTempData 0 it
        ' reads the dialog's pattern. Otherwise it reads Ptn1 = -1, the dialog's Ptn2, and
        ' nTempData as Ptn3.
        Dim nPtn2 As Integer
        Dim nPtn3 As Integer
        Dim nCtr As Integer
        Dim sSQL As String
        Dim rsCover As DataTable
        Dim iUnload As Integer
        Dim iKind As Integer
        Dim eKind As genumCoverItemKind
        Dim lHeight As Integer
        Dim lWidth As Integer
        Dim lMaxKind As Integer
        Dim nItem As genumCovProp
        Dim sFieldName As String
        Dim rs As DataRow
        Dim iAlign As Integer
        Dim nBottom As Integer
        Dim iShowTextMode As Integer
        Dim lngTempHeight As Integer
        Dim lngTempWidth As Integer
        Dim clsDb As ClassHandleDatabase
        Dim nTemp(3) As Integer

        On Error Resume Next

        If dlgStyle.Normal = True Then
            clsDb = gclsDbCover
        Else
            clsDb = gclsDbCoverUser
        End If

        '印刷パターン
        If nTempData = 0 Then
            nPtn1 = dlgStyle.Ptn1
            nPtn2 = dlgStyle.Ptn2
            nPtn3 = dlgStyle.Ptn3
        Else
            ' -1 selects a pattern stored apart from the numbered ones. Its items get the dialog's
            ' Ptn1 assigned later.
            nPtn1 = -1
            nPtn2 = dlgStyle.Ptn2
            nPtn3 = nTempData
        End If

        'ロードされている場合は取り除く
        Call UnloadUCovers(0)
        Call UnloadUTextboxs(0)
        Call ClearUndoData()

        lWidth = picPaper.ClientRectangle.Width
        lHeight = picPaper.ClientRectangle.Height

        '記録か可変か
        iShowTextMode = dlgOption.ShowTextMode

        '作成中の番号
        iKind = 1
        '基本情報(ID=0)の含まれる次の番号
        nCtr = 1

        '一時ファイル削除
        DeleteCoverTempFile()

        sSQL = "SELECT * FROM 印刷 "
        ' S_DATA5 <> '2' is not true for NULL, so ISNULL is needed to keep rows whose S_DATA5 is
        ' empty.
        sSQL = sSQL & "WHERE [Ptn1]=" & nPtn1 & " AND [Ptn2]=" & nPtn2 & " AND [Ptn3]=" & nPtn3 & " AND ([S_DATA5]<>'2' OR ISNULL([S_DATA5])) "
        sSQL = sSQL & "ORDER BY [種別];"

        ' Rows come back ordered by type, which sets the order in which items are created and then
        ' brought to front.
        rsCover = clsDb.DataTable(sSQL)

            ' iKind grows only for accepted rows, so uCovers stays contiguous from 1. Rows whose
            ' column 5 is 1000 or more are skipped.
            For Each rs In rsCover.Rows
                If ThatsNullNum(rs(5)) < 1000 Then
                    Call MakeUCoverInstance(iKind)

                    With uCovers(iKind)
                        '印刷レイアウトより設定
                        For nItem = 0 To rsCover.Columns.Count - 1

                            ' The column index doubles as the property index, so the table's
                            ' column order has to match the order of genumCovProp. SaveCover
                            ' relies on this too.
                            sFieldName = rsCover.Columns(CInt(nItem)).Caption.ToUpper
                            Select Case sFieldName
                                Case "LOGO"
                                    If ThatsNullInt(rs("種別")) = genumCoverItemKind.ePicture Then
                                        ' Only picture rows turn their Logo bytes into a file.
                                        ' Other kinds get an empty file name.
                                        .BmpFile = SaveBinaryToFile(rs)
                                    Else
                                        .BmpFile = ""
                                    End If
                                Case "X1", "Y1", "X2", "Y2"
                                    .Value(nItem) = ThatsNullNum(rs(CInt(nItem)))

                                Case "PROTECT"
                                    ' PROTECT is stored as a number and becomes True only when it
                                    ' equals 1.
                                    .Value(nItem) = ThatsNullNum(rs(CInt(nItem))) = 1

                                Case Else
                                    .Value(nItem) = ThatsNull(rs(CInt(nItem)))
                            End Select

                        Next nItem

                        eKind = ClassifyKind(.Kind)

                        Select Case eKind
                            Case genumCoverItemKind.eLine
                                ' A negative Y2 marks a centered line. This reverses SaveCover's
                                ' encoding: 1200 and -200 become Y1 1000, Y2 200 and Align 1.
                                If .Y2Twip < 0 Then
                                    .Y2Twip = .Y2Twip * -1
                                    .Y1Twip = .Y1Twip - .Y2Twip
                                    .Align = 1
                                End If

                            Case genumCoverItemKind.eTextDB
                                '会社故の補正
                                Call LoadCoverNormalData(uCovers(iKind))
                                ' An empty font name falls back to msDefaultFont.
                                If Len(ThatsNull(.FontName)) = 0 Then .FontName = msDefaultFont

                                .Value(genumCovProp.eItemTitle) = gclsCover.Title(CInt(.Kind), .Flg)
                                .Value(genumCovProp.eShowTextMode) = iShowTextMode
                            Case genumCoverItemKind.eGridT
                            Case genumCoverItemKind.eLogo
                                .X1mm = ThatsNullNum(dlgOption.GetOption(genumPrintOption.eMarginLeft))
                                .TableColText = dlgOption.TableColText
                                .TableColWidth = dlgOption.TableColWidth
                                ' The width is the page width minus the left offset and the right
                                ' margin, and a negative result is clamped to 0.
                                lngTempWidth = gtPrintStyle.nPageWidthRealMm - .X1mm - ThatsNullNum(dlgOption.GetOption(genumPrintOption.eMarginRight))
                                If lngTempWidth < 0 Then
                                    lngTempWidth = 0
                                End If
                                .X2mm = lngTempWidth
                                nBottom = gtPrintStyle.nPageHeightRealMm - .Y1mm - ThatsNullNum(dlgOption.GetOption(genumPrintOption.eMarginBottom))
                                ' Int rounds the height down to a whole multiple of
                                ' GetScalePixelsToMm(40). If that step were 5, a height of 123
                                ' would become 120. The clamp afterwards catches negative heights,
                                ' which Int rounds further downward.
                                nBottom = Int(nBottom / GetScalePixelsToMm(40)) * GetScalePixelsToMm(40)
                                If nBottom < 0 Then
                                    nBottom = 0
                                End If
                                .Y2mm = nBottom
                                Call .SetBounds(.X1ShowPos, .Y1ShowPos, 0, 0, BoundsSpecified.Location)

                            Case genumCoverItemKind.eVB_99
                                .Syubetu99Text = .Data
                            Case Else

                        End Select

                        If .Kind <> genumCoverItemKind.eGridT Then
                            .MousePointer = Cursors.SizeAll

                            ' The coordinates are copied into an Integer array, then written back
                            ' after CheckPosTwips has been able to adjust them by reference.
                            nTemp(0) = CInt(.X1Twip)
                            nTemp(1) = CInt(.Y1Twip)
                            nTemp(2) = CInt(.X2Twip)
                            nTemp(3) = CInt(.Y2Twip)
                            CheckPosTwips(nTemp(0), nTemp(1), nTemp(2), nTemp(3))
                            .X1Twip = nTemp(0)
                            .Y1Twip = nTemp(1)
                            .X2Twip = nTemp(2)
                            .Y2Twip = nTemp(3)
                            If .IsLine = genumCoverItemLineFlg.eNone Then
                                Call .SetBounds(.X1ShowPos, .Y1ShowPos, 0, 0, BoundsSpecified.Location)
                            Else
                                Call .SetBounds(.X1ShowPos, .Y1ShowPos, 0, 0, BoundsSpecified.Location)
                            End If
                        Else
                            .MousePointer = Cursors.Default
                        End If


                        .PaperWidth = picPaper.Width
                        .PaperHeight = picPaper.Height

                        If IsDBNull(.ItemZOrder) Then
                            ' A missing z-order defaults to Kind * 10 + Flg. For example, Kind 3
                            ' with Flg 1 gives 31.
                            .ItemZOrder = .Kind * 10 + .Flg
                        End If

                        'ユーザーが編集した情報に変換する。
                        .DefaultFont = ThatsNull(dlgOption.GetOption(genumPrintOption.eFontName))

                        .ZoomPer = 1
                        If nTempData > 0 Then
                            ' Items read from a Ptn1 = -1 template are reassigned to the dialog's
                            ' Ptn1.
                            .Value(genumCovProp.ePtn1) = dlgStyle.Ptn1
                        End If
                        .ID = GetCtrMaxID()
                        Call SetCtrBorder(iKind)
                        ' Passing a nonzero index colors only this item and leaves the paper
                        ' untouched.
                        Call SetCtrColor(iKind)

                        'コントロールの表示
                        .Parent = picPaper   '貼り付け先を指定
                        ' The control is parented to picPaper before it is shown, so its location
                        ' is relative to the paper.
                        .Visible = True  'コントロール表示

                        Call .BringToFront()

                        iKind = iKind + 1
                    End With
                End If
            Next rs
            ' The table is disposed after the loop, and both temp-file cleanups surround the load.
            If rsCover IsNot Nothing Then rsCover.Dispose()

        '一時ファイル削除
        DeleteCoverTempFile()

        '表示カウンタ更新
        ShowZOrderItems()

        If Err.Number Then Err.Clear()

    End Sub

#Region "新ユーザーコントロール対応"
    ''
    'FrmPropのプロバティ設定ボタン処理
    ''
    Private Sub mFrmProp_AfterEditStart() Handles mFormProp.AfterEditStart
        ' An undo snapshot is taken when property editing begins, so the prior values can be
        ' restored.
        Call SetUndoData(genumUndoFlag.eUndoProp)
    End Sub

#End Region

End Class
