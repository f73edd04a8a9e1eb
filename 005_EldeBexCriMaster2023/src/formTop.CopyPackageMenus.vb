' Copies the selected gridList row into another code range, fills the package grids from
' Cri_PackageStand, and runs the right-click menus of the group grids. LineCopyOtherIndex reads
' the current gridList row, asks GetNewCodeWood or GetNewCodeCri for a free code in the target
' range, and writes one INSERT into Woody, Cri or Cri_KB. It then copies the row's memo under the
' new code. LoadCriPackageBig lists code ranges in gridGroup1 and passes the first one to
' LoadCriPackage, which fills gridList with the stand rows in that range. A right-click on a group
' grid shows MenuGroupCri, then pumps messages until a Closing handler sets the shared flag
' mbMenuRightClickClose; the KeyDown and Closed handlers forward keys so that both menus let go of
' the keyboard and the pointer.
Imports System.Threading

Partial Friend Class formTop
    Inherits System.Windows.Forms.Form


    '指定Index以外の同一種類（官　民　互換）に同じコードがないか検索するサブルーチン
    'コピー・移動の際に使用
    Friend Sub LineCopyOtherIndex(ByRef eTargetKind As genumCriKind, ByRef sTargetStartCode As String, ByRef sTargetEndCode As String, ByRef sOldCode As String, ByRef sNewCode As String)

        ' With Resume Next a failing step is skipped and the next line runs, so a failed INSERT
        ' still goes on to copy the memo, and the ByRef outputs may be left partly set.
        On Error Resume Next

        Dim sSQL As String
        Dim iNewIndex As Integer
        With gridList

            '材料or建設or外構?
            Select Case geCriKind
                ' When the current kind is eNon, eWoodStand, eGomi or ePref, nothing is written
                ' and sOldCode and sNewCode keep the values passed in.
                Case genumCriKind.eNon, genumCriKind.eWoodStand, genumCriKind.eGomi, genumCriKind.ePref

                Case Else

                    '現在のカーソル位置からのコード検索
                    Select Case eTargetKind
                        ' The same four kinds as a target also copy nothing.
                        Case genumCriKind.eNon, genumCriKind.eWoodStand, genumCriKind.eGomi, genumCriKind.ePref

                        ' For a wood target the new code comes only from the start code. An empty
                        ' result stops the sub before anything is written.
                        Case genumCriKind.eWood, genumCriKind.eWoodKensetu
                            sNewCode = GetNewCodeWood(sTargetStartCode)
                            If Len(sNewCode) = 0 Then
                                MsgBox("その目次にはコピーできません", vbOKOnly, "確認メッセージ")
                                Exit Sub
                            End If
                            ' sOldCode goes back to the caller through ByRef, paired with
                            ' sNewCode.
                            sOldCode = ThatsNull(.Item(.Row, "Code"))
                            sSQL = vbNullString
                            sSQL = sSQL & "INSERT INTO Woody"
                            sSQL = sSQL & "(Code,HC,cName,cStand,cUnit,Price1,Price2,Price3,Price4,Price5,Price6,Price7,Price8,Price9,Price10,Extra1,Extra2,PriceDay) "
                            sSQL = sSQL & "VALUES('" & sNewCode & "',"
                            ' An empty HC cell is written as 1; otherwise its numeric value is
                            ' used.
                            If ThatsNull(.Item(.Row, "HC")) = vbNullString Then
                                sSQL = sSQL & "1,"
                            Else
                                sSQL = sSQL & ThatsNullNum(.Item(.Row, "HC")) & ","
                            End If
                            ' Each text cell has its single quotes doubled, so a cName of 2'6 is
                            ' written as '2''6'.
                            sSQL = sSQL & "'" & Replace(ThatsNull(.Item(.Row, "cName")), "'", "''") & "',"
                            sSQL = sSQL & "'" & Replace(ThatsNull(.Item(.Row, "cStand")), "'", "''") & "',"
                            sSQL = sSQL & "'" & Replace(ThatsNull(.Item(.Row, "cUnit")), "'", "''") & "',"
                            ' Price cells go in unquoted, passed through ThatsNullNum.
                            sSQL = sSQL & ThatsNullNum(.Item(.Row, "Price1")) & ","
                            sSQL = sSQL & ThatsNullNum(.Item(.Row, "Price2")) & ","
                            sSQL = sSQL & ThatsNullNum(.Item(.Row, "Price3")) & ","
                            sSQL = sSQL & ThatsNullNum(.Item(.Row, "Price4")) & ","
                            sSQL = sSQL & ThatsNullNum(.Item(.Row, "Price5")) & ","
                            sSQL = sSQL & ThatsNullNum(.Item(.Row, "Price6")) & ","
                            sSQL = sSQL & ThatsNullNum(.Item(.Row, "Price7")) & ","
                            sSQL = sSQL & ThatsNullNum(.Item(.Row, "Price8")) & ","
                            sSQL = sSQL & ThatsNullNum(.Item(.Row, "Price9")) & ","
                            sSQL = sSQL & ThatsNullNum(.Item(.Row, "Price10")) & ","
                            sSQL = sSQL & "'" & Replace(ThatsNull(.Item(.Row, "Extra1")), "'", "''") & "',"
                            sSQL = sSQL & "'" & Replace(ThatsNull(.Item(.Row, "Extra2")), "'", "''") & "',"
                            ' Every copied row is stamped with gsPriceDay as its price day,
                            ' whatever day the source row carried.
                            sSQL = sSQL & "'" & gsPriceDay & "');"
                            ' The extra parentheses pass sSQL by value.
                            gclsDbCri.Execute((sSQL))

                            'メモコピー
                            SaveCriMemo((sNewCode), ThatsNull(.Item(.Row, "Memo")))

                        Case Else
                            ' Other targets need both ends of the range to find a free code.
                            sNewCode = GetNewCodeCri(sTargetStartCode, sTargetEndCode)
                            If Len(sNewCode) = 0 Then
                                MsgBox("その目次にはコピーできません", vbOKOnly, "確認メッセージ")
                                Exit Sub
                            End If

                            ' The new row is given the next Index after the highest one in [start,
                            ' end), so it sorts last in that range.
                            iNewIndex = GetNewIndex(sTargetStartCode, sTargetEndCode)
                            sOldCode = ThatsNull(.Item(.Row, "Code"))

                            sSQL = vbNullString
                            ' Only the eSizaiKensetu kind writes to Cri_KB; every other kind
                            ' writes to Cri.
                            If geCriKind <> genumCriKind.eSizaiKensetu Then
                                sSQL = sSQL & "INSERT INTO Cri"
                            Else
                                sSQL = sSQL & "INSERT INTO Cri_KB"
                            End If


                            sSQL = sSQL & "(Code,cName,cStand,cUnit,Price1,Price2,Price3,Price4,Price5,Price6,Price7,Price8,Price9,Price10,[Index],ChangeCode,PriceDay) "
                            sSQL = sSQL & "VALUES('" & sNewCode & "',"
                            sSQL = sSQL & "'" & Replace(ThatsNull(.Item(.Row, "cName")), "'", "''") & "',"
                            sSQL = sSQL & "'" & Replace(ThatsNull(.Item(.Row, "cStand")), "'", "''") & "',"
                            sSQL = sSQL & "'" & Replace(ThatsNull(.Item(.Row, "cUnit")), "'", "''") & "',"
                            sSQL = sSQL & ThatsNullNum(.Item(.Row, "Price1")) & ","
                            sSQL = sSQL & ThatsNullNum(.Item(.Row, "Price2")) & ","
                            sSQL = sSQL & ThatsNullNum(.Item(.Row, "Price3")) & ","
                            sSQL = sSQL & ThatsNullNum(.Item(.Row, "Price4")) & ","
                            sSQL = sSQL & ThatsNullNum(.Item(.Row, "Price5")) & ","
                            sSQL = sSQL & ThatsNullNum(.Item(.Row, "Price6")) & ","
                            sSQL = sSQL & ThatsNullNum(.Item(.Row, "Price7")) & ","
                            sSQL = sSQL & ThatsNullNum(.Item(.Row, "Price8")) & ","
                            sSQL = sSQL & ThatsNullNum(.Item(.Row, "Price9")) & ","
                            sSQL = sSQL & ThatsNullNum(.Item(.Row, "Price10")) & ","
                            sSQL = sSQL & iNewIndex & ","
                            ' ChangeCode is left NULL on the copy rather than taken from the
                            ' source row.
                            sSQL = sSQL & "NULL,'"
                            sSQL = sSQL & gsPriceDay & "');"
                            gclsDbCri.Execute((sSQL))

                            'メモコピー
                            SaveCriMemo((sNewCode), ThatsNull(.Item(.Row, "Memo")))

                    End Select

            End Select

        End With

    End Sub
    ''' <summary>
    ''' The range is half-open and compared as text: Code &gt;= start and Code &lt; end. If the
    ''' range already holds Index values 3 and 7, the result is 8. If the query raises an error, the
    ''' assignment is skipped and the function returns 0.
    ''' </summary>
    Private Function GetNewIndex(ByRef sStartCode As String, ByRef sEndCode As String) As Integer

        On Error Resume Next

        Dim sSQL As String

        ' The table must match the one LineCopyOtherIndex inserts into, or the Index would come
        ' from the wrong table.
        If geCriKind <> genumCriKind.eSizaiKensetu Then
            sSQL = "SELECT Max([Index]) FROM Cri WHERE Code>='" & sStartCode & "' AND Code<'" & sEndCode & "'"
        Else
            sSQL = "SELECT Max([Index]) FROM Cri_KB WHERE Code>='" & sStartCode & "' AND Code<'" & sEndCode & "'"
        End If
        'Index取得
        GetNewIndex = gclsDbCri.ExecuteScalarInt(sSQL) + 1

    End Function

    '現在の単目録がユーザー所有かどうか
    Friend Function IsUserMakedData() As Boolean

        On Error Resume Next

        IsUserMakedData = False

        With gridList
            ' Both checks are needed: the grid has data rows, and the cursor is not on a header
            ' row.
            If .Rows.Count > .Rows.Fixed Then
                If .Row >= .Rows.Fixed Then
                    '単行録
                    If Len(.Item(.Row, "Code")) = 12 Then
                        IsUserMakedData = True
                    End If
                End If
            End If
        End With

    End Function
    ''' <summary>
    ''' Matches the sender by hash code against each group grid. An unknown sender falls back to 0,
    ''' the same value as gridGroup0.
    ''' </summary>
    Private Function GetGridGroupIndex(sender As Object) As Integer

        Dim iIdx As Integer = 0
        Select Case sender.GetHashCode
            Case gridGroup0.GetHashCode
                iIdx = 0
            Case gridGroup1.GetHashCode
                iIdx = 1
            Case gridGroup2.GetHashCode
                iIdx = 2
            Case gridGroup3.GetHashCode
                iIdx = 3
            Case Else
                iIdx = 0
        End Select

        GetGridGroupIndex = iIdx


    End Function
    Private Sub MenuRightClick_Closing(sender As Object, e As ToolStripDropDownClosingEventArgs) Handles MenuRightClick.Closing
        ' Setting this flag ends the DoEvents wait loop that polls it.
        mbMenuRightClickClose = True
    End Sub
    ''' <summary>
    ''' DoEvents in the wait loop hands each key to the menu here, not to its dialog-key step, where the
    ''' message loop would move through the items (arrow keys), choose one (Enter) or close the menu
    ''' (Escape). The key goes to that step (WM_KEYDOWN): Close alone leaves the menu holding the keyboard,
    ''' and the first mouse press after it is disposed ends the program.
    ''' </summary>
    Private Sub MenuRightClick_KeyDown(sender As Object, e As KeyEventArgs) Handles MenuRightClick.KeyDown
        ' The key code goes in as wParam and lParam is zero.
        MenuRightClick.PreProcessMessage(Message.Create(MenuRightClick.Handle, &H100, New IntPtr(e.KeyCode), IntPtr.Zero))
    End Sub
    ''' <summary>
    ''' At the release of a button other than the left over an item, Mono hides the menu without closing
    ''' it (no Closing: the wait in gridList_MouseUp never ends; the menu keeps the keyboard). The click
    ''' comes here before that and closes the menu as Escape does.
    ''' </summary>
    Private Sub MenuRightClick_MouseClick(sender As Object, e As MouseEventArgs) Handles MenuRightClick.MouseClick
        ' Left clicks are left to the menu's normal item handling.
        If e.Button <> MouseButtons.Left Then MenuRightClick_KeyDown(sender, New KeyEventArgs(Keys.Escape))
    End Sub

    ''' <summary>
    ''' Adds one gridGroup1 row for each adjacent pair of gsPastPackageName entries. Column 0 holds
    ''' "code i|code i+1", taken from column 1 of the array, and column 1 holds the name. With an
    ''' upper bound of 3, i runs from 0 to 2 and gives three rows; the last entry serves only as an
    ''' end code.
    ''' </summary>
    Private Sub LoadCriPackageBig()

        On Error Resume Next

        With gridGroup1
            .BeginUpdate()
            .Rows.Count = .Rows.Fixed
            mbNoneGroupRowColChange = True
            ' This adds UpperBound rows, which matches the number of loop passes.
            .Rows.Count = .Rows.Count + (gsPastPackageName.GetUpperBound(0) - 1) + 1
            mbNoneGroupRowColChange = False
            Dim iRow As Integer = .Rows.Fixed
            For i As Integer = 0 To gsPastPackageName.GetUpperBound(0) - 1 '旧バージョンだと１項目多かったため
                .Item(iRow, 0) = ThatsNull(gsPastPackageName(i, 1)) & "|" & ThatsNull(gsPastPackageName(i + 1, 1))
                .Item(iRow, 1) = ThatsNull(gsPastPackageName(i, 0))
                iRow = iRow + 1
            Next
            ' LoadCriPackage is called directly only when the cursor already sits on the first
            ' data row. Otherwise only the row is moved, with mbNoneRowColChange set.
            If .Rows.Count > .Rows.Fixed Then
                mbNoneRowColChange = True
                If .Row = .Rows.Fixed Then
                    LoadCriPackage((ThatsNull(.Item(.Row, 0))))
                Else
                    .Row = .Rows.Fixed
                End If
                mbNoneRowColChange = False
            End If
            .EndUpdate()
        End With

        ' Errors are shown only in staff mode, and are always cleared.
        If Err.Number <> 0 Then
            If gbStaffMode Then
                MsgBox(Err.Description, vbCritical, "LoadCriPackageBig")
            End If
            Err.Clear()
        End If

    End Sub
    ''' <summary>
    ''' sRange has the form "start|end". An empty range spans 0 to 99999999, and a missing or zero
    ''' end also becomes 99999999.
    ''' </summary>
    Private Sub LoadCriPackage(ByVal sRange As String)

        On Error Resume Next

        Dim iCnt As Integer
        Dim iRowCount As Integer
        Dim sSQL As String
        Dim iStartCode As Decimal '開始コード
        Dim iEndCode As Decimal '終了コード

        Dim asItemNo() As String

        With gridList

            .BeginUpdate()

            .Rows.Count = .Rows.Fixed

            If sRange.Length = 0 Then
                iStartCode = 0
                iEndCode = 99999999
            Else
                ' Appending "|" makes sure asItemNo(1) exists. "20000" splits into "20000" and "",
                ' so the end becomes 0 and then 99999999.
                asItemNo = Split(sRange & "|", "|", -1)
                iStartCode = ThatsNullInt(asItemNo(0))
                iEndCode = ThatsNullInt(asItemNo(1))
                If iEndCode = 0 Then iEndCode = 99999999
            End If


            ' Rows are sorted by SortOrder when that column exists, and by PStandCode otherwise.
            If gclsDbCri.IsExistDbField("Cri_PackageStand", "SortOrder") = True Then
                ' The >= '10000' filter compares text. The numeric range test is applied later, in
                ' the loop.
                sSQL = "SELECT * FROM Cri_PackageStand WHERE PStandCode>='10000' ORDER BY [SortOrder];"
            Else
                sSQL = "SELECT * FROM Cri_PackageStand WHERE PStandCode>='10000' ORDER BY [PStandCode];"
            End If

            Using tbl As DataTable = gclsDbCri.DataTable(sSQL)
                If Not tbl Is Nothing AndAlso tbl.Rows.Count > 0 Then
                    ' Room is made for every fetched row; the count is then cut back to the rows
                    ' that passed the range test.
                    .Rows.Count = .Rows.Count + tbl.Rows.Count
                    iRowCount = .Rows.Fixed

                    For iCnt = 0 To tbl.Rows.Count - 1
                        ' The range is half-open: 20000|30000 keeps 20000 through 29999.
                        If ThatsNullNum(tbl.Rows(iCnt)("PStandCode")) >= iStartCode AndAlso ThatsNullNum(tbl.Rows(iCnt)("PStandCode")) < iEndCode Then
                            ' The No cell takes the grid row index, not a database value.
                            .Item(iRowCount, "No") = iRowCount
                            .Item(iRowCount, "Code") = ThatsNull(tbl.Rows(iCnt)("PStandCode"))
                            .Item(iRowCount, "cName") = ThatsNull(tbl.Rows(iCnt)("pName"))
                            .Item(iRowCount, "cStand") = ThatsNull(tbl.Rows(iCnt)("pStand"))
                            .Item(iRowCount, "cUnit") = ThatsNull(tbl.Rows(iCnt)("pUnit"))
                            .Item(iRowCount, "Price1") = FormatNumComma(tbl.Rows(iCnt)("Price"))
                            .Item(iRowCount, "Price2") = FormatNumComma(tbl.Rows(iCnt)("PriceKen"))
                            .Item(iRowCount, "Price3") = FormatNumComma(tbl.Rows(iCnt)("PriceKei"))
                            .Item(iRowCount, "Memo") = GetCriMemo(ThatsNull(tbl.Rows(iCnt)("PStandCode")))
                            iRowCount = iRowCount + 1
                        End If
                    Next
                    .Rows.Count = iRowCount
                End If
            End Using

            '表示
            .Rows.Count = .Rows.Count + 1

            Call GridRowNumber()

            If .Rows.Count > .Rows.Fixed Then
                mbNoneRowColChange = True
                ' The flag is set around the move to the first data row and cleared after it.
                .Row = .Rows.Fixed
                mbNoneRowColChange = False
            End If

            .EndUpdate()

        End With


        If Err.Number <> 0 Then
            If gbStaffMode Then
                MsgBox(Err.Description, vbCritical, "LoadCriPackage")
            End If
            Err.Clear()
        End If

    End Sub

    ''' <summary>
    ''' Handles gridGroup1 to gridGroup3, not gridGroup0. It acts only for a right click, only for
    ''' the eUser kind, and only over a data row in a column past 0.
    ''' </summary>
    Private Sub gridGroup_MouseUp(sender As Object, e As MouseEventArgs) Handles gridGroup1.MouseUp, gridGroup2.MouseUp, gridGroup3.MouseUp
        '右クリック(マウスボタン番号2)

        On Error Resume Next

        Dim csender As C1.Win.C1FlexGrid.C1FlexGrid = TryCast(sender, C1.Win.C1FlexGrid.C1FlexGrid)

        If e.Button = MouseButtons.Right Then
            'ユーザー作成データ
            If geCriKind = genumCriKind.eUser Then
                '単行録
                With csender
                    If .MouseRow >= .Rows.Fixed AndAlso .MouseRow <= .Rows.Count - 1 AndAlso .MouseCol > 0 Then
                        .Row = .MouseRow
                        .Col = .MouseCol
                        ' The Tag records which group grid opened the menu.
                        frmMain.MenuPopEditUserIndex.Tag = GetGridGroupIndex(csender)
                        ' The menu is built once and reused on later right-clicks, so its two
                        ' handlers are added only one time.
                        If MenuGroupCri Is Nothing Then
                            MenuGroupCri = New ContextMenuStrip
                            MenuGroupCri.TopLevel = True
                            MenuGroupCri.Items.Clear()
                            frmMain.MenuPopEditUserIndex.DropDownItems.Clear()
                            MenuGroupCri.Items.Add(frmMain.MenuPopEditUserIndexKind)
                            ' Its submenu, while open, takes the pointer grab (below), or its items could not be clicked.
                            AddHandler frmMain.MenuPopEditUserIndexKind.DropDown.Opened, Sub() frmMain.MenuPopEditUserIndexKind.DropDown.Capture = True
                            AddHandler frmMain.MenuPopEditUserIndexKind.DropDown.Closed, AddressOf MenuGroupCri_Closed
                        End If
                        If MenuGroupCri.Items.Count > 0 Then
                            ' For eDob, sub-items tagged 3 or 4 are hidden. Nothing here sets them
                            ' visible again.
                            If geOyaType = genumOyaType.eDob Then
                                'サブメニュー
                                Dim TS As System.Windows.Forms.ToolStripMenuItem = TryCast(MenuGroupCri.Items(0), System.Windows.Forms.ToolStripMenuItem)
                                For i As Integer = 0 To TS.DropDownItems.Count - 1
                                    Select Case ThatsNullInt(TS.DropDownItems(i).Tag)
                                        Case 3, 4   '移動・移動（同じID）
                                            TS.DropDownItems(i).Visible = False
                                    End Select
                                Next
                            End If

                            MenuGroupCri.TopLevel = True

                            ' MousePosition is in screen coordinates and is converted to this
                            ' form's client coordinates.
                            MenuGroupCri.Show(Me, Me.PointToClient(MousePosition), ToolStripDropDownDirection.Default)

                            MenuGroupCri.Focus()
                            ' As in gridList_MouseUp: the grab closes the menu on a click outside it (KeyDown on Escape).
                            MenuGroupCri.Capture = True

                            '複合メニューイベント(フォーカスが外れるまで)
                            mbMenuRightClickClose = False
                            ' This handler does not return while the menu is open. It pumps
                            ' messages every 100 ms until a Closing handler sets the flag, then
                            ' gives focus back to the form.
                            Do Until mbMenuRightClickClose = True
                                Application.DoEvents()
                                Thread.Sleep(100)
                            Loop
                            Me.Focus()
                        End If
                    End If

                End With

            End If
        End If

        ' Any error is dropped silently.
        If Err.Number <> 0 Then Err.Clear()

    End Sub
    Private Sub MenuGroupCri_Closing(sender As Object, e As ToolStripDropDownClosingEventArgs) Handles MenuGroupCri.Closing
        ' The same flag as MenuRightClick, so the closing of either menu ends whichever loop is
        ' waiting.
        mbMenuRightClickClose = True
    End Sub
    ''' <summary>
    ''' The menu and its submenu let go of the pointer grab as they close: the reused menu, still counted
    ''' as holding it, would not grab again. The submenu closing (its item chosen, Escape, a click outside
    ''' it) closes the menu with it: Escape goes to both as a key does, and lets go of the keyboard.
    ''' </summary>
    Private Sub MenuGroupCri_Closed(sender As Object, e As EventArgs) Handles MenuGroupCri.Closed
        ' The sender may be the menu or its submenu; each releases only its own grab.
        CType(sender, Control).Capture = False
        MenuGroupCri_KeyDown(sender, New KeyEventArgs(Keys.Escape))
    End Sub
    ''' <summary>
    ''' As MenuRightClick_KeyDown, first to the submenu, which holds the keyboard while it is open (the one
    ''' not holding it ignores the key).
    ''' </summary>
    Private Sub MenuGroupCri_KeyDown(sender As Object, e As KeyEventArgs) Handles MenuGroupCri.KeyDown
        ' The submenu goes first, then MenuGroupCri, each with its own handle.
        For Each menu As ToolStripDropDown In {frmMain.MenuPopEditUserIndexKind.DropDown, MenuGroupCri}
            menu.PreProcessMessage(Message.Create(menu.Handle, &H100, New IntPtr(e.KeyCode), IntPtr.Zero))
        Next
    End Sub

End Class
