' Adds rows to the list grid through an edit dialog chosen by the current catalogue kind, inserts
' names into the sorted group grid, switches the IME when the grid is entered, and shows a
' right-click menu built from the main form's edit-menu items. LineAddInput first gets a new code
' for the kind, then passes it to one of three dialog routines. Each routine fills a string array
' indexed by grid column index plus one, hands it to LineAddUpdate and sets gbNeedSave. The
' right-click handler moves the shared menu items into a temporary ContextMenuStrip, waits in a
' polling loop until mbMenuRightClickClose turns True, then puts the items back into mnuEdit in
' the same order.
Option Strict Off
Option Explicit On

Imports C1.Win.C1FlexGrid

Partial Friend Class formTop
    Inherits System.Windows.Forms.Form

#Region "追加・貼付"

    '追加入力
    Friend Sub LineAddInput()
        ' With Resume Next, an error does not stop the routine; the last one raised is reported at
        ' ERR_.
        On Error Resume Next
        ' If the grid has only fixed rows, nothing is added and no code is generated.
        If gridList.Rows.Count = gridList.Rows.Fixed Then Exit Sub

        '新しいコード作成（を行う）所へ行く
        Dim sNewCode As String
        '基本コードと歩掛けコード作成
        Select Case geCriKind
            ' Wood kinds get their code from GetNewCodeWood; sWoodCode is not read after the call.
            Case genumCriKind.eWood,
                    genumCriKind.eWoodKensetu
                Dim sWoodCode As String = ""
                sNewCode = GetNewCodeWood(sWoodCode)

            Case genumCriKind.eWoodStand
                sNewCode = GetNewCodeWoodSub()

            ' For ePref the code is empty, so it always reaches the "full" message below and no
            ' row is added.
            Case genumCriKind.ePref
                sNewCode = ""

            Case Else
                Dim sHC As String = ""
                Dim sBasicCode As String = ""
                sNewCode = GetNewCodeCri(sHC, sBasicCode)
        End Select
        ' An empty code means no free code was found at this place, so the user is told to pick
        ' another location and the add step is skipped.
        If sNewCode = "" Then
            MsgBox("この場所は満杯になりました。" & vbCrLf _
                   & "他の場所を指定してください。", MsgBoxStyle.Exclamation, "確認メッセージ")
            GoTo ERR_
        End If

        '行追加
        Select Case geCriKind
            ' The dispatch mirrors the first Select, but ePref never gets here, so Case Else
            ' covers the remaining kinds.
            Case genumCriKind.eWood,
                    genumCriKind.eWoodKensetu
                Call LineAddWood(sNewCode)

            Case genumCriKind.eWoodStand
                Call LineAddWoodStand(sNewCode)

            Case Else
                Call LineAddCri(sNewCode)
        End Select

