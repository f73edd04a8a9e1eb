' Handles editing of the cover items on the paper surface of FormTop: keyboard commands in design
' mode, painting the background and grid dots, and resizing the selected item with the eight
' handle labels in lblEdges. A handle drag runs MouseDown, then MouseMove, then MouseUp, and they
' pass state through shared fields. mlHandleClickX/Y hold the grab point, mcDragRect holds the
' rectangle being built, shpDrag draws it, and mbDragState says whether the drag is still live.
' Lines are dragged by endpoint, with mlLineMove as the moving end and mlLineStand as the fixed
' end; other items are dragged by edge. Only MouseUp writes the result back to the item in
' uCovers, after recording undo data, and an Escape press in KeyDown can void it by clearing
' mbDragState.
Option Strict Off
Option Explicit On
Partial Friend Class FormTop
    Inherits System.Windows.Forms.Form

#Region "フィールド"

#End Region

#Region "フォームイベント"

    ''' <summary>
    ''' Acts only in design mode. mnCurrentUCover above zero means an item is selected, and item
    ''' slots in uCovers are used from 1. Errors are swallowed by On Error Resume Next and cleared
    ''' at the end.
    ''' </summary>
    Private Sub FormTop_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        On Error Resume Next

        If geWorkMode = genumWorkMode.eDesign Then
            Select Case e.KeyCode
                Case System.Windows.Forms.Keys.Escape
                    ' With the pointer tool, Escape cancels a handle drag in progress: clearing
                    ' mbDragState makes lblEdge_MouseUp discard the dragged rectangle. With any
                    ' other tool, Escape switches back to the pointer.
                    If meToolButton = genumToolButton.ePointer Then
                        If mbDragState Then
                            mbDragState = False
                            RefreshCurrentCtr()
                        End If
                    Else
                        frmTool.ButtonIndex = genumToolButton.ePointer
                    End If

                Case System.Windows.Forms.Keys.Delete
                    If mnCurrentUCover > 0 Then
                        ' Deletion goes through the main form's Edit menu handler, so it follows
                        ' the same path as the menu command.
                        frmMain.mnuEditDel_Click(Nothing, New System.EventArgs())
                    End If

                Case System.Windows.Forms.Keys.Left, System.Windows.Forms.Keys.Up, System.Windows.Forms.Keys.Right, System.Windows.Forms.Keys.Down
                    '//表紙が選択されている状態なら、それを動かす。
                    If mnCurrentUCover > 0 Then
                        ' Undo data is saved before the nudge, so a single arrow press can be
                        ' undone.
                        Call SetUndoData(genumUndoFlag.eUndoMove)

                        MoveCtrKeyDown(CInt(e.KeyCode))
                    Else
                        '//単純にスクロール

                        Select Case e.KeyCode
                            Case System.Windows.Forms.Keys.Left
                                ' The scroll step is SmallChange, and the value is clamped to 0 at
                                ' the low end.
                                If scrH.Value - scrH.SmallChange < 0 Then
                                    scrH.Value = 0
                                Else
                                    scrH.Value = scrH.Value - scrH.SmallChange
                                End If
                            Case System.Windows.Forms.Keys.Up
                                If scrV.Value - scrV.SmallChange < 0 Then
                                    scrV.Value = 0
                                Else
                                    scrV.Value = scrV.Value - scrV.SmallChange
                                End If
                            Case System.Windows.Forms.Keys.Right
                                ' The largest value a user can reach on a WinForms scroll bar is
                                ' Maximum - LargeChange + 1, so the step is clamped there. For
                                ' example, Maximum 1000, LargeChange 100, Value 895 and
                                ' SmallChange 10 give 905 > 901, so Value becomes 901.
                                If scrH.Value + scrH.SmallChange > scrH.Maximum - scrH.LargeChange + 1 Then
                                    scrH.Value = scrH.Maximum - scrH.LargeChange + 1
                                Else
                                    scrH.Value = scrH.Value + scrH.SmallChange
                                End If
                            Case System.Windows.Forms.Keys.Down
                                If scrV.Value + scrV.SmallChange > scrV.Maximum - scrV.LargeChange + 1 Then
                                    scrV.Value = scrV.Maximum - scrV.LargeChange + 1
                                Else
                                    scrV.Value = scrV.Value + scrV.SmallChange
                                End If
                        End Select

                    End If

                Case System.Windows.Forms.Keys.F2
                    If mnCurrentUCover > 0 Then
                        ' F2 starts editing only for items whose kind classifies as text. It calls
                        ' the same handler as a double-click on the item.
                        If ClassifyKind(uCovers(mnCurrentUCover).Kind) = genumCoverItemKind.eText Then
                            Call uCover_DblClick(uCovers(mnCurrentUCover), Nothing)
                        End If
                    End If
            End Select
        End If

        ' Any error left over from the statements run under Resume Next is cleared before
        ' returning.
        If Err.Number <> 0 Then

            Err.Clear()
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Locks or unlocks editing. It stores the flag in mbEditLock and disables all eight handle
    ''' labels while locked, so no resize drag can start. It then lets CheckEnabledMenuEdit update
    ''' the Edit menu. bLock is passed ByRef but is only read.
    ''' </summary>
    Friend Sub SetEditLock(ByRef bLock As Boolean)
        On Error Resume Next
        '//表紙上のライン(選択ハンドル)を隠す/表示する

        Dim j As Integer

        mbEditLock = bLock

        For j = 0 To 7
            lblEdges(j).Enabled = Not bLock
        Next

        '//編集(&E)メニュー・コピー、切り取り有効調整
        Call CheckEnabledMenuEdit()

        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Paints the paper background and, when enabled, the snap grid onto g. It returns at once in
    ''' print mode, so printed output carries neither.
    ''' </summary>
    Private Sub DrawGrid(g As System.Drawing.Graphics)
        On Error Resume Next

        Dim wx As Single
        Dim wy As Single
        Dim wX1 As Integer
        Dim wY1 As Integer
        Dim wX2 As Integer
        Dim wY2 As Integer

        Dim GridPen As System.Drawing.Pen
        Dim cGrid As Decimal

        If geAppMode = genumAppMode.ePrint Then
            Return
        End If

        ' dlgOption(0) holds the paper color as an OLE color value.
        picPaper.BackColor = ColorTranslator.FromOle(dlgOption(0))

        If imgBackPic.Image Is Nothing Then
            picPaper.BackgroundImageLayout = ImageLayout.None

            picPaper.BackgroundImage = Nothing

        Else
            Dim nOffsetX As Integer = (gtPrintStyle.nPhysicalPageWidth - gtPrintStyle.nPageWidth) * (imgBackPic.Width / gtPrintStyle.nPhysicalPageWidth) / 2

            Dim nOffsetY As Integer = (gtPrintStyle.nPhysicalPageHeight - gtPrintStyle.nPageHeight) * (imgBackPic.Height / gtPrintStyle.nPhysicalPageHeight) / 2

            ' The background picture is stretched over the whole client area of picPaper.
            g.DrawImage(imgBackPic.Image, 0, 0, picPaper.ClientRectangle.Width, picPaper.ClientRectangle.Height)
        End If

        If dlgOption.ShowGrid = True Then
            ' The grid color is the paper color XORed with white in OLE form, which inverts each
            ' RGB channel so the dots stand out from the paper. For example, white paper gives
            ' black dots.
            GridPen = New System.Drawing.Pen(ColorTranslator.FromOle(dlgOption(0) Xor ColorTranslator.ToOle(Color.White)), 1)
                ' Grid spacing in pixels is the drag unit converted from mm to pixels and then
                ' scaled by the edit zoom.
                cGrid = GetScaleMmToPixels(dlgOption.DragUnit) * gcZoomEditPer
                wX1 = 0

                wY1 = 0

                wX2 = picPaper.Width
                wY2 = picPaper.Height
                ' The first row and column sit one step in from the top-left corner. For example,
                ' a spacing of 10 on a 30x20 paper puts dots at x = 10, 20, 30 and y = 10, 20.
                wy = wY1 + cGrid
                ' The spacing must be positive, or the loops below would never advance.
                If cGrid > 0 Then
                    Do While wy <= wY2
                        wx = wX1 + cGrid
                        Do While wx <= wX2
                            g.DrawLine(GridPen, CInt(wx), CInt(wy), CInt(wx) + 0.1!, CInt(wy))

                            wx = wx + cGrid

                        Loop
                        wy = wy + cGrid
                    Loop
                End If
                If GridPen IsNot Nothing Then GridPen.Dispose()
        End If

        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Starts a handle drag on a left press. The handle index comes from the label's Tag, in the
    ''' layout lblEdge_MouseMove uses: 0 top-left, 1 top, 2 top-right, 3 right, 4 bottom-right, 5
    ''' bottom, 6 bottom-left, 7 left.
    ''' </summary>
    Private Sub lblEdge_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs)
        On Error Resume Next

        Dim Index As Integer = ThatsNullInt(TryCast(sender, System.Windows.Forms.Label).Tag)

        If (e.Button And MouseButtons.Left) = MouseButtons.Left Then

            ' This is the grab point inside the handle; MouseMove and MouseUp measure the drag
            ' against it.
            mlHandleClickX = e.X
            mlHandleClickY = e.Y

            mbDragState = True

            Me.ShowEdge(0)

            ' The drag rectangle starts as the item's position and size, with X2ShowPos and
            ' Y2ShowPos acting as width and height. Line items get one extra pixel in each
            ' direction.
            If mnCurrentUCover > 0 Then
                If uCovers(mnCurrentUCover).IsLine() = genumCoverItemLineFlg.eNone Then
                    mcDragRect.LeftPos = uCovers(mnCurrentUCover).X1ShowPos
                    mcDragRect.Top = uCovers(mnCurrentUCover).Y1ShowPos
                    mcDragRect.Width = uCovers(mnCurrentUCover).X2ShowPos
                    mcDragRect.Height = uCovers(mnCurrentUCover).Y2ShowPos
                Else
                    mcDragRect.LeftPos = uCovers(mnCurrentUCover).X1ShowPos
                    mcDragRect.Top = uCovers(mnCurrentUCover).Y1ShowPos
                    mcDragRect.Width = uCovers(mnCurrentUCover).X2ShowPos + 1
                    mcDragRect.Height = uCovers(mnCurrentUCover).Y2ShowPos + 1
                End If

                ' For a line, the pressed corner handle decides which end moves. mlLineMove gets
                ' that corner and mlLineStand gets the opposite corner, which stays fixed. For
                ' example, X1=100, Y1=50, X2=40, Y2=30 with handle 2 gives a moving end of
                ' (140,50) and a fixed end of (100,80). Edge handles leave both pairs as they
                ' were.
                Select Case uCovers(mnCurrentUCover).IsLine()
                    Case genumCoverItemLineFlg.eLine
                        Select Case Index
                            Case 0
                                mlLineMoveX = ThatsNullInt(uCovers(mnCurrentUCover).X1ShowPos)
                                mlLineMoveY = ThatsNullInt(uCovers(mnCurrentUCover).Y1ShowPos)
                                mlLineStandX = (ThatsNullInt(uCovers(mnCurrentUCover).X1ShowPos) + ThatsNullInt(uCovers(mnCurrentUCover).X2ShowPos))
                                mlLineStandY = (ThatsNullInt(uCovers(mnCurrentUCover).Y1ShowPos) + ThatsNullInt(uCovers(mnCurrentUCover).Y2ShowPos))
                            Case 2
                                mlLineMoveX = (ThatsNullInt(uCovers(mnCurrentUCover).X1ShowPos) + ThatsNullInt(uCovers(mnCurrentUCover).X2ShowPos))
                                mlLineMoveY = ThatsNullInt(uCovers(mnCurrentUCover).Y1ShowPos)
                                mlLineStandX = ThatsNullInt(uCovers(mnCurrentUCover).X1ShowPos)
                                mlLineStandY = (ThatsNullInt(uCovers(mnCurrentUCover).Y1ShowPos) + ThatsNullInt(uCovers(mnCurrentUCover).Y2ShowPos))
                            Case 4
                                mlLineMoveX = (ThatsNullInt(uCovers(mnCurrentUCover).X1ShowPos) + ThatsNullInt(uCovers(mnCurrentUCover).X2ShowPos))
                                mlLineMoveY = (ThatsNullInt(uCovers(mnCurrentUCover).Y1ShowPos) + ThatsNullInt(uCovers(mnCurrentUCover).Y2ShowPos))
                                mlLineStandX = ThatsNullInt(uCovers(mnCurrentUCover).X1ShowPos)
                                mlLineStandY = ThatsNullInt(uCovers(mnCurrentUCover).Y1ShowPos)
                            Case 6
                                mlLineMoveX = ThatsNullInt(uCovers(mnCurrentUCover).X1ShowPos)
                                mlLineMoveY = (ThatsNullInt(uCovers(mnCurrentUCover).Y1ShowPos) + ThatsNullInt(uCovers(mnCurrentUCover).Y2ShowPos))
                                mlLineStandX = (ThatsNullInt(uCovers(mnCurrentUCover).X1ShowPos) + ThatsNullInt(uCovers(mnCurrentUCover).X2ShowPos))
                                mlLineStandY = ThatsNullInt(uCovers(mnCurrentUCover).Y1ShowPos)
                        End Select
                        shpDrag.Mode = genumCoverItemLineFlg.eLine
                        ' The line's current Align is carried in shpDrag.Muki. MouseMove
                        ' recomputes it, and MouseUp may store it back.
                        shpDrag.Muki = ThatsNullInt(uCovers(mnCurrentUCover).Align)
                    Case genumCoverItemLineFlg.eBox
                        shpDrag.Mode = genumCoverItemLineFlg.eBox
                    Case Else
                        shpDrag.Mode = genumCoverItemLineFlg.eNone
                End Select
            End If

            If shpDrag.Mode = genumCoverItemLineFlg.eNone Then
                ' The outline is drawn 2 pixels outside the rectangle on every side.
                shpDrag.SetBounds(mcDragRect.LeftPos - 2, mcDragRect.Top - 2, mcDragRect.Width + 4, mcDragRect.Height + 4)
            Else
                shpDrag.SetBounds(mcDragRect.LeftPos - 2, mcDragRect.Top - 2, mcDragRect.Width + 4, mcDragRect.Height + 4)
            End If

            shpDrag.Visible = True
            shpDrag.BringToFront()

            ' Arms the drag timer state, which MouseMove checks before calling MoveScreenDrag.
            mbDragTimerOn = True
            mwDragTime = Microsoft.VisualBasic.DateAndTime.Timer

            Dim Ctr As Integer
            ' The handles are raised above shpDrag, which was just brought to the front, so they
            ' stay drawn above the outline.
            For Ctr = 0 To 7
                lblEdges(Ctr).BringToFront()
            Next

            Refresh()

        End If

        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Updates the drag rectangle and the outline as a handle moves, and shows the new position or
    ''' size in mm.
    ''' </summary>
    Private Sub lblEdge_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        On Error Resume Next
        Dim Index As Integer = ThatsNullInt(TryCast(sender, System.Windows.Forms.Label).Tag)
        ' MouseDown hides the handles, and Mono gives a hidden handle's mouse events the coordinates
        ' of the window under the pointer, so the pointer is read relative to the handle, as
        ' Windows gives it.
        Dim p As Point = lblEdges(Index).PointToClient(MousePosition)
        e = New System.Windows.Forms.MouseEventArgs(e.Button, e.Clicks, p.X, p.Y, e.Delta)

        Dim wLeft As Integer
        Dim wTop As Integer
        Dim wWidth As Integer
        Dim wHeight As Integer
        Dim wX2 As Integer
        Dim wY2 As Integer
        Dim bX As Boolean
        Dim bY As Boolean
        Dim wCaption As String
        Dim wCopy As UserCover = Nothing

        If (e.Button And MouseButtons.Left) = MouseButtons.Left Then

            ' This is the handle's new top-left corner in the parent: its current position plus
            ' how far the pointer has moved from the grab point.
            wLeft = lblEdges(Index).Left + e.X - mlHandleClickX
            wTop = lblEdges(Index).Top + e.Y - mlHandleClickY

            If mnCurrentUCover > 0 Then
                wCopy = uCovers(mnCurrentUCover)
            End If

            ' A move of more than 4 pixels along an axis counts as a drag on that axis. A smaller
            ' move keeps the item's own coordinate, so a slight wobble does not shift the edge.
            bX = System.Math.Abs(e.X - mlHandleClickX) > 4
            bY = System.Math.Abs(e.Y - mlHandleClickY) > 4

            wWidth = lblEdges(Index).Width
            wHeight = lblEdges(Index).Height

            If shpDrag.Mode = genumCoverItemLineFlg.eNone OrElse shpDrag.Mode = genumCoverItemLineFlg.eBox Then
                '//オブジェクトの四隅の点をドラッグするとき
                Select Case Index
                    ' Each edge is taken from the handle side that faces the item. A left or top
                    ' edge comes from the handle's right or bottom side (wLeft + wWidth, wTop +
                    ' wHeight), and a right or bottom edge from its left or top side. Every new
                    ' value passes through dlgOption.RoundUnit.
                    Case 0
                        If bX Then
                            mcDragRect.LeftPos = dlgOption.RoundUnit(wLeft + wWidth, 0D)
                        Else
                            mcDragRect.LeftPos = wCopy.X1ShowPos
                        End If

                        If bY Then
                            mcDragRect.Top = dlgOption.RoundUnit(wTop + wHeight, 0D)
                        Else
                            mcDragRect.Top = wCopy.Y1ShowPos
                        End If

                    ' Edge handles 1, 3, 5 and 7 change one edge only; corner handles change two.
                    Case 1
                        If bY Then
                            mcDragRect.Top = dlgOption.RoundUnit(wTop + wHeight, 0D)
                        Else
                            mcDragRect.Top = wCopy.Y1ShowPos
                        End If
                    Case 2
                        If bY Then
                            mcDragRect.Top = dlgOption.RoundUnit(wTop + wHeight, 0D)
                        Else
                            mcDragRect.Top = wCopy.Y1ShowPos
                        End If
                        If bX Then
                            mcDragRect.RightPos = dlgOption.RoundUnit(wLeft, 0D)
                        Else
                            ' With no drag on this axis, the right edge falls back to X1ShowPos
                            ' plus the width held in X2ShowPos.
                            mcDragRect.RightPos = wCopy.X1ShowPos + ThatsNullInt(wCopy.X2ShowPos)
                        End If
                    Case 3
                        If bX Then
                            mcDragRect.RightPos = dlgOption.RoundUnit(wLeft, 0D)
                        Else
                            mcDragRect.RightPos = wCopy.X1ShowPos + ThatsNullInt(wCopy.X2ShowPos)
                        End If
                    Case 4
                        If bX Then
                            mcDragRect.RightPos = dlgOption.RoundUnit(wLeft, 0D)
                        Else
                            mcDragRect.RightPos = wCopy.X1ShowPos + ThatsNullInt(wCopy.X2ShowPos)
                        End If

                        If bY Then
                            mcDragRect.Bottom = dlgOption.RoundUnit(wTop, 0D)
                        Else
                            mcDragRect.Bottom = wCopy.Y1ShowPos + ThatsNullInt(wCopy.Y2ShowPos)
                        End If
                    Case 5
                        If bY Then
                            mcDragRect.Bottom = dlgOption.RoundUnit(wTop, 0D)
                        Else
                            mcDragRect.Bottom = wCopy.Y1ShowPos + ThatsNullInt(wCopy.Y2ShowPos)
                        End If
                    Case 6
                        If bX Then
                            mcDragRect.LeftPos = dlgOption.RoundUnit(wLeft + wWidth, 0D)
                        Else
                            mcDragRect.LeftPos = wCopy.X1ShowPos
                        End If

                        If bY Then
                            mcDragRect.Bottom = dlgOption.RoundUnit(wTop, 0D)
                        Else
                            mcDragRect.Bottom = wCopy.Y1ShowPos + ThatsNullInt(wCopy.Y2ShowPos)
                        End If
                    Case 7
                        If bX Then
                            mcDragRect.LeftPos = dlgOption.RoundUnit(wLeft + wWidth, 0D)
                        Else
                            mcDragRect.LeftPos = wCopy.X1ShowPos
                        End If

                End Select
            Else
                '//線がドラッグされるとき
                If bX Then
                    ' The moving end follows the pointer's movement from the grab point and is
                    ' passed through RoundUnit. An axis moved 4 pixels or less keeps its start
                    ' value.
                    wX2 = dlgOption.RoundUnit(mlLineMoveX + e.X - mlHandleClickX, 0D)
                Else
                    wX2 = mlLineMoveX
                End If
                If bY Then
                    wY2 = dlgOption.RoundUnit(mlLineMoveY + e.Y - mlHandleClickY, 0D)
                Else
                    wY2 = mlLineMoveY
                End If

                ' The rectangle is rebuilt with the fixed end as one corner and the moving end as
                ' the opposite corner, on whichever side it lies. Muki is 0 when the line runs
                ' top-left to bottom-right and 1 when it runs bottom-left to top-right. For
                ' example, fixed end (100,100) and moving end (60,140) give LeftPos 60, Top 100,
                ' Width 40, Height 40 and Muki 1.
                If wX2 >= mlLineStandX Then
                    If wY2 >= mlLineStandY Then
                        mcDragRect.LeftPos = mlLineStandX
                        mcDragRect.Top = mlLineStandY
                        mcDragRect.Width = wX2 - mlLineStandX
                        mcDragRect.Height = wY2 - mlLineStandY
                        shpDrag.Muki = 0

                    Else
                        mcDragRect.LeftPos = mlLineStandX
                        mcDragRect.Top = wY2
                        mcDragRect.Width = wX2 - mlLineStandX
                        mcDragRect.Height = mlLineStandY - wY2
                        shpDrag.Muki = 1

                    End If

                Else
                    If wY2 >= mlLineStandY Then
                        mcDragRect.LeftPos = wX2
                        mcDragRect.Top = mlLineStandY
                        mcDragRect.Width = mlLineStandX - wX2
                        mcDragRect.Height = wY2 - mlLineStandY
                        shpDrag.Muki = 1

                    Else
                        mcDragRect.LeftPos = wX2
                        mcDragRect.Top = wY2
                        mcDragRect.Width = mlLineStandX - wX2
                        mcDragRect.Height = mlLineStandY - wY2
                        shpDrag.Muki = 0

                    End If

                End If
            End If

            mcDragRect.CheckSize()

            If shpDrag.Mode = genumCoverItemLineFlg.eNone OrElse shpDrag.Mode = genumCoverItemLineFlg.eBox Then
                shpDrag.SetBounds(mcDragRect.LeftPos - 2, mcDragRect.Top - 2, mcDragRect.Width + 4, mcDragRect.Height + 4)

                ' The status text names only the values this handle changes, converted from zoomed
                ' pixels to mm with one decimal. For example, a Width of 200 at zoom 2 is 100
                ' pixels before conversion.
                Select Case Index
                    Case 0
                        wCaption = "左位置 = " & FormatNumericDecimal(GetScalePixelsToMm(CInt(mcDragRect.LeftPos / gcZoomEditPer)), "0.0") & "㎜ , " &
                            "上位置 = " & FormatNumericDecimal(GetScalePixelsToMm(CInt(mcDragRect.Top / gcZoomEditPer)), "0.0") & "㎜"
                    Case 1
                        wCaption = "上位置 = " & FormatNumericDecimal(GetScalePixelsToMm(CInt(mcDragRect.Top / gcZoomEditPer)), "0.0") & "㎜"
                    Case 2
                        wCaption = "上位置 = " & FormatNumericDecimal(GetScalePixelsToMm(CInt(mcDragRect.Top / gcZoomEditPer)), "0.0") & "㎜ , " &
                            "幅 = " & FormatNumericDecimal(GetScalePixelsToMm(CInt(mcDragRect.Width / gcZoomEditPer)), "0.0") & "㎜"
                    Case 3
                        wCaption = "幅 = " & FormatNumericDecimal(GetScalePixelsToMm(CInt(mcDragRect.Width / gcZoomEditPer)), "0.0") & "㎜"
                    Case 4
                        wCaption = "幅 =" & FormatNumericDecimal(GetScalePixelsToMm(CInt(mcDragRect.Width / gcZoomEditPer)), "0.0") & "㎜ , " &
                            "高さ =" & FormatNumericDecimal(GetScalePixelsToMm(CInt(mcDragRect.Height / gcZoomEditPer)), "0.0") & "㎜"
                    Case 5
                        wCaption = "高さ =" & FormatNumericDecimal(GetScalePixelsToMm(CInt(mcDragRect.Height / gcZoomEditPer)), "0.0") & "㎜"
                    Case 6
                        wCaption = "左位置 = " & FormatNumericDecimal(GetScalePixelsToMm(CInt(mcDragRect.LeftPos / gcZoomEditPer)), "0.0") & "㎜ , " &
                            "高さ = " & FormatNumericDecimal(GetScalePixelsToMm(CInt(mcDragRect.Height / gcZoomEditPer)), "0.0") & "㎜"
                    Case 7
                        wCaption = "左位置 = " & FormatNumericDecimal(GetScalePixelsToMm(CInt(mcDragRect.LeftPos / gcZoomEditPer)), "0.0") & "㎜"
                    Case Else
                        wCaption = ""
                End Select
            Else
                shpDrag.SetBounds(mcDragRect.LeftPos - 2, mcDragRect.Top - 2, mcDragRect.Width + 4, mcDragRect.Height + 4)

                ' For a line, both width and height are shown, since moving an end can change
                ' both.
                wCaption = "幅 = " & FormatNumericDecimal(GetScalePixelsToMm(CInt(mcDragRect.Width / gcZoomEditPer)), "0.0") & "㎜" &
                    " , " & "高さ = " & FormatNumericDecimal(GetScalePixelsToMm(CInt(mcDragRect.Height / gcZoomEditPer)), "0.0") & "㎜"

            End If

            Refresh()

            Call ShowInfo(wCaption)

            ' MoveScreenDrag is called on each move only while the drag timer state set in
            ' MouseDown is on.
            If mbDragTimerOn = True Then Call MoveScreenDrag()

        End If

        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub


    ''' <summary>
    ''' Ends a handle drag. It writes the dragged rectangle back to the selected item, records undo
    ''' data, repositions the item and its handles, and clears the drag state.
    ''' </summary>
    Private Sub lblEdge_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        On Error Resume Next
        Dim Index As Integer = ThatsNullInt(TryCast(sender, System.Windows.Forms.Label).Tag)
        ' The pointer relative to the handle, as in lblEdge_MouseMove.
        Dim p As Point = lblEdges(Index).PointToClient(MousePosition)
        e = New System.Windows.Forms.MouseEventArgs(e.Button, e.Clicks, p.X, p.Y, e.Delta)

        Dim bX As Boolean
        Dim bY As Boolean
        Dim aCopy As UserCover = Nothing

        If (e.Button And MouseButtons.Left) = MouseButtons.Left Then

            ' The same 4-pixel rule as in MouseMove decides which axes changed. Edge handles 1 and
            ' 5 can change only Y, and 3 and 7 only X.
            Select Case Index
                Case 0, 2, 4, 6
                    bX = (System.Math.Abs(e.X - mlHandleClickX) > 4)
                    bY = (System.Math.Abs(e.Y - mlHandleClickY) > 4)
                Case 1
                    bX = False
                    bY = (System.Math.Abs(e.Y - mlHandleClickY) > 4)

                Case 3
                    bX = (System.Math.Abs(e.X - mlHandleClickX) > 4)
                    bY = False

                Case 5
                    bX = False
                    bY = (System.Math.Abs(e.Y - mlHandleClickY) > 4)

                Case 7
                    bX = (System.Math.Abs(e.X - mlHandleClickX) > 4)
                    bY = False

            End Select

            ' A drag cancelled with Escape writes nothing back to the item.
            If Not mbDragState Then
                bX = False
                bY = False
            End If

            ' This is the rectangle's position before CheckSize runs and before it is reloaded
            ' from the item. The item control is moved only if the reloaded position differs from
            ' it.
            Dim wLeft As Integer = mcDragRect.LeftPos
            Dim wTop As Integer = mcDragRect.Top

            mcDragRect.CheckSize()

            If mnCurrentUCover > 0 Then
                aCopy = uCovers(mnCurrentUCover)
            End If

            ' Align is written from shpDrag.Muki only for items of Kind 0, and only when the drag
            ' was not cancelled.
            If ThatsNullInt(aCopy.Kind) = 0 AndAlso mbDragState Then
                aCopy.Align = shpDrag.Muki
            End If

            Call SetUndoData(genumUndoFlag.eUndoMove)

            ' Non-line items take each axis separately: the width or height and the left or top,
            ' with the control's Left or Top following. Lines take all four values as soon as
            ' either axis moved, and their control is moved to the new corner.
            If aCopy.IsLine() = genumCoverItemLineFlg.eNone Then
                If bX Then
                    aCopy.X2ShowPos = mcDragRect.Width
                    aCopy.X1ShowPos = mcDragRect.LeftPos
                    aCopy.Left = aCopy.X1ShowPos
                End If
                If bY Then
                    aCopy.Y2ShowPos = mcDragRect.Height
                    aCopy.Y1ShowPos = mcDragRect.Top
                    aCopy.Top = aCopy.Y1ShowPos
                End If
            Else
                If bX OrElse bY Then
                    aCopy.X1ShowPos = mcDragRect.LeftPos
                    aCopy.X2ShowPos = mcDragRect.Width
                    aCopy.Y1ShowPos = mcDragRect.Top
                    aCopy.Y2ShowPos = mcDragRect.Height

                    aCopy.SetBounds(aCopy.X1ShowPos, aCopy.Y1ShowPos, 0, 0, System.Windows.Forms.BoundsSpecified.Location)
                End If

            End If
            ' Check97Height runs for eGridT items after resizing and before the rectangle is read
            ' back from the item.
            If aCopy.Kind = genumCoverItemKind.eGridT Then
                Call Check97Height(aCopy, True)
            End If
            ' mcDragRect is reloaded from the item, with the same extra pixel for lines as in
            ' MouseDown, so it matches what was stored.
            If uCovers(mnCurrentUCover).IsLine() = genumCoverItemLineFlg.eNone Then
                mcDragRect.LeftPos = aCopy.X1ShowPos
                mcDragRect.Top = aCopy.Y1ShowPos
                mcDragRect.Width = aCopy.X2ShowPos
                mcDragRect.Height = aCopy.Y2ShowPos
            Else
                mcDragRect.LeftPos = aCopy.X1ShowPos
                mcDragRect.Top = aCopy.Y1ShowPos
                mcDragRect.Width = aCopy.X2ShowPos + 1
                mcDragRect.Height = aCopy.Y2ShowPos + 1
            End If

            If (wLeft <> mcDragRect.LeftPos) Or (wTop <> mcDragRect.Top) Then
                aCopy.SetBounds(aCopy.Value(genumCovProp.eX1ShowPos), aCopy.Value(genumCovProp.eY1ShowPos), 0, 0, System.Windows.Forms.BoundsSpecified.Location)
            End If
            ' eGridT items pass a different value to ShowEdge than other kinds.
            If aCopy.Kind = genumCoverItemKind.eGridT Then
                Call ShowEdge(4)
            Else
                Call ShowEdge(&H1FF)
            End If

            shpDrag.Visible = False
            mbDragTimerOn = False

            ' The save flag is set only if the drag was not cancelled with Escape.
            If mbDragState Then
                glNeedSave0 = 1
            End If
            mbDragState = False
            Refresh()
            Call RefreshLine()
            Call ShowInfo("")
            Call ShowProp()

        End If

        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Returns the font size used by the most text items, counting only sizes 1 to 50. A tie goes
    ''' to the smaller size, because only a strictly larger count replaces the current pick. If the
    ''' pick is 1, 12 is returned instead; this covers both having no counted text items and size 1
    ''' genuinely being most common. For example, sizes 10, 10 and 14 give 10.
    ''' </summary>
    Private Function GetPopularFontSize() As Integer
        On Error Resume Next
        Dim i As Integer
        Dim aryCurrentSize(50) As Integer
        Dim wMax As Integer

        ' Counting starts at slot 1, as item indices do elsewhere in this file.
        For i = 1 To uCovers.Length - 1
            If ThatsNullInt(uCovers(i).Kind) = genumCoverItemKind.eText Then
                If ThatsNullInt(uCovers(i).FontSize) >= 1 AndAlso ThatsNullInt(uCovers(i).FontSize) <= 50 Then
                    aryCurrentSize(ThatsNullInt(uCovers(i).FontSize)) = aryCurrentSize(ThatsNullInt(uCovers(i).FontSize)) + 1
                End If
            End If
        Next

        wMax = 1
        For i = 1 To 50
            If aryCurrentSize(i) > aryCurrentSize(wMax) Then
                wMax = i
            End If
        Next
        If wMax = 1 Then wMax = 12
        GetPopularFontSize = wMax

        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Function

    ''' <summary>
    ''' Handles a left press on the paper in design mode according to the current tool.
    ''' </summary>
    Private Sub picPaper_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picPaper.MouseDown
        On Error Resume Next
        Dim wKind As Integer
        Dim wFlg As Integer

        If (e.Button And MouseButtons.Left) = MouseButtons.Left Then

            ' The selection click point is reset to -1 on every left press and is set again only
            ' for the pointer tool.
            mlSelectCtrClickX = -1
            mlSelectCtrClickY = -1

            If geWorkMode = genumWorkMode.eDesign Then
                Select Case meToolButton
                    Case genumToolButton.ePointer
                        ' DragEnd runs before the new click point is stored.
                        Call DragEnd()

                        mlSelectCtrClickX = e.X
                        mlSelectCtrClickY = e.Y

                        ' The property window's item list is filled the first time it is found
                        ' empty.
                        If frmProp.cboItem.Items.Count = 0 Then
                            Call GetItems(True)
                        End If

                    Case genumToolButton.eTextDB
                        ' The text tool asks for the kind and flag of the new item. The item is
                        ' added at the click point only if both are 0 or more, and cancelling the
                        ' dialog switches back to the pointer.
                        Using f As New DialogEditCoverItemKind
                            f.NewObject = True
                            f.Nidan = dlgStyle.Nidan

                            If f.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                                wKind = f.Kind
                                wFlg = f.Flg
                                If wKind >= 0 And wFlg >= 0 Then
                                    Call AddUCover(e.X, e.Y, wKind, wFlg)
                                    Me.Refresh()
                                    glNeedSave0 = 1
                                End If

                            Else
                                frmTool.ButtonIndex = genumToolButton.ePointer
                            End If

                        End Using

                    Case Else
                        ' Other tools add an item at the click point with -1 for both kind and
                        ' flag, and mark the cover as needing saving.
                        Call AddUCover(e.X, e.Y, -1, -1)
                        Me.Refresh()
                        glNeedSave0 = 1
                End Select
            End If
        End If

        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

End Class
