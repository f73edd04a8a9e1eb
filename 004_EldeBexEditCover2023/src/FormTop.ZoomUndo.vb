' Handles the cover editor's zoom re-layout, a grid-based undo history, checks on the current
' selection, and loading of data into text-DB cover items. Every loop works on the form's uCovers
' array from index 1 and on the selection list mtSelectCtrNo, whose index 0 is also skipped.
' SetUndoData records the selected covers' current state as one group of gridUndo rows sharing an
' UndoID. Undo replays only the newest group, newest row first, then cuts it off the grid. The
' mbUndoing flag stops the changes Undo makes from being recorded as new history, and
' ClearUndoData resets the grid, the counters and the temporary picture files.
Imports System.IO
Imports LpHandleDao

Partial Friend Class FormTop
    Inherits System.Windows.Forms.Form

#Region "クラス変数"

    '描画時に描画項目が選択されているかどうか--------------------

    '元に戻す-----------------------------------------------------

#End Region

#Region "表示倍率のセット"
    ''' <summary>
    ''' Recomputes the paper size and redraws the paper before touching any cover, because each
    ''' cover then copies picPaper's new Width and Height and its zoom before its shown position is
    ''' read.
    ''' </summary>
    Friend Sub ZoomEditPage()
        ' Errors are swallowed here, so a cover that fails to re-layout does not stop the covers
        ' after it, and the error is cleared before returning.
        On Error Resume Next

        Dim idx As Integer

        '用紙サイズからイメージコントロールの大きさを取得
        '（イメージコントロールの大きさが用紙の実寸になっており、Print すれば、そのままの大きさで出力となる）
        CheckPaperSize()

        '用紙の表示
        RefreshPaper()

        '対象の目安
        RefreshScrollBase()

        '用紙に張り付けている各コントロールの大きさを再設定（ズームあり）
        For idx = 1 To uCovers.Length - 1
            ' The new zoom and paper size must be set before X1ShowPos and Y1ShowPos are read.
            ' Only X and Y are passed through BoundsSpecified, so the zero width and height are
            ' ignored and each cover keeps its size.
            With uCovers(idx)
                '倍率の設定
                .ZoomPer = gcZoomEditPer
                .PaperWidth = picPaper.Width
                .PaperHeight = picPaper.Height

                If .IsLine = genumCoverItemLineFlg.eNone Then
                    .SetBounds(.X1ShowPos, .Y1ShowPos, 0, 0, BoundsSpecified.X Or BoundsSpecified.Y)
                Else
                    .SetBounds(.X1ShowPos, .Y1ShowPos, 0, 0, BoundsSpecified.X Or BoundsSpecified.Y)
                End If
            End With
        Next
        If Err.Number Then Err.Clear()

    End Sub
#End Region

#Region "元に戻す"
    ''' <summary>
    ''' Empties the whole undo history and resets the undo state, so nothing recorded earlier can be
    ''' undone afterwards.
    ''' </summary>
    Private Sub ClearUndoData()

        On Error Resume Next

        With gridUndo
            ' Resets the negative ID counter to -1, so the first control deleted after this is
            ' recorded under ID -2.
            .Rows.Count = 0
            mbUndoing = False
            mlUndoDelCtrMaxID = -1
        End With

        Dim strFN As String
        ' Dir with a pattern returns the first matching file name and Dir() with no argument
        ' returns the next one, with an empty string ending the loop; every Pic*.tmp file in
        ' gsDataPath is deleted.
        strFN = Dir(gsDataPath + "Pic" + "*.tmp")
        While Len(strFN) > 0
            File.Delete(gsDataPath + strFN)
            strFN = Dir()
        End While

        If Err.Number Then Err.Clear()

    End Sub

    ''' <summary>
    ''' Records the selected covers' current state as one undo step. Columns 0 to 2 hold UndoID,
    ''' Method and CtrID, and from column 3 on hold the saved values, whose layout depends on
    ''' eMethod. Undo reads the same columns back.
    ''' </summary>
    Private Sub SetUndoData(ByVal eMethod As genumUndoFlag)

        On Error Resume Next

        Dim lCount As Integer, idxCheck As Integer, idx As Integer
        Dim uTmpCover As UserCover = Nothing
        Dim idxProp As genumCovProp
        Dim idxCoverItem As Integer
        'Z順序用（2011/05/09）
        Dim strZOrder As String = ""

        ' While Undo is replaying, its own edits must not be recorded, or each undo would push a
        ' new step.
        If mbUndoing Then Exit Sub

        With gridUndo
            ' Every row written by this call shares this UndoID, which is how Undo finds where a
            ' step begins.
            mlUndoMaxID += 1

            lCount = .Rows.Count
            ' Adds one row per selected entry, because index 0 is unused. For example, three
            ' selected covers give a Length of 4 and three new rows. lCount points at the first
            ' new row.
            .Rows.Count += (mtSelectCtrNo.Length - 1) + 1 - 1

            Select Case eMethod
                Case genumUndoFlag.eUndoMove
                    For idx = 1 To mtSelectCtrNo.Length - 1
                        If mtSelectCtrNo(idx).IsUCovers Then
                            uTmpCover = uCovers(mtSelectCtrNo(idx).Index)
                        End If

                        .Item(lCount, "UndoID") = mlUndoMaxID
                        .Item(lCount, "Method") = CInt(eMethod)
                        .Item(lCount, "CtrID") = uTmpCover.ID      'コントロールのIDをセットする

                        ' A move step saves only the two corner points in twips, in columns 3 to 6
                        ' as X1, Y1, X2, Y2, the same order Undo reads them.
                        .Item(lCount, 3) = uTmpCover.X1Twip
                        .Item(lCount, 4) = uTmpCover.Y1Twip
                        .Item(lCount, 5) = uTmpCover.X2Twip
                        .Item(lCount, 6) = uTmpCover.Y2Twip
                        lCount += 1
                    Next  'For idx = 1 To mtSelectCtrNo.Length - 1
                Case genumUndoFlag.eUndoProp
                    For idx = 1 To mtSelectCtrNo.Length - 1
                        If mtSelectCtrNo(idx).IsUCovers Then
                            uTmpCover = uCovers(mtSelectCtrNo(idx).Index)
                        End If

                        .Item(lCount, "UndoID") = mlUndoMaxID
                        .Item(lCount, "Method") = CInt(eMethod)
                        .Item(lCount, "CtrID") = uTmpCover.ID      'コントロールのIDをセットする

                        '以前の値を設定

                        For idxProp = 0 To 27
                            ' Saves properties 0 to 27 into columns 3 to 30. The pattern name, the
                            ' eData to ePrintText range and SData1 to SData5 are stored as text,
                            ' and everything else as numbers. Undo uses the same split when
                            ' writing them back.
                            Select Case idxProp
                                Case genumCovProp.ePtn_Nm, genumCovProp.eData To genumCovProp.ePrintText, genumCovProp.eSData1 To genumCovProp.eSData5
                                    .Item(lCount, idxProp + 3) = ThatsNull(uTmpCover.Value(idxProp))
                                Case Else
                                    .Item(lCount, idxProp + 3) = ThatsNullNum(uTmpCover.Value(idxProp))
                            End Select
                        Next
                        lCount += 1
                    Next  'For idx = 1 To mtSelectCtrNo.Length - 1

                Case genumUndoFlag.eUndoAddCtr

                    For idx = 1 To mtSelectCtrNo.Length - 1
                        If mtSelectCtrNo(idx).IsUCovers Then
                            uTmpCover = uCovers(mtSelectCtrNo(idx).Index)
                        End If

                        ' An add step needs only the control ID, because Undo reverses it by
                        ' removing that control.
                        .Item(lCount, "UndoID") = mlUndoMaxID
                        .Item(lCount, "Method") = CInt(eMethod)
                        .Item(lCount, "CtrID") = uTmpCover.ID      'コントロールのIDをセットする

                        '追加時は特に設定する値は無し
                        lCount += 1
                    Next  'For idx = 1 To mtSelectCtrNo.Length - 1

                Case genumUndoFlag.eUndoDelCtr
                    For idx = 1 To mtSelectCtrNo.Length - 1
                        If mtSelectCtrNo(idx).IsUCovers Then
                            uTmpCover = uCovers(mtSelectCtrNo(idx).Index)
                        End If

                        ' Protected covers and eGridT covers get no row, the same test
                        ' CheckNoDeleteSelCtr uses. The row reserved for them is given back below.
                        If Not (uTmpCover.Protect = True Or uTmpCover.Kind = genumCoverItemKind.eGridT) Then

                            'コントロールのIDをセットする
                            mlUndoDelCtrMaxID -= 1

                            ' Each deleted cover gets a fresh negative ID. Undo's lItem >= 0 test
                            ' then skips rows pointing at it until it has been re-created.
                            .Item(lCount, "UndoID") = mlUndoMaxID
                            .Item(lCount, "Method") = CInt(eMethod)
                            .Item(lCount, "CtrID") = mlUndoDelCtrMaxID  '削除したコントロールのIDをセットする（0より小さい値を設定する）

                            '以前の値を設定
                            For idxProp = 0 To 27
                                Select Case idxProp
                                    ' In a delete step only the eData to ePrintText range is
                                    ' stored as text; all other properties, including SData1 to
                                    ' SData5, go through ThatsNullNum.
                                    Case genumCovProp.eData To genumCovProp.ePrintText
                                        .Item(lCount, idxProp + 3) = ThatsNull(uTmpCover.Value(idxProp))
                                    Case Else
                                        .Item(lCount, idxProp + 3) = ThatsNullNum(uTmpCover.Value(idxProp))
                                End Select
                            Next

                            ' For a picture, the bitmap is kept in cell 3 of the row and the
                            ' BmpFile name is kept as that cell's user data. Undo restores both
                            ' from there.
                            If uTmpCover.Kind = genumCoverItemKind.ePicture Then
                                uTmpCover.GetImage(imgBuf)
                                SetGridUserData(gridUndo, lCount, 3, uTmpCover.BmpFile)
                                gridUndo.SetCellImage(lCount, 3, imgBuf.Image)
                            End If

                            idxCoverItem = uTmpCover.ID

                            ' Rewrites every older row that still points at the deleted cover's ID
                            ' to the new negative ID. Once Undo re-creates the cover, those rows
                            ' can then be pointed at its new ID. The loop ends when FindRow
                            ' returns a row index below the fixed rows.
                            idxCheck = .FindRow(idxCoverItem.ToString, 0, .Cols("CtrID").Index, True, True, False)
                            While idxCheck >= .Rows.Fixed
                                .Item(idxCheck, "CtrID") = mlUndoDelCtrMaxID
                                idxCheck = .FindRow(idxCoverItem.ToString, idxCheck, .Cols("CtrID").Index, True, True, False)
                            End While

                            lCount += 1
                        Else
                            ' Gives back the row reserved for a skipped cover, so the grid holds
                            ' no empty rows.
                            .Rows.Count -= 1
                        End If


                    Next  'For idx = 1 To mtSelectCtrNo.Length - 1

                Case genumUndoFlag.eUndoOrder

                    '全てのコントロールのZ順序をセットする
                    For idx = 1 To uCovers.Length - 1
                        ' Joins every cover's Z order into one string with a trailing separator.
                        ' For example, three covers at 4, 1 and 2 give "4;1;2;".
                        strZOrder &= ThatsNull(uCovers(idx).ItemZOrder) & ";"
                    Next

                    .Item(lCount, "UndoID") = mlUndoMaxID
                    .Item(lCount, "Method") = CInt(eMethod)
                    ' The whole layout is restored at once, so CtrID only stores the cover count
                    ' and is not used to look up a cover.
                    .Item(lCount, "CtrID") = uCovers.Length - 1     'コントロールは一括なのでIDはどれでも良い

                    .Item(lCount, 3) = strZOrder

            End Select

        End With

        ' Updates the undo menu's enabled state now that the grid has changed.
        SetEnabledMenuUndo()
        If Err.Number Then Err.Clear()

    End Sub

    Friend Sub Undo()

        On Error Resume Next

        Dim lCount As Integer, lRow As Integer, idx As Integer, idxProp As genumCovProp, idxCheck As Integer
        Dim copr() As String, bAddColor As Boolean
        Dim bMove As Boolean, bColor As Boolean
        Dim lItem As Integer, lNewID As Integer
        Dim tmpZOrder As Integer
        Dim lRefID As Integer, lAddCtr As Integer
        Dim uTmp As UserCover

        ' Ends any drag in progress, then raises mbUndoing so that nothing done during the replay
        ' is added to the history.
        DragEnd()

        mbUndoing = True

        With gridUndo
            If .Rows.Count > .Rows.Fixed Then
                Cursor.Current = Cursors.WaitCursor

                ' The newest step is found from the last row. Its Method is applied to every row
                ' of that step, since one SetUndoData call writes a single method.
                lRow = ThatsNullInt(.Item(.Rows.Count - 1, "UndoID"))      '最終行のID
                Dim eDeleteMethod As genumUndoFlag = ThatsNullInt(.Item(.Rows.Count - 1, "Method"))

                '同一IDの後ろの行から
                For lCount = .Rows.Count - 1 To .Rows.Fixed Step -1
                    ' Walks backwards and stops at the first row whose UndoID (column 0) belongs
                    ' to an older step.
                    If lRow <> ThatsNullInt(.Item(lCount, 0)) Then Exit For

                    lItem = ThatsNullInt(.Item(lCount, "CtrID"))

                    Select Case eDeleteMethod
                        Case genumUndoFlag.eUndoMove, genumUndoFlag.eUndoProp, genumUndoFlag.eUndoAddCtr        'CtrIDをもつ場合
                            'コントロール移動/プロパティ変更/コントロール追加のうんどう時
                            If lItem >= 0 Then
                                ' Rows with a negative CtrID belong to covers that are still
                                ' deleted and are skipped. An ID that no longer maps to a cover is
                                ' skipped too.
                                uTmp = GetCtrID2Object(lItem)
                                If uTmp IsNot Nothing Then
                                    Select Case eDeleteMethod
                                        Case genumUndoFlag.eUndoMove
                                            With uTmp
                                                ' Writes back the corners saved in columns 3 to 6,
                                                ' then moves the cover to its recomputed shown
                                                ' position.
                                                .X2Twip = ThatsNullInt(gridUndo.Item(lCount, 5))
                                                .Y2Twip = ThatsNullInt(gridUndo.Item(lCount, 6))
                                                .X1Twip = ThatsNullInt(gridUndo.Item(lCount, 3))
                                                .Y1Twip = ThatsNullInt(gridUndo.Item(lCount, 4))

                                                If .IsLine = genumCoverItemLineFlg.eNone Then
                                                    .SetBounds(.X1ShowPos, .Y1ShowPos, 0, 0, BoundsSpecified.X Or BoundsSpecified.Y)
                                                Else
                                                    .SetBounds(.X1ShowPos, .Y1ShowPos, 0, 0, BoundsSpecified.X Or BoundsSpecified.Y)
                                                End If
                                            End With
                                        Case genumUndoFlag.eUndoProp

                                            ' The flags are reset for each row, so repositioning
                                            ' and recolouring only follow from this row's values.
                                            bMove = False : bColor = False : bAddColor = False

                                            With uTmp
                                                For idxProp = 0 To 27
                                                    Select Case idxProp
                                                        Case genumCovProp.eKind
                                                            ' Reaching eKind sets bColor, so SetCtrColor(0) runs
                                                            ' after all properties are restored.
                                                            bColor = True
                                                        Case genumCovProp.eX1Twip, genumCovProp.eY1Twip
                                                            ' Compares the current and saved position as text
                                                            ' before overwriting, so a real change makes the
                                                            ' cover move.
                                                            If ThatsNull(.Value(idxProp)) <> ThatsNull(gridUndo.Item(lCount, idxProp + 3)) Then
                                                                bMove = True
                                                            End If
                                                        Case genumCovProp.eY2Twip
                                                    End Select
                                                    Select Case idxProp
                                                        Case genumCovProp.ePtn_Nm, genumCovProp.eData To genumCovProp.ePrintText, genumCovProp.eSData1 To genumCovProp.eSData5
                                                            ' Uses the same text or number split as SetUndoData,
                                                            ' so each value goes back with the type it was saved
                                                            ' as.
                                                            .Value(idxProp) = ThatsNull(gridUndo.Item(lCount, idxProp + 3))
                                                        Case Else
                                                            .Value(idxProp) = ThatsNullNum(gridUndo.Item(lCount, idxProp + 3))
                                                    End Select
                                                    'イメージが位置している時
                                                    If .X1Twip <> ThatsNullInt(gridUndo.Item(lCount, 13)) Then
                                                        .X1Twip = ThatsNullInt(gridUndo.Item(lCount, 13))
                                                        bMove = True
                                                    End If
                                                    If .Y1Twip <> ThatsNullInt(gridUndo.Item(lCount, 14)) Then
                                                        '現在の表示と、undoの内容が異なる場合は、更新する
                                                        .Y1Twip = ThatsNullInt(gridUndo.Item(lCount, 14))
                                                        bMove = True
                                                    End If
                                                Next

                                                ' SetBounds runs only when the position actually
                                                ' changed.
                                                If bMove Then
                                                    If .IsLine = genumCoverItemLineFlg.eNone Then
                                                        .SetBounds(.X1ShowPos, .Y1ShowPos, 0, 0, BoundsSpecified.X Or BoundsSpecified.Y)
                                                    Else
                                                        .SetBounds(.X1ShowPos, .Y1ShowPos, 0, 0, BoundsSpecified.X Or BoundsSpecified.Y)
                                                    End If
                                                End If
                                                If bColor Then
                                                    SetCtrColor(0)
                                                End If

                                            End With
                                        Case genumUndoFlag.eUndoAddCtr

                                            With uTmp
                                                ' Only a control whose name is USERCOVER, in any
                                                ' case, is removed; its Tag, read as a number, is
                                                ' passed to SetCtrDelUCover.
                                                If .Name.ToString.ToUpper = "USERCOVER" Then lAddCtr = 1

                                                lRefID = ThatsNullInt(.Tag)
                                                uTmp = Nothing

                                                If lAddCtr = 1 Then
                                                    SetCtrDelUCover(lRefID)
                                                End If
                                            End With

                                    End Select
                                End If
                            End If 'If lItem >= 0 Then

                        Case genumUndoFlag.eUndoDelCtr
                            'コントロール削除のうんどう時
                            lRefID = ThatsNullInt(.Item(lCount, 8))
                            tmpZOrder = ThatsNullInt(.Item(lCount, 7))

                            meToolButton = genumToolButton.ePointer
                            Select Case ClassifyKind(lRefID)
                                Case genumCoverItemKind.eLine
                                    If tmpZOrder = 2 Then
                                        meToolButton = genumToolButton.eText
                                    Else
                                        meToolButton = genumToolButton.eRect
                                    End If

                                Case genumCoverItemKind.eTextDB : meToolButton = genumToolButton.eTextDB
                                Case genumCoverItemKind.eGridT
                                Case genumCoverItemKind.ePicture : meToolButton = genumToolButton.ePicture
                                Case genumCoverItemKind.eText : meToolButton = genumToolButton.eText
                            End Select

                            ' eGridT and any kind not listed above leave the pointer tool set, so
                            ' no cover is re-created for that row.
                            If meToolButton <> genumToolButton.ePointer Then
                                ' Re-creates the cover at the X1 and Y1 saved in columns 13 and
                                ' 14. The line after reads the new cover from the last slot of
                                ' uCovers.
                                AddUCover(ThatsNullInt(.Item(lCount, 13)), ThatsNullInt(.Item(lCount, 14)), lRefID, tmpZOrder)

                                uTmp = uCovers(uCovers.Length - 1)
                                With uTmp
                                    For idxProp = 0 To 27
                                        ' Raw grid values are copied back here without the text or
                                        ' number conversion the other cases use.
                                        .Value(idxProp) = gridUndo.Item(lCount, idxProp + 3)
                                    Next
                                    If .IsLine = genumCoverItemLineFlg.eNone Then
                                        .SetBounds(.X1ShowPos, .Y1ShowPos, 0, 0, BoundsSpecified.X Or BoundsSpecified.Y)
                                    Else
                                        .SetBounds(.X1ShowPos, .Y1ShowPos, 0, 0, BoundsSpecified.X Or BoundsSpecified.Y)
                                    End If

                                    If .Kind = genumCoverItemKind.ePicture Then
                                        ' Moves the saved bitmap and its file name from cell 3
                                        ' back into the cover, then empties the cell.
                                        imgBuf.Image = gridUndo.GetCellImage(lCount, 3)

                                        .SetImage(imgBuf, ThatsNull(gridUndo.GetCellRange(lCount, 3).UserData))
                                        SetGridUserData(gridUndo, lCount, 3, "")
                                        gridUndo.SetCellImage(lCount, 3, Nothing)
                                    End If

                                End With

                                '追加した分、ZOrderが-1になっているものを再設定する
                                For idx = 1 To uCovers.Length - 1
                                    ' Column 30 holds property 27. Every cover at or above that Z
                                    ' order moves up one place; for example, a saved value of 3
                                    ' moves covers at 3 and 4 to 4 and 5.
                                    If uCovers(idx).ItemZOrder >= ThatsNullInt(.Item(lCount, 30)) Then
                                        uCovers(idx).ItemZOrder += 1
                                    End If
                                Next

                                Call ShowZOrderItems()

                                meToolButton = genumToolButton.ePointer

                                ' Older rows still point at the negative ID lItem. They are
                                ' switched to the re-created cover's ID, so earlier move and
                                ' property steps apply to it.
                                lNewID = uTmp.ID
                                idxCheck = .FindRow(lItem.ToString, 0, .Cols("CtrID").Index, True, True, False)
                                While idxCheck >= .Rows.Fixed
                                    .Item(idxCheck, "CtrID") = lNewID
                                    idxCheck = .FindRow(lItem.ToString, idxCheck, .Cols("CtrID").Index, True, True, False)
                                End While

                            End If


                        Case genumUndoFlag.eUndoOrder
                            'コントロールのZ順序
                            copr = Split(ThatsNull(.Item(lCount, 3)), ";")
                            ReDim Preserve copr(uCovers.Length - 2)

                            For idx = 1 To uCovers.Length - 1
                                uCovers(idx).ItemZOrder = ThatsNullInt(copr(idx - 1))
                            Next

                            Call ShowZOrderItems()

                    End Select

                Next  'For lCount = .Rows.Count - 1 To .Rows.Fixed Step -1

                ' Cuts the replayed step off the grid. For example, with one fixed row and the
                ' step in rows 4 and 5, the loop stops at 3 and the grid keeps rows 0 to 3.
                .Rows.Count = lCount + 1

                Cursor.Current = Cursors.Default

            End If 'If .Rows.Count > .Rows.Fixed Then
        End With

        SetEnabledMenuUndo()

        Me.Refresh()

        ' mbUndoing is lowered only after the menu update and refresh, so those calls cannot
        ' record history either.
        mbUndoing = False

        If Err.Number Then Err.Clear()

    End Sub