' Err shown here is the last error swallowed by Resume Next; it is displayed only in staff mode
' and is always cleared.
ERR_:
        If Err.Number Then
            If gbStaffMode = True Then
                MsgBox(Err.Description, MsgBoxStyle.Critical, "LineAddInput")
            End If
            Err.Clear()
        End If
    End Sub

    '入力行の追加　木材用
    Private Sub LineAddWood(sNewCode As String)
        ' The array has Cols.Count + 1 slots, and each column is written at its index + 1, so slot
        ' 0 is unused and sAdd(1) is column 0, cleared below.
        Dim sAdd(gridList.Cols.Count) As String

        Using D As New dlgEditWood
            D.Clear()
            '前の行データあり
            If gridList.Row = gridList.Rows.Count - 1 Then
                ' On the last row, defaults come from the row above, but only when Rows.Count > 2;
                ' with a count of 2 the row above would be row 0, so name and unit stay cleared.
                If gridList.Rows.Count > 2 Then
                    D.cName = ThatsNull(gridList(gridList.Row - 1, "cName"))
                    D.cUnit = ThatsNull(gridList(gridList.Row - 1, "cUnit"))
                End If
            Else
                ' On any other row, the name and unit defaults come from the current row itself.
                D.cName = ThatsNull(gridList(gridList.Row, "cName"))
                D.cUnit = ThatsNull(gridList(gridList.Row, "cUnit"))
            End If

            ' HC is preset to "1000" before the dialog opens, so the user sees it as a starting
            ' value.
            D.HC = "1000"

            D.ShowAdd()
            ' The row is built and the save flag set only when the dialog was not cancelled.
            If D.Cancel = False Then
                With gridList
                    sAdd(1) = ""
                    sAdd(.Cols("Code").Index + 1) = sNewCode
                    sAdd(.Cols("HC").Index + 1) = D.HC
                    sAdd(.Cols("cName").Index + 1) = D.cName
                    sAdd(.Cols("cStand").Index + 1) = D.cStand
                    sAdd(.Cols("cUnit").Index + 1) = D.cUnit
                    ' Price columns are 1-based while dialog prices are 0-based, so Price1 takes
                    ' D(0). ThatsNullNum turns empty entries into numbers before they become text.
                    Dim iPriceCount As Integer = GetPriceCount()
                    For iC As Integer = 1 To iPriceCount
                        sAdd(.Cols("Price" & iC.ToString).Index + 1) = ThatsNullNum(D(iC - 1)).ToString
                    Next
                    ' Extra1 and Extra2 carry the dialog's UserCode and BasicCode.
                    sAdd(.Cols("Extra1").Index + 1) = D.UserCode
                    sAdd(.Cols("Extra2").Index + 1) = D.BasicCode
                    sAdd(.Cols("Memo").Index + 1) = D.Memo
                End With
                ' LineAddUpdate receives the whole array; slots for columns not set here stay
                ' Nothing.
                Call LineAddUpdate(sAdd)
                gbNeedSave = True
            End If
            D.Close()
            D.Dispose()
        End Using
    End Sub

    '入力行の追加　木材歩掛け用
    Private Sub LineAddWoodStand(sNewCode As String)
        ' Same flow as LineAddWood, but only code, HC, name, stand, unit and memo are filled, with
        ' no price or Extra columns.
        Dim sAdd(gridList.Cols.Count) As String

        Using D As New dlgEditWoodSub
            D.Clear()
            '前の行データあり
            If gridList.Row = gridList.Rows.Count - 1 Then
                If gridList.Rows.Count > 2 Then
                    D.cName = ThatsNull(gridList(gridList.Row - 1, "cName"))
                    D.cUnit = ThatsNull(gridList(gridList.Row - 1, "cUnit"))
                End If
            Else
                D.cName = ThatsNull(gridList(gridList.Row, "cName"))
                D.cUnit = ThatsNull(gridList(gridList.Row, "cUnit"))
            End If

            D.HC = "1000"

            D.ShowAdd()
            If D.Cancel = False Then
                With gridList
                    sAdd(1) = ""
                    sAdd(.Cols("Code").Index + 1) = sNewCode
                    sAdd(.Cols("HC").Index + 1) = D.HC
                    sAdd(.Cols("cName").Index + 1) = D.cName
                    sAdd(.Cols("cStand").Index + 1) = D.cStand
                    sAdd(.Cols("cUnit").Index + 1) = D.cUnit
                    sAdd(.Cols("Memo").Index + 1) = D.Memo
                End With
                Call LineAddUpdate(sAdd)
                gbNeedSave = True
            End If
            D.Close()
            D.Dispose()
        End Using
    End Sub

    '入力行の追加　資材・単価（電子）積算用
    Private Sub LineAddCri(sNewCode As String)
        ' Same flow as the wood routines, but with no HC preset or HC column; it writes prices and
        ' ChangeCode instead.
        Dim sAdd(gridList.Cols.Count) As String

        Using D As New dlgEditCri
            D.Clear()
            '前の行データあり
            If gridList.Row = gridList.Rows.Count - 1 Then
                If gridList.Rows.Count > 2 Then
                    D.cName = ThatsNull(gridList(gridList.Row - 1, "cName"))
                    D.cUnit = ThatsNull(gridList(gridList.Row - 1, "cUnit"))
                End If
            Else
                D.cName = ThatsNull(gridList(gridList.Row, "cName"))
                D.cUnit = ThatsNull(gridList(gridList.Row, "cUnit"))
            End If

            D.ShowAdd()
            If D.Cancel = False Then
                With gridList
                    sAdd(1) = ""
                    sAdd(.Cols("Code").Index + 1) = sNewCode
                    sAdd(.Cols("cName").Index + 1) = D.cName
                    sAdd(.Cols("cStand").Index + 1) = D.cStand
                    sAdd(.Cols("cUnit").Index + 1) = D.cUnit
                    Dim iPriceCount As Integer = GetPriceCount()
                    For iC As Integer = 1 To iPriceCount
                        sAdd(.Cols("Price" & iC.ToString).Index + 1) = ThatsNullNum(D(iC - 1)).ToString
                    Next
                    sAdd(.Cols("ChangeCode").Index + 1) = D.ChangeCode
                    sAdd(.Cols("Memo").Index + 1) = D.Memo
                End With
                Call LineAddUpdate(sAdd)
                gbNeedSave = True
            End If
            D.Close()
            D.Dispose()
        End Using
    End Sub

    '木材　種・区分リスト追加
    Private Sub AddWoodMidle(ByRef sName As String)
        ' Keeps column 1 of gridGroup2 in ascending string order and does not add duplicates.
        On Error Resume Next
        Dim rowID As Integer
        With gridGroup2
            ' The scan starts at row 1 and stops on an equal name, or inserts before the first
            ' greater one, copying that row's column 0. For example, with "B","D", adding "C"
            ' inserts at the "D" row using D's column-0 value.
            For rowID = 1 To .Rows.Count - 1
                If ThatsNull(.Item(rowID, 1)) = sName Then
                    Exit For
                ElseIf ThatsNull(.Item(rowID, 1)) > sName Then
                    .AddItem(ThatsNull(.Item(rowID, 0)) & vbTab & sName, rowID)
                    Exit For
                End If
            Next
            ' Only a scan that ran to the end leaves rowID at Rows.Count, so the name is appended
            ' with column 0 taken from the current gridGroup1 row.
            If rowID > .Rows.Count - 1 Then
                .AddItem(ThatsNull(gridGroup1(gridGroup1.Row, 0)) & vbTab & sName)
            End If

        End With
