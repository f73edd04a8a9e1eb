''' <summary>
''' Serves as the main window of a price editor, routing every menu, toolbar and popup command
''' either to a modal dialog or to the list and group grids and line operations on frmTop. The
''' handlers share three pieces of state: the row clipboard msClip, the gbNeedSave flag, and the
''' open transaction on gclsDbCri. A transaction is kept open between saves: Save commits and
''' immediately begins a new one, while closing the window or opening another database rolls back
''' whatever is still pending. Copy, cut and paste cooperate through msClip, so a paste depends on
''' the copy or cut that filled it.
''' </summary>
Friend Class frmMain
	Inherits System.Windows.Forms.Form

#Region "Variable"
    ''' <summary>
    ''' Row clipboard. Index 0 is a flag: "1" after a copy, cleared by a cut. Index 1 holds the key
    ''' of the group row selected at copy time. Each gridList column vi is stored at vi + 1.
    ''' IsEnabledLinePut reads only index 0.
    ''' </summary>
    Private msClip() As String
#End Region

    Private Sub frmMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Every step still runs if an earlier one fails, and any error is cleared silently at the
        ' end; most handlers below follow this pattern.
        On Error Resume Next
        ' The help file sits under the application folder, and the form's F1 topic is the
        ' main-screen help id.
        hlp.HelpNamespace = gsAppPath + "Help\EditCri.chm"
        hlp.SetHelpNavigator(Me, HelpNavigator.TopicId)
        hlp.SetHelpKeyword(Me, ThatsNullNum(genumHelpId.eMain).ToString)

        'クリップボード格納用配列（0固定,1:キー,2,3..)
        ReDim msClip(0 To 30)

        ' The clip array was already sized before this call, so index 0 is empty and paste stays
        ' disabled until a copy is made.
        Main()

        ' Outside help mode the title shows the full path of the open database folder, built from
        ' the application path, "File\" and gsMdbDir.
        If Not gbMakeHelpMode Then
            Me.Text = gsTitle & " - " & gsAppPath & "File\" & gsMdbDir
        Else
            Me.Text = gsTitle
        End If

        ' These editing items exist only for staff mode.
        mnuEditLineCut.Visible = gbStaffMode
        mnuBar5.Visible = gbStaffMode
        mnuEditRowNumber.Visible = gbStaffMode

        If Err.Number <> 0 Then Err.Clear()
    End Sub

    ''' <summary>
    ''' On close the user is asked about saving only when gbNeedSave is set. Cancel keeps the form
    ''' open, and Yes reuses the Save handler. Helper forms are then released, the pending
    ''' transaction is rolled back and the database closed.
    ''' </summary>
    Private Sub frmMain_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        On Error Resume Next
        Dim vi As Integer

        ' 保存時にアクセスエラー起きると困るので。。
        If gbNeedSave Then
            vi = MsgBox("単価の内容が変更されています。" + vbNewLine + vbNewLine + "変更を保存しますか？", CShort(MsgBoxStyle.Exclamation) + CShort(MsgBoxStyle.YesNoCancel), "確認メッセージ")
        Else
            ' With nothing changed, No is assumed, so neither the prompt nor the save runs.
            vi = MsgBoxResult.No
        End If
        If vi = MsgBoxResult.Cancel Then
            e.Cancel = True
            Exit Sub
        End If

        Me.Cursor = Cursors.WaitCursor

        If vi = MsgBoxResult.Yes Then
            mnuFileSave_Click(mnuFileSave, New EventArgs)
        End If

        dlgFindTemp.Close()
        dlgFindTemp.Dispose()

        '印刷用フォーム 2003.
        frmPrint.Close()
        frmPrint.Dispose()

        frmTop.Close()
        frmTop.Dispose()

        'Close
        If Not gclsDbCri Is Nothing Then
            ' After a Yes-save this rolls back only the empty transaction that Save began. After
            ' No, it discards the unsaved edits.
            gclsDbCri.Rollback()
            CloseMdb()
        End If

        Me.Cursor = Cursors.Default

        ' Errors are reported only in staff mode and are always cleared, so closing is never
        ' blocked by a failure.
        If Err.Number <> 0 Then
            If gbStaffMode Then
                MsgBox(Err.Description, CShort(MsgBoxStyle.Critical), "MDIForm_QueryUnload")
            End If

            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Fits every MDI child to the client area, less the toolbar, menu and a 4-pixel margin. For
    ''' example, a 800x600 client with a 25-high toolbar and a 24-high menu gives children of
    ''' 796x547.
    ''' </summary>
    Private Sub frmMain_Resize(sender As Object, e As EventArgs) Handles MyBase.Resize
        On Error Resume Next
        Dim fm As Form

        ' MDIChildとして扱われる、フォームのサイズを設定します.
        For Each fm In Application.OpenForms
            If fm IsNot Me Then
                If fm.MdiParent IsNot Nothing Then
                    fm.SetBounds(0, 0, Me.ClientRectangle.Width - 4, Me.ClientRectangle.Height - tlb.Height - mnuMain.Height - 4)
                End If
            End If
        Next fm

        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Copies lines to another index. The dialog runs in copy mode and receives the current row of
    ''' each of the four group grids. LineCopyOtherIndex fills the two work codes by reference, and
    ''' the list is rebuilt only when an end code comes back.
    ''' </summary>
    Friend Sub mnuEditCopyOtherIndex_Click(sender As Object, e As EventArgs) Handles mnuEditCopyOtherIndex.Click
        On Error Resume Next
        Dim vi As Integer
        Dim vsStartCodeWork As String = ""
        Dim vsEndCodeWork As String = ""
        Dim vGridGrup(0 To 3) As C1.Win.C1FlexGrid.C1FlexGrid

        vGridGrup(0) = frmTop.gridGroup0
        vGridGrup(1) = frmTop.gridGroup1
        vGridGrup(2) = frmTop.gridGroup2
        vGridGrup(3) = frmTop.gridGroup3

        Using dlgIndex As New dlgCriIndex
            dlgIndex.MoveMode = False

            ' gridGroup(n).row のままだと、取り込み後 位置が他にずれる場合がある
            ' （入れ替わったり。。）
            For vi = 0 To 3
                dlgIndex(vi) = vGridGrup(vi).Row
            Next vi

            dlgIndex.ShowDialog()

            If dlgIndex.Cancel = False Then
                If dlgIndex.StartCode <> "" Then
                    ' Nothing is copied when the dialog is cancelled or returns no start code.
                    Call frmTop.LineCopyOtherIndex(dlgIndex.Kind, dlgIndex.StartCode, dlgIndex.EndCode, vsStartCodeWork, vsEndCodeWork)

                    If vsEndCodeWork <> "" Then
                        Call frmTop.RefreshList("", True)
                    End If
                End If
            End If

            dlgIndex.Close()
        End Using

        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Import requires saving first. Answering No aborts the import, and Yes saves through the Save
    ''' handler before the dialog opens.
    ''' </summary>
    Friend Sub mnuEditImport_Click(sender As Object, e As EventArgs) Handles mnuEditImport.Click
        On Error Resume Next

        If gbNeedSave Then
            ' 不整合を避ける
            If MsgBox("単価の内容が変更されています。" + vbNewLine + "外部単価を取り込む前に保存する必要があります。" + vbNewLine + vbNewLine + "変更を保存しますか？", CShort(MsgBoxStyle.YesNo), "確認メッセージ") = MsgBoxResult.No Then
                Exit Sub
            Else
                mnuFileSave_Click(mnuFileSave, New EventArgs)
            End If
        End If

        Using frmImport As New dlgImport()
            frmImport.ShowDialog()
            frmImport.Close()
        End Using

        ' After the dialog the data counts as unchanged, and a new transaction is begun the same
        ' way Save reopens one after committing.
        gbNeedSave = False

        'トランザクション開始
        gclsDbCri.BeginTrans()

        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    Friend Sub mnuEditFind_Click(sender As Object, e As EventArgs) Handles mnuEditFind.Click
        On Error Resume Next

        ' Shown modeless with this form as owner, so it stays above the main window. FormClosing
        ' closes and disposes it.
        dlgFindTemp.Show(Me)

        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Pastes the clipped row into the current group. The row keeps its copied code only when
    ''' pasted into the same group it came from and that code is not already in the list; otherwise
    ''' a new code is generated for the group type. Pasting is refused for prefecture data.
    ''' </summary>
    Friend Sub mnuEditLinePut_Click(sender As Object, e As EventArgs) Handles mnuEditLinePut.Click
        On Error Resume Next
        Dim vsName As String
        Dim vsNewCodeCri As String
        Dim vsNewCodeWood As String
        Dim vGridGrup(0 To 3) As C1.Win.C1FlexGrid.C1FlexGrid
        Dim vGridList As C1.Win.C1FlexGrid.C1FlexGrid

        Dim vi As Integer
        Dim vsPriceCode As String
        Dim vsGomiTempCode As String
        Dim vsCode As String

        vGridGrup(0) = frmTop.gridGroup0
        vGridGrup(1) = frmTop.gridGroup1
        vGridGrup(2) = frmTop.gridGroup2
        vGridGrup(3) = frmTop.gridGroup3

        vsNewCodeCri = ""
        ' "@" stays only when geCriKind matches none of the listed kinds; it is then compared with
        ' msClip(1) like any group key.
        vsGomiTempCode = "@"

        ' The group level whose selected row gives the key depends on the kind: level 3 for
        ' materials, labour, external and user data, level 2 for wood, and level 1 for wood stand.
        ' The same mapping is used in LineCopy to fill msClip(1).
        Select Case geCriKind
            Case genumCriKind.eSizaiSekisan, _
                genumCriKind.eRoumu, _
                genumCriKind.eExt, _
                genumCriKind.eUser
                vsGomiTempCode = vGridGrup(3).Item(vGridGrup(3).Row, 0)
            Case genumCriKind.eWood, _
                genumCriKind.eWoodKensetu
                vsGomiTempCode = vGridGrup(2).Item(vGridGrup(2).Row, 0)
            Case genumCriKind.eWoodStand
                vsGomiTempCode = vGridGrup(1).Item(vGridGrup(1).Row, 0)
            Case genumCriKind.ePref
                ' 張り付けさせない
                Exit Sub
        End Select

        With frmTop.gridList
            If vsGomiTempCode = msClip(1) Then
                ' Searches the Code column from row 0 for an exact, case-sensitive match without
                ' wrapping, and returns -1 when absent. If Code is column 1, the copied code is
                ' read from msClip(2).
                vi = .FindRow(msClip(.Cols("Code").Index + 1), 0, .Cols("Code").Index, True, True, False)
                If vi < 0 Then
                    vsNewCodeCri = msClip(.Cols("Code").Index + 1)
                End If
            End If

            If vsNewCodeCri = "" Then
                Select Case geCriKind
                    Case genumCriKind.eWood, _
                        genumCriKind.eWoodKensetu
                        vsNewCodeCri = frmTop.GetNewCodeWood("")
                    Case genumCriKind.eWoodStand
                        vsNewCodeCri = frmTop.GetNewCodeWoodSub
                    Case Else
                        vsNewCodeCri = frmTop.GetNewCodeCri("", "")
                End Select
            End If

            ' 新コードを取得できない場合。
            If vsNewCodeCri = "" Then
                MsgBox("この場所は満杯になりました。" + vbNewLine + "他の場所を指定してください。", CShort(MsgBoxStyle.Exclamation), "確認メッセージ")
            Else
                Me.Cursor = Cursors.WaitCursor

                ' The original code is kept before the clip is overwritten, so that after a cut
                ' the database references can be moved from the old code to the new one.
                vsPriceCode = msClip(.Cols("Code").Index + 1)
                msClip(.Cols("Code").Index + 1) = vsNewCodeCri

                Call frmTop.LineAddUpdate(msClip)

                ' An empty flag marks a clip made by Cut, which takes the path that remaps
                ' references; any other flag value is reset to "1".
                If msClip(0) = "" Then
                    Call frmTop.UpdateDbValCode(vsPriceCode, vsNewCodeCri)
                Else
                    msClip(0) = "1"
                End If

                gbNeedSave = True

                Me.Cursor = Cursors.Default
            End If
        End With

        If Err.Number <> 0 Then
            If gbStaffMode Then
                MsgBox(Err.Description, CShort(MsgBoxStyle.Critical), "mnuEditLinePut_Click")
            End If
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Copies the selected list row into msClip. Rows from the first non-fixed row up to Count - 2
    ''' qualify, so the last grid row can never be copied.
    ''' </summary>
    Friend Sub mnuEditLineCopy_Click(sender As Object, e As EventArgs) Handles mnuEditLineCopy.Click
        On Error Resume Next
        Dim vi As Integer
        Dim vlRow As Integer
        Dim vGridGrup(0 To 3) As C1.Win.C1FlexGrid.C1FlexGrid
        Dim vGridList As C1.Win.C1FlexGrid.C1FlexGrid
        Dim vsCode As String

        vGridGrup(0) = frmTop.gridGroup0
        vGridGrup(1) = frmTop.gridGroup1
        vGridGrup(2) = frmTop.gridGroup2
        vGridGrup(3) = frmTop.gridGroup3

        vGridList = frmTop.gridList

        vlRow = 0

        With vGridList
            If .Row >= .Rows.Fixed And .Row <= .Rows.Count - 2 Then
                vlRow = .Row
            End If
        End With

        If vlRow > 0 Then
            ' ReDim discards the previous clip and makes a new array, which Cut detects by
            ' reference. With 12 columns the indexes run 0 to 14, and column 11 lands at 12.
            ReDim msClip(0 To vGridList.Cols.Count + 2)

            msClip(0) = "1"

            ' クリップボードにコピーされた行が"空白行"であるか否かを区別する
            msClip(1) = CStr(0)

            Select Case geCriKind
                Case genumCriKind.eSizaiSekisan, _
                    genumCriKind.eRoumu, _
                    genumCriKind.eExt, _
                    genumCriKind.eUser
                    ' Records the group key, so that Paste can tell whether it is pasting back
                    ' into the same group.
                    msClip(1) = vGridGrup(3).Item(vGridGrup(3).Row, 0)
                Case genumCriKind.eWood, _
                    genumCriKind.eWoodKensetu
                    msClip(1) = vGridGrup(2).Item(vGridGrup(2).Row, 0)
                Case genumCriKind.eWoodStand
                    msClip(1) = vGridGrup(1).Item(vGridGrup(1).Row, 0)
                Case genumCriKind.ePref
                    ' 未設定
                    ReDim msClip(0 To frmTop.gridList.Cols.Count + 2)
                    Exit Sub
            End Select

            For vi = 1 To vGridList.Cols.Count - 1
                Select Case vGridList.Cols(vi).Name
                    ' Text columns pass through ThatsNull, and price columns are converted with
                    ' CStr. Any other column leaves its slot Nothing.
                    Case "Code", "Index", "cName", "cStand", "cUnit", "Extra1", "Extra2", "HC", "Memo"
                        msClip(vi + 1) = ThatsNull(vGridList.Item(vlRow, vi))
                    Case Else
                        ' Only the first six characters are tested, so "Price1" matches and so
                        ' does "Price10", whose first six are "Price1".
                        If Microsoft.VisualBasic.Left(vGridList.Cols(vi).Name, 6) Like "Price#" Then
                            msClip(vi + 1) = CStr(vGridList.Item(vlRow, vi))
                        Else
                        End If
                End Select
            Next vi

            ' クリップボードから貼り付ける時に
            ' 標準単価・ランド単価があって、ユーザー単価がない場合かつ
            ' ユーザー単価を追加する場合に変更の整合性をはかる
            If geCriKind <> genumCriKind.eWood AndAlso _
                geCriKind <> genumCriKind.eWoodKensetu AndAlso _
                geCriKind <> genumCriKind.eWoodStand Then
                ' For every kind except the wood kinds, the HC entry of the clip is forced to "1".
                msClip(vGridList.Cols("HC").Index + 1) = CStr(1)
            End If

            ' The paste menu shows the name of the copied row, and is enabled only once a row has
            ' actually been copied.
            mnuEditLinePut.Text = "行貼り付け(&P) " & msClip(vGridList.Cols("cName").Index + 1)
            mnuEditLinePut.Enabled = True
        End If

        If Err.Number <> 0 Then
            If gbStaffMode Then
                MsgBox(Err.Description, CShort(MsgBoxStyle.Critical), "mnuEditLineCopy_Click")
            End If
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Performs a copy, then deletes the row.
    ''' </summary>
    Friend Sub mnuEditLineCut_Click(sender As Object, e As EventArgs) Handles mnuEditLineCut.Click
        On Error Resume Next
        ' Holds the current array so the check below can tell, by reference, whether the copy
        ' replaced it.
        Dim vsClipBefore() As String = msClip
        mnuEditLineCopy_Click(mnuEditLineCopy, New EventArgs())

        ' When the copy stored a new clip, its flag is cleared so a later paste takes the cut path.
        If msClip IsNot vsClipBefore Then msClip(0) = ""

        ' The delete runs whether or not the copy stored a row.
        Call frmTop.LineDel(1, True)

        If Err.Number <> 0 Then
            If gbStaffMode Then
                MsgBox(Err.Description, CShort(MsgBoxStyle.Critical), "mnuEditLineCut_Click")
            End If
            Err.Clear()
        End If
    End Sub

    Friend Sub mnuEditLineDel_Click(sender As Object, e As EventArgs) Handles mnuEditLineDel.Click
        On Error Resume Next

        ' The plain delete passes 0 as the first argument, where Cut passes 1.
        Call frmTop.LineDel(0, True)

        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    Friend Sub mnuEditLineAdd_Click(sender As Object, e As EventArgs) Handles mnuEditLineAdd.Click
        On Error Resume Next
        Dim vlRow As Integer

        With frmTop.gridList
            ' Unlike Copy and Edit, the range reaches Count - 1, so the last grid row also allows
            ' an add.
            If .Row >= .Rows.Fixed And .Row <= .Rows.Count - 1 Then
                vlRow = .Row
            End If
        End With

        If vlRow > 0 Then
            Call frmTop.LineAddInput()
        End If

        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    Friend Sub mnuEditLineEdit_Click(sender As Object, e As EventArgs) Handles mnuEditLineEdit.Click
        On Error Resume Next
        Dim vlRow As Integer

        With frmTop.gridList
            ' Same row range as Copy: the last grid row is not editable from here.
            If .Row >= .Rows.Fixed And .Row <= .Rows.Count - 2 Then
                vlRow = .Row
            End If
        End With

        If vlRow > 0 Then
            Call frmTop.LineEdit(vlRow)
        End If

        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Moves a user-made line to another index. It copies the line through the same dialog in move
    ''' mode, then remaps database references from the old code to the new one, deletes the original
    ''' line and rebuilds the list, in that order. Lines that are not user-made are refused before
    ''' the dialog opens.
    ''' </summary>
    Friend Sub mnuEditMoveOtherIndex_Click(sender As Object, e As EventArgs) Handles mnuEditMoveOtherIndex.Click
        On Error Resume Next
        Dim vi As Integer
        Dim vsStartCodeWork As String = ""
        Dim vsEndCodeWork As String = ""
        Dim vGridGrup(0 To 3) As C1.Win.C1FlexGrid.C1FlexGrid

        vGridGrup(0) = frmTop.gridGroup0
        vGridGrup(1) = frmTop.gridGroup1
        vGridGrup(2) = frmTop.gridGroup2
        vGridGrup(3) = frmTop.gridGroup3

        If frmTop.IsUserMakedData = False Then
            MsgBox("移動できるのはユーザーが作成した単価（青色）のみです。" & Chr(13) & "基準単価やランド計画単価は移動できません。", CShort(MsgBoxStyle.OkOnly), "確認メッセージ")
            Exit Sub
        End If

        Using dlgIndex As New dlgCriIndex
            dlgIndex.MoveMode = True

            ' gridGroup(n).row のままだと、取り込み後 位置が他にずれる場合がある
            ' （入れ替わったり。。）
            For vi = 0 To 3
                dlgIndex(vi) = vGridGrup(vi).Row
            Next vi

            dlgIndex.ShowDialog()

            ' This uses And, not AndAlso, so both conditions are evaluated.
            If (dlgIndex.Cancel = False) And (dlgIndex.StartCode <> "") Then
                Call frmTop.LineCopyOtherIndex(dlgIndex.Kind, dlgIndex.StartCode, dlgIndex.EndCode, vsStartCodeWork, vsEndCodeWork)

                If vsEndCodeWork <> "" Then
                    '2000.10.20 Adds Start.
                    'コード情報更新
                    Call frmTop.UpdateDbValCode(vsStartCodeWork, vsEndCodeWork)

                    ' 移動後は移動前ユーザー単価を削除。
                    Call frmTop.LineDel(1, False)

                    ' 並び順再構築。
                    ' この時点で 空白行作成ビット落としておく必要あり。
                    Call frmTop.RefreshList("", True)
                End If
            End If

            dlgIndex.Close()
        End Using

        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Edits the ten price names. They are copied back into gsPriceName only when the dialog
    ''' returns True, and the change is marked for saving.
    ''' </summary>
    Friend Sub mnuEditPriceName_Click(sender As Object, e As EventArgs) Handles mnuEditPriceName.Click
        On Error Resume Next
        Dim vi As Integer

        Using dlgPriceName As New dlgPriceName
            '初期値セット
            dlgPriceName.SetPriceNameAll(gsPriceName)

            If dlgPriceName.ShowForm() Then
                '情報を取得
                dlgPriceName.GetPriceNameAll(gsPriceName)

                Select Case geCriKind
                    ' Prefecture data does not refresh the price column headers.
                    Case genumCriKind.ePref
                    Case Else
                        ' 単価列名更新
                        For vi = 1 To 10
                            ' Header row 0 of column "Price" & vi gets gsPriceName(vi - 1); for vi
                            ' = 3 that is column "Price3" and gsPriceName(2).
                            frmTop.gridList(0, frmTop.gridList.Cols("Price" & vi).Index) = gsPriceName(vi - 1)
                        Next vi
                End Select

                gbNeedSave = True
            End If
        End Using

        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    Friend Sub mnuEditRowNumber_Click(sender As Object, e As EventArgs) Handles mnuEditRowNumber.Click
        On Error Resume Next

        Using dlgRnum As New dlgRowNumber
            Call dlgRnum.ShowDialog()
            Call dlgRnum.Close()
        End Using

        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    Friend Sub mnuEditUniform_Click(sender As Object, e As EventArgs) Handles mnuEditUniform.Click
        On Error Resume Next

        Using dlgUniform As New dlgUniformly
            ' The dialog receives the current data kind before it is shown.
            dlgUniform.CriKind = geCriKind
            dlgUniform.ShowDialog()
            dlgUniform.Close()
        End Using

        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    Friend Sub mnuFileClose_Click(sender As Object, e As EventArgs) Handles mnuFileClose.Click
        On Error Resume Next

        ' Close raises FormClosing, so the save prompt, rollback and database close all happen
        ' there.
        Close()

        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Switches to another database folder, and uses an error handler instead of resuming. Unsaved
    ''' changes can be saved first; Cancel aborts. Nothing happens when the dialog is cancelled or
    ''' returns the same folder, compared case-insensitively.
    ''' </summary>
    Friend Sub mnuFileOpen_Click(sender As Object, e As EventArgs) Handles mnuFileOpen.Click
        On Error GoTo ErrorHandler
        Dim vi As Integer
        Dim vsCurrentMdbDir As String

        ' With nothing to save, No is assumed, so the switch goes ahead without a prompt.
        vi = MsgBoxResult.No
        If gbNeedSave Then
            vi = MsgBox("単価の内容が変更されています。" + vbNewLine + vbNewLine + "変更を保存しますか？", CShort(MsgBoxStyle.Exclamation) + CShort(MsgBoxStyle.YesNoCancel), "確認メッセージ")
        End If

        Select Case vi
            Case MsgBoxResult.Yes
                mnuFileSave_Click(mnuFileSave, New EventArgs)
            Case MsgBoxResult.Cancel
                Exit Sub
        End Select

        Using dlg As New dlgFileOpen
            dlg.MdbDir = gsMdbDir

            Call dlg.ShowDialog(Me)

            If dlg.Cancel Then
                vsCurrentMdbDir = ""
            Else
                vsCurrentMdbDir = dlg.MdbDir
            End If

            dlg.Close()
        End Using

        If vsCurrentMdbDir = "" Then Exit Sub

        If UCase(gsMdbDir) = UCase(vsCurrentMdbDir) Then Exit Sub

        ' gsMdbDir is updated before the old database is closed, so if OpenMdb fails it already
        ' holds the new folder.
        gsMdbDir = vsCurrentMdbDir

        ' The old transaction is rolled back first; after a No answer this is where unsaved edits
        ' are dropped.
        gclsDbCri.Rollback()
        CloseMdb()

        OpenMdb()
        ' A new transaction is begun at once, so that later edits can be committed by Save or
        ' rolled back.
        gclsDbCri.BeginTrans()

        ' 外部単価 エクセル呼び出し項目を使用するかどうか。 追加 2021.08.16
        gbExistExterior = GetHaveExterior()

        'DBに過去データがあるかを保持
        gbExistPastPackage = GetHavePastPackageData()

        '単価名称の取得追加 2003.06.04
        InitPriceName()

        If Not gbMakeHelpMode Then
            Me.Text = gsTitle & " - " & gsAppPath & "File\" & gsMdbDir
        End If

        ' The flags and price names are reloaded before frmTop rebuilds its display.
        Me.Cursor = Cursors.WaitCursor
        Call frmTop.RefreshAll()
        Me.Cursor = Cursors.Default

        Exit Sub