#End Region

#Region "移動及び属性変更が出来るか"
    ''' <summary>
    ''' Returns True as soon as any selected cover is protected, which means the selection may not
    ''' be moved or have its properties changed.
    ''' </summary>
    Private Function CheckProtectSelCtr() As Boolean

        On Error Resume Next

        Dim idx As Integer, bResult As Boolean = False

        For idx = 1 To mtSelectCtrNo.Length - 1
            If mtSelectCtrNo(idx).IsUCovers Then
                If uCovers(mtSelectCtrNo(idx).Index).Protect Then
                    bResult = True
                    Exit For
                End If
            End If
        Next

        CheckProtectSelCtr = bResult
        If Err.Number Then Err.Clear()

    End Function
#End Region

#Region "削除することが出来るか"
    ''' <summary>
    ''' Returns True if any selected cover is protected or is an eGridT item. This is the same pair
    ''' of conditions SetUndoData uses to skip covers in a delete step.
    ''' </summary>
    Private Function CheckNoDeleteSelCtr() As Boolean

        On Error Resume Next

        Dim idx As Integer, bResult As Boolean = False

        For idx = 1 To mtSelectCtrNo.Length - 1
            If mtSelectCtrNo(idx).IsUCovers Then
                If uCovers(mtSelectCtrNo(idx).Index).Protect Then
                    bResult = True
                    Exit For
                End If
                If uCovers(mtSelectCtrNo(idx).Index).Kind = genumCoverItemKind.eGridT Then
                    bResult = True
                    Exit For
                End If
            End If
        Next

        CheckNoDeleteSelCtr = bResult
        If Err.Number Then Err.Clear()

    End Function
