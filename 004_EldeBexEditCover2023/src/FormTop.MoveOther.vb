' Applies edits, arrow-key moves and mouse drags to the cover items placed on picPaper. It keeps
' every selected item in step with the current one. The selection lives in mtSelectCtrNo, where
' slot 0 is a placeholder and real entries start at 1. Property edits from the property form are
' written to each selected item and then the current item's handles and properties are redrawn. A
' key move shifts the current item through mcDragRect, and MoveEdgeOther then shifts the other
' selected items by the same step and redraws their eight handles with ShowEdgeOther. The CheckPos
' overloads keep rectangles on the paper. eGridT items only move vertically and only get a top
' handle. Almost every method runs under On Error Resume Next and clears Err at the end, so errors
' inside them do not reach the caller.
Option Strict Off
Option Explicit On
Imports System.IO
Imports EldeBex.EditCover2023.mdlMain
Imports EldeBex.EditCover2023.mdlProc
Imports System.Data.SqlClient

Partial Friend Class FormTop
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Writes one property value from the property form to every selected item, from slot 1 up, and
    ''' then redraws the handles and property view for the current item. The kind of the item
    ''' handled last in the loop picks the handle mask given to ShowEdge.
    ''' </summary>
    Private Sub mFrmProp_AfterEdit(ByRef eProperty As genumCovProp, ByRef vValue As Object) Handles mFormProp.AfterEdit
        '    'メニューから処理
        On Error Resume Next
        Dim cUCover As UserCover = Nothing
		Dim i As Integer
		' A length of 1 means only the placeholder slot 0 is left, which is the state
		' ClearSelectCtr produces, so there is nothing to edit.
		If mtSelectCtrNo.Length - 1 = 0 Then
            Exit Sub
        End If
        ' Raised for the whole loop and lowered before ShowProp runs.
        mbNoRefreshMode = True
        For i = 1 To mtSelectCtrNo.Length - 1
            Dim flgUCovers As Boolean
            If mtSelectCtrNo(i).IsUCovers Then
                '表紙要素付き！
                cUCover = uCovers(mtSelectCtrNo(i).Index)
                flgUCovers = True
            End If

            With cUCover
                Select Case eProperty
                    Case genumCovProp.eData
                        Select Case .Kind
                            Case genumCoverItemKind.ePicture
                                ' A new picture file also resizes the item from the picture, and
                                ' the second corner is reset from the new Width and Height.
                                .BmpFile = ThatsNull(vValue)
                                .ResizeFromPicSize()
                                .X2ShowPos = .Width
                                .Y2ShowPos = .Height
                            Case genumCoverItemKind.eSyubetu99
                                .Syubetu99Text = ThatsNull(vValue)
                        End Select
                    ' For database-backed text, the new flag picks both the shown value and the
                    ' title through gclsCover, using the item's current Kind. frmProp.Data is
                    ' refreshed so the form shows the new value at once.
                    Case genumCovProp.eFlg
                        Select Case ClassifyKind(.Kind)
                            Case genumCoverItemKind.eTextDB
                                .Data = gclsCover.Value(.Kind, ThatsNullInt(vValue), 0, 0)
                                .Value(genumCovProp.eItemTitle) = gclsCover.Title(.Kind, ThatsNullInt(vValue))
                                frmProp.Data = .Data
                        End Select

                    Case genumCovProp.eKind

                        ' The new kind is classified from vValue rather than .Kind because
                        ' .Value(eProperty) has not been written yet at this point. The item's
                        ' current Flg is kept for the database lookup, and plain text kinds take
                        ' Syubetu99Text as their data.
                        Select Case ClassifyKind(vValue)
                            Case genumCoverItemKind.eTextDB
                                .Data = gclsCover.Value(ThatsNullInt(vValue), .Flg, 0, 0)
                                .Value(genumCovProp.eItemTitle) = gclsCover.Title(ThatsNullInt(vValue), .Flg)
                                frmProp.Data = .Data
                            Case genumCoverItemKind.eText
                                .Data = .Syubetu99Text
                                frmProp.Data = .Syubetu99Text
                        End Select
                    Case genumCovProp.eFont
                        ' A protected item only takes a font that CheckEnabledFont accepts for its
                        ' Data. Otherwise the loop ends before the value is recorded, and later
                        ' selected items are not edited.
                        If cUCover.Protect = True Then
                            If Not CheckEnabledFont(ThatsNull(vValue), cUCover.Data) Then
                                GoTo FinishEdit
                            End If
                        End If
                End Select

                'UCoverに記録
                .Value(eProperty) = vValue

                ' Runs only after the value has been stored, so each branch reads the new
                ' position, size or kind from the item.
                Select Case eProperty
                    Case genumCovProp.eX1Twip, genumCovProp.eX1mm
                        '        'X1,Y1はLeft,top
                        If .IsLine = genumCoverItemLineFlg.eNone Then
                            ' Both branches copy the stored X1 position into Left, so line items
                            ' and ordinary items are placed the same way.
                            .Left = .X1ShowPos
                        Else
                            .Left = .X1ShowPos  'twip ok 2001/8/22
                        End If
                        If .Kind = genumCoverItemKind.eGridT Then
                            ' Grid items have their height checked again after any position or
                            ' size change.
                            Check97Height(cUCover, True)
                        End If
                        Call RefreshCurrentCtr()
                    Case genumCovProp.eY1Twip, genumCovProp.eY1mm
                        If .IsLine = genumCoverItemLineFlg.eNone Then
                            .Top = .Y1ShowPos
                        Else
                            .Top = .Y1ShowPos   'twip ok 2001/8/22
                        End If
                        If .Kind = genumCoverItemKind.eGridT Then
                            Check97Height(cUCover, True)
                        End If
                        Call RefreshCurrentCtr()
                    ' Size, font, alignment, line style and auto-height changes need no extra
                    ' layout work beyond the grid height check and a redraw.
                    Case genumCovProp.eX2Twip, genumCovProp.eX2mm, genumCovProp.eY2Twip, genumCovProp.eY2mm _
                        , genumCovProp.eFont, genumCovProp.eFontBold, genumCovProp.eFontSize, genumCovProp.eAlign _
                        , genumCovProp.eLineStyle, genumCovProp.eUnderLine, genumCovProp.eAutoHeightMode
                        If .Kind = genumCoverItemKind.eGridT Then
                            Check97Height(cUCover, True)
                        End If
                        Call RefreshCurrentCtr()
                    Case genumCovProp.eData
                        Call RefreshCurrentCtr()
                    Case genumCovProp.eFlg, genumCovProp.eKind
                        ' A new flag or kind can change the item's colour, so it is set again from
                        ' the item's Tag. Database-backed items then reload their normal data, and
                        ' SData1 to SData4 are copied back into the property form.
                        SetCtrColor(ThatsNullInt(cUCover.Tag))
                        Call RefreshCurrentCtr()
                        If ClassifyKind(.Kind) = genumCoverItemKind.eTextDB Then
                            LoadCoverNormalData(cUCover)
                            frmProp.Data = .Data
                            frmProp(genumCovProp.eSData1) = .Value(genumCovProp.eSData1)
                            frmProp(genumCovProp.eSData2) = .Value(genumCovProp.eSData2)
                            frmProp(genumCovProp.eSData3) = .Value(genumCovProp.eSData3)
                            frmProp(genumCovProp.eSData4) = .Value(genumCovProp.eSData4)
                        End If
                    ' A change to SData5 reloads the database-backed data like a kind change does,
                    ' but the colour is left as it was.
                    Case genumCovProp.eSData5
                        If ClassifyKind(.Kind) = genumCoverItemKind.eTextDB Then
                            LoadCoverNormalData(cUCover)
                            frmProp.Data = .Data
                            frmProp(genumCovProp.eSData1) = .Value(genumCovProp.eSData1)
                            frmProp(genumCovProp.eSData2) = .Value(genumCovProp.eSData2)
                            frmProp(genumCovProp.eSData3) = .Value(genumCovProp.eSData3)
                            frmProp(genumCovProp.eSData4) = .Value(genumCovProp.eSData4)
                        End If
                    Case genumCovProp.eItemZOrder
                        Call ShowZOrderItems()


                End Select
                ' Each item is repainted on its own because mbNoRefreshMode is still raised during
                ' the loop.
                .Refresh()

            End With
        Next
' Reached both after the loop ends and when a protected item turns down a font. In both cases the
' refresh mode is lowered and the view is updated.
FinishEdit:
        mbNoRefreshMode = False

        Call ShowProp()

        If cUCover.Kind = genumCoverItemKind.eGridT Then
            ShowEdge(4)
        Else
            ShowEdge(511)
        End If
        ' Marks the document as changed so that a save is needed.
        glNeedSave0 = 1

        If Err.Number Then Err.Clear()

    End Sub

    ''' <summary>
    ''' Stores the chosen tool in meToolButton. The select tool brings back the default cursor, and
    ''' any other tool shows a cross cursor and ends a drag that is still running.
    ''' </summary>
    Private Sub mFrmTool_ButtonClick(ByRef eToolButton As genumToolButton) Handles mFormTool.ButtonClick
        '    'ツールバーから処理
        On Error Resume Next
        meToolButton = eToolButton
        Select Case eToolButton
            Case genumToolButton.eSelect
                Me.Cursor = Windows.Forms.Cursors.Default
            Case Else
                Me.Cursor = Windows.Forms.Cursors.Cross
                Call DragEnd()
        End Select

        If Err.Number Then Err.Clear()

    End Sub


    ''' <summary>
    ''' Writes the logo bytes of a cover row to a free temporary bitmap in the Cover folder and
    ''' returns its path. It falls back to the Cover\ path named by the row's Data column in three
    ''' cases: the Logo column can't be read as bytes, the temporary file can't be written, or the
    ''' written file does not load as an image. It returns an empty string when the Cover folder
    ''' does not exist.
    ''' </summary>
    Private Function SaveBinaryToFile(ByRef dr As DataRow) As String
        Dim strPath As String = ""
        Dim hFile As Integer
        Dim i As Integer
        Dim byteBinary() As Byte

        Try
            ' When Logo is DBNull, the assignment to a Byte array throws, and the item falls back
            ' to the file named in the Data column.
            byteBinary = dr("Logo")
        Catch
            Return gsAppPath & "Cover\" & ThatsNull(dr("Data"))
        End Try
        Try
            If Not IO.Directory.Exists(gsAppPath & "Cover\") Then
                Return ""
            End If

            ' Tries LpCoverTemp00.bmp to LpCoverTemp99.bmp and takes the first name that does not
            ' exist yet. If all 100 files exist, strPath is left at LpCoverTemp99.bmp and that
            ' file is written over.
            For i = 0 To 99
                strPath = gsAppPath & "Cover\" & "LpCoverTemp" & Format(i, "00") & ".bmp"
                If Not File.Exists(strPath) Then
                    Exit For
                End If
            Next i
            If strPath.Length > 0 Then
                hFile = FreeFile()
                FileOpen(hFile, strPath, OpenMode.Binary, OpenAccess.Write)

                FilePut(hFile, byteBinary)

                FileClose(hFile)
            End If
        Catch
            If Err.Number Then Err.Clear()
            Return gsAppPath & "Cover\" & ThatsNull(dr("Data"))
        End Try

        Dim img As Image = Nothing
        ' The written file is opened again and loaded as an image only to check it. The image is
        ' disposed at once so that only the path is handed back.
        Using fs As FileStream = New FileStream(strPath, FileMode.Open, FileAccess.Read)
            Try
                img = Image.FromStream(fs)
            Catch ex As Exception
                strPath = gsAppPath & "Cover\" & ThatsNull(dr("Data"))
            Finally
                If Not img Is Nothing Then img.Dispose()
            End Try
        End Using
        Return strPath
    End Function

    ''' <summary>
    ''' Moves the current item one step for each arrow key press and then moves the other selected
    ''' items by the same step. KeyCode values 37 to 40 are the Left, Up, Right and Down keys. Other
    ''' codes leave both steps at zero.
    ''' </summary>
    Private Sub MoveCtrKeyDown(ByRef KeyCode As Integer)
        On Error Resume Next
        Dim cUCover As UserCover = Nothing
        Dim lX As Decimal
        Dim lY As Decimal
        Dim dUnit As Decimal

        If mbEditLock Then Exit Sub

        If mnCurrentUCover > 0 Then
            cUCover = uCovers(mnCurrentUCover)
        End If
        ' The step is the drag unit from the options when that option is on, and 0.5 otherwise.
        If dlgOption.UseDragUnit Then
            dUnit = dlgOption.DragUnit
        Else
            dUnit = 0.5
        End If
        Select Case KeyCode
            Case 37
                lX = dUnit * -1
            Case 38
                lY = dUnit * -1
            Case 39
                lX = dUnit
            Case 40
                lY = dUnit
        End Select

        ''TRY MOVE
        If cUCover.Kind <> genumCoverItemKind.eGridT Then
            If lX <> 0 Then mcDragRect.LeftPos = dlgOption.RoundUnit(mcDragRect.LeftPos, lX)
            If lY <> 0 Then mcDragRect.Top = dlgOption.RoundUnit(mcDragRect.Top, lY)

            If cUCover.IsLine = genumCoverItemLineFlg.eNone Then
                mcDragRect.Width = cUCover.Width
                mcDragRect.Height = cUCover.Height
            Else
                mcDragRect.Width = cUCover.Width + 1
                mcDragRect.Height = cUCover.Height + 1
            End If
        Else
            ' Grid items only move vertically. The top moves by the step and the height shrinks by
            ' the same amount, so the bottom edge stays where it was. With a step of 10 and the
            ' Down key, a grid at top 100 with height 300 gets top 110 before rounding and height
            ' 290.
            If lY <> 0 Then
                mcDragRect.Top = dlgOption.RoundUnit((cUCover.Top + CInt(lY)), 0)
                cUCover.Height = cUCover.Height - CInt(lY)
                mcDragRect.Height = cUCover.Height
                Check97Height(cUCover, False)
            End If
        End If


        mcDragRect.CheckPos()

        ' The position is copied into the item and then read back, so the drag rectangle holds
        ' exactly what the item stored.
        cUCover.X1ShowPos = mcDragRect.LeftPos
        cUCover.Y1ShowPos = mcDragRect.Top
        mcDragRect.LeftPos = cUCover.X1ShowPos
        mcDragRect.Top = cUCover.Y1ShowPos

        If cUCover.IsLine = genumCoverItemLineFlg.eNone Then
            ' Only X and Y are given to SetBounds, so the item's size is not changed.
            cUCover.SetBounds(mcDragRect.LeftPos, mcDragRect.Top, 0, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y)
        Else
            cUCover.SetBounds(mcDragRect.LeftPos, mcDragRect.Top, 0, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y)
        End If

        '８方向矢印の表示
        If cUCover.Kind = genumCoverItemKind.eGridT Then
            ShowEdge(4)
        Else
            ShowEdge(511)
        End If
        shpDrag.Visible = False
        mbDragTimerOn = False

        '2000/06/01
        Call MoveEdgeOther(lX, lY)
        Call ShowProp()
        glNeedSave0 = 1 '2001/08/22
        If Err.Number Then Err.Clear()

    End Sub

    ''' <summary>
    ''' Empties the selection down to the placeholder slot 0 and removes every extra handle label.
    ''' </summary>
    Private Sub ClearSelectCtr()
        On Error Resume Next
        UnloadPicEdgeOthers(0)
        ReDim mtSelectCtrNo(0)
        If Err.Number Then Err.Clear()
    End Sub

    ''' <summary>
    ''' Draws eight small handle labels around each selected item that is not the current one. Bit j
    ''' of nVisible turns on handle j. Handles 0 to 7 go clockwise from the top-left corner, with 1
    ''' top-middle, 3 right-middle, 5 bottom-middle and 7 left-middle.
    ''' </summary>
    Private Sub ShowEdgeOther(ByVal nVisible As Integer)
        On Error Resume Next
        Dim cUCover As UserCover = Nothing


        Dim i As Integer
        Dim j As Integer
        Dim n As Integer
        Dim Ctr(3) As Integer
        Dim t(7) As Boolean
        Dim lnBtnW As Integer
        Dim lnBtnH As Integer
        Dim X As Integer
        Dim Y As Integer
        Dim nVisible2 As Integer

        ' In print mode no handles are drawn.
        If geAppMode = genumAppMode.ePrint Then Exit Sub
        lnBtnW = lblEdges(0).Width
        lnBtnH = lblEdges(1).Height

        '8方向矢印の表示
        For i = 1 To mtSelectCtrNo.Length - 1
            ' Selection entry i uses labels n to n+7, with n = 8*(i-1)+1. Entry 2 therefore uses
            ' labels 9 to 16.
            n = 8 * (i - 1) + 1
            If lblEdgeOthers.Length < (n + 7) Then
                ' Grows the label array when a new entry needs it. The new labels are 6 by 6,
                ' white, hidden, placed on picPaper, and tagged with their own index.
                ReDim Preserve lblEdgeOthers(n + 7)
                For j = n To n + 7
                    '2000/05/09
                    lblEdgeOthers(j) = New Windows.Forms.Label
                    lblEdgeOthers(j).Width = 6
                    lblEdgeOthers(j).Height = 6
                    lblEdgeOthers(j).Tag = j
                    lblEdgeOthers(j).BringToFront()
                    lblEdgeOthers(j).AutoSize = False
                    lblEdgeOthers(j).BackColor = Color.White
                    lblEdgeOthers(j).BorderStyle = BorderStyle.FixedSingle
                    lblEdgeOthers(j).Visible = False
                    lblEdgeOthers(j).Parent = Me.picPaper
                Next
            End If
            If mtSelectCtrNo(i).IsCurrent = False Then
                If mtSelectCtrNo(i).IsUCovers Then
                    cUCover = uCovers(mtSelectCtrNo(i).Index)
                End If
                With cUCover
                    Ctr(0) = .Left
                    Ctr(1) = .Top
                    Ctr(2) = .Width
                    Ctr(3) = .Height

                    ' A line item only shows the handles at its two ends. Left-aligned lines keep
                    ' bits 1 and 16, the top-left and bottom-right handles, and other lines keep
                    ' bits 4 and 64, the top-right and bottom-left handles. With a mask of 511, a
                    ' left-aligned line gets 17.
                    If .IsLine = genumCoverItemLineFlg.eLine Then
                        If .Align = genumCoverItemAlign.eLeft Then
                            nVisible2 = (nVisible And 1) + (nVisible And 16)
                        Else
                            nVisible2 = (nVisible And 4) + (nVisible And 64)
                        End If
                    Else
                        nVisible2 = nVisible
                    End If
                    If .Kind <> genumCoverItemKind.eGridT Then
                        For j = 0 To 7
                            t(j) = ((nVisible2 And CInt(2 ^ (j Mod 8))) > 0)
                        Next
                    Else
                        ' Grid items show only the top-middle handle, which matches their
                        ' vertical-only moves.
                        For j = 0 To 7
                            t(j) = False
                        Next
                        t(1) = True
                    End If
                    For j = 0 To 7
                        If t(j) Then
                            Select Case j
                                Case 0
                                    ' Handles sit just outside the item's box. For an item at Left
                                    ' 100 with Width 200 and 6-wide handles, the middle handles
                                    ' get X = 100 + (200 - 6) / 2 = 197.
                                    X = Ctr(0) - lnBtnW
                                    Y = Ctr(1) - lnBtnH
                                Case 1
                                    X = Ctr(0) + (Ctr(2) - lnBtnW) / 2
                                    Y = Ctr(1) - lnBtnH
                                Case 2
                                    X = Ctr(0) + Ctr(2)
                                    Y = Ctr(1) - lnBtnH
                                Case 3
                                    X = Ctr(0) + Ctr(2)
                                    Y = Ctr(1) + (Ctr(3) - lnBtnH) / 2
                                Case 4
                                    X = Ctr(0) + Ctr(2)
                                    Y = Ctr(1) + Ctr(3)
                                Case 5
                                    X = Ctr(0) + (Ctr(2) - lnBtnW) / 2
                                    Y = Ctr(1) + Ctr(3)
                                Case 6
                                    X = Ctr(0) - lnBtnW
                                    Y = Ctr(1) + Ctr(3)
                                Case 7
                                    X = Ctr(0) - lnBtnW
                                    Y = Ctr(1) + (Ctr(3) - lnBtnH) / 2
                            End Select
                            lblEdgeOthers(n + j).SetBounds(X, Y, 0, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y)
                            lblEdgeOthers(n + j).Visible = True
                            lblEdgeOthers(n + j).BringToFront()
                        Else
                            lblEdgeOthers(n + j).Visible = False
                        End If
                    Next
                End With
            Else
                ' The current item's slots are hidden here because its handles are drawn by
                ' ShowEdge.
                For j = n To n + 7
                    lblEdgeOthers(j).Visible = False
                Next
            End If
        Next i

        ' Removes labels past the last slot in use. Three selected entries (Length 4) keep labels
        ' 1 to 24.
        UnloadPicEdgeOthers(8 * (mtSelectCtrNo.Length - 1))

        If Err.Number Then Err.Clear()
    End Sub


    ''' <summary>
    ''' Shifts each non-current selected item by the step cX, cY and keeps it on the paper. An axis
    ''' with a zero step keeps its current coordinate.
    ''' </summary>
    Private Sub MoveEdgeOther(ByVal cX As Decimal, ByVal cY As Decimal) 'cX、cY =差分
        On Error Resume Next
        Dim cUCover As UserCover = Nothing
        Dim i As Integer
        Dim lLeft As Integer
        Dim lTop As Integer


        For i = 1 To mtSelectCtrNo.Length - 1
            If mtSelectCtrNo(i).IsCurrent = False Then
                If mtSelectCtrNo(i).IsUCovers Then
                    cUCover = uCovers(mtSelectCtrNo(i).Index)
                End If
                With cUCover
                    If .Kind <> genumCoverItemKind.eGridT Then
                        If cX <> 0 Then
                            lLeft = dlgOption.RoundUnit(.Left, cX)
                        Else
                            lLeft = .Left
                        End If
                        If cY <> 0 Then
                            lTop = dlgOption.RoundUnit(.Top, cY)
                        Else
                            lTop = .Top
                        End If

                        Dim lWidth As Integer = .Width
                        Dim lHeight As Integer = .Height
                        ' CheckPos may shrink the size as well as move the item, so the clamped
                        ' width and height are written back before the position.
                        CheckPos(lLeft, lTop, lWidth, lHeight)
                        .Height = lHeight
                        .Width = lWidth
                        .X1ShowPos = lLeft
                        .Y1ShowPos = lTop
                        .SetBounds(.X1ShowPos, .Y1ShowPos, 0, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y)
                    Else
                        If cY <> 0 Then
                            lTop = dlgOption.RoundUnit(.Top, cY)
                        Else
                            lTop = .Top
                        End If

                        ' The item's properties are passed ByRef, so whatever CheckPos clamps is
                        ' copied back into Left, Width and Height. The height then shrinks by the
                        ' distance the top moved. Top 100 with height 300 moved to 110 gives
                        ' height 290.
                        CheckPos(.Left, lTop, .Width, .Height)
                        .Height = .Height - (lTop - .Top)
                        .Y1ShowPos = lTop
                        .Top = .Y1ShowPos
                    End If

                End With
            End If
        Next

        ' Redraws every handle of the other items at their new places.
        ShowEdgeOther(511)

        If Err.Number Then Err.Clear()

    End Sub

    ''' <summary>
    ''' Keeps a rectangle inside picPaper. Negative positions become 0, and a size larger than the
    ''' paper becomes the paper size minus 20. The position is then pulled back so the right and
    ''' bottom edges fit. On a paper 800 wide, Left 700 with Width 200 becomes Left 600.
    ''' </summary>
    Private Sub CheckPos(ByRef lLeft As Integer, ByRef lTop As Integer, ByRef lWidth As Integer, ByRef lHeight As Integer)
        On Error Resume Next
        If lLeft < 0 Then lLeft = 0
        If lTop < 0 Then lTop = 0
        If lWidth > picPaper.Width Then
            lWidth = picPaper.Width - 20
        End If
        If lHeight > picPaper.Height Then
            lHeight = picPaper.Height - 20
        End If
        If lLeft + lWidth > picPaper.Width Then
            lLeft = picPaper.Width - lWidth
        End If
        If lTop + lHeight > picPaper.Height Then
            lTop = picPaper.Height - lHeight
        End If
        If Err.Number Then Err.Clear()

    End Sub
    ''' <summary>
    ''' Same clamping as the Integer overload, for Decimal values.
    ''' </summary>
    Private Sub CheckPos(ByRef lLeft As Decimal, ByRef lTop As Decimal, ByRef lWidth As Decimal, ByRef lHeight As Decimal)
        On Error Resume Next
        If lLeft < 0 Then lLeft = 0
        If lTop < 0 Then lTop = 0
        If lWidth > picPaper.Width Then
            lWidth = picPaper.Width - 20
        End If
        If lHeight > picPaper.Height Then
            lHeight = picPaper.Height - 20
        End If
        If lLeft + lWidth > picPaper.Width Then
            lLeft = picPaper.Width - lWidth
        End If
        If lTop + lHeight > picPaper.Height Then
            lTop = picPaper.Height - lHeight
        End If
        If Err.Number Then Err.Clear()

    End Sub
    ''' <summary>
    ''' Same clamping against the printed page, converted from millimetres to twips. Here the 20 is
    ''' taken off in millimetres before the conversion, not in screen units.
    ''' </summary>
    Private Sub CheckPosTwips(ByRef lLeft As Decimal, ByRef lTop As Decimal, ByRef lWidth As Decimal, ByRef lHeight As Decimal)
        On Error Resume Next
        If lLeft < 0 Then lLeft = 0
        If lTop < 0 Then lTop = 0
        If lWidth > GetScaleMmToTwips(gtPrintStyle.nPageWidthRealMm) Then
            lWidth = GetScaleMmToTwips(gtPrintStyle.nPageWidthRealMm - 20)
        End If
        If lHeight > GetScaleMmToTwips(gtPrintStyle.nPageHeightRealMm) Then
            lHeight = GetScaleMmToTwips(gtPrintStyle.nPageHeightRealMm - 20)
        End If
        If lLeft + lWidth > GetScaleMmToTwips(gtPrintStyle.nPageWidthRealMm) Then
            lLeft = GetScaleMmToTwips(gtPrintStyle.nPageWidthRealMm) - lWidth
        End If
        If lTop + lHeight > GetScaleMmToTwips(gtPrintStyle.nPageHeightRealMm) Then
            lTop = GetScaleMmToTwips(gtPrintStyle.nPageHeightRealMm) - lHeight
        End If
        If Err.Number Then Err.Clear()

    End Sub


    ''' <summary>
    ''' lX and lY are absolute mouse positions. An axis only counts as moved when the pointer is
    ''' more than 4 units away from the mouse-down point, so small jitters keep the stored position.
    ''' </summary>
    Private Sub MoveShpOther(ByVal lX As Integer, ByVal lY As Integer) '＝絶対座標）
        On Error Resume Next
        Dim cUCover As UserCover = Nothing
        Dim i As Integer, nX As Integer, nY As Integer
        Dim flgMoved As Boolean

        For i = 1 To mtSelectCtrNo.Length - 1
            If mtSelectCtrNo(i).IsCurrent = False Then
                If mtSelectCtrNo(i).IsUCovers Then
                    cUCover = uCovers(mtSelectCtrNo(i).Index)
                End If
                If cUCover.Kind <> genumCoverItemKind.eGridT Then

                    flgMoved = False
                    If Math.Abs((lX - mlCtrMouseDownX)) > 4 Then
                        nX = dlgOption.RoundUnit(cUCover.X1ShowPos + (lX - mlCtrMouseDownX), 0)

                    Else
                        nX = cUCover.X1ShowPos
                    End If
                    If Math.Abs((lY - mlCtrMouseDownY)) > 4 Then
                        nY = dlgOption.RoundUnit(cUCover.Y1ShowPos + (lY - mlCtrMouseDownY), 0)
                    Else
                        nY = cUCover.Y1ShowPos
                    End If
                    ' The item's Width and Height are passed ByRef, so any size that CheckPos
                    ' clamps is copied back into the item.
                    CheckPos(nX, nY, cUCover.Width, cUCover.Height)
                End If
            End If
        Next i
        If Err.Number Then Err.Clear()
    End Sub

    ''' <summary>
    ''' While dragging, moves each non-current, non-grid selected item by the mouse offset from the
    ''' mouse-down point. The offset is added to the item's stored X1 and Y1 positions.
    ''' </summary>
    Private Sub MoveSelectCtrOther(ByVal wX As Integer, ByVal wY As Integer)
        On Error Resume Next
        Dim cUCover As UserCover = Nothing
        Dim nX As Integer, nY As Integer
        Dim i As Integer

        '表紙要素ドラッグ
        For i = 1 To mtSelectCtrNo.Length - 1
            If mtSelectCtrNo(i).IsCurrent = False Then
                If mtSelectCtrNo(i).IsUCovers Then
                    cUCover = uCovers(mtSelectCtrNo(i).Index)
                End If
                With cUCover
                    If .Kind <> genumCoverItemKind.eGridT Then
                        ' An offset of 4 or less on an axis is ignored. With the mouse-down X at
                        ' 100, a pointer at 103 leaves X as it is, while a pointer at 110 adds 10
                        ' before rounding.
                        If Math.Abs((wX - mlCtrMouseDownX)) > 4 Then
                            nX = dlgOption.RoundUnit(.X1ShowPos + (wX - mlCtrMouseDownX), 0)
                        Else
                            nX = cUCover.X1ShowPos
                        End If
                        If Math.Abs((wY - mlCtrMouseDownY)) > 4 Then
                            nY = dlgOption.RoundUnit(.Y1ShowPos + (wY - mlCtrMouseDownY), 0)
                        Else
                            nY = cUCover.Y1ShowPos
                        End If
                        ' Clamping comes before SetBounds so that an item is never placed off the
                        ' paper, even for a moment.
                        CheckPos(nX, nY, cUCover.Width, cUCover.Height)


                        If cUCover.IsLine = genumCoverItemLineFlg.eNone Then
                            cUCover.SetBounds(nX, nY, 0, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y)
                        Else
                            cUCover.SetBounds(nX, nY, 0, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y)
                        End If

                        ' The stored positions are updated after the control moves, and the next
                        ' call adds its offset to these new values.
                        .X1ShowPos = nX
                        .Y1ShowPos = nY

                    End If
                End With
            End If
        Next
        If Err.Number Then Err.Clear()
    End Sub


End Class