ERR_:
        If Err.Number Then
            If gbStaffMode = True Then
                MsgBox(Err.Description, MsgBoxStyle.Critical, "AddWoodMidle")
            End If
            Err.Clear()
        End If
    End Sub

    '行入力日本語入力切り替え
    Private Sub gridList_Enter(sender As Object, eventArgs As EventArgs) Handles gridList.Enter
        On Error Resume Next
        ' The extra parentheses pass the current column as a value, and ListIMECont sets the input
        ' mode for that column; errors are ignored silently.
        Call ListIMECont((gridList.Col))
ERR_:
        If Err.Number Then
            Err.Clear()
        End If
    End Sub
#End Region

#Region "編集クリック"
    Private Sub gridList_MouseUp(sender As Object, e As MouseEventArgs) Handles gridList.MouseUp
        On Error Resume Next
        If (e.Button = Windows.Forms.MouseButtons.Right) Then
            Dim row As Integer, col As Integer
            With gridList
                row = .MouseRow
                col = .MouseCol
                ' Only data rows within range and columns from 2 open the menu; the cell is
                ' selected first so the menu commands act on the clicked cell.
                If row >= .Rows.Fixed And row <= .Rows.Count - 1 And col >= 2 Then
                    .Row = row
                    .Col = col
                    '追加
                    MenuRightClick = New ContextMenuStrip()
                    ' These items belong to the edit menu of frmMain. A ToolStripItem can sit in
                    ' only one strip, so they leave mnuEdit here (Mono's Add doesn't take them out)
                    ' until they are added back below.
                    frmMain.mnuEdit.DropDownItems.Clear()
                    ' The items are added in the same order they are later returned to mnuEdit.
                    MenuRightClick.Items.Add(frmMain.mnuEditLineAdd)
                    MenuRightClick.Items.Add(frmMain.mnuEditLineEdit)
                    MenuRightClick.Items.Add(frmMain.mnuEditLineDel)
                    MenuRightClick.Items.Add(frmMain.mnuBar3)
                    MenuRightClick.Items.Add(frmMain.mnuEditLineCut)
                    MenuRightClick.Items.Add(frmMain.mnuEditLineCopy)
                    MenuRightClick.Items.Add(frmMain.mnuEditLinePut)
                    MenuRightClick.Items.Add(frmMain.mnuBar4)
                    MenuRightClick.Items.Add(frmMain.mnuEditCopyOtherIndex)
                    MenuRightClick.Items.Add(frmMain.mnuEditMoveOtherIndex)
                    MenuRightClick.Items.Add(frmMain.mnuBar6)
                    MenuRightClick.Items.Add(frmMain.mnuEditFind)
                    MenuRightClick.Items.Add(frmMain.mnuEditUniform)
                    MenuRightClick.Items.Add(frmMain.mnuEditPriceName)
                    MenuRightClick.Items.Add(frmMain.mnuBar5)
                    MenuRightClick.Items.Add(frmMain.mnuEditImport)
                    MenuRightClick.Items.Add(frmMain.mnuEditRowNumber)

                    MenuRightClick.TopLevel = True
                    ' PointToClient converts the screen mouse position to this form's coordinates
                    ' for placing the menu.
                    MenuRightClick.Show(Me, PointToClient(MousePosition), ToolStripDropDownDirection.Default)
                    MenuRightClick.Focus()
                    ' The pointer grab sends every click to the menu, which closes on one outside it; DoEvents
                    ' below skips the message loop's own closing on such a click (and on Escape: KeyDown).
                    MenuRightClick.Capture = True

                    '閉じるまで待つ
                    mbMenuRightClickClose = False

                    ' The handler does not return while the menu is open; messages are pumped
                    ' every 250 ms until the close flag turns True.
                    While mbMenuRightClickClose = False
                        Application.DoEvents()
                        System.Threading.Thread.Sleep(250)
                    End While

                    '廃棄
                    MenuRightClick.Items.Clear()
                    ' Items are cleared before Dispose so the shared main-menu items are not
                    ' disposed with the temporary strip; they are then re-added to mnuEdit one by
                    ' one.
                    MenuRightClick.Dispose()

                    '追加
                    frmMain.mnuEdit.DropDownItems.Add(frmMain.mnuEditLineAdd)
                    frmMain.mnuEdit.DropDownItems.Add(frmMain.mnuEditLineEdit)
                    frmMain.mnuEdit.DropDownItems.Add(frmMain.mnuEditLineDel)
                    frmMain.mnuEdit.DropDownItems.Add(frmMain.mnuBar3)
                    frmMain.mnuEdit.DropDownItems.Add(frmMain.mnuEditLineCut)
                    frmMain.mnuEdit.DropDownItems.Add(frmMain.mnuEditLineCopy)
                    frmMain.mnuEdit.DropDownItems.Add(frmMain.mnuEditLinePut)
                    frmMain.mnuEdit.DropDownItems.Add(frmMain.mnuBar4)
                    frmMain.mnuEdit.DropDownItems.Add(frmMain.mnuEditCopyOtherIndex)
                    frmMain.mnuEdit.DropDownItems.Add(frmMain.mnuEditMoveOtherIndex)
                    frmMain.mnuEdit.DropDownItems.Add(frmMain.mnuBar6)
                    frmMain.mnuEdit.DropDownItems.Add(frmMain.mnuEditFind)
                    frmMain.mnuEdit.DropDownItems.Add(frmMain.mnuEditUniform)
                    frmMain.mnuEdit.DropDownItems.Add(frmMain.mnuEditPriceName)
                    frmMain.mnuEdit.DropDownItems.Add(frmMain.mnuBar5)
                    frmMain.mnuEdit.DropDownItems.Add(frmMain.mnuEditImport)
                    frmMain.mnuEdit.DropDownItems.Add(frmMain.mnuEditRowNumber)

                    ' Focus goes back to this form after the menu items are restored.
                    Me.Focus()
                End If
            End With
        End If
' Errors raised while the menu is built or restored are shown only in staff mode, then cleared.
ERR_:
        If Err.Number Then
            If gbStaffMode = True Then
                MsgBox(Err.Description, MsgBoxStyle.Critical, "gridList_MouseUp")
            End If
            Err.Clear()
        End If
    End Sub
#End Region


End Class
