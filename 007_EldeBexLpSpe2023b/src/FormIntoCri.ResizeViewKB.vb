' Lays out the criteria form's controls when it is resized, copies grid cells to the clipboard on
' Ctrl+C or Ctrl+X, fills two search-history combo boxes from the _Public table, and shows a code
' label for the selected gridMade row. ResizeControl works from the outside in: tab page, then the
' button row, then the three frames, then each frame's contents, so later positions read bounds
' set earlier. The related-criteria path starts in cmdCriChangeViewKB_Click, which reads an index
' table and a relation table and collects up to 30 distinct start codes. With one code it calls
' JumpCri directly; otherwise it fills the 30 menu items, whose Tag holds the code that
' MenuCriChangeViewKBItem_Click later passes to JumpCri. While the menu is open the click handler
' waits in a DoEvents loop, which ends when the menu's LostFocus handler sets the shared flag
' mbMenuRightClickClose.
Option Strict Off
Option Explicit On
Partial Friend Class FormIntoCri
    Inherits System.Windows.Forms.Form

    Private Sub ResizeControl()
        ' Layout is skipped while the first column of gridCriList has no name; the column lookups
        ' by name further down need the grid's columns to be set up first.
        If ThatsNull(gridCriList.Cols(0).Name).Length = 0 Then Exit Sub

        ' With Resume Next, a failing SetBounds or column lookup is skipped and layout carries on;
        ' the error is cleared at the end.
        On Error Resume Next

        Dim nLeft As Integer = 4
        Dim nTop As Integer = 4

        ' The tab page fills the client area with a 4-pixel margin and leaves room below for the
        ' OK button row; e.g. client 800x600 with OK height 23 gives width 792 and height
        ' 600-4-23-8 = 565.
        Dim nWidth As Integer = Me.ClientRectangle.Width - (4 * 2)
        Dim nHeight As Integer = Me.ClientRectangle.Height - nTop - ButtonOK.Height - (4 * 2)
        Call ToZeroIjou(nWidth, nHeight)
        tabPage.SetBounds(nLeft, nTop, nWidth, nHeight)

        ' OK and Cancel are right-aligned: with width 800 and 75-pixel buttons, OK goes to 642 and
        ' Cancel to 642+75+4 = 721, so Cancel ends at 796, 4 pixels from the edge.
        nLeft = Me.ClientRectangle.Width - ButtonOK.Width - ButtonCancel.Width - (4 * 2)
        nTop = tabPage.Top + tabPage.Height + 4
        Call ToZeroIjou(nLeft)
        ' Only X and Y are specified, so the buttons keep their designer size.
        ButtonOK.SetBounds(nLeft, nTop, 0, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y)

        nLeft = ButtonOK.Left + ButtonOK.Width + 4
        nTop = ButtonOK.Top
        Call ToZeroIjou(nLeft)
        ButtonCancel.SetBounds(nLeft, nTop, 0, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y)

        nLeft = 4
        nTop = ButtonOK.Top
        ' cmdCriChangeViewKB shares the button row with OK, at the left margin.
        cmdCriChangeViewKB.SetBounds(nLeft, nTop, 0, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y)

        nLeft = 4
        ' lblKenCode is placed from the bottom of the client area, 4 pixels up, not from the tab
        ' page.
        nTop = Me.ClientRectangle.Height - lblKenCode.Height - 4
        lblKenCode.SetBounds(nLeft, nTop, 0, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y)

        nLeft = 0
        nTop = 4
        ' All three frames get identical bounds inside the tab page; the height also subtracts the
        ' tab header height (ItemSize.Height).
        nWidth = tabPage.Width - (4 * 2)
        nHeight = tabPage.Height - nTop - 4
        nHeight = nHeight - tabPage.ItemSize.Height
        Call ToZeroIjou(nWidth, nHeight)
        fra0.SetBounds(nLeft, nTop, nWidth, nHeight)
        fra1.SetBounds(nLeft, nTop, nWidth, nHeight)
        fra2.SetBounds(nLeft, nTop, nWidth, nHeight)

        'Criteria Tab0 (4 Groups)
        nLeft = 0
        nTop = 0
        ' The four group grids split fra0's width with three 4-pixel gaps; e.g. width 790 gives
        ' (790-12)/4 = 194.5, which the Integer assignment rounds to even, 194.
        nWidth = (fra0.Width - (4 * 3)) / 4
        ' Group grids keep gridCriGroup0's current height but are capped at fra0's height minus
        ' 53.
        If gridCriGroup0.Height > fra0.Height - 53 Then
            nHeight = fra0.Height - 53
        Else
            nHeight = gridCriGroup0.Height
        End If
        Call ToZeroIjou(nWidth, nHeight)
        Dim nCount As Integer
        ' Each grid is fetched by index 0 to 3, and left advances by the width plus the 4-pixel
        ' gap.
        For nCount = 0 To 3
            GetGridCriGroup(nCount).SetBounds(nLeft, nTop, nWidth, nHeight)
            nLeft = nLeft + nWidth + 4
        Next
        'Criteria Split Area
        nLeft = 0
        ' The split bar starts where gridCriGroup0 ends, because that grid's top is 0; its height
        ' is left as designed.
        nTop = gridCriGroup0.Height
        nWidth = fra0.Width
        picCriSplit.SetBounds(nLeft, nTop, nWidth, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y Or Windows.Forms.BoundsSpecified.Width)
        'Criteria List
        nLeft = 0
        nTop = picCriSplit.Top + picCriSplit.Height
        nWidth = fra0.Width
        ' gridCriList takes the rest of fra0 below the split bar, less a 4-pixel bottom margin.
        nHeight = fra0.Height - nTop - 4
        Call ToZeroIjou(nHeight)
        gridCriList.SetBounds(nLeft, nTop, nWidth, nHeight)
        With gridCriList
            .Cols.MinSize = 10
            .Cols.MaxSize = 0
            ' NAME and STAND share what is left after UNIT, PRICE and the scroll bar, each getting
            ' half minus 1 with a floor of 33; e.g. client 600, UNIT 80, PRICE 100, scroll bar 17
            ' gives 403/2-1 = 200.5, rounded to 200, and each column is then set to 199.
            nWidth = (.ClientSize.Width - .Cols("UNIT").Width - .Cols("PRICE").Width - GetScrollBarWidth()) / 2 - 1
            If nWidth < 33 Then nWidth = 33
            Call ToZeroIjou(nWidth)
            .Cols("NAME").Width = nWidth - 1
            .Cols("STAND").Width = nWidth - 1
        End With

        'Make Area
        Dim nColMax As Integer
        ' The number of radio buttons per row comes from fra2's width less the 16-pixel indent,
        ' divided by optMade0's width and truncated by Int; it is forced to at least 1 so the Mod
        ' below never divides by zero.
        nColMax = Int((fra2.Width - 16) / optMade0.Width)
        If nColMax < 1 Then nColMax = 1

        Dim bjCount As Integer, objRef As System.Windows.Forms.RadioButton
        nCount = 0
        nLeft = 16
        nTop = 4
        nWidth = 0
        nHeight = 0
        ' Five radio buttons flow left to right and wrap every nColMax buttons; the first button
        ' also takes the wrap branch, so it lands one row below the starting top of 4. With
        ' nColMax 2 the rows hold 2, 2 and 1 buttons, and each left is the previous left plus the
        ' previous button's width plus 4.
        For bjCount = 0 To 4
            If nCount Mod nColMax = 0 Then
                nLeft = 16
                nTop = nTop + optMade0.Height + 4
            Else
                nLeft = nLeft + nWidth + 4
            End If
            Select Case bjCount
                Case Is < 1 : objRef = optMade0
                Case Is < 2 : objRef = optMade1
                Case Is < 3 : objRef = optMade2
                Case Is < 4 : objRef = optMade3
                Case Else : objRef = optMade4
            End Select
            objRef.SetBounds(nLeft, nTop, 0, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y)
            nWidth = objRef.Width
            nCount = nCount + 1
        Next
        ' fraMade ends 8 pixels below the last row of buttons, because nTop still holds that row's
        ' top.
        nTop = nTop + optMade0.Height + 8
        fraMade.SetBounds(0, 0, fra2.Width, nTop)

        ' gridMade starts 4 pixels under fraMade and takes the rest of fra2's height.
        nTop = nTop + 4
        nHeight = fra2.Height - nTop
        Call ToZeroIjou(nHeight)
        gridMade.SetBounds(0, nTop, fra2.Width, nHeight)
        With gridMade
            ' This is the same split as for gridCriList, but here the columns get nWidth itself,
            ' not nWidth - 1.
            nWidth = (.ClientSize.Width - .Cols("UNIT").Width - .Cols("PRICE").Width - GetScrollBarWidth()) / 2 - 1
            If nWidth < 33 Then nWidth = 33
            Call ToZeroIjou(nWidth)
            .Cols("NAME").Width = nWidth
            .Cols("STAND").Width = nWidth
        End With

        'Find Area
        nLeft = 0
        ' The combo boxes are centred vertically against cmdFind0's height. cboFind0 and cboFind1
        ' share the width left after cmdFind0, cboCase and three 4-pixel gaps, in the order
        ' cboFind0, cboCase, cboFind1, then the find buttons.
        nTop = (cmdFind0.Height - cboFind0.Height) / 2
        nWidth = (fra2.Width - cmdFind0.Width - cboCase.Width - (4 * 3)) / 2
        Call ToZeroIjou(nTop, nWidth)
        cboFind0.SetBounds(nLeft, nTop, nWidth, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y Or Windows.Forms.BoundsSpecified.Width)
        nLeft = cboFind0.Left + cboFind0.Width + 4
        cboCase.SetBounds(nLeft, nTop, 0, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y)
        nLeft = cboCase.Left + cboCase.Width + 4
        cboFind1.SetBounds(nLeft, nTop, nWidth, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y Or Windows.Forms.BoundsSpecified.Width)
        nLeft = cboFind1.Left + cboFind1.Width + 4
        nTop = 0
        ' cmdFind0 and cmdFind1 get the same position, right after cboFind1 at the top.
        cmdFind0.SetBounds(nLeft, nTop, 0, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y)
        cmdFind1.SetBounds(nLeft, nTop, 0, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y)
        nLeft = 0
        ' lblHelp is placed 4 pixels above the bottom of fra2's height.
        nTop = fra2.Height - lblHelp.Height - 4
        Call ToZeroIjou(nTop)
        lblHelp.SetBounds(nLeft, nTop, 0, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y)

        nLeft = 0
        nTop = cmdFind0.Top + cmdFind0.Height + 4
        nWidth = fra1.Width
        ' gridFind starts 4 pixels under the find buttons; its height leaves room for those
        ' buttons, lblHelp and three 4-pixel gaps.
        nHeight = fra1.Height - cmdFind0.Top - cmdFind0.Height - lblHelp.Height - (4 * 3)
        Call ToZeroIjou(nWidth, nHeight)
        gridFind.SetBounds(nLeft, nTop, nWidth, nHeight)
        With gridFind
            .Cols.MinSize = 10
            .Cols.MaxSize = 0
            ' In staff mode the ID and CODE widths are also subtracted before NAME and STAND split
            ' the rest.
            If gbStaffMode Then
                nWidth = (.ClientSize.Width - .Cols("ID").Width - .Cols("CODE").Width - .Cols("UNIT").Width - .Cols("PRICE").Width - GetScrollBarWidth()) / 2 - 1
            Else
                nWidth = (.ClientSize.Width - .Cols("UNIT").Width - .Cols("PRICE").Width - GetScrollBarWidth()) / 2 - 1
            End If
            Call ToZeroIjou(nWidth)
            .Cols("NAME").Width = nWidth
            .Cols("STAND").Width = nWidth
        End With

        ' Clears any error that Resume Next let pass, so Err is not left set for the caller.
        If Err.Number Then Err.Clear()
    End Sub
    ''' <summary>
    ''' Ctrl+C and Ctrl+X both copy the current cell's text; X does not clear the cell.
    ''' </summary>
    Private Sub gridCriList_KeyDown(eventSender As System.Object, eventArgs As System.Windows.Forms.KeyEventArgs) Handles gridCriList.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        On Error Resume Next

        Select Case KeyCode
            Case System.Windows.Forms.Keys.C, System.Windows.Forms.Keys.X
                If eventArgs.Control Then
                    ' The clipboard is emptied before SetText, so if SetText fails (for example on
                    ' an empty cell), the clipboard stays empty and Resume Next swallows the
                    ' error.
                    My.Computer.Clipboard.Clear()
                    My.Computer.Clipboard.SetText(ThatsNull(gridCriList(gridCriList.Row, gridCriList.Col)))
                End If
        End Select

        If Err.Number Then Err.Clear()
    End Sub
    ''' <summary>
    ''' Both history combos are emptied first, so calling this again replaces their items instead of
    ''' appending to them.
    ''' </summary>
    Private Sub LoadFindHistory()
        On Error GoTo LoadFindHistory_Error
        cboFind0.Items.Clear()
        cboFind1.Items.Clear()

        Dim strSQL, strBuf As String
        Dim bjCount, nCount As Integer

        ' Rows come back in ascending ID order, which is the order the items are added to the
        ' combos.
        strSQL = "SELECT * FROM _Public WHERE [ID] BETWEEN 851 AND 949 ORDER BY [ID];"
        Using objDT As DataTable = gclsDbWork.DataTable(strSQL)
            If objDT IsNot Nothing AndAlso objDT.Rows.Count > 0 Then
                bjCount = objDT.Rows.Count - 1
                For nCount = 0 To bjCount
                    ' The Id is read with default 0 into a string; under Option Strict Off the
                    ' numeric comparisons convert it back. IDs 851–899 go to cboFind0 and 901–949
                    ' to cboFind1, so ID 900 is read but used by neither.
                    strBuf = ThatsNullInt(objDT.Rows(nCount)("Id"), 0)
                    If strBuf >= 851 AndAlso strBuf <= 899 Then
                        cboFind0.Items.Add(ThatsNull(objDT.Rows(nCount)("LclStr1")))
                    ElseIf strBuf >= 901 AndAlso strBuf <= 949 Then
                        cboFind1.Items.Add(ThatsNull(objDT.Rows(nCount)("LclStr1")))
                    End If
                Next
            End If
        End Using

' Success falls through into this label, so Err.Clear runs on both paths; after a failure the
' combos keep whatever items were added before it.
LoadFindHistory_Error:
        Err.Clear()
    End Sub
    ''' <summary>
    ''' Shows a code derived by GetCodeToKenCode from the CODE cell of the newly selected row, with
    ''' a fixed prefix, or a blank label when there is no code.
    ''' </summary>
    Private Sub gridMade_AfterRowColChange(eventSender As System.Object, eventArgs As C1.Win.C1FlexGrid.RangeEventArgs) Handles gridMade.AfterRowColChange
        Const strPrefName As String = "県コード ："
        Dim strKenCode As String = ""

        On Error GoTo AfterRowColChange_Error
        With gridMade
            ' Fixed rows and out-of-range rows leave strKenCode empty, so the label is blanked.
            If eventArgs.NewRange.r1 >= .Rows.Fixed And eventArgs.NewRange.r1 <= (.Rows.Count - 1) Then
                strKenCode = GetCodeToKenCode(ThatsNull(.Item(eventArgs.NewRange.r1, "CODE")))
            End If
        End With
        If strKenCode.Length > 0 Then
            lblKenCode.Text = strPrefName & " " & strKenCode
        Else
            lblKenCode.Text = ""
        End If
        lblKenCode.Refresh()
        Exit Sub

' Any failure blanks the label instead of leaving text from the previous row.
AfterRowColChange_Error:
        lblKenCode.Text = ""
        lblKenCode.Refresh()
        Err.Clear()
    End Sub
    ''' <summary>
    ''' A double-click on a data row selects that row and then runs ButtonOK_Click as if OK had been
    ''' pressed.
    ''' </summary>
    Private Sub gridMade_DoubleClick(eventSender As System.Object, eventArgs As System.EventArgs) Handles gridMade.DoubleClick
        On Error GoTo gridMade_DoubleClick_Error

        With gridMade
            ' Header rows and a MouseRow below Rows.Fixed (such as -1) are ignored, so the OK path
            ' never runs without a data row selected.
            If .MouseRow >= .Rows.Fixed And .MouseRow < .Rows.Count Then
                .Row = .MouseRow
                Call ButtonOK_Click(ButtonOK, New System.EventArgs())
            End If
        End With

        Exit Sub

gridMade_DoubleClick_Error:
        Err.Clear()
    End Sub
    ''' <summary>
    ''' Same copy behaviour as gridCriList_KeyDown, reading gridMade's current cell.
    ''' </summary>
    Private Sub gridMade_KeyDown(eventSender As System.Object, eventArgs As System.Windows.Forms.KeyEventArgs) Handles gridMade.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        On Error Resume Next

        Select Case KeyCode
            Case System.Windows.Forms.Keys.C, System.Windows.Forms.Keys.X
                If eventArgs.Control Then
                    My.Computer.Clipboard.Clear()
                    My.Computer.Clipboard.SetText(ThatsNull(gridMade(gridMade.Row, gridMade.Col)))
                End If
        End Select

        If Err.Number Then Err.Clear()
    End Sub
    ''' <summary>
    ''' Maps 0 to 3 to the four group grids; any other index returns Nothing, which callers must
    ''' check.
    ''' </summary>
    Function GetGridCriGroup(nIndex As Integer) As C1.Win.C1FlexGrid.C1FlexGrid
        On Error Resume Next

        Select Case nIndex
            Case 0 : GetGridCriGroup = Me.gridCriGroup0
            Case 1 : GetGridCriGroup = Me.gridCriGroup1
            Case 2 : GetGridCriGroup = Me.gridCriGroup2
            Case 3 : GetGridCriGroup = Me.gridCriGroup3
            Case Else : GetGridCriGroup = Nothing
        End Select

        If Err.Number Then Err.Clear()
    End Function
    ''' <summary>
    ''' The inverse of GetGridCriGroup, matched by reference; any other grid, including Nothing,
    ''' gives -1.
    ''' </summary>
    Function GetGridCriGroupIndex(gridTarget As C1.Win.C1FlexGrid.C1FlexGrid) As Integer
        On Error Resume Next

        Select Case True
            Case gridTarget Is Me.gridCriGroup0 : GetGridCriGroupIndex = 0
            Case gridTarget Is Me.gridCriGroup1 : GetGridCriGroupIndex = 1
            Case gridTarget Is Me.gridCriGroup2 : GetGridCriGroupIndex = 2
            Case gridTarget Is Me.gridCriGroup3 : GetGridCriGroupIndex = 3
            Case Else : GetGridCriGroupIndex = -1
        End Select

        If Err.Number Then Err.Clear()
    End Function
    ''' <summary>
    ''' Before gridCriGroup0's selection moves, the selected rows of groups 1, 2 and 3 are written
    ''' as text such as "3;5;2" into column 2 of group 0's current row.
    ''' </summary>
    Private Sub gridCriGroup0_BeforeRowColChange(eventSender As System.Object, eventArgs As C1.Win.C1FlexGrid.RangeEventArgs) Handles gridCriGroup0.BeforeRowColChange
        On Error Resume Next
        With Me.gridCriGroup0
            ' Only groups 0, 1 and 2 are checked for a row above 0; group 3's row is written as it
            ' is, whatever its value.
            If .Row > 0 AndAlso Me.gridCriGroup1.Row > 0 AndAlso Me.gridCriGroup2.Row > 0 Then
                .Item(.Row, 2) = Me.gridCriGroup1.Row.ToString & ";" & Me.gridCriGroup2.Row.ToString & ";" & Me.gridCriGroup3.Row.ToString
            End If
        End With
        If Err.Number Then Err.Clear()
    End Sub
    ''' <summary>
    ''' Setting the flag ends the wait loop in cmdCriChangeViewKB_Click, and detaching the menu
    ''' stops it from acting as the button's context menu.
    ''' </summary>
    Private Sub menuCriChangeViewKB_LostFocus(eventSender As System.Object, eventArgs As System.EventArgs) Handles MenuCriChangeViewKB.LostFocus
        mbMenuRightClickClose = True
        cmdCriChangeViewKB.ContextMenuStrip = Nothing
    End Sub
    ''' <summary>
    ''' Builds the related-criteria list for the code selected in gridCriGroup3, then either jumps
    ''' straight to the single match or shows the pop-up menu and waits for it to close.
    ''' </summary>
    Private Sub cmdCriChangeViewKB_Click(eventSender As System.Object, eventArgs As System.EventArgs) Handles cmdCriChangeViewKB.Click
        On Error Resume Next

        Dim strCode_I, strCode_O, strBuf As String

        strCode_I = ""
        strCode_O = ""
        strBuf = ""
        '工種変換ShrtCode
        Dim enumTabIndex As genumTabCriKindIndex, strTarget As String, strTargetRel As String
        Dim nCount As Integer, nRow As Integer, bjCount As Integer, nItem As Integer
        ' The kind comes from column 0 of gridCriGroup0's selected row; only eSizaiSekisan and
        ' eSizaiKensetu go on, and any other kind exits without a menu.
        enumTabIndex = CType(ThatsNullInt(gridCriGroup0(gridCriGroup0.Row, 0), 0), genumTabCriKindIndex)
        Select Case enumTabIndex
            Case genumTabCriKindIndex.eSizaiSekisan, genumTabCriKindIndex.eSizaiKensetu
                ' The code is read only when gridCriGroup3 has data rows and one of them is
                ' selected; otherwise strCode_I stays empty and nothing is shown.
                If gridCriGroup3.Rows.Count > gridCriGroup3.Rows.Fixed AndAlso gridCriGroup3.Row >= gridCriGroup3.Rows.Fixed Then
                    strCode_I = ThatsNull(gridCriGroup3(gridCriGroup3.Row, 1))
                End If
            Case Else
                Exit Sub
        End Select
        ' For eSizaiKensetu the relation is searched by CodeK, returns CodeS and uses Cri_Ind as
        ' the index table; otherwise it is the reverse, with Cri_IndKB. strBuf is reused to hold
        ' the table name.
        If strCode_I.Length > 0 Then
            If enumTabIndex = genumTabCriKindIndex.eSizaiKensetu Then
                strTarget = "CodeK"
                strTargetRel = "CodeS"
                strBuf = "Cri_Ind"
            Else
                strTarget = "CodeS"
                strTargetRel = "CodeK"
                strBuf = "Cri_IndKB"
            End If

            Dim strSQL As String
            '再配布用
            Dim nCountMax As Integer, strFindCodeBuf() As String, strFindNameBuf() As String

            nCount = 0
            ' nCount counts filled slots, so with no matches slot 0 stays empty and nCount stays
            ' 0.
            ReDim strFindCodeBuf(0)
            ReDim strFindNameBuf(0)
            strFindCodeBuf(0) = ""
            strFindNameBuf(0) = ""

            '検索レベル優先CriInd
            strSQL = "SELECT * FROM " & strBuf & " ORDER BY [ID];"
            '工種テーブル読込用
            Using objScrB As DataTable = gclsDbCri.DataTable(strSQL)
                ' Index rows are read in ID order, and BigIndex and MdlIndex carry over from the
                ' last row that had them, so a row with blank headings takes those of the rows
                ' above it.
                With objScrB
                    'Key 1st Get
                    strSQL = "SELECT " & strTargetRel & " FROM Cri_IndRelation WHERE " & strTarget & "='" & strCode_I.Replace("'", "''") & "' ORDER BY " & strTarget & "," & strTargetRel & ";"
                    '関連テーブル読込用
                    Using objScrA As DataTable = gclsDbCri.DataTable(strSQL)

                        'Get All Criteria 2nd & List
                        If objScrA IsNot Nothing AndAlso objScrA.Rows.Count > 0 Then
                            Dim strTargetInd_1 As String = "", strTargetInd_2 As String = ""
                            'Criteria Code 1st
                            For nRow = 0 To objScrA.Rows.Count - 1
                                ' Each related code is padded with "0" to 10 characters
                                ' (eSizaiKensetu) or 15 characters and cut to that length, e.g.
                                ' "1234" becomes "1234000000". It is then compared as a string
                                ' against each index row's StrtCode (inclusive) and EndCode
                                ' (exclusive).
                                strCode_O = ThatsNull(objScrA.Rows(nRow).Item(0))
                                If enumTabIndex = genumTabCriKindIndex.eSizaiKensetu Then
                                    strCode_O = (strCode_O & New String("0"c, 10)).Substring(0, 10)
                                Else
                                    strCode_O = (strCode_O & New String("0"c, 15)).Substring(0, 15)
                                End If
                                ' The first index row whose range holds the code wins; every path
                                ' inside the match leaves this loop.
                                For bjCount = 0 To .Rows.Count - 1
                                    '大項目　中項目　小項目表示取得用
                                    strBuf = ThatsNull(.Rows(bjCount).Item("BigIndex"))
                                    If strBuf.Length > 0 Then strTargetInd_1 = strBuf

                                    strBuf = ThatsNull(.Rows(bjCount).Item("MdlIndex"))
                                    If strBuf.Length > 0 Then strTargetInd_2 = strBuf

                                    If strCode_O >= ThatsNull(.Rows(bjCount).Item("StrtCode")) And
                                       strCode_O < ThatsNull(.Rows(bjCount).Item("EndCode")) Then
                                        '存在有り
                                        Dim strBufFindCD As String = ""
                                        ' The match is stored under the range's padded start code,
                                        ' so several related codes in one range become a single
                                        ' menu entry.
                                        strBufFindCD = ThatsNull(.Rows(bjCount).Item("StrtCode"))
                                        If enumTabIndex = genumTabCriKindIndex.eSizaiKensetu Then
                                            strBufFindCD = (strBufFindCD & New String("0"c, 10)).Substring(0, 10)
                                        Else
                                            strBufFindCD = (strBufFindCD & New String("0"c, 15)).Substring(0, 15)
                                        End If
                                        ' When no duplicate is found, the For loop ends with
                                        ' nCountMax equal to nCount; the test below relies on that
                                        ' value.
                                        For nCountMax = 0 To nCount - 1
                                            If strFindCodeBuf(nCountMax) = strBufFindCD Then
                                                Exit For  '関連テーブル開始番号で登録済
                                            End If
                                        Next
                                        If nCountMax <= nCount - 1 Then Exit For '登録済であればSKIP

                                        ' The arrays grow by one slot; the name is "Big / Mdl",
                                        ' plus " / Sml" when that index row has a SmlIndex.
                                        nCount = nCount + 1
                                        ReDim Preserve strFindCodeBuf(nCount - 1)
                                        ReDim Preserve strFindNameBuf(nCount - 1)
                                        strFindCodeBuf(nCount - 1) = strBufFindCD
                                        strFindNameBuf(nCount - 1) = strTargetInd_1 & " / " & strTargetInd_2
                                        If ThatsNull(.Rows(bjCount).Item("SmlIndex")).Length > 0 Then
                                            strFindNameBuf(nCount - 1) &= " / " & ThatsNull(.Rows(bjCount).Item("SmlIndex"))
                                        End If
                                        Exit For
                                    End If
                                Next
                                ' Collecting stops at 30 entries, the number of menu items
                                ' available.
                                If nCount >= Me.GetMenuCriChangeViewKBItemCount Then Exit For '登録可能数以上
                            Next

                        End If
                    End Using
                End With
            End Using

            ' The menu is created and filled with the 30 items only once; later clicks reuse it
            ' and only change item text, tags and visibility.
            If MenuCriChangeViewKB Is Nothing Then
                MenuCriChangeViewKB = New System.Windows.Forms.ContextMenuStrip
                MenuCriChangeViewKB.TopLevel = True
                MenuCriChangeViewKB.Items.Clear()
                For nItem = 1 To Me.GetMenuCriChangeViewKBItemCount
                    MenuCriChangeViewKB.Items.Add(Me.GetMenuCriChangeViewKBItem(nItem))
                Next
            End If
            '未取得時を配慮(1件)
            If nCount = 0 Then
                ' With no matches, only item 1 is shown, with placeholder text and an empty Tag,
                ' so clicking it does nothing.
                For nItem = 1 To Me.GetMenuCriChangeViewKBItemCount
                    With Me.GetMenuCriChangeViewKBItem(nItem)
                        If nItem = 1 Then
                            .Text = "（関連項目なし）" : .Tag = "" : .Visible = True
                        Else
                            .Text = "" : .Tag = "" : .Visible = False
                        End If
                    End With
                Next
            ElseIf nCount = 1 Then
                'Single
                strCode_O = strFindCodeBuf(0)
                ' With exactly one match the menu is skipped and JumpCri gets the code directly.
                If strCode_O.Length > 0 Then
                    Call Me.JumpCri(strCode_O)
                    Exit Sub
                Else
                    GoTo cmdCriChangeViewKB_Click_Exit
                End If
            Else
                ' The first nCount items get the name as text and the start code as Tag; the rest
                ' are hidden.
                For nItem = 1 To Me.GetMenuCriChangeViewKBItemCount
                    With Me.GetMenuCriChangeViewKBItem(nItem)
                        If nItem <= nCount Then
                            .Text = strFindNameBuf(nItem - 1) : .Tag = strFindCodeBuf(nItem - 1) : .Visible = True
                        Else
                            .Text = "" : .Tag = "" : .Visible = False
                        End If
                    End With
                Next
            End If