#End Region
    ''' <summary>
    ''' Writes the given text display mode into every cover from index 1; the ByRef argument is only
    ''' read.
    ''' </summary>
    Friend Sub SetShowTextMode(ByRef nShowTextMode As Integer)

        On Error Resume Next

        Dim idx As Integer

        For idx = 1 To uCovers.Length - 1

            uCovers(idx).Value(genumCovProp.eShowTextMode) = nShowTextMode
        Next

        If Err.Number Then Err.Clear()
    End Sub
    ''' <summary>
    ''' Unlike the other loops, this one starts at index 0. Only covers whose kind classifies as
    ''' eTextDB are filled with data; every other kind is left as it is.
    ''' </summary>
    Friend Sub LoadCover196()
        On Error Resume Next
        Dim idx As Integer

        For idx = 0 To uCovers.Length - 1
            Select Case ClassifyKind(uCovers(idx).Kind)
                Case genumCoverItemKind.eTextDB
                    LoadCoverNormalData(uCovers(idx))
                Case Else

            End Select
        Next idx
        If Err.Number Then Err.Clear()
    End Sub
    ''' <summary>
    ''' Fills a text-DB cover from gclsCover according to its Flg. Covers with any Flg other than 0,
    ''' 1 or 4 are left unchanged.
    ''' </summary>
    Private Sub LoadCoverNormalData(uCover As UserCover)
        On Error Resume Next

        With uCover
            Select Case .Flg
                Case 1, 4
                    ' For Flg 1 and 4, Data follows the current CoverSyorui, and SData1 to SData4
                    ' each hold the value for one fixed document type: eMitumori, eSeikyu, eTyumon
                    ' and eJikou.
                    .Data = gclsCover.Value(.Kind, .Flg, 0, 0, gclsCover.CoverSyorui, genumHeadSyoruiType.eNothing)
                    .Value(genumCovProp.eSData1) = gclsCover.Value(.Kind, .Flg, 0, 0, genumCoverSyoruiType.eMitumori, genumHeadSyoruiType.eNothing)
                    .Value(genumCovProp.eSData2) = gclsCover.Value(.Kind, .Flg, 0, 0, genumCoverSyoruiType.eSeikyu, genumHeadSyoruiType.eNothing)
                    .Value(genumCovProp.eSData3) = gclsCover.Value(.Kind, .Flg, 0, 0, genumCoverSyoruiType.eTyumon, genumHeadSyoruiType.eNothing)
                    .Value(genumCovProp.eSData4) = gclsCover.Value(.Kind, .Flg, 0, 0, genumCoverSyoruiType.eJikou, genumHeadSyoruiType.eNothing)
                    ' PrintText is looked up the same way as Data, except that the cover's SData5
                    ' is passed as the third argument.
                    .PrintText = gclsCover.Value(.Kind, .Flg, .SData5, 0, gclsCover.CoverSyorui, genumHeadSyoruiType.eNothing)
                Case 0
                    ' For Flg 0 every lookup uses eNothing for the document type, so Data and
                    ' SData1 to SData4 are filled by the same call, and PrintText simply copies
                    ' Data.
                    .Data = gclsCover.Value(.Kind, .Flg, 0, 0, genumCoverSyoruiType.eNothing, genumHeadSyoruiType.eNothing)
                    .Value(genumCovProp.eSData1) = gclsCover.Value(.Kind, .Flg, 0, 0, genumCoverSyoruiType.eNothing, genumHeadSyoruiType.eNothing)
                    .Value(genumCovProp.eSData2) = gclsCover.Value(.Kind, .Flg, 0, 0, genumCoverSyoruiType.eNothing, genumHeadSyoruiType.eNothing)
                    .Value(genumCovProp.eSData3) = gclsCover.Value(.Kind, .Flg, 0, 0, genumCoverSyoruiType.eNothing, genumHeadSyoruiType.eNothing)
                    .Value(genumCovProp.eSData4) = gclsCover.Value(.Kind, .Flg, 0, 0, genumCoverSyoruiType.eNothing, genumHeadSyoruiType.eNothing)
                    .Data = gclsCover.Value(.Kind, .Flg, 0, 0, genumCoverSyoruiType.eNothing, genumHeadSyoruiType.eNothing)
                    .PrintText = .Data
            End Select
        End With

        If Err.Number Then Err.Clear()
    End Sub
End Class