ErrorHandler:
        Me.Cursor = Cursors.Default
        ' DB がロックされていて開けない場合: 3044
        ' DB に関連付けられたアプリケーションが問題を起こし、開くことができません: 3356
        Select Case Err.Number
            ' These database error numbers all produce the same prompt to close the related
            ' application; any other error shows its own description.
            Case 3044, 3045, 3356
                MsgBox("関連アプリケーションを終了してください", CShort(MsgBoxStyle.Critical), gsTitle)
            Case Else
                MsgBox(Err.Description, CShort(MsgBoxStyle.Critical), gsTitle)
        End Select
        Err.Clear()
    End Sub

    Friend Sub mnuFilePrint_Click(sender As Object, e As EventArgs) Handles mnuFilePrint.Click
        On Error Resume Next

        Using dlgPrintSet As New dlgPrintSet
            Call dlgPrintSet.ShowDialog(Me)
            Call dlgPrintSet.Close()
        End Using

        If Err.Number <> 0 Then
            If gbStaffMode Then
                MsgBox(Err.Description, CShort(MsgBoxStyle.Critical), "mnuFilePrint_Click")
            End If
            Err.Clear()
        End If
    End Sub

    Friend Sub mnuFilePrinter_Click(sender As Object, e As EventArgs) Handles mnuFilePrinter.Click
        On Error Resume Next

        ' The print settings form is created once and closed and disposed on FormClosing.
        frmPrint.ShowPrinterSetup(-1, True)

        If Err.Number <> 0 Then
            If gbStaffMode Then
                MsgBox(Err.Description, CShort(MsgBoxStyle.Critical), "mnuFilePrinter_Click")
            End If
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Saves the price names and commits the open transaction, then immediately begins a new one.
    ''' gbNeedSave is cleared only when none of these steps raised an error, and the message shown
    ''' reports either the error or success.
    ''' </summary>
    Friend Sub mnuFileSave_Click(sender As Object, e As EventArgs) Handles mnuFileSave.Click
        On Error Resume Next

        Me.Cursor = Cursors.WaitCursor
        ' The price names are saved before the commit.
        Call SavePriceName()

        'コミット 保存
        gclsDbCri.CommitTrans()

        'トランザクション開始
        gclsDbCri.BeginTrans()

        'データを更新した（変更なし状態）
        If Err.Number = 0 Then gbNeedSave = False

        Me.Cursor = Cursors.Default

        If Err.Number <> 0 Then
            MsgBox(Err.Description, CShort(MsgBoxStyle.Critical), "エラー")
        Else
            MsgBox("単価の変更を保存しました。", CShort(MsgBoxStyle.Information), "確認メッセージ")
        End If
    End Sub

    Private Sub mnuFileTrash_Click(sender As Object, e As EventArgs) Handles mnuFileTrash.Click
        On Error Resume Next

        Using dlgGomi As New dlgGomi
            Call dlgGomi.ShowDialog()
            Call dlgGomi.Dispose()
        End Using

        If Err.Number <> 0 Then
            If gbStaffMode Then
                MsgBox(Err.Description, CShort(MsgBoxStyle.Critical), "mnuFileTrash_Click")
            End If
            Err.Clear()
        End If
    End Sub

    Friend Sub mnuHelpHelp_Click(sender As Object, e As EventArgs) Handles mnuHelpHelp.Click
        On Error Resume Next

        ' The Help menu opens the general topic of the same help file that F1 uses.
        Help.ShowHelp(Me, gsAppPath + "Help\EditCri.chm", HelpNavigator.TopicId, ThatsNullNum(genumHelpId.eNone).ToString)

        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    Friend Sub mnuHelpVersion_Click(sender As Object, e As EventArgs) Handles mnuHelpVersion.Click
        On Error Resume Next

        Using frmVer As New DialogVersion
            Call frmVer.ShowDialog()
            Call frmVer.Close()
        End Using

        If Err.Number <> 0 Then
            If gbStaffMode Then
                MsgBox(Err.Description, CShort(MsgBoxStyle.Critical), "mnuHelpVersion_Click")
            End If
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Forwards each toolbar button to its menu handler according to the button's Tag. Tags not
    ''' listed here, or an empty Tag, do nothing.
    ''' </summary>
    Private Sub tlb_ButtonClick(sender As Object, e As EventArgs) Handles tlbButtonImport.Click, tlbButtonUniform.Click, tlbButtonFind.Click, tlbButtonDel.Click, tlbButtonEdit.Click, tlbButtonAdd.Click, tlbButtonSave.Click, tlbButtonPrint.Click, _tlb_Button12.Click, _tlb_Button9.Click, _tlb_Button7.Click, _tlb_Button3.Click
        On Error Resume Next
        Dim vTsi As ToolStripItem

        vTsi = DirectCast(sender, ToolStripItem)

        Select Case ThatsNull(vTsi.Tag)
            Case "SAVE"
                mnuFileSave_Click(mnuFileSave, New EventArgs)
            Case "PRINT"
                mnuFilePrint_Click(mnuFilePrint, New EventArgs)
            Case "ADD"
                mnuEditLineAdd_Click(mnuEditLineAdd, New EventArgs)
            Case "EDIT"
                mnuEditLineEdit_Click(mnuEditLineEdit, New EventArgs)
            Case "DEL"
                mnuEditLineDel_Click(mnuEditLineDel, New EventArgs)
            Case "FIND"
                mnuEditFind_Click(mnuEditFind, New EventArgs)
            Case "UNIFORM"
                mnuEditUniform_Click(mnuEditUniform, New EventArgs)
            Case "IMPORT"
                mnuEditImport_Click(mnuEditImport, New EventArgs)
        End Select

        If Err.Number <> 0 Then
            If gbStaffMode Then
                MsgBox(Err.Description, CShort(MsgBoxStyle.Critical), "tlb_ButtonClick")
            End If
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Returns True only when msClip(0) is non-empty. Len of Nothing is 0, so it is False at
    ''' startup and after a prefecture copy reset the clip.
    ''' </summary>
    Friend Function IsEnabledLinePut() As Boolean
        On Error Resume Next

        IsEnabledLinePut = (Len(msClip(0)) > 0)

        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Function

    ''' <summary>
    ''' Shared by all the index-kind items of the popup. The index is read from the popup's Tag and
    ''' the kind from the clicked item's Tag, and both are passed to frmTop.
    ''' </summary>
    Private Sub MenuPopEditUserIndexKind_Click(sender As Object, e As EventArgs) Handles MenuPopEditUserIndexKindSijyo.Click, MenuPopEditUserIndexKindManure.Click, MenuPopEditUserIndexKindWood.Click, MenuPopEditUserIndexKindSizai.Click, MenuPopEditUserIndexKindKikai.Click, MenuPopEditUserIndexKindHyojyun.Click, MenuPopEditUserIndexKindRoumu.Click
        On Error Resume Next
        Dim vTsm As ToolStripMenuItem

        vTsm = TryCast(sender, ToolStripMenuItem)
        Dim vi As Integer = ThatsNullInt(MenuPopEditUserIndex.Tag)
        Dim vk As Integer = ThatsNullInt(vTsm.Tag)

        Call frmTop.EditCriUserIndexKind(vi, vk)

        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub
End Class