cmdCriChangeViewKB_Click_Exit:
            ' The menu opens above and to the right of the button.
            Me.cmdCriChangeViewKB.ContextMenuStrip = Me.MenuCriChangeViewKB
            Me.MenuCriChangeViewKB.Show(Me.cmdCriChangeViewKB, New Point(0, 0), ToolStripDropDownDirection.AboveRight)
            Me.MenuCriChangeViewKB.Focus()
            '閉じるループ
            mbMenuRightClickClose = False
            ' The wait loop keeps the UI responsive through DoEvents, so menu item clicks are
            ' handled inside it; the loop ends only when the LostFocus handler sets the flag.
            While mbMenuRightClickClose = False
                Call System.Windows.Forms.Application.DoEvents()
                Call System.Threading.Thread.Sleep(100)
            End While
            ' Focus returns to the form after the menu closes.
            Me.Focus()
        End If
        If Err.Number Then Err.Clear()
    End Sub
    ''' <summary>
    ''' Indexes 1 to 30 map to the menu items; any other index returns item 1.
    ''' </summary>
    Private Function GetMenuCriChangeViewKBItem(nIndex As Integer) As System.Windows.Forms.ToolStripItem
        On Error Resume Next
        Select Case nIndex
            Case Is = 1 : Return MenuCriChangeViewKBItem1
            Case Is = 2 : Return MenuCriChangeViewKBItem2
            Case Is = 3 : Return MenuCriChangeViewKBItem3
            Case Is = 4 : Return MenuCriChangeViewKBItem4
            Case Is = 5 : Return MenuCriChangeViewKBItem5
            Case Is = 6 : Return MenuCriChangeViewKBItem6
            Case Is = 7 : Return MenuCriChangeViewKBItem7
            Case Is = 8 : Return MenuCriChangeViewKBItem8
            Case Is = 9 : Return MenuCriChangeViewKBItem9
            Case Is = 10 : Return MenuCriChangeViewKBItem10
            Case Is = 11 : Return MenuCriChangeViewKBItem11
            Case Is = 12 : Return MenuCriChangeViewKBItem12
            Case Is = 13 : Return MenuCriChangeViewKBItem13
            Case Is = 14 : Return MenuCriChangeViewKBItem14
            Case Is = 15 : Return MenuCriChangeViewKBItem15
            Case Is = 16 : Return MenuCriChangeViewKBItem16
            Case Is = 17 : Return MenuCriChangeViewKBItem17
            Case Is = 18 : Return MenuCriChangeViewKBItem18
            Case Is = 19 : Return MenuCriChangeViewKBItem19
            Case Is = 20 : Return MenuCriChangeViewKBItem20
            Case Is = 21 : Return MenuCriChangeViewKBItem21
            Case Is = 22 : Return MenuCriChangeViewKBItem22
            Case Is = 23 : Return MenuCriChangeViewKBItem23
            Case Is = 24 : Return MenuCriChangeViewKBItem24
            Case Is = 25 : Return MenuCriChangeViewKBItem25
            Case Is = 26 : Return MenuCriChangeViewKBItem26
            Case Is = 27 : Return MenuCriChangeViewKBItem27
            Case Is = 28 : Return MenuCriChangeViewKBItem28
            Case Is = 29 : Return MenuCriChangeViewKBItem29
            Case Is = 30 : Return MenuCriChangeViewKBItem30
            ' Out-of-range indexes fall back to the first item instead of Nothing.
            Case Else : Return MenuCriChangeViewKBItem1
        End Select
        If Err.Number Then Err.Clear()
    End Function
    ''' <summary>
    ''' The loops in cmdCriChangeViewKB_Click use this count both as the bound of the item loops and
    ''' as the cap on collected matches, so it must agree with GetMenuCriChangeViewKBItem.
    ''' </summary>
    Private Function GetMenuCriChangeViewKBItemCount() As Integer
        Return 30
    End Function
    ''' <summary>
    ''' Every menu item shares this handler, and the clicked item is identified by eventSender.
    ''' </summary>
    Private Sub MenuCriChangeViewKBItem_Click(eventSender As System.Object, eventArgs As System.EventArgs) Handles MenuCriChangeViewKBItem1.Click, MenuCriChangeViewKBItem2.Click, MenuCriChangeViewKBItem3.Click, MenuCriChangeViewKBItem4.Click, MenuCriChangeViewKBItem5.Click, MenuCriChangeViewKBItem6.Click, MenuCriChangeViewKBItem7.Click, MenuCriChangeViewKBItem8.Click, MenuCriChangeViewKBItem9.Click, MenuCriChangeViewKBItem10.Click, MenuCriChangeViewKBItem11.Click, MenuCriChangeViewKBItem12.Click, MenuCriChangeViewKBItem13.Click, MenuCriChangeViewKBItem14.Click, MenuCriChangeViewKBItem15.Click, MenuCriChangeViewKBItem16.Click, MenuCriChangeViewKBItem17.Click, MenuCriChangeViewKBItem18.Click, MenuCriChangeViewKBItem19.Click, MenuCriChangeViewKBItem20.Click, MenuCriChangeViewKBItem21.Click, MenuCriChangeViewKBItem22.Click, MenuCriChangeViewKBItem23.Click, MenuCriChangeViewKBItem24.Click, MenuCriChangeViewKBItem25.Click, MenuCriChangeViewKBItem26.Click, MenuCriChangeViewKBItem27.Click, MenuCriChangeViewKBItem28.Click, MenuCriChangeViewKBItem29.Click, MenuCriChangeViewKBItem30.Click
        On Error Resume Next

        Dim sdrTarget As System.Windows.Forms.ToolStripItem = TryCast(eventSender, System.Windows.Forms.ToolStripItem)
        If sdrTarget IsNot Nothing Then
            Dim strCode_O As String
            ' The Tag holds the padded start code; an empty Tag, as on the placeholder or hidden
            ' items, is ignored.
            strCode_O = ThatsNull(sdrTarget.Tag)
            If strCode_O.Length > 0 Then Call Me.JumpCri(strCode_O)
        End If
        If Err.Number Then Err.Clear()
    End Sub
End Class
