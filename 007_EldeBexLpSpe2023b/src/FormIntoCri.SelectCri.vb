' Lets the user pick a unit-price item from one of three tab pages and returns it in msCriDetail
' as a gsSep-joined detail string. The three pages are a grouped list, a grid of made items
' filtered by radio buttons, and search results. Double-clicks and Enter in the search boxes all
' route into ButtonOK_Click, which builds the string and, when a preset unit differs, asks
' FormIntoCriCheck to confirm it. Tab changes pick the visible frame, set mnFindStop, and re-run
' the row-change handler so the 県Code label follows the shown grid. LoadCriGroup fills one level
' of the cascading group grids from the database and empties the deeper levels when nothing is
' found.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports C1.Win.C1FlexGrid
Partial Friend Class FormIntoCri
    Inherits System.Windows.Forms.Form

    Private Sub ButtonOK_Click(ByVal eventSender As System.Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        Dim objgrid As C1FlexGrid
        Dim blnOK As Boolean

        ' Any runtime error jumps to Err_Renamed, which sets DialogResult to Cancel, so a failure
        ' while reading the grid closes the dialog as cancelled.
        On Error GoTo Err_Renamed

        ' While the search button cmdFind0 is visible, Enter in a search box runs FindCri and
        ' nothing is chosen.
        If cboFind0.Focused Or cboFind1.Focused Then
            If cmdFind0.Visible Then
                FindCri()
                Exit Sub
            End If
        End If

        ' The selected tab's Tag picks the source grid; an empty or unknown Tag falls back to
        ' gridCriList.
        Select Case ModuleSpeProc.ThatsNull(tabPage.TabPages(tabPage.SelectedIndex).Tag)
            Case "CRI"
                objgrid = gridCriList
            Case "MADE"
                objgrid = gridMade
            Case "FIND"
                objgrid = gridFind
            Case Else
                objgrid = gridCriList
        End Select

        mnFindStop = MsgBoxResult.Cancel
        blnOK = True

        With objgrid
            ' Only a data row below the fixed rows yields a result; otherwise msCriDetail is
            ' emptied but blnOK stays True, so the dialog still closes with OK and an empty
            ' string.
            If .Row >= .Rows.Fixed And .Row < .Rows.Count Then
                ' Field order is CODE, NAME, STAND, UNIT, PRICE; with gsSep "," a row (X1, Pipe,
                ' 50mm, m, 1200) gives "X1,Pipe,50mm,m,1200".
                msCriDetail = ModuleSpeProc.ThatsNull(.Item(.Row, "CODE")) & gsSep & ModuleSpeProc.ThatsNull(.Item(.Row, "NAME")) & gsSep & ModuleSpeProc.ThatsNull(.Item(.Row, "STAND")) & gsSep & ModuleSpeProc.ThatsNull(.Item(.Row, "UNIT")) & gsSep & ModuleSpeProc.ThatsNull(.Item(.Row, "PRICE"))
                ' The unit check runs only when msUnit was set. Both sides go through
                ' ConvertStandardUnit, so two spellings that convert to the same unit pass without
                ' the check dialog.
                If Len(msUnit) > 0 Then
                    If ModuleSpe.ConvertStandardUnit(msUnit) <> ModuleSpe.ConvertStandardUnit(ModuleSpeProc.ThatsNull(.Item(.Row, "UNIT"))) Then
                        Using frmIntoCriCheck As New FormIntoCriCheck
                            frmIntoCriCheck.CriDetail = msCriDetail
                            frmIntoCriCheck.CurrentUnit = msUnit
                            frmIntoCriCheck.ShowDialog(Me)
                            ' On confirm, the detail string comes back from the check form and may
                            ' be changed; on refusal it is cleared and blnOK False keeps this
                            ' dialog open.
                            If frmIntoCriCheck.DialogResult = Windows.Forms.DialogResult.OK Then
                                msCriDetail = frmIntoCriCheck.CriDetail
                                blnOK = True
                            Else
                                msCriDetail = ""
                                blnOK = False
                            End If
                        End Using
                    End If
                End If
            Else
                msCriDetail = ""
            End If
        End With

        ' Setting DialogResult to OK closes the modal dialog; None leaves it open so another row
        ' can be picked.
        If blnOK Then
            objgrid = Nothing
            Me.DialogResult = Windows.Forms.DialogResult.OK
        Else
            Me.DialogResult = Windows.Forms.DialogResult.None
            Exit Sub
        End If

        Exit Sub
Err_Renamed:
        ' Resume Next keeps an error while setting DialogResult from re-entering the handler.
        On Error Resume Next
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        If Err.Number <> 0 Then Err.Clear()

    End Sub

    ' Enter in a search box is taken here (Mono moves the focus to the OK button before clicking it).
    Private Sub cboFind_PreviewKeyDown(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles cboFind0.PreviewKeyDown, cboFind1.PreviewKeyDown
        ' Marking Enter as an input key stops the form from treating it as a dialog key; calling
        ' the click handler directly then applies its search-or-select choice.
        If e.KeyCode = Keys.Enter Then e.IsInputKey = True : ButtonOK_Click(ButtonOK, New System.EventArgs)
    End Sub

    Private Sub FormIntoCri_FormClosing(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        On Error Resume Next

        ' Each value goes to the in_oRegSpe settings under its own key; Resume Next lets the
        ' remaining saves and the close go ahead if one fails.
        SaveDBSetting(ModuleSpe.genumSettingType.in_oRegSpe, "特殊代価単価選択画面.Left", vbTab & "NotSave" & vbTab, Me.Left, False)
        SaveDBSetting(ModuleSpe.genumSettingType.in_oRegSpe, "特殊代価単価選択画面.Top", vbTab & "NotSave" & vbTab, Me.Top, False)
        SaveDBSetting(ModuleSpe.genumSettingType.in_oRegSpe, "特殊代価単価選択画面.Width", vbTab & "NotSave" & vbTab, Me.Width, False)
        SaveDBSetting(ModuleSpe.genumSettingType.in_oRegSpe, "特殊代価単価選択画面.Height", vbTab & "NotSave" & vbTab, Me.Height, False)
        SaveDBSetting(ModuleSpe.genumSettingType.in_oRegSpe, "特殊代価単価選択画面.picCriSplitTop", vbTab & "NotSave" & vbTab, Me.picCriSplit.Top, False)

        ' The result is cleared only for a UserClosing close without OK; a close after
        ' ButtonOK_Click set OK keeps msCriDetail.
        If e.CloseReason = Windows.Forms.CloseReason.UserClosing AndAlso DialogResult <> DialogResult.OK Then
            msCriDetail = ""
            mnFindStop = MsgBoxResult.Cancel
        End If

        If Err.Number <> 0 Then Err.Clear()

    End Sub

    Private Sub tabPage_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal e As System.EventArgs) Handles tabPage.SelectedIndexChanged

        Dim iType As Integer

        On Error GoTo Err_Renamed

        ' An empty or unknown Tag leaves iType at 0, so the CRI frame is shown.
        Select Case ModuleSpeProc.ThatsNull(tabPage.TabPages(tabPage.SelectedIndex).Tag)
            Case "CRI"
                iType = 0
            Case "MADE"
                iType = 1
            Case "FIND"
                iType = 2
        End Select

        fra0.Visible = (iType = 0)
        fra1.Visible = (iType = 1)
        fra2.Visible = (iType = 2)

        ' The OK button gets no automatic DialogResult (Mono starts closing the moment one is set,
        ' before ButtonOK_Click can keep the dialog open). Enter in the search boxes can then run
        ' a search instead of closing.
        If iType = 0 Or iType = 1 Then
            mnFindStop = MsgBoxResult.Ok
        Else
            ButtonOK.DialogResult = System.Windows.Forms.DialogResult.None
            cboFind0.Focus()
            mnFindStop = 0
        End If

        cmdCriChangeViewKB.Visible = (iType = 0)

        ' Re-fires the shown grid's row-change handler for its current row, so the label and state
        ' match the newly selected page.
        Select Case iType
            Case 0
                gridCriList_AfterRowColChange(gridCriList, New C1.Win.C1FlexGrid.RangeEventArgs(gridCriList.GetCellRange(0, 0), gridCriList.GetCellRange(gridCriList.Row, 0)))
            Case 1
                gridMade_AfterRowColChange(gridMade, New C1.Win.C1FlexGrid.RangeEventArgs(gridMade.GetCellRange(0, 0), gridMade.GetCellRange(gridMade.Row, 0)))
            Case 2
                gridFind_AfterRowColChange(gridFind, New C1.Win.C1FlexGrid.RangeEventArgs(gridFind.GetCellRange(0, 0), gridFind.GetCellRange(gridFind.Row, 0)))
        End Select

' Normal flow also falls into this label, so Err.Clear runs on every exit.
Err_Renamed:
        Err.Clear()
    End Sub

    Private Sub optMade_CheckedChanged(ByVal eventSender As System.Object, ByVal e As System.EventArgs) Handles optMade4.CheckedChanged, optMade3.CheckedChanged, optMade2.CheckedChanged, optMade1.CheckedChanged, optMade0.CheckedChanged
        Dim i As Integer
        Dim sRowCode As String
        Dim Disp As Boolean
        Dim objRadio As RadioButton

        On Error Resume Next

        objRadio = eventSender

        With gridMade

            .BeginUpdate()

            For i = .Rows.Fixed To .Rows.Count - 1
                sRowCode = ModuleSpeProc.ThatsNull(.Item(i, "CODE"))

                ' Codes are compared as strings, character by character. "812345" lies between
                ' "810000" and "820000", so it shows under optMade0. "8100005" also passes because
                ' it sorts after "810000", which is why length is capped at 12.
                Select Case True
                    Case objRadio Is optMade0
                        Disp = (Len(sRowCode) <= 12 And sRowCode > "810000" And sRowCode < "820000")
                    Case objRadio Is optMade1
                        Disp = (Len(sRowCode) <= 12 And (sRowCode > "800000" And sRowCode < "810000" Or sRowCode > "820000" And sRowCode < "830000"))
                    Case objRadio Is optMade2
                        ' optMade2 shows codes above "000001" outside both the 800000–830000 and
                        ' 960300–970000 windows.
                        Disp = (Len(sRowCode) <= 12 And sRowCode > "000001" And Not (sRowCode > "800000" And sRowCode < "830000") And Not (sRowCode > "960300" And sRowCode < "970000"))
                    Case objRadio Is optMade3
                        Disp = (Len(sRowCode) <= 12 And sRowCode > "960300" And sRowCode < "970000")
                    Case objRadio Is optMade4
                        ' optMade4 filters by length only: exactly 9 characters, or 14 or more.
                        Disp = (Len(sRowCode) = 9 Or Len(sRowCode) >= 14)
                End Select

                .Rows(i).Visible = Disp
            Next

            ' Row 0 is set first, then the first visible data row is selected; if every row is
            ' hidden, the selection stays on the header row.
            .Row = 0
            For i = .Rows.Fixed To .Rows.Count - 1
                If .Rows(i).Visible Then
                    .Row = i
                    Exit For
                End If
            Next

            .EndUpdate()

        End With

        If Err.Number <> 0 Then Err.Clear()

    End Sub

    Private Sub gridCriList_AfterRowColChange(ByVal eventSender As Object, ByVal e As C1.Win.C1FlexGrid.RangeEventArgs) Handles gridCriList.AfterRowColChange
        Dim sKenCode As String
        Dim sRowCode As String

        sKenCode = ""

        On Error GoTo ErrorHandler

        With gridCriList
            ' Only data rows are looked up; a header row leaves sKenCode empty and clears the
            ' label.
            If e.NewRange.r1 >= .Rows.Fixed And e.NewRange.r1 <= .Rows.Count - 1 Then
                sRowCode = ModuleSpeProc.ThatsNull(.Item(e.NewRange.r1, "CODE"))
                sKenCode = GetCodeToKenCode(sRowCode)
            End If
        End With

        If sKenCode.Length > 0 Then
            Me.lblKenCode.Text = "県コード ： " & sKenCode
        Else
            Me.lblKenCode.Text = ""
        End If

        Exit Sub

ErrorHandler:
        Me.lblKenCode.Text = ""
        Me.lblKenCode.Refresh()

        Err.Clear()

    End Sub


    Private Sub gridCriList_DoubleClick(sender As Object, e As EventArgs) Handles gridCriList.DoubleClick
        On Error GoTo ErrorHandler

        With gridCriList
            ' MouseRow is checked so a double-click on the header or empty space selects nothing.
            If .MouseRow >= .Rows.Fixed And .MouseRow < .Rows.Count Then
                .Row = .MouseRow
                ButtonOK_Click(ButtonOK, New System.EventArgs)
            End If
        End With

        Exit Sub
ErrorHandler:
        Err.Clear()
    End Sub

    Private Function GetCodeToKenCode(ByRef sCode As String) As String
        Dim sSql As String

        On Error GoTo ErrorHandler

        GetCodeToKenCode = ""
        ' Only 14-character codes are looked up; any other length, including empty, returns ""
        ' without querying.
        If ModuleSpeProc.ThatsNull(sCode).Length <> 14 Then
            Return GetCodeToKenCode
        End If

        ' Doubling single quotes keeps a code containing ' inside the SQL literal; TOP 1 takes one
        ' row if several share the code.
        sSql = "SELECT TOP 1 県Code FROM Cri_Base WHERE Code='" & Replace(sCode, "'", "''") & "';"
        ' Any error from the query lands in ErrorHandler, which returns "".
        Return ModuleSpe.gclsDbCri.ExecuteScalarString(sSql)

        Exit Function
ErrorHandler:
        Err.Clear()
        Return GetCodeToKenCode
    End Function

    Private Sub gridFind_AfterRowColChange(ByVal eventSender As System.Object, ByVal e As C1.Win.C1FlexGrid.RangeEventArgs) Handles gridFind.AfterRowColChange
        Dim sKenCode As String
        Dim sRowCode As String

        sKenCode = ""

        On Error GoTo ErrorHandler
        ' Row changes in gridFind are ignored while cmdFind0 is hidden.
        If Not cmdFind0.Visible Then Exit Sub

        With gridFind
            If e.NewRange.r1 >= .Rows.Fixed And e.NewRange.r1 <= .Rows.Count - 1 Then
                sRowCode = ModuleSpeProc.ThatsNull(.Item(e.NewRange.r1, "CODE"))
                sKenCode = GetCodeToKenCode(sRowCode)
            End If
        End With

        If sKenCode.Length > 0 Then
            Me.lblKenCode.Text = "県コード ： " & sKenCode
        Else
            Me.lblKenCode.Text = ""
        End If

        Me.lblKenCode.Refresh()

        Exit Sub

ErrorHandler:
        Me.lblKenCode.Text = ""
        Me.lblKenCode.Refresh()

        Err.Clear()
    End Sub

    Private Sub gridFind_DoubleClick(sender As Object, e As EventArgs) Handles gridFind.DoubleClick
        On Error GoTo ErrorHandler

        Dim r As Integer

        With gridFind
            If .MouseRow >= .Rows.Fixed And .MouseRow < .Rows.Count Then
                .Row = .MouseRow

                ' A row with an empty CODE acts as a heading. The loop finds the next row below it
                ' that has a code, JumpCri is called with that code, and the first tab is shown.
                ' For example, a double-click on row 5 with a code in row 6 jumps to row 6's code.
                If Len(.Item(.Row, "CODE")) = 0 Then
                    Me.Cursor = Cursors.WaitCursor
                    For r = .Row + 1 To .Rows.Count - 1
                        If Len(.Item(r, "CODE")) > 0 Then
                            Exit For
                        End If
                    Next
                    ' If no later row has a code, r ends at Rows.Count, so no jump happens but the
                    ' tab still switches.
                    If r <= .Rows.Count - 1 Then
                        JumpCri(ModuleSpeProc.ThatsNull(.Item(r, "CODE")))
                    End If
                    Me.tabPage.SelectedIndex = 0
                    Me.Cursor = Cursors.Default
                Else
                    ButtonOK_Click(ButtonOK, New System.EventArgs)
                End If

            End If
        End With
        Exit Sub

ErrorHandler:
        Err.Clear()

    End Sub

    Private Sub gridFind_KeyDown(sender As Object, e As KeyEventArgs) Handles gridFind.KeyDown
        On Error Resume Next

        Select Case e.KeyCode
            ' Ctrl+C and Ctrl+X both copy the current cell's text; Ctrl+X leaves the grid
            ' unchanged.
            Case Keys.C, Keys.X
                If e.Control Then
                    My.Computer.Clipboard.Clear()
                    My.Computer.Clipboard.SetText(ModuleSpeProc.ThatsNull(gridFind.Item(gridFind.Row, gridFind.Col)))
                End If
        End Select

        If Err.Number <> 0 Then Err.Clear()

    End Sub

    ''' <summary>
    ''' Index 1 loads a level-1 group set chosen by lId through StrtCode prefix ranges. Index 2
    ''' loads the level-2 IDs in lId's block of 10000, and Index 3 loads up to 100 IDs starting at
    ''' lId.
    ''' </summary>
    Private Sub LoadCriGroup(ByVal Index As Integer, ByVal lId As Integer)
        Dim i As Integer, r As Integer
        Dim sSql As String
        Dim grid As C1FlexGrid
        Dim sTableName As String
        Dim Begin As Integer = 0

        sSql = ""

        On Error GoTo ErrorHandler

        Select Case Index
            Case 1
                Select Case lId
                    Case 1
                        sSql = "SELECT * FROM Cri_Ind WHERE ([ID] MOD 10000=1) AND MID(StrtCode, 1, 2) = '81' ORDER BY [ID];"
                    Case 2
                        sSql = "SELECT * FROM Cri_Ind WHERE ([ID] MOD 10000=1) AND ((MID(StrtCode, 1, 4)>='0001' AND MID(StrtCode, 1, 4)<'8100') OR MID(StrtCode, 1, 2) = '85' OR MID(StrtCode, 1, 2) = '87' OR (MID(StrtCode, 1,4)>='8900' AND MID(StrtCode, 1,4)<'9700')) ORDER BY [ID];"
                    Case 5
                        sSql = "SELECT * FROM Cri_IndKB WHERE ([ID] MOD 10000=1) AND ((MID(StrtCode, 1, 4)>='0001' AND MID(StrtCode, 1, 4)<'8100') OR MID(StrtCode, 1, 2) = '85' OR MID(StrtCode, 1, 2) = '87' OR (MID(StrtCode, 1,4)>='8900' AND MID(StrtCode, 1,4)<'9700')) ORDER BY [ID];"
                    Case 6
                        sSql = "SELECT * FROM Cri_Ind WHERE ([ID] MOD 10000=1) AND ((MID(StrtCode, 1, 4)>='8200' AND MID(StrtCode, 1, 4)<'8500') OR MID(StrtCode, 1, 2) = '86' OR MID(StrtCode, 1, 2) = '88') ORDER BY [ID];"
                    Case 7
                        sSql = "SELECT * FROM Cri_Ind WHERE ([ID] MOD 10000=1) AND (MID(StrtCode, 1, 4)<'0001' OR (MID(StrtCode, 1, 4)>='9700' AND MID(StrtCode, 1, 4)<'9850') OR (MID(StrtCode, 1,4)>='9900' AND MID(StrtCode, 1,4)<'9950') OR MID(StrtCode, 1,4)>='9990') ORDER BY [ID];"
                    Case 3
                        sSql = "SELECT * FROM Cri_Ind WHERE ([ID] MOD 10000=1) AND (MID(StrtCode, 1, 4) >= '9950' AND MID(StrtCode, 1, 4) < '9960') ORDER BY [ID];"
                    Case 4
                        sSql = "SELECT * FROM Cri_Ind WHERE ([ID] MOD 10000=1) AND (MID(StrtCode, 1, 4) >= '9850' And MID(StrtCode, 1, 4) < '9900') ORDER BY [ID];"
                    ' lId 8, or any value not listed, leaves sSql empty, so the grid is only
                    ' cleared below.
                    Case 8
                End Select
            Case 2, 3
                sTableName = "Cri_Ind"
                ' If the level-0 grid's current row holds 5 in column 0, the KB table is used,
                ' matching level-1 case 5.
                If gridCriGroup0.Row >= gridCriGroup0.Rows.Fixed Then
                    If ModuleSpeProc.ThatsNullInt(gridCriGroup0.Item(gridCriGroup0.Row, 0), 0) = 5 Then sTableName = "Cri_IndKB"
                End If
                Select Case Index
                    Case 2
                        ' lId 30205 gives Int(3.0205)*10000+1 = 30001, so rows with IDs 30001 to
                        ' 40000 and ID MOD 100 = 1 are listed (30001, 30101, …).
                        Begin = Int(lId / 10000) * 10000 + 1
                        sSql = "SELECT * FROM " & sTableName & " WHERE [ID]>=" & Begin & " AND [ID]<" & Begin + 10000 & " AND [ID] MOD 100=1 ORDER BY [ID];"
                    Case 3
                        ' lId 30201 lists IDs 30201 through 30300.
                        sSql = "SELECT * FROM " & sTableName & " WHERE [ID]>=" & lId & " AND [ID]<" & lId + 100 & " ORDER BY [ID];"
                End Select
        End Select

        grid = GetGridCriGroup(Index)

        grid.BeginUpdate()
        ' The grid is cut back to its fixed rows before loading, so an empty result leaves it
        ' blank.
        grid.Rows.Count = grid.Rows.Fixed

        ' mbCriIndexMaking brackets the whole fill and mbLoadingNotShowCri only the row-count
        ' growth; the error path resets mbCriIndexMaking.
        mbCriIndexMaking = True
        If sSql.Length > 0 Then
            Using dtGroup As System.Data.DataTable = gclsDbCri.DataTable(sSql)
                If Not dtGroup Is Nothing Then
                    If dtGroup.Rows.Count > 0 Then
                        mbLoadingNotShowCri = True
                        grid.Rows.Count += dtGroup.Rows.Count
                        mbLoadingNotShowCri = False
                        r = grid.Rows.Fixed
                        Begin = 0
                        For i = 0 To dtGroup.Rows.Count - 1
                            grid.Item(r, 0) = dtGroup.Rows(i)("Id")
                            If Index = 3 Then
                                grid.Item(r, 1) = dtGroup.Rows(i)("StrtCode")
                                grid.Item(r, 2) = dtGroup.Rows(i)("EndCode")
                            End If
                            ' The text column is read by position Index+2, so the table's column
                            ' order matters: level 1 reads column 3 and level 3 reads column 5.
                            grid.Item(r, grid.Cols.Count - 1) = ModuleSpeProc.ThatsNull(dtGroup.Rows(i)(Index + 2))
                            r += 1
                            Begin += 1
                        Next
                    End If
                End If
            End Using
        End If

        grid.Row = 0
        mbCriIndexMaking = False

        If grid.Rows.Count > grid.Rows.Fixed Then
            ' Column 2 of the level-0 row holds saved positions as "a;b;c". ReDim Preserve pads
            ' the array to three entries, so "3;7" at Index 2 gives {"3","7",""} and restores row
            ' 7 if it exists; otherwise the first data row is selected.
            If ModuleSpeProc.ThatsNull(gridCriGroup0.Item(gridCriGroup0.Row, 2)).Length > 0 Then
                Dim vastr() As String
                vastr = ModuleSpeProc.ThatsNull(gridCriGroup0.Item(gridCriGroup0.Row, 2)).Split(";"c)
                ReDim Preserve vastr(2)
                If ModuleSpeProc.ThatsNullInt(vastr(Index - 1), 0) > 0 And ModuleSpeProc.ThatsNullInt(vastr(Index - 1), 0) <= grid.Rows.Count - 1 Then
                    grid.Row = ModuleSpeProc.ThatsNullInt(vastr(Index - 1), 0)
                Else
                    grid.Row = grid.Rows.Fixed
                End If
            Else
                grid.Row = grid.Rows.Fixed
            End If
        Else
            ' With no rows found, the deeper group grids and gridCriList are emptied so they don't
            ' keep items from an earlier selection.
            For i = Index + 1 To 3
                GetGridCriGroup(i).Rows.Count = GetGridCriGroup(i).Rows.Fixed
            Next
            gridCriList.Rows.Count = gridCriList.Rows.Fixed
        End If

        grid.EndUpdate()
        grid.ShowCell(grid.Row, 1)
        grid = Nothing

        Exit Sub
ErrorHandler:
        ' EndUpdate is called on every group grid and the list, because the failing grid may be
        ' any of them.
        mbCriIndexMaking = False

        With gridCriGroup0
            .EndUpdate()
        End With
        With gridCriGroup1
            .EndUpdate()
        End With
        With gridCriGroup2
            .EndUpdate()
        End With
        With gridCriGroup3
            .EndUpdate()
        End With
        With gridCriList
            .EndUpdate()
        End With

        Err.Clear()

    End Sub

End Class
