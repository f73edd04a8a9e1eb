' Fills a chain of category grids from the Cri database and lays out the form around a draggable
' splitter. Category IDs carry the hierarchy. Big rows have ID MOD 10000 = 1 and go into
' gridGroup1. Middle rows have ID MOD 100 = 1 and go into gridGroup2. Small rows are every ID
' within 100 of their middle ID and go into gridGroup3. All loaders read geCriKind to choose
' between Cri_Ind and Cri_IndKB, and they share mbNoneRowColChange and gbStaffMode. The splitter
' handlers move picSplit and then call frmTop_Resize, and AfterEdit writes edited names back to
' the same tables and sets gbNeedSave.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic

Partial Friend Class formTop
    Inherits System.Windows.Forms.Form

    '------------
    '変数定義
    '------------


    '-----------------------------------------
    '   木造製品大分類読込み
    '-----------------------------------------
    Private Sub LoadWoodSubBig()

        ' With On Error Resume Next, a failing query or grid access skips only that statement and
        ' the method carries on; the error is shown at the end only in staff mode, then cleared.
        On Error Resume Next

        Dim lRow As Integer
        Dim iCnt As Integer

        With gridGroup1
            .BeginUpdate()
            ' Cutting Rows.Count back to Rows.Fixed removes the data rows but keeps the header
            ' rows, so each load replaces the grid contents instead of appending.
            .Rows.Count = .Rows.Fixed
            ' Only codes whose last four characters are 0000 count as top-level rows; for example
            ' a code 1230000 is loaded and 1230001 is not.
            Dim strSQL As String = "SELECT * FROM WoodySub WHERE RIGHT([CODE],4)='0000' ORDER BY [Code];"
            Using rdo As DataTable = gclsDbCri.DataTable(strSQL)
                If rdo IsNot Nothing Then
                    If rdo.Rows.Count > 0 Then
                        ' The grid grows once by the result's row count, and the loop then fills
                        ' from the first data row down.
                        .Rows.Count += rdo.Rows.Count
                        lRow = .Rows.Fixed
                        For iCnt = 0 To rdo.Rows.Count - 1
                            ' Column 0 holds only the first seven characters of the code, and
                            ' column 1 holds the name.
                            .Item(lRow, 0) = VB.Left(ThatsNull(rdo.Rows(iCnt).Item("Code")), 7)
                            .Item(lRow, 1) = ThatsNull(rdo.Rows(iCnt).Item("cName"))
                            lRow += 1
                        Next
                    End If
                End If
            End Using
            ' The first data row is selected only when at least one row was loaded, and
            ' mbNoneRowColChange stays True only while .Row is assigned, so any code reading it
            ' during that row change sees a move made by loading.
            If .Rows.Count > .Rows.Fixed Then
                mbNoneRowColChange = True
                .Row = .Rows.Fixed
                mbNoneRowColChange = False
            End If

            ' In staff mode the middle and small grids get their rows set invisible after the wood
            ' categories load.
            If gbStaffMode Then
                SetGridAllRowVisible(gridGroup2, False)
                SetGridAllRowVisible(gridGroup3, False)
            End If
            .EndUpdate()
        End With

        ' Err.Number is used as a Boolean here, so any non-zero error code counts as a failure.
        If Err.Number Then
            If gbStaffMode Then MsgBox(Err.Description, MsgBoxStyle.Critical, "LoadWoodSubBig")
            Err.Clear()
        End If

    End Sub


    '-----------------------------------------
    '   C積大分類読込み
    '-----------------------------------------
    Private Sub LoadCriBig(ByRef eKind As genumCriKind)

        On Error Resume Next

        Dim lRow As Integer
        Dim iCnt As Integer
        Dim strSQL As String = ""

        With gridGroup1
            .BeginUpdate()

            .Rows.Count = .Rows.Fixed

            'データベース名等が異なるため　SQL文を設定
            Select Case eKind
                Case genumCriKind.eRoumu
                    strSQL = "SELECT * FROM Cri_Ind WHERE ([ID] MOD 10000=1) AND (LEFT(StrtCode,2)='81') ORDER BY [ID];"
                Case genumCriKind.eSizaiSekisan
                    strSQL = "SELECT * FROM Cri_Ind WHERE ([ID] MOD 10000=1) AND ((Left(StrtCode, 4)>='0001' And LEFT(StrtCode, 4)<'8100') OR LEFT(StrtCode, 2) = '85' OR LEFT(StrtCode, 2) = '87' OR (LEFT(StrtCode,4)>='8900' And LEFT(StrtCode,4)<'9700')) ORDER BY ID;"
                Case genumCriKind.eSizaiKensetu
                    strSQL = "SELECT * FROM Cri_IndKB WHERE ([ID] MOD 10000=1) AND ((Left(StrtCode, 4)>='0001' And LEFT(StrtCode, 4)<'8100') OR LEFT(StrtCode, 2) = '85' OR LEFT(StrtCode, 2) = '87' OR (LEFT(StrtCode,4)>='8900' And LEFT(StrtCode,4)<'9700')) ORDER BY ID;"
                Case genumCriKind.eKikai
                    strSQL = "SELECT * FROM Cri_Ind WHERE ([ID] MOD 10000=1) AND ((Left(StrtCode, 4)>='8200' And LEFT(StrtCode, 4)<'8500') OR LEFT(StrtCode, 2) = '86' OR LEFT(StrtCode, 2) = '88') ORDER BY ID;"
                Case genumCriKind.eOther
                    strSQL = "SELECT * FROM Cri_Ind WHERE ([ID] MOD 10000=1) AND (((Left(StrtCode, 4)>='9700' And LEFT(StrtCode, 4)<'9850') OR (LEFT(StrtCode,4)>='9900' And LEFT(StrtCode,4)<'9950') OR LEFT(StrtCode,4)>='9990')) ORDER BY ID;"
                Case genumCriKind.eExt
                    strSQL = "SELECT * FROM Cri_Ind WHERE ([ID] MOD 10000=1) AND LEFT(StrtCode, 4) >= '9950' And LEFT(StrtCode, 4) < '9960'  ORDER BY ID;"
                Case genumCriKind.eUser
                    strSQL = "SELECT * FROM Cri_Ind WHERE ([ID] MOD 10000=1) AND LEFT(StrtCode, 4) >= '9850' And LEFT(StrtCode, 4) < '9900'  ORDER BY ID;"
            End Select

            Using rdo As DataTable = gclsDbCri.DataTable(strSQL)
                If rdo IsNot Nothing Then
                    If rdo.Rows.Count > 0 Then
                        ' Rows are added in one step for the whole result, and lRow then walks
                        ' from the first data row.
                        .Rows.Count += rdo.Rows.Count
                        lRow = .Rows.Fixed
                        For iCnt = 0 To rdo.Rows.Count - 1
                            ' The raw ID goes into column 0 and is the value passed on as lBigID
                            ' when the middle categories are loaded.
                            .Item(lRow, 0) = rdo.Rows(iCnt).Item("ID")
                            .Item(lRow, 1) = ThatsNull(rdo.Rows(iCnt).Item("BigIndex")) '大分類名を取得
                            lRow += 1
                        Next
                    End If
                End If
            End Using

            ' With rows present, the first is selected under the mbNoneRowColChange guard. With
            ' none, grids 2 and 3 are made visible only when eKind equals the current geCriKind or
            ' is eExt or eUser.
            If .Rows.Count > .Rows.Fixed Then
                mbNoneRowColChange = True
                .Row = .Rows.Fixed
                mbNoneRowColChange = False
            Else
                Select Case eKind
                    Case geCriKind, genumCriKind.eExt, genumCriKind.eUser
                        SetGridAllRowVisible(gridGroup2, True)
                        SetGridAllRowVisible(gridGroup3, True)
                End Select

            End If

            .EndUpdate()
        End With

        If Err.Number Then
            If gbStaffMode Then MsgBox(Err.Description, MsgBoxStyle.Critical, "LoadCriBig")
            Err.Clear()
        End If

    End Sub


    '-----------------------------------------
    '   C積中分類読込み
    '-----------------------------------------
    Private Sub LoadCriMiddle(ByRef lBigID As Integer)

        On Error Resume Next

        Dim lRow As Integer
        Dim iCnt As Integer

        With gridGroup2
            ' A big ID of zero or less clears the grid without a query.
            If lBigID > 0 Then
                .BeginUpdate()

                .Rows.Count = .Rows.Fixed
                Dim strSQL As String
                ' The table is chosen from the global geCriKind, not from a parameter, so it
                ' follows whichever kind is current.
                If geCriKind <> genumCriKind.eSizaiKensetu Then
                    strSQL = "SELECT * FROM Cri_Ind "
                Else
                    strSQL = "SELECT * FROM Cri_IndKB "
                End If
                ' The window runs up to the next big ID and keeps every hundredth ID. For lBigID
                ' 30001 it yields 30001, 30101, 30201 and so on below 40001, so the big row's own
                ' ID also appears as the first middle row.
                strSQL &= "WHERE [ID]>=" & lBigID & " AND [ID]<" & (lBigID + 10000) & " AND [ID] MOD 100=1 ORDER BY [ID];"
                Using rdo As DataTable = gclsDbCri.DataTable(strSQL)
                    If rdo IsNot Nothing Then
                        If rdo.Rows.Count > 0 Then
                            .Rows.Count += rdo.Rows.Count
                            lRow = .Rows.Fixed
                            For iCnt = 0 To rdo.Rows.Count - 1
                                .Item(lRow, 0) = rdo.Rows(iCnt).Item("ID")
                                ' Column 1 shows the middle name, while column 0 keeps the ID that
                                ' becomes lMiddleID for the small grid.
                                .Item(lRow, 1) = ThatsNull(rdo.Rows(iCnt).Item("MdlIndex")) '中分類名を取得
                                lRow += 1
                            Next
                        End If
                    End If
                End Using

                If .Rows.Count > .Rows.Fixed Then
                    mbNoneRowColChange = True
                    .Row = .Rows.Fixed
                    mbNoneRowColChange = False
                End If

                .EndUpdate()
            Else
                ' This branch clears the grid without BeginUpdate or EndUpdate.
                .Rows.Count = .Rows.Fixed
            End If
            ' In staff mode the middle grid rows are shown whether or not a big ID was given.
            If gbStaffMode Then SetGridAllRowVisible(gridGroup2, True)
        End With

        If Err.Number Then
            If gbStaffMode Then MsgBox(Err.Description, MsgBoxStyle.Critical, "LoadCriMiddle")
            Err.Clear()
        End If

    End Sub

    '-----------------------------------------
    '   C積小分類読込み
    '-----------------------------------------
    Private Sub LoadCriSmall(ByRef lMiddleID As Integer)

        On Error Resume Next

        Dim lRow As Integer
        Dim iCnt As Integer

        With gridGroup3
            If lMiddleID > 0 Then
                .BeginUpdate()

                .Rows.Count = .Rows.Fixed
                Dim strSQL As String
                If geCriKind <> genumCriKind.eSizaiKensetu Then
                    strSQL = "SELECT * FROM Cri_Ind "
                Else
                    strSQL = "SELECT * FROM Cri_IndKB "
                End If
                ' The window covers the hundred IDs starting at the middle ID, so lMiddleID 30101
                ' gives IDs 30101 to 30200, the middle row included.
                strSQL &= "WHERE [ID]>=" & lMiddleID & " AND [ID]<" & (lMiddleID + 100) & " ORDER BY [ID];"
                Using rdo As DataTable = gclsDbCri.DataTable(strSQL)
                    If rdo IsNot Nothing Then
                        If rdo.Rows.Count > 0 Then
                            .Rows.Count += rdo.Rows.Count
                            lRow = .Rows.Fixed
                            For iCnt = 0 To rdo.Rows.Count - 1
                                .Item(lRow, 0) = rdo.Rows(iCnt).Item("ID")
                                ' Columns 1 and 2 hold the start and end codes as stored, without
                                ' ThatsNull; column 1 is later the key for the kind lookup.
                                .Item(lRow, 1) = rdo.Rows(iCnt).Item("StrtCode")
                                .Item(lRow, 2) = rdo.Rows(iCnt).Item("EndCode")
                                .Item(lRow, 3) = ThatsNull(rdo.Rows(iCnt).Item("SmlIndex")) '小分類名を取得
                                ' Column 4 starts empty for every row and is filled below only for
                                ' the eUser kind.
                                .Item(lRow, 4) = "" '区分
                                lRow += 1
                            Next
                        End If
                    End If
                End Using

                If .Rows.Count > .Rows.Fixed Then
                    mbNoneRowColChange = True
                    .Row = .Rows.Fixed
                    mbNoneRowColChange = False
                End If
            Else
                .Rows.Count = .Rows.Fixed
            End If

            '組用の場合は区分列を表示
            If geCriKind = genumCriKind.eUser Then
                ' This lookup runs even when no small rows were loaded, in which case the loop has
                ' nothing to visit. Cri_Memo rows whose MemoLand starts with KIND are matched on
                ' Code against column 1.
                Using rdo As DataTable = gclsDbCri.DataTable("SELECT * FROM Cri_Memo WHERE LEFT(MemoLand,4)='KIND';")
                    For lRow = gridGroup3.Rows.Fixed To gridGroup3.Rows.Count - 1
                        Dim arrRdo() As DataRow = rdo.Select("Code='" & ThatsNull(.Item(lRow, 1)) & "'")
                        If arrRdo.Length > 0 Then
                            ' The text after the four KIND characters becomes an integer for
                            ' GetGridUserIndexKindWord, so a MemoLand of KIND2 passes 2.
                            .Item(lRow, 4) = GetGridUserIndexKindWord(ThatsNullInt(ThatsNull(arrRdo(0).Item("MemoLand")).Substring(4)))
                        End If
                    Next
                End Using
            End If

            '通常時は小分類を非表示（デザイン画面でも制御可）
            If Not gbStaffMode Then
                ' Outside staff mode only the eRoumu kind hides the small-category rows; every
                ' other kind shows them.
                If geCriKind = genumCriKind.eRoumu Then
                    SetGridAllRowVisible(gridGroup3, False)
                Else
                    SetGridAllRowVisible(gridGroup3, True)
                End If
            Else
                'スタッフモード時は常に小分類を表示
                SetGridAllRowVisible(gridGroup3, True)
            End If

            ' EndUpdate is called on both paths, including the one that skipped BeginUpdate.
            .EndUpdate()

        End With


        If Err.Number Then
            If gbStaffMode Then MsgBox(Err.Description, MsgBoxStyle.Critical, "LoadCriSmall")
            Err.Clear()
        End If

    End Sub

    '<FORM.Event>
    Private Sub frmTop_Resize(ByVal sender As Object, ByVal eventArgs As System.EventArgs) Handles Me.Resize

        On Error Resume Next

        ' The grid array holds all four grids, while the button arrays leave index 0 empty because
        ' gridGroup0 has no buttons.
        Dim uGrid(3) As C1.Win.C1FlexGrid.C1FlexGrid
        Dim uCmdAdd(3) As System.Windows.Forms.Button
        Dim uCmdDel(3) As System.Windows.Forms.Button
        Dim uCmdEdt(3) As System.Windows.Forms.Button
        Dim lLeft As Integer, lRight As Integer
        Dim lTop As Integer, lBottom As Integer
        Dim lHeight As Integer, lWidth As Integer
        Dim iCnt As Integer

        uGrid(0) = gridGroup0
        uGrid(1) = gridGroup1
        uGrid(2) = gridGroup2
        uGrid(3) = gridGroup3

        uCmdAdd(1) = _cmdIndexAdd_1
        uCmdAdd(2) = _cmdIndexAdd_2
        uCmdAdd(3) = _cmdIndexAdd_3

        uCmdDel(1) = _cmdIndexDelete_1
        uCmdDel(2) = _cmdIndexDelete_2
        uCmdDel(3) = _cmdIndexDelete_3

        uCmdEdt(1) = _cmdIndexEdit_1
        uCmdEdt(2) = _cmdIndexEdit_2
        uCmdEdt(3) = _cmdIndexEdit_3

        '------------
        'フレーム位置設定

        If Me.ClientRectangle.Width = 0 Then Exit Sub

        ' The handler returned earlier if the client width was zero. The four grids then share the
        ' width equally with 4-pixel gaps: a client width of 804 gives CInt(800 / 4) - 4 = 196
        ' each, at lefts 4, 204, 404 and 604.
        lLeft = 4
        lTop = 4
        lWidth = CInt((Me.ClientRectangle.Width - 4) / (UBound(uGrid) + 1)) - 4
        If lWidth < 0 Then lWidth = 0

        lbl.Width = lWidth
        lblLine.Width = lWidth

        For iCnt = 0 To UBound(uGrid)
            ' Only X, Y and Width are applied, so each grid keeps its current height until the
            ' branch below sets it.
            uGrid(iCnt).SetBounds(lLeft, lTop, lWidth, 0, BoundsSpecified.X Or BoundsSpecified.Y Or BoundsSpecified.Width)
            lLeft = lLeft + 4 + uGrid(iCnt).Width
        Next

        ' The splitter spans the full width but keeps its Top, which is the position the mouse
        ' handlers move.
        picSplit.SetBounds(0, picSplit.Top, Me.ClientRectangle.Width, 0, BoundsSpecified.X Or BoundsSpecified.Y Or BoundsSpecified.Width)

        ' pic fills the column under gridGroup0 down to the splitter, less two 4-pixel margins,
        ' and is clamped at zero.
        lHeight = picSplit.Top - gridGroup0.Height - 4 - 4
        If lHeight < 0 Then lHeight = 0

        pic.SetBounds(4, lTop + gridGroup0.Height + 4, lWidth, lHeight)

        ' When gridGroup0's current row is before Rows.Fixed, nothing below gridGroup0 is laid
        ' out: not the heights of grids 1 to 3, the buttons, or gridList.
        If gridGroup0.Row < gridGroup0.Rows.Fixed Then
            '作業台帳データがない場合は何もしてない
        Else
            ' The UserData of gridGroup0's current row chooses the layout. Value 32 leaves room
            ' for three buttons under each category grid and shows column 4 of gridGroup3.
            Select Case ThatsNullNum(gridGroup0.Rows(gridGroup0.Row).UserData)

                Case 32

                    For iCnt = 1 To 3

                        ' Each grid stops one button height above the splitter, and its buttons
                        ' are placed directly below it.
                        uGrid(iCnt).Height = picSplit.Top - uCmdAdd(iCnt).Height - uGrid(iCnt).Top

                        ' Column 3 takes what remains after column 4 and a 5-pixel margin; it is
                        ' reset on every loop pass although only gridGroup3 is affected.
                        gridGroup3.Cols(3).Width = gridGroup3.Width - gridGroup3.Cols(4).Width - 5
                        gridGroup3.Cols(4).Visible = True

                        '大分類ならばボタンの表示も処理する

                        uCmdAdd(iCnt).SetBounds(uGrid(iCnt).Left, uGrid(iCnt).Top + uGrid(iCnt).Height, CInt(uGrid(iCnt).Width / 3), 0, BoundsSpecified.X Or BoundsSpecified.Y Or BoundsSpecified.Width)
                        ' Add and Edit each take a rounded third of the grid width, and Delete
                        ' takes the remainder so the row of buttons ends exactly at the grid edge.
                        ' For width 196, CInt(65.33) gives 65, 65 and 66.
                        uCmdEdt(iCnt).SetBounds(uCmdAdd(iCnt).Left + uCmdAdd(iCnt).Width, uCmdAdd(iCnt).Top, uCmdAdd(iCnt).Width, 0, BoundsSpecified.X Or BoundsSpecified.Y Or BoundsSpecified.Width)
                        uCmdDel(iCnt).SetBounds(uCmdEdt(iCnt).Left + uCmdEdt(iCnt).Width, uCmdAdd(iCnt).Top, uGrid(iCnt).Width - uCmdAdd(iCnt).Width - uCmdEdt(iCnt).Width, 0, BoundsSpecified.X Or BoundsSpecified.Y Or BoundsSpecified.Width)

                        uCmdAdd(iCnt).Visible = True
                        uCmdEdt(iCnt).Visible = True
                        uCmdDel(iCnt).Visible = True

                    Next

                ' For any other value the grids reach down to the splitter, and both the buttons
                ' and column 4 are hidden.
                Case Else

                    For iCnt = 1 To 3
                        uGrid(iCnt).Height = picSplit.Top - uGrid(iCnt).Top
                        gridGroup3.Cols(4).Visible = False

                        uCmdAdd(iCnt).Visible = False
                        uCmdEdt(iCnt).Visible = False
                        uCmdDel(iCnt).Visible = False

                    Next
            End Select

            ' gridList fills the area below the splitter with 4-pixel margins, and negative sizes
            ' are clamped to zero.
            lTop = picSplit.Top + picSplit.Height
            lWidth = Me.ClientRectangle.Width - 8
            lHeight = Me.ClientRectangle.Height - lTop - 4

            If lWidth < 0 Then lWidth = 0
            If lHeight < 0 Then lHeight = 0

            gridList.SetBounds(4, lTop, lWidth, lHeight)

            ' Layout errors are cleared silently, with no message even in staff mode.
            If Err.Number Then
                Err.Clear()
            End If

        End If

    End Sub

    '<FORM.Event>
    Private Sub picSplit_MouseDown(ByVal sender As Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles picSplit.MouseDown
        ' MouseButtons.Left is &H100000, so integer division gives 1 for the left button and 2 for
        ' the right.
        Dim button As Integer = eventArgs.Button \ &H100000
        Dim shift As Integer = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim x As Single = eventArgs.X
        Dim y As Single = eventArgs.Y
        '------------
        On Error Resume Next

        If button = 1 Then
            ' The ControlDark back colour serves as the drag-in-progress flag that MouseMove
            ' checks and MouseUp resets.
            picSplit.BackColor = System.Drawing.SystemColors.ControlDark
        End If

        If Err.Number Then
            Err.Clear()
        End If
    End Sub

    '<FORM.Event>
    Private Sub picSplit_MouseMove(ByVal sender As Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles picSplit.MouseMove
        Dim button As Integer = eventArgs.Button \ &H100000
        Dim shift As Integer = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim x As Single = eventArgs.X
        Dim y As Single = eventArgs.Y
        '------------
        Dim lPos As Integer

        On Error Resume Next

        If button = 1 Then

            ' Colours are compared as OLE values, so the splitter moves only while the drag flag
            ' colour is set.
            If System.Drawing.ColorTranslator.ToOle(Me.picSplit.BackColor) = System.Drawing.ColorTranslator.ToOle(System.Drawing.SystemColors.ControlDark) Then

                ' y is relative to picSplit, so adding it to Top follows the pointer. The result
                ' is kept at or below gridGroup0's bottom edge and at least 100 pixels above the
                ' client bottom.
                lPos = picSplit.Top + y

                If lPos < gridGroup0.Top + gridGroup0.Height Then
                    lPos = gridGroup0.Top + gridGroup0.Height
                ElseIf lPos > Me.ClientRectangle.Height - 100 Then
                    lPos = Me.ClientRectangle.Height - 100
                End If

                picSplit.Top = lPos

            End If
        End If

        If Err.Number Then
            Err.Clear()
        End If
    End Sub

    '<FORM.Event>
    Private Sub PicSplit_MouseUp(ByVal sender As Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles picSplit.MouseUp
        Dim button As Integer = eventArgs.Button \ &H100000
        Dim shift As Integer = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim x As Single = eventArgs.X
        Dim y As Single = eventArgs.Y
        '------------
        Dim lPos As Integer

        On Error Resume Next

        If button = 1 Then

            lPos = picSplit.Top - gridGroup0.Top

            If lPos < gridGroup0.Height Then
                lPos = gridGroup0.Height
                Beep()
            ElseIf lPos > Me.ClientRectangle.Height - 100 Then
                lPos = Me.ClientRectangle.Height - 100
                Beep()
            End If

            ' Restoring the Control colour ends the drag, and the resize handler then re-lays out
            ' the grids, buttons and gridList for the new splitter position.
            picSplit.BackColor = System.Drawing.SystemColors.Control

            Call frmTop_Resize(Me, New System.EventArgs())
        End If

        If Err.Number Then
            If gbStaffMode Then
                MsgBox(Err.Description, MsgBoxStyle.Critical, "PicSplit_MouseUp")
            End If
            Err.Clear()
        End If
    End Sub

    '<GRID.EVENT>
    Private Sub gridGroup_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles gridGroup0.AfterEdit, gridGroup1.AfterEdit, gridGroup2.AfterEdit, gridGroup3.AfterEdit
        ' GetGridGroupIndex turns the sender into a 0 to 3 index into uGrid.
        Dim lIndex As Integer = GetGridGroupIndex(sender)

        Dim sField As String
        Dim sValue As String
        Dim uGrid() As C1.Win.C1FlexGrid.C1FlexGrid
        Dim uTgt As C1.Win.C1FlexGrid.C1FlexGrid

        On Error Resume Next

        sField = ""
        sValue = ""

        ReDim uGrid(3)
        uGrid(0) = gridGroup0
        uGrid(1) = gridGroup1
        uGrid(2) = gridGroup2
        uGrid(3) = gridGroup3

        Me.Cursor = Cursors.WaitCursor

        uTgt = uGrid(lIndex)

        '--------------------------------
        sValue = ThatsNull(uTgt.Item(e.Row, e.Col))

        ' Text equal to msBeforeEdit skips the database write, but the cleanup under exit_Sub
        ' still runs.
        If msBeforeEdit = sValue Then
            GoTo exit_Sub
        Else
            ' Empty text is written as SQL NULL, and other text has its quotes doubled, so a'b is
            ' sent as 'a''b'.
            If sValue = "" Then
                sValue = "NULL"
            Else
                sValue = "'" & Replace(sValue, "'", "''") & "'"
            End If

            ' The column follows the grid level (big, middle, small), and gridGroup0 matches no
            ' case.
            Select Case lIndex
                Case 1 : sField = "[BigIndex]"
                Case 2 : sField = "[MdlIndex]"
                Case 3 : sField = "[SmlIndex]"
            End Select

            If geCriKind <> genumCriKind.eSizaiKensetu Then
                ' The row is found by the ID in column 0, in the table that matches geCriKind as
                ' the loaders use it.
                gclsDbCri.Execute("UPDATE Cri_Ind SET " & sField & "=" & sValue & " WHERE [ID]=" & ThatsNull(uTgt.Item(e.Row, 0)))
            Else
                gclsDbCri.Execute("UPDATE Cri_IndKB SET " & sField & "=" & sValue & " WHERE [ID]=" & ThatsNull(uTgt.Item(e.Row, 0)))
            End If

            ' gbNeedSave records that the database now differs from what was last saved.
            gbNeedSave = True

        End If

        '--------------------------------
exit_Sub:

        ' Every exit turns the grid's IME on and restores the default cursor, whether or not
        ' anything was written.
        uTgt.ImeMode = System.Windows.Forms.ImeMode.On

        uTgt = Nothing

        Me.Cursor = Cursors.Default

        If Err.Number Then
            If gbStaffMode Then
                MsgBox(Err.Description, MsgBoxStyle.Critical, "gridGroup_AfterEdit")
            End If
            Err.Clear()
        End If
    End Sub


    '<GRID.EVENT>
    Private Sub gridGroup_CellButtonClick(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles gridGroup0.CellButtonClick, gridGroup1.CellButtonClick, gridGroup2.CellButtonClick, gridGroup3.CellButtonClick
        Dim lIndex As Integer = GetGridGroupIndex(sender)

        On Error Resume Next

        ' Only gridGroup3 reacts. A current row with non-empty UserData passes it as a path to
        ' dlgInfoKen, shown modally.
        If lIndex = 3 Then
            If Len(gridGroup3.Rows(gridGroup3.Row).UserData) > 0 Then
                Using dlgInfoKen As New dlgInfoKen
                    dlgInfoKen.SetPath(ThatsNull(gridGroup3.Rows(gridGroup3.Row).UserData))
                    dlgInfoKen.ShowDialog()
                    dlgInfoKen.Dispose()
                End Using
            End If
        End If
    End Sub

End Class
