' Handles copying and pasting cover items through the hidden gridCopyItem grid, as well as z-order
' sorting, undo-grid setup, paper scrolling, creation and unloading of the control arrays, and
' moving the right-click menu items into the main edit menu. EditItemCopy writes one grid row per
' copyable selected item: an undo ID, a control ID, and 28 property values from column 3 on.
' EditItemPaste reads those rows back from last to first, creates a new UserCover for each through
' AddUCover, shifts its position, records an undo entry, and then rebuilds mtSelectCtrNo from the
' pasted tags. mbUndoing stays True for the whole paste and is cleared only around each
' SetUndoData call. Most methods run under On Error Resume Next and clear Err before returning, so
' a failing step is passed over rather than ending the method.
Imports System.IO

Partial Friend Class FormTop
    Inherits System.Windows.Forms.Form

    '
    'FlexGrid上で表し得る全データ数をFILLで確認
    '(0:未ロード、-1:未使用)
    '
    '0:種別　　　(-1)
    '
    Friend Sub CheckUsedData(ByRef lUsedData(,) As Integer)
        On Error Resume Next
        Dim i As Integer
        If uCovers.Length > 0 Then
            ReDim lUsedData(uCovers.Length - 1, 2)
            For i = 0 To uCovers.Length - 1
                '
                'FlxGrをロードしている場合は
                '0を代入する必要がある
                '
                lUsedData(i, 0) = uCovers(i).Kind
                lUsedData(i, 1) = uCovers(i).Flg
                lUsedData(i, 2) = ThatsNullInt(mnCurrentUCover = i)
            Next
        Else
            '
            'データが存在しない時
            '空データ
            '
            ReDim lUsedData(0, 2)
            ' i still holds 0 here because the loop above did not run, so these three assignments
            ' fill the one placeholder row.
            lUsedData(i, 0) = -1
            lUsedData(i, 1) = -1
            lUsedData(i, 2) = -2
        End If
        If Err.Number Then Err.Clear()
    End Sub

    ''' <summary>
    ''' Reports whether the font sFontName leaves visible ink for each non-whitespace character of
    ''' sWord. Each character is drawn in black at size 3 onto a white 100x100 bitmap, and the area
    ''' given by GetTextWidth and GetTextHeight is scanned for a non-white pixel. nRetCode counts
    ''' the characters that passed, and the result is True only when it equals Len(sWord); an empty
    ''' sWord gives True because both are 0.
    ''' </summary>
    Private Function CheckEnabledFont(ByVal sFontName As String, ByVal sWord As String) As Boolean
        On Error Resume Next
        Dim datFont As New System.Drawing.Font(sFontName, 3)
        Dim bmpA As New Bitmap(100, 100)
        Dim g As Graphics = Graphics.FromImage(bmpA)
        Dim i As Integer
        Dim j As Integer
        Dim datWidth As Integer
        Dim datHeight As Integer
        Dim nRetCode As Integer
        Dim bFind As Boolean
        Dim sDat As String
        nRetCode = 0
        ' Example: for sWord "a b" the space counts at once, so the result is True only if both
        ' letters leave ink and nRetCode reaches 3, the length of the word.
        For i = 1 To Len(sWord)
            sDat = Mid(sWord, i, 1)
            ' Spaces and line breaks draw nothing in any font, so they count as found.
            If Char.IsWhiteSpace(sDat, 0) Then nRetCode += 1 : Continue For
            g.Clear(Color.White)
            g.DrawString(sDat, datFont, Brushes.Black(), 0, 0)
            datWidth = GetTextWidth(sDat, datFont)
            datHeight = GetTextHeight(sDat, datFont)
            bFind = False
            ' Columns 0..datWidth and rows 0..datHeight are scanned inclusively; the first
            ' non-white pixel ends both loops, so each character adds at most 1 to nRetCode.
            For j = 0 To datWidth
                For k As Integer = 0 To datHeight
                    If bmpA.GetPixel(j, k).ToArgb() <> Color.White.ToArgb() Then
                        nRetCode += 1
                        bFind = True
                        Exit For
                    End If
                Next
                If bFind = True Then Exit For
            Next
        Next
        g.Dispose()
        bmpA.Dispose()
        datFont.Dispose()
        '
        '見つかったドット数と
        '検索文字数が
        '一致していなければ使用できない
        '
        CheckEnabledFont = Len(sWord) = nRetCode
        If Err.Number Then Err.Clear()
    End Function

    'コピー選択
    Friend Sub EditItemCopy()
        On Error Resume Next     'エラーが発生しても抹殺する
        Dim i As Integer
        Dim uCover As UserCover = Nothing
        Dim nRow As Integer
        Dim j As Integer
        Dim nUnCount As Integer
        ' Copying is refused while mbUndoing is True, which EditItemPaste holds for its whole run.
        If mbUndoing = True Then Exit Sub
        '上書きするため、毎回グリッド初期化
        With Me.gridCopyItem
            .Clear()
            ' mtSelectCtrNo is used from index 1, so Length - 1 is the number of selected items;
            ' one row is reserved per item and each skipped item removes one again.
            .Rows.Count = .Rows.Fixed + mtSelectCtrNo.Length - 1 + 1 - 1 '空データ
            For i = 1 To mtSelectCtrNo.Length - 1
                '1始まり
                If mtSelectCtrNo(i).IsUCovers = True Then
                    uCover = uCovers(mtSelectCtrNo(i).Index)
                Else
                    'NOP
                End If
                ' Protected items and eGridT items are not copied; they are counted in nUnCount
                ' instead.
                If uCover.Protect = False AndAlso uCover.Kind <> genumCoverItemKind.eGridT Then
                    ' Each copied row gets a new CtrID by decrementing mlUndoDelCtrMaxID, so the
                    ' IDs keep falling across copies, while every row of this copy shares the
                    ' current mlUndoMaxID as UndoID.
                    mlUndoDelCtrMaxID -= 1
                    .SetData(nRow, "UndoID", mlUndoMaxID)
                    .SetData(nRow, "CtrID", mlUndoDelCtrMaxID)
                    ' Property indices 0..27 go to grid columns 3..30, within the 31 columns set
                    ' by InitUndoEditData; the frame and back colours pass through ThatsNull and
                    ' all other properties through ThatsNullNum.
                    For j = 0 To 27
                        Select Case j
                            Case genumCovProp.eFrameColor, genumCovProp.eBackColor
                                .SetData(nRow, j + 3, ThatsNull(uCover.Value(j)))
                            Case Else
                                .SetData(nRow, j + 3, ThatsNullNum(uCover.Value(j)))
                        End Select
                    Next
                    ' For pictures the image is loaded into imgBuf and stored as the cell image of
                    ' column 3, with the BmpFile path as that cell's user data; EditItemPaste
                    ' reads both back and then clears them.
                    If uCover.Kind = genumCoverItemKind.ePicture Then
                        '
                        '実体ファイルは作る
                        '
                        uCover.GetImage(Me.imgBuf)
                        '
                        '予備のデータのみ作る
                        '
                        SetGridUserData(gridCopyItem, nRow, 3, uCover.BmpFile)
                        .SetCellImage(nRow, 3, Me.imgBuf.Image)
                    End If
                    ' nRow advances only for copied items, so rows are written from 0 with no
                    ' gaps.
                    nRow += 1
                Else
                    nUnCount += 1
                    .Rows.Count -= 1  '空データ
                End If
            Next
        End With
        ' Example: with three selected items of which one is protected, nUnCount is 1, so the
        ' partial-copy message is shown; with all three skipped, only the cannot-copy message
        ' appears.
        If nUnCount = mtSelectCtrNo.Length - 1 Then
            MsgBox("この項目はコピーできません。")
        ElseIf nUnCount > 0 Then
            MsgBox("選択項目にコピーできない項目があります。" & vbCrLf &
                   "それ以外の項目のコピーを作成します。")
        End If
        If Err.Number Then Err.Clear()
    End Sub

    '貼り付け
    Friend Sub EditItemPaste(Optional ByVal lX As Integer = 0, Optional ByVal lY As Integer = 0)

        On Error Resume Next     'エラーが発生しても抹殺する
        Dim lCurrentCtrNo As Integer
        Dim nAddX As Integer
        Dim uCover As UserCover
        Dim i As Integer     '1始まり
        Dim lFormCtrNo As Integer
        Dim lEdgeMin(1) As Integer
        Dim lRePaste() As Integer
        Dim j As Integer    '1始まり
        Dim nEdgeMaxSpaceMM As Integer
        ' This 3 mm value from GetScaleMmToTwips is both the default paste offset and the gap kept
        ' beside the leftmost and topmost copied items.
        nEdgeMaxSpaceMM = GetScaleMmToTwips(3)
        '
        '移動中だとスクロールバーとか
        '移動する関係で良くないので止める
        '
        Call DragEnd()
        ' mbUndoing stays True until the end of the paste, which also makes EditItemCopy return at
        ' once if called meanwhile.
        mbUndoing = True
        ReDim lRePaste(0)
        With Me.gridCopyItem
            ' Nothing is pasted when the copy grid holds no rows beyond its fixed ones.
            If .Rows.Count > .Rows.Fixed Then
                System.Windows.Forms.Cursor.Current = Cursors.WaitCursor   'カーソルをビジー状態にする

                ' With no position given (0,0), every item is simply shifted by the 3 mm margin in
                ' both directions.
                If lX = 0 AndAlso lY = 0 Then
                    lX = nEdgeMaxSpaceMM
                    lY = nEdgeMaxSpaceMM
                Else
                    ' lEdgeMin starts at the page size and falls to the smallest column 10 and
                    ' column 11 values plus the margin. For example, items at X 1000 and 1500 with
                    ' margin m and a paste X of 4000 give lEdgeMin(0) = 1000 + m and an offset of
                    ' 3000 - m.
                    lEdgeMin(0) = GetScaleMmToTwips(gtPrintStyle.nPageWidthRealMm)
                    lEdgeMin(1) = GetScaleMmToTwips(gtPrintStyle.nPageHeightRealMm)
                    For i = .Rows.Fixed To .Rows.Count - 1
                        '
                        'コントロールが縁を超えないよう小さい方を取得
                        '
                        If lEdgeMin(0) > ThatsNullInt(.GetData(i, 10)) + nEdgeMaxSpaceMM Then
                            lEdgeMin(0) = ThatsNullInt(.GetData(i, 10)) + nEdgeMaxSpaceMM
                        End If
                        If lEdgeMin(1) > ThatsNullInt(.GetData(i, 11)) + nEdgeMaxSpaceMM Then
                            lEdgeMin(1) = ThatsNullInt(.GetData(i, 11)) + nEdgeMaxSpaceMM
                        End If
                    Next
                    '
                    'コピー元をロード中か判断
                    '
                    If lEdgeMin(0) = GetScaleMmToTwips(gtPrintStyle.nPageWidthRealMm) AndAlso
                        lEdgeMin(1) = GetScaleMmToTwips(gtPrintStyle.nPageHeightRealMm) Then
                        '
                        '初回の値があったのでそのまま値を引き継ぐ
                        '
                        lX = GetScaleMmToTwips(3)
                        lY = GetScaleMmToTwips(3)
                    Else
                        '
                        'コントロールが縁にくっついてなかった場合、
                        '縁のすぐ隣に貼り付ける
                        '
                        lX -= lEdgeMin(0)
                        lY -= lEdgeMin(1)
                    End If
                End If
                For i = .Rows.Count - 1 To .Rows.Fixed Step -1  '一行ずつ取得
                    lFormCtrNo = ThatsNullInt(.GetData(i, "CtrID"))
                    ' Column 8 is passed to ClassifyKind and AddUCover, and column 7 is the extra
                    ' flag; for the eLine kind a flag of 2 picks the text tool, and any other
                    ' value picks the rectangle tool.
                    lCurrentCtrNo = ThatsNullInt(.GetData(i, 8))
                    nAddX = ThatsNullInt(.GetData(i, 7))
                    meToolButton = genumToolButton.ePointer
                    Select Case ClassifyKind(lCurrentCtrNo)
                        Case genumCoverItemKind.eLine
                            If nAddX = 2 Then
                                meToolButton = genumToolButton.eText
                            Else
                                meToolButton = genumToolButton.eRect
                            End If
                        Case genumCoverItemKind.eTextDB
                            meToolButton = genumToolButton.eTextDB
                        ' eGridT and unlisted kinds leave meToolButton at ePointer; the If below
                        ' handles the row only when meToolButton converts to True, that is, when
                        ' it is non-zero.
                        Case genumCoverItemKind.eGridT
                            'NOP
                        Case genumCoverItemKind.ePicture
                            meToolButton = genumToolButton.ePicture
                        Case genumCoverItemKind.eText
                            meToolButton = genumToolButton.eText
                    End Select
                    If meToolButton Then
                        '
                        'XとYとFlgを指定している
                        ' -> というか、この関数しかオーバーロードされていない
                        '
                        AddUCover(ThatsNullInt(.GetData(i, 10)) +
                                    3 + lX,
                                  ThatsNullInt(.GetData(i, 11)) +
                                    3 + lY,
                                  lCurrentCtrNo,
                                  nAddX)
                        '論理座標が欲しい
                        uCover = uCovers(uCovers.Length - 1)
                        '
                        'すべてのコントロールにパクったデータを
                        '代入する
                        '
                        For j = 0 To 27
                            Select Case j
                                Case genumCovProp.eX1Twip
                                    uCover.Value(j) = CDbl(.GetData(i, j + 3)) + lX
                                Case genumCovProp.eY1Twip
                                    uCover.Value(j) = CDbl(.GetData(i, j + 3)) + lY
                                Case Else
                                    uCover.Value(j) = .GetData(i, j + 3)
                            End Select
                        Next
                        If uCover.IsLine() = genumCoverItemLineFlg.eNone Then
                            ' Only X and Y are in BoundsSpecified, so the zero width and height
                            ' are ignored and only the location changes.
                            uCover.SetBounds(uCover.X1ShowPos, uCover.Y1ShowPos, 0, 0, BoundsSpecified.X Or BoundsSpecified.Y)
                        Else
                            uCover.SetBounds(uCover.X1ShowPos, uCover.Y1ShowPos, 0, 0, BoundsSpecified.X Or BoundsSpecified.Y)
                        End If
                        If uCover.Kind = genumCoverItemKind.ePicture Then
                            ' The picture and file name saved by EditItemCopy move into the new
                            ' item, and the grid cell's image and user data are cleared.
                            Me.imgBuf.Image = .GetCellImage(i, 3)
                            uCover.SetImage(Me.imgBuf, ThatsNull(.GetCellRange(i, 3).UserData))
                            SetGridUserData(gridCopyItem, i, 3, "")
                            .SetCellImage(i, 3, Nothing)
                        End If
                        ' Row i gives ItemZOrder -1 - i, so row 0 gets -1 and row 2 gets -3; every
                        ' pasted item starts with a negative value.
                        uCover.ItemZOrder = -1 - i
                        ' Only kinds other than text, line, picture and DB text are passed to
                        ' LoadCoverNormalData.
                        Select Case uCover.Kind
                            Case genumCoverItemKind.eText, genumCoverItemKind.eLine, genumCoverItemKind.ePicture,
                                genumCoverItemKind.eTextDB
                                'NOP
                            Case Else
                                Call LoadCoverNormalData(uCover)
                        End Select
                        meToolButton = genumToolButton.ePointer
                        ' mbUndoing is False only around SetUndoData, which at that point sees
                        ' mtSelectCtrNo holding just the new control in slot 1, so each pasted
                        ' item is passed on its own as eUndoAddCtr.
                        mbUndoing = False
                        '
                        ReDim mtSelectCtrNo(1)
                        mtSelectCtrNo(1).Index = ThatsNullInt(uCover.Tag)   'グリッドのコントロール番号 = 0始まり
                        mtSelectCtrNo(1).IsUCovers = True
                        mtSelectCtrNo(1).IsCurrent = True
                        Call SetUndoData(genumUndoFlag.eUndoAddCtr)
                        mbUndoing = True
                        '選択していたコントロール
                        ReDim Preserve lRePaste(UBound(lRePaste) + 1)
                        lRePaste(UBound(lRePaste)) = ThatsNullInt(uCover.Tag)
                        uCover = Nothing
                    End If
                Next
                ' All rows are removed after pasting, so a second paste does nothing until
                ' EditItemCopy fills the grid again.
                .Rows.Count = .Rows.Fixed  '空データ
                System.Windows.Forms.Cursor.Current = Cursors.Default
                ' The selection is rebuilt from index 1 of lRePaste. mnCurrentUCover becomes the
                ' first entry, which came from the last grid row because rows were read in
                ' reverse, and RefreshCurrentCtr then reselects it.
                If UBound(lRePaste) > 0 Then
                    '
                    'UCoverレベルの更新
                    '
                    ReDim mtSelectCtrNo(UBound(lRePaste))
                    For j = 1 To UBound(lRePaste)
                        mtSelectCtrNo(j).Index = lRePaste(j)
                        mtSelectCtrNo(j).IsUCovers = True
                        If j > 1 Then
                            mtSelectCtrNo(j).IsCurrent = True
                        Else
                            '貼り付けは最初の一個だけを選択状態にする
                            mtSelectCtrNo(j).IsCurrent = True
                            mnCurrentUCover = lRePaste(j)
                        End If
                    Next
                    RefreshCurrentCtr()
                End If
            End If  '空データを除く
        End With
        mbUndoing = False
        If Err.Number Then Err.Clear()
    End Sub

    ''' <summary>
    ''' Enables the main form's Undo menu item exactly when gridUndo holds rows beyond its fixed
    ''' ones.
    ''' </summary>
    Private Sub SetEnabledMenuUndo()
        On Error Resume Next     'エラーが発生しても抹殺する
        '
        'データがあれば、
        '戻す実行を可能にする
        '
        frmMain.mnuEditUndo.Enabled = (Me.gridUndo.Rows.Count > Me.gridUndo.Rows.Fixed)
        If Err.Number Then Err.Clear()
    End Sub

    '各編集対象の初期化
    Private Sub InitUndoEditData()
        On Error Resume Next     'エラーが発生しても抹殺する
        '
        '各列名の再設定
        '(1からスタートしてしまう場合があるため)
        '
        With Me.gridUndo
            ' gridUndo and gridCopyItem get the same layout: no rows, and 31 columns whose first
            ' three are named UndoID, Method and CtrID. EditItemCopy and EditItemPaste rely on
            ' these names and on columns 3 to 30.
            .Rows.Count = 0
            .Cols.Count = 31
            .Cols(0).Name = "UndoID"
            .Cols(1).Name = "Method"
            .Cols(2).Name = "CtrID"
        End With
        ' The rows were just cleared, so this call leaves the Undo menu disabled.
        Call SetEnabledMenuUndo()
        '
        '元に戻すデータを挿入するグリッド
        '各列名の再設定
        '(1からスタートしてしまう場合があるため)
        '
        With Me.gridCopyItem
            .Rows.Count = 0
            .Cols.Count = 31
            .Cols(0).Name = "UndoID"
            .Cols(1).Name = "Method"
            .Cols(2).Name = "CtrID"
        End With
        If Err.Number Then Err.Clear()
    End Sub

    'ZOrder順に表示
    Private Sub ShowZOrderItems()
        On Error Resume Next     'エラーが発生しても抹殺する
        Dim i As Integer
        Dim j As Integer
        Dim nMaxCount As Integer
        Dim nMin As Integer
        Dim k As Integer
        Dim nData(,) As Integer
        ' Index 0 of uCovers is left out of the sort; with at most one entry there is nothing to
        ' order.
        If uCovers.Length - 1 - 1 < 0 Then
            '
            '操作対象が無いのに
            'FOR文を通ることを防ぐ
            '
        Else
            ' Row i - 1 of nData holds uCovers index i and its sort key; protected items get -1000
            ' so that they sort ahead of items with higher ItemZOrder values.
            ReDim nData(uCovers.Length - 1 - 1, 1)  '1始まり
            For i = 1 To uCovers.Length - 1
                '
                'データの初期化
                '
                nData(i - 1, 0) = i
                If uCovers(i).Protect = True Then
                    nData(i - 1, 1) = -1000
                Else
                    nData(i - 1, 1) = uCovers(i).ItemZOrder
                End If
            Next
            '
            'データのソート処理
            '表紙編集のグリッドで行った処理と同様
            '
            nMaxCount = UBound(nData)
            ' Selection sort on column 1 in ascending order, swapping the index and the key
            ' together so the pairs stay matched.
            For i = 0 To nMaxCount - 1
                nMin = i
                For j = i + 1 To nMaxCount
                    If nData(nMin, 1) > nData(j, 1) Then
                        nMin = j
                    End If
                Next
                If nMin <> i Then
                    '
                    ' 入れ換え(その１) 
                    '
                    k = nData(i, 0)
                    nData(i, 0) = nData(nMin, 0)
                    nData(nMin, 0) = k
                    '
                    ' 入れ換え(その２) 
                    '
                    k = nData(i, 1)
                    nData(i, 1) = nData(nMin, 1)
                    nData(nMin, 1) = k
                End If
            Next i
            '最前面に表示されるよう、最後にDrawするものは高いzOrderを持つので
            'for i をDESC
            '
            For i = UBound(nData) To 0 Step -1
                With uCovers(nData(i, 0))
                    If .Kind <> genumCoverItemKind.eGridT Then
                        .ItemZOrder = i
                        .BringToFront()
                    Else
                        'NOP
                    End If
                End With
            Next i
        End If
        If Err.Number Then Err.Clear()
    End Sub

    'ZOrderの最大値を取得する
    Private Function GetZOrderMax() As Integer
        On Error Resume Next     'エラーが発生しても抹殺する
        Dim i As Integer
        ' nMax starts at 0 and index 0 is skipped, so the result is never below 0, even when every
        ' ItemZOrder is negative, as after a paste.
        Dim nMax As Integer
        For i = 1 To uCovers.Length - 1
            If nMax < uCovers(i).ItemZOrder Then
                nMax = uCovers(i).ItemZOrder
            End If
        Next
        GetZOrderMax = nMax
        If Err.Number Then Err.Clear()
    End Function

    ''' <summary>
    ''' 現在選択しているコントロールを設定し直す
    ''' (解除してもう一度設定する)
    ''' </summary>
    Friend Sub RefreshCurrentCtr()
        On Error Resume Next     'エラーが発生しても抹殺する
        ' Index 0 and negative values select nothing; otherwise the item's own MouseDown and
        ' MouseUp handlers run with a left click at 0,0.
        If mnCurrentUCover > 0 Then
            Call uCover_MouseDown(Me.uCovers(mnCurrentUCover), New System.Windows.Forms.MouseEventArgs(System.Windows.Forms.MouseButtons.Left, 0, 0, 0, 0))
            Call uCover_MouseUp(Me.uCovers(mnCurrentUCover), New System.Windows.Forms.MouseEventArgs(System.Windows.Forms.MouseButtons.Left, 0, 0, 0, 0))
        End If
        If Err.Number Then Err.Clear()
    End Sub

    Private Sub scrV_Scroll(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.ScrollEventArgs) Handles scrV.Scroll
    End Sub

    Private Sub scrV_ValueChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles scrV.ValueChanged
        On Error Resume Next     'エラーが発生しても抹殺する
        ' The paper moves opposite to the scroll value, so a value of 200 places its top at -200
        ' within its container.
        picPaper.Top = -scrV.Value
        If Err.Number Then Err.Clear()
    End Sub

    Private Sub scrH_Scroll(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.ScrollEventArgs) Handles scrH.Scroll
    End Sub

    Private Sub scrH_ValueChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles scrH.ValueChanged
        On Error Resume Next     'エラーが発生しても抹殺する
        ' Same for the horizontal bar: a value of 150 puts the paper's left edge at -150.
        picPaper.Left = -scrH.Value
        If Err.Number Then Err.Clear()
    End Sub

    '
    'コントロールのインスタンス生成部分だけ括るメソッド(汎用)
    '
    Private Sub MakeUCoverInstance(ByVal nIndex As Integer)
        Dim i As Integer
        ' The array is only ever grown here. Every empty slot from 0 up, not only nIndex, then
        ' gets a new UserCover with its Tag set to the slot index and the five event handlers
        ' attached. There is no error trap in this method.
        If nIndex > uCovers.Length - 1 Then
            ReDim Preserve uCovers(nIndex)
        End If
        For i = 0 To uCovers.Length - 1
            If uCovers(i) Is Nothing Then
                uCovers(i) = New UserCover
                uCovers(i).Tag = i
                AddHandler uCovers(i).DblClick, AddressOf uCover_DblClick
                AddHandler uCovers(i).KeyDown, AddressOf uCover_KeyDown
                AddHandler uCovers(i).MouseDown, AddressOf uCover_MouseDown
                AddHandler uCovers(i).MouseMove, AddressOf uCover_MouseMove
                AddHandler uCovers(i).MouseUp, AddressOf uCover_MouseUp
            End If
        Next i
    End Sub

    '
    'コントロールのインスタンス生成部分だけ括るメソッド(汎用)
    '
    Private Sub MakeUTextBoxInstance(ByVal nIndex As Integer)
        Dim i As Integer
        ' Same pattern for text boxes, except that the slot number goes to Index instead of Tag.
        If nIndex > uTextBoxs.Length - 1 Then
            ReDim Preserve uTextBoxs(nIndex)
        End If
        For i = 0 To uTextBoxs.Length - 1
            If uTextBoxs(i) Is Nothing Then
                uTextBoxs(i) = New UserTextBox
                uTextBoxs(i).Index = i
                AddHandler uTextBoxs(i).AfterModeChange, AddressOf uTextBox_AfterModeChange
                AddHandler uTextBoxs(i).Change, AddressOf uTextBox_Change
                AddHandler uTextBoxs(i).GotFocus, AddressOf uTextBox_GotFocus
                AddHandler uTextBoxs(i).Leave, AddressOf uTextBox_Leave
            End If
        Next i
    End Sub

    Private Function IsLoadedCtr(objTarget() As UserTextBox, ByVal nIndex As Integer) As Boolean
        On Error Resume Next     'エラーが発生しても抹殺する
        Dim uCtr As UserTextBox
        ' Returns True when any text box in objTarget has the given Index; a Nothing array returns
        ' False.
        If objTarget Is Nothing = False Then
            For Each uCtr In objTarget
                If uCtr.Index = nIndex Then
                    IsLoadedCtr = True
                    Exit For
                End If
            Next
        End If
        If Err.Number Then Err.Clear()
    End Function

    Private Function IsLoadedCtr(objTarget() As UserCover, ByVal nIndex As Integer) As Boolean
        On Error Resume Next     'エラーが発生しても抹殺する
        Dim uCtr As UserCover
        ' Same search for covers, comparing each Tag through ThatsNullInt.
        If objTarget Is Nothing = False Then
            For Each uCtr In objTarget
                If ThatsNullInt(uCtr.Tag) = nIndex Then
                    IsLoadedCtr = True
                    Exit For
                End If
            Next
        End If
        If Err.Number Then Err.Clear()
    End Function

    'XTDB範囲より下の部分をUnload
    Private Sub UnloadUCovers(ByVal nEndIndex As Integer)
        On Error Resume Next     'エラーが発生しても抹殺する
        Dim i As Integer
        If uCovers Is Nothing = False Then
            ' Items above nEndIndex are disposed from the end down, then the array is cut to keep
            ' slots 0..nEndIndex; with 10 items and nEndIndex 3, slots 9 to 4 are disposed and
            ' four remain.
            For i = uCovers.Length - 1 To nEndIndex + 1 Step -1
                uCovers(i).Dispose()
            Next
        End If
        ReDim Preserve uCovers(nEndIndex)
        If Err.Number Then Err.Clear()
    End Sub

    'XTDB範囲より下の部分をUnload
    Private Sub UnloadUTextboxs(ByVal nEndIndex As Integer)
        On Error Resume Next     'エラーが発生しても抹殺する
        Dim i As Integer
        If uTextBoxs Is Nothing = False Then
            ' Same trimming for text boxes: dispose above nEndIndex, then keep nEndIndex + 1
            ' slots.
            For i = uTextBoxs.Length - 1 To nEndIndex + 1 Step -1
                uTextBoxs(i).Dispose()
            Next
        End If
        ReDim Preserve uTextBoxs(nEndIndex)
        If Err.Number Then Err.Clear()
    End Sub

    'XTDB範囲より下の部分をUnload
    Private Sub UnloadPicEdgeOthers(ByVal nEndIndex As Integer)
        On Error Resume Next     'エラーが発生しても抹殺する
        Dim i As Integer
        If lblEdgeOthers Is Nothing = False Then
            ' Same trimming for the edge labels.
            For i = lblEdgeOthers.Length - 1 To nEndIndex + 1 Step -1
                lblEdgeOthers(i).Dispose()
            Next
        End If
        ReDim Preserve lblEdgeOthers(nEndIndex)
        If Err.Number Then Err.Clear()
    End Sub

    ''' <summary>
    ''' Sets the flag that timerMenuRightAfterProc_Tick waits for before moving the menu items.
    ''' </summary>
    Private Sub menuRightClick_Closing(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripDropDownClosingEventArgs) Handles menuRightClick.Closing
        On Error Resume Next     'エラーが発生しても抹殺する
        '
        'コンテキストメニュー内から
        '編集メニュー下部に追加するため、一度閉じることを検知する
        'メニューが閉じようとしている時（クリックされて閉じている時）にフラグを立てる
        '
        mbMenuRightClickClose = True
        If Err.Number Then Err.Clear()
    End Sub

    '描画イベント
    Private Sub picPaper_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles picPaper.Paint
        On Error Resume Next     'エラーが発生しても抹殺する
        ' The grid is redrawn on every repaint of the paper, including those forced by
        ' RefreshPaper through Refresh.
        Call DrawGrid(e.Graphics)
        If Err.Number Then Err.Clear()
    End Sub

    Friend Sub RefreshPaper()
        On Error Resume Next
        picPaper.Refresh()
        If Err.Number Then Err.Clear()
    End Sub

    ''' <summary>
    ''' Leave sets the same flag, so either this or Closing lets the timer act.
    ''' </summary>
    Private Sub menuRightClick_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles menuRightClick.Leave
        On Error Resume Next     'エラーが発生しても抹殺する
        '
        '右クリックメニューのLeaveイベントが
        'メニューのアイテムのクリックイベントが
        '発生する前に発生する
        '
        mbMenuRightClickClose = True
        If Err.Number Then Err.Clear()
    End Sub

    Private Sub timerMenuRightAfterProc_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles timerMenuRightAfterProc.Tick
        On Error Resume Next     'エラーが発生しても抹殺する
        ' Until the flag is set, each tick does nothing. After that the timer stops whether or not
        ' any item was moved, since the items move only when the main edit menu is still empty.
        If mbMenuRightClickClose = True Then
            If Me.menuRightClick.Items.Count > 0 Then
                ' A ToolStripItem belongs to one ToolStrip at a time, so inserting Items(0) into
                ' the edit menu removes it from menuRightClick; repeating this Count times moves
                ' every item across in its original order.
                If frmMain.mnuEdit.DropDownItems.Count = 0 Then
                    '編集グリッドの下にアイテムを挿入
                    For i As Integer = Me.menuRightClick.Items.Count - 1 To 0 Step -1
                        '
                        'コントロールの移動が可能。
                        '名前があっていればEnabledも反映されているみたい
                        '
                        frmMain.mnuEdit.DropDownItems.Insert(frmMain.mnuEdit.DropDownItems.Count, Me.menuRightClick.Items(0))
                    Next
                Else
                    'NOP
                End If
            End If
            timerMenuRightAfterProc.Enabled = False
        End If
        If Err.Number Then Err.Clear()
    End Sub

    '表紙の一時ファイルを削除する
    Private Sub DeleteCoverTempFile()
        On Error Resume Next     'エラーが発生しても抹殺する
        Dim i As Integer
        Dim sFile As String
        ' Tries the hundred names LpCoverTemp00.bmp to LpCoverTemp99.bmp in the Cover folder under
        ' gsAppPath; File.Delete does nothing for a missing file, and the error trap passes over
        ' any other failure.
        For i = 0 To 99
            sFile = gsAppPath & "Cover\LpCoverTemp" & Format(i, "00") & ".bmp"
            File.Delete(sFile)
        Next
        If Err.Number Then Err.Clear()
    End Sub

End Class
