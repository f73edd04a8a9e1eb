' Shows a modal grid for hand-entered expense corrections whose rows come from the Exp_Marume
' table for Mdl 80 to 84, and writes the entered amounts back to gclsDataExp. The caller runs
' LoadForm, which records the form type and calc mode and then shows the dialog. On load, DispInit
' builds the rows, SetMoveWay hides rows by Kind, ResizeMe fits the form to the visible cells, and
' ReadData fills in previously stored amounts. While editing, back colors decide which cells
' accept input, and each accepted value is copied to linked rows by SetSameData. OK runs SaveData
' before closing, and Cancel closes without saving.
Option Strict Off
Option Explicit On
Imports C1.Win.C1FlexGrid
Friend Class DialogExpOther

    Private Const Get_Banpei As String = "@@@@@@@@@@@@@@@@@@@@@@"


    Private Const mnGridHeight As Short = 18

    ''' <summary>
    ''' OLE color painted on Mit cells that must not be edited; HandleEditable compares cell back
    ''' colors against ColorTranslator.FromOle of this value to lock those cells.
    ''' </summary>
    Private Const mlNotEditBackColor As Integer = &HE0E0E0

    ''' <summary>
    ''' With default numbering the members are 0 and 1, so LoadForm's integer argument maps 0 and 1
    ''' straight onto them; ReadData checks the second member when deciding whether to load the Mit1
    ''' column.
    ''' </summary>
    Private Enum menumFormType
        e経費計算前
        e経費計算後
    End Enum

    Private meFormType As menumFormType
    ''' <summary>
    ''' Calc mode chosen in LoadForm; DispInit's row filters compare against the global geExp rather
    ''' than this field.
    ''' </summary>
    Private meExp As mdlMe.GEnumExpCalcMode

    Private WithEvents MenuRightClick As ContextMenuStrip
    Private mbMenuRightClickClose As Boolean = False 'Right Click Close Flag
    ''' <summary>
    ''' Starts False, so a dialog closed without either button reports Cancel as False.
    ''' </summary>
    Private mbCancel As Boolean             'フォームのボタンがクリックされたかどうかのフラグ


    ''' <summary>
    ''' Read by the caller after LoadForm returns to learn which button closed the dialog.
    ''' </summary>
    Friend ReadOnly Property Cancel() As Boolean
        Get
            Cancel = mbCancel
        End Get
    End Property

    ''' <summary>
    ''' Setting DialogResult closes the modal dialog without calling SaveData, so gclsDataExp keeps
    ''' whatever it held before.
    ''' </summary>
    Private Sub ButtonCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        On Error Resume Next

        mbCancel = True
        DialogResult = System.Windows.Forms.DialogResult.Cancel

        If Err.Number <> 0 Then
            Err.Clear()
        End If

    End Sub

    ''' <summary>
    ''' SaveData must run before DialogResult is set, because setting it closes the dialog and the
    ''' grid data is no longer read afterwards.
    ''' </summary>
    Private Sub ButtonOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        On Error Resume Next

        '入力されているデータを保存する
        Call SaveData()

        mbCancel = False
        DialogResult = System.Windows.Forms.DialogResult.OK

        If Err.Number <> 0 Then
            Err.Clear()
        End If

    End Sub

    ''' <summary>
    ''' Replaces all stored corrections for Mdl 80 to 83 with the current grid contents, adding one
    ''' gclsDataExp record for each Mit1 to Mit4 cell that is worth keeping.
    ''' </summary>
    Private Sub SaveData()
        On Error Resume Next

        Dim nRow As Integer
        Dim nCol As Integer
        Dim nMitOriginalColIndex As Integer
        Dim i As Integer

        '前に入力されていたデータビューに登録されたデータを削除
        Call gclsDataExp.DeleteRange(-1, 80, -999999, -999999)
        Call gclsDataExp.DeleteRange(-1, 81, -999999, -999999)
        Call gclsDataExp.DeleteRange(-1, 82, -999999, -999999)
        Call gclsDataExp.DeleteRange(-1, 83, -999999, -999999)

        With gridExp

            For nRow = 0 To .Rows.Count - 1

                Select Case mdlProc.ThatsNullNum(.Item(nRow, "Mdl"))

                    Case 80 To 83 '経費の金額補正

                        ' Rows with a negative Sml, such as the Sml -1 heading rows that DispInit
                        ' shades, carry no amounts and are skipped.
                        If mdlProc.ThatsNullNum(.Item(nRow, "Sml")) >= 0 Then


                            For i = 1 To 4
                                nCol = .Cols("Mit" & i).Index
                                nMitOriginalColIndex = .Cols("MitOriginal" & i).Index


                                ' And binds tighter than Or here, so a cell is saved when it
                                ' differs from its original, or equals it but is nonzero. For
                                ' example, 0 against an original of 0 is skipped, 500 against 500
                                ' is saved, and 300 against 500 is saved.
                                If .Item(nRow, nCol) = .Item(nRow, nMitOriginalColIndex) And mdlProc.ThatsNullNum(.Item(nRow, nCol)) <> 0 Or .Item(nRow, nCol) <> .Item(nRow, nMitOriginalColIndex) Then

                                    ' The Kind argument is the offset from Mit1, 0 to 3, which
                                    ' ReadData turns back into a column with Kind + 1.
                                    Call gclsDataExp.Add(-1, CInt(mdlProc.ThatsNullNum(.Item(nRow, "Mdl"))), CInt(mdlProc.ThatsNullNum(.Item(nRow, "Sml"))), nCol - .Cols("Mit1").Index)

                                    gclsDataExp.Result = mdlProc.ThatsNullNum(.Item(nRow, nCol))
                                    gclsDataExp.Total = mdlProc.ThatsNullNum(.Item(nRow, nMitOriginalColIndex))

                                    gclsDataExp.LclStr1 = .Item(nRow, "LclStr1")
                                    gclsDataExp.LclStr2 = .Item(nRow, "Title")
                                    ' Move is 0 when the value still matches its original and 1
                                    ' when it was changed.
                                    gclsDataExp.Move = IIf(.Item(nRow, nCol) = .Item(nRow, nMitOriginalColIndex), 0, 1)


                                End If

                            Next i


                        End If

                End Select
            Next nRow

        End With

        If Err.Number <> 0 Then
            Err.Clear()
        End If

    End Sub

    ''' <summary>
    ''' nFormType is stored into the enum field without a check; the empty Select Case has no
    ''' effect. ShowDialog blocks until OK or Cancel closes the form.
    ''' </summary>
    Public Sub LoadForm(ByRef nFormType As Integer, Optional ByRef eExp As mdlMe.GEnumExpCalcMode = GEnumExpCalcMode.eNone)
        On Error Resume Next

        meFormType = nFormType

        ' A negative eExp falls back to the global geExp; any other value is kept as given.
        If CInt(eExp) > -1 Then
            meExp = eExp
        Else
            meExp = geExp
        End If
        Select Case nFormType
            Case 1 '経費集計後
        End Select

        Call ShowDialog()

        If Err.Number <> 0 Then
            Err.Clear()
        End If

    End Sub

    ''' <summary>
    ''' The order matters: rows must exist before SetMoveWay hides some of them, ResizeMe measures
    ''' only visible rows and columns, and ReadData fills values after the layout is fixed.
    ''' </summary>
    Private Sub DialogExpOther_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error Resume Next

        'ヘルプコモンセット
        HelpProv.HelpNamespace = gsAppPath & "Help\MinPrice.chm"
        HelpProv.SetHelpNavigator(Me, HelpNavigator.TopicId)
        HelpProv.SetHelpKeyword(Me, 41)

        Call DispInit()

        Call SetMoveWay()

        Call ResizeMe()

        'データセット
        Call ReadData()

        If Err.Number <> 0 Then
            Err.Clear()
        End If

    End Sub

    ''' <summary>
    ''' Walks every gclsDataExp record from FindFirst and copies stored amounts for Mdl 80 to 83
    ''' into the matching grid row and Mit column, together with the stored original.
    ''' </summary>
    Private Sub ReadData()
        On Error Resume Next

        Dim nRow As Integer
        Dim i As Integer

        Dim nCol As Integer
        Dim nMitOriginalColIndex As Integer
        Dim bFind As Boolean
        Dim strKey As String
        Dim nBack As Integer

        With gridExp

            '経費の手入力 データが存在していれば
            Call gclsDataExp.FindFirst(-1, -999999, -999999, -999999, 0)
            Do Until gclsDataExp.NoMatch
                Select Case gclsDataExp.Mdl
                    Case 80 To 83   '経費の金額補正
                        bFind = False
                        strKey = gclsDataExp.Mdl & "," & gclsDataExp.Sml
                        ' Matches the stored Mdl and Sml against the "Mdl,Sml" text kept in the
                        ' Key column, case-sensitive and whole-cell, searching from row 0 without
                        ' wrapping; -1 means the row was filtered out or never created, so the
                        ' record is ignored.
                        nRow = .FindRow(strKey, 0, .Cols("Key").Index, True, True, False)

                        If nRow > -1 Then
                            ' Heading rows are painted with the fixed back color in DispInit, so
                            ' this test skips them.
                            If mdlGridConvert.GetGridCellBackColor(gridExp, nRow, .Cols("Mit1").Index) <> .Styles.Fixed.BackColor Then
                                '金額補正額
                                nCol = .Cols("Mit" & gclsDataExp.Kind + 1).Index
                                nMitOriginalColIndex = .Cols("MitOriginal" & gclsDataExp.Kind + 1).Index


                                Select Case gclsDataExp.Mdl

                                    Case 80 To 82 '補正をかけた後はそのままストア


                                        ' Cols.Fixed is 6, the index of Mit1, so for Mdl 80 to 82
                                        ' a Kind 0 amount is loaded only in the after-calculation
                                        ' form. For example, Mdl 81 with Kind 0 is left unloaded
                                        ' when the form type is e経費計算前, while Mdl 83 always loads.
                                        Select Case nCol
                                            Case .Cols.Fixed
                                                Select Case meFormType
                                                    Case menumFormType.e経費計算後
                                                        .Item(nRow, nCol) = mdlProc.TenChaun(mdlProc.ThatsNullNum(gclsDataExp.Result))
                                                End Select
                                            Case Else
                                                .Item(nRow, nCol) = mdlProc.TenChaun(mdlProc.ThatsNullNum(gclsDataExp.Result))
                                        End Select

                                    Case Else
                                        .Item(nRow, nCol) = mdlProc.TenChaun(mdlProc.ThatsNullNum(gclsDataExp.Result))

                                End Select

                                ' The original is restored for every matched record, so SaveData's
                                ' comparison of each Mit cell with its MitOriginal partner sees
                                ' the stored baseline.
                                .Item(nRow, nMitOriginalColIndex) = mdlProc.TenChaun(mdlProc.ThatsNullNum(gclsDataExp.Total))


                                Call SetDataForeColor(nRow, nCol)

                            End If
                        End If


                End Select
                ' Must run on every pass, including non-matching Mdl values; otherwise the Do
                ' Until loop would never reach NoMatch.
                gclsDataExp.FindNext(-1, -999999, -999999, -999999)
            Loop


        End With

        If Err.Number <> 0 Then
            Err.Clear()
        End If

    End Sub


    ''' <summary>
    ''' Builds the grid layout and adds one row per Exp_Marume record for Mdl 80 to 84, applying the
    ''' per-row LclStr4 filters and the editability and heading shading that HandleEditable and
    ''' ReadData rely on.
    ''' </summary>
    Private Sub DispInit()
        On Error Resume Next

        Dim nCol As Integer
        Dim nRow As Integer
        Dim strKey As String
        Dim lDot As Long
        Dim nTemp As Long
        Dim strTemp As String

        Dim i As Integer


        With gridExp
            .BeginUpdate()

            '列数および行数の設定
            .Cols.Count = 15 + 1

            .Rows.Count = 1

            ' Six fixed columns make Title the last fixed column, and Mit1 at index 6 the first
            ' scrolling one; ReadData relies on this index.
            .Cols.Fixed = 6

            .Rows.Fixed = 1

            .ScrollBars = ScrollBars.None

            .HighLight = HighLightEnum.Never

            .Cols(0).Name = "Mdl"
            .Cols(1).Name = "Sml"
            .Cols(2).Name = "Kind"
            .Cols(3).Name = "Key"
            .Cols(4).Name = "LclStr1"
            .Cols(5).Name = "Title"

            .Cols(6).Name = "Mit1"
            .Cols(7).Name = "Mit2"
            .Cols(8).Name = "Mit3"
            .Cols(9).Name = "Mit4"

            .Cols(10).Name = "MitOriginal1"
            .Cols(11).Name = "MitOriginal2"
            .Cols(12).Name = "MitOriginal3"
            .Cols(13).Name = "MitOriginal4"
            .Cols(14).Name = "LclStr2"
            .Cols(15).Name = "LclStr3"


            .Cols(5).TextAlign = TextAlignEnum.LeftCenter

            Call SetGridAllColTextAlignFixed(.Cols, TextAlignEnum.CenterCenter)

            .Item(0, "Title") = "項目名"

            .Item(0, "Mit1") = "補正額"

            .Item(0, "Mit2") = mdlMe.gsMitTitle2
            .Item(0, "Mit3") = mdlMe.gsMitTitle3
            .Item(0, "Mit4") = mdlMe.gsMitTitle4


            ' Ordering by Mdl and then ID fixes the row order on screen and decides which record
            ' wins when two share a key.
            Using dtExp As DataTable = gclsDbExp.DataTable("SELECT * FROM Exp_Marume WHERE [Mdl] BETWEEN 80 And 84 ORDER BY [Mdl],[ID];")

                If Not dtExp Is Nothing Then
                    If dtExp.Rows.Count > 0 Then

                        For nRow = 0 To dtExp.Rows.Count - 1

                            Dim bFound As Boolean = True
                            Dim bOnlyFound As Boolean = False

                            ' LclStr4 holds comma-separated NAME:value tokens. For example, with
                            ' geExp 2, "NOT:2" drops the row, "ONLY:3" drops it, and "HIDDEN:ALL"
                            ' keeps it hidden.
                            If Len(mdlProc.ThatsNull(dtExp.Rows(nRow)("LclStr4"))) > 0 Then
                                Dim strLclStr4() As String = Split(mdlProc.ThatsNull(dtExp.Rows(nRow)("LclStr4")), ",")

                                For i = 0 To UBound(strLclStr4)

                                    If Len(strLclStr4(i)) > 0 Then

                                        Dim strLclstrX() As String = Split(strLclStr4(i), ":")
                                        ' Pads a token without a colon to two elements, so
                                        ' strLclstrX(1) can be read without an index error.
                                        ReDim Preserve strLclstrX(1)
                                        Select Case UCase(strLclstrX(0))
                                            ' NOT excludes the row when geExp equals the value;
                                            ' later tokens are still read.
                                            Case "NOT"

                                                If CDec(geExp) = mdlProc.ThatsNullNum(strLclstrX(1)) Then
                                                    bFound = False
                                                End If

                                            ' ONLY excludes the row unless geExp equals the value,
                                            ' and Exit For stops reading any tokens after it.
                                            Case "ONLY"

                                                If CDec(geExp) <> mdlProc.ThatsNullNum(strLclstrX(1)) Then
                                                    bFound = False
                                                End If
                                                Exit For


                                            ' HIDDEN still creates the row, so it can be saved and
                                            ' linked, but hides it from view.
                                            Case "HIDDEN"
                                                If UCase(strLclstrX(1)) = "ALL" Then
                                                    bOnlyFound = True
                                                Else
                                                    If CDec(geExp) = mdlProc.ThatsNullNum(strLclstrX(1)) Then
                                                        bOnlyFound = True
                                                    End If
                                                End If

                                        End Select
                                    End If

                                Next i
                            End If


                            If bFound = True Then

                                strKey = dtExp.Rows(nRow)("Mdl") & "," & dtExp.Rows(nRow)("Sml")

                                ' Only the first record for a given Mdl,Sml pair creates a row;
                                ' later duplicates are dropped.
                                If .FindRow(strKey, 0, .Cols("Key").Index, True, True, False) = -1 Then

                                    .Rows.Count = .Rows.Count + 1

                                    .Item(.Rows.Count - 1, "Mdl") = mdlProc.ThatsNullNum(dtExp.Rows(nRow)("Mdl"))
                                    .Item(.Rows.Count - 1, "Sml") = mdlProc.ThatsNullNum(dtExp.Rows(nRow)("Sml"))
                                    .Item(.Rows.Count - 1, "Kind") = 0
                                    .Item(.Rows.Count - 1, "Key") = strKey

                                    .Item(.Rows.Count - 1, "Title") = mdlProc.ThatsNull(dtExp.Rows(nRow)("Value"))
                                    .Item(.Rows.Count - 1, "LclStr1") = mdlProc.ThatsNull(dtExp.Rows(nRow)("LclStr1"))
                                    .Item(.Rows.Count - 1, "LclStr2") = mdlProc.ThatsNullNum(dtExp.Rows(nRow)("LclStr2"))
                                    .Item(.Rows.Count - 1, "LclStr3") = mdlProc.ThatsNullNum(dtExp.Rows(nRow)("LclStr3"))


                                    ' Only rows whose LclStr2 reads "1" keep Mit cells open for
                                    ' editing; all others get the not-editable color.
                                    If .Item(.Rows.Count - 1, "LclStr2") <> "1" Then
                                        For i = .Cols("Mit1").Index To .Cols("Mit4").Index
                                            Call SetGridBackColorOLE(gridExp, .Rows.Count - 1, i, mlNotEditBackColor)
                                        Next
                                    End If

                                    '地目のみ 単位項目以外は空欄
                                    If mdlProc.ThatsNullNum(dtExp.Rows(nRow)("Sml")) <> -1 Then
                                        ' Zeros in both Mit and MitOriginal give SaveData a
                                        ' baseline of 0, so untouched cells stay equal and zero
                                        ' and are not saved.
                                        .Item(.Rows.Count - 1, "Mit1") = 0
                                        .Item(.Rows.Count - 1, "Mit2") = 0
                                        .Item(.Rows.Count - 1, "Mit3") = 0
                                        .Item(.Rows.Count - 1, "Mit4") = 0

                                        .Item(.Rows.Count - 1, "MitOriginal1") = 0
                                        .Item(.Rows.Count - 1, "MitOriginal2") = 0
                                        .Item(.Rows.Count - 1, "MitOriginal3") = 0
                                        .Item(.Rows.Count - 1, "MitOriginal4") = 0

                                    Else
                                        ' Sml -1 rows are headings: the whole row takes the fixed
                                        ' back color, which makes HandleEditable lock it and makes
                                        ' ReadData and SaveData skip it.
                                        Call SetGridBackColor(gridExp, .Rows.Count - 1, 0, .Rows.Count - 1, .Cols.Count - 1, .Styles.Fixed.BackColor)
                                    End If

                                    ' bOnlyFound is set only by a HIDDEN token.
                                    If bOnlyFound = True Then .Rows(.Rows.Count - 1).Visible = False
                                End If
                            End If

                        Next
                    End If
                End If


            End Using

            '項目の幅
            Call SetGridAllColWidth(.Cols, 100)

            ' After the uniform 100 width, Title is widened to 233, so with only Title and Mit1
            ' visible the grid measures 233 + 100 + 2 = 335 wide in ResizeMe.
            .Cols("Title").Width = 233

            For nCol = 0 To .Cols.Count - 1

                Select Case .Cols(nCol).Name

                    ' Key and value columns are kept for lookups and saving but shown at zero
                    ' width.
                    Case "Mdl", "Sml", "Kind", "Key", "LclStr1", "LclStr2", "LclStr3", "MitOriginal1", "MitOriginal2", "MitOriginal3", "MitOriginal4"

                        .Cols(nCol).Width = 0
                        .Cols(nCol).Visible = False
                End Select
            Next nCol

            ' Only Mit1 stays visible; Mit2 to Mit4 still hold loaded values, which SaveData
            ' writes back.
            .Cols("Mit2").Visible = False
            .Cols("Mit3").Visible = False
            .Cols("Mit4").Visible = False

            lDot = 0

            For nCol = 0 To .Cols.Count - 1
                If .Cols(nCol).Visible Then
                    lDot = lDot + .Cols(nCol).WidthDisplay
                    nTemp = nTemp + 1
                End If
            Next nCol

            .EndUpdate()

        End With

    End Sub

    ''' <summary>
    ''' Sizes the grid to exactly fit its visible cells, adds a vertical scroll bar when that would
    ''' exceed FormHead's height, places the buttons under the grid's right edge, and then sizes and
    ''' centers the form around them.
    ''' </summary>
    Private Sub ResizeMe()
        On Error Resume Next

        Dim nCol As Integer
        Dim nRow As Integer
        Dim rect As Rectangle
        Dim i As Integer
        With gridExp
            rect.X = 10
            rect.Y = 10
            rect.Width = 0
            For nCol = 0 To .Cols.Count - 1
                If .Cols(nCol).Visible Then
                    rect.Width = rect.Width + .Cols(nCol).WidthDisplay
                End If
            Next nCol

            ' The extra 2 pixels on width and height leave room for the grid border, so no scroll
            ' bar is forced.
            rect.Width = rect.Width + 2

            rect.Height = 0
            For nRow = 0 To .Rows.Count - 1
                If .Rows(nRow).Visible Then
                    rect.Height = rect.Height + .Rows(nRow).HeightDisplay
                End If
            Next nRow

            rect.Height = rect.Height + 2

            .SetBounds(rect.X, rect.Y, rect.Width, rect.Height)


            ' When the grid would push the buttons past FormHead's height, it is cut to fit and
            ' widened by the scroll bar width, so the visible columns are not squeezed.
            If gridExp.Top + gridExp.Height + 10 + cmdCancel.Height + mdlMe.gnTitleHeight > FormHead.Height Then

                gridExp.SetBounds(gridExp.Left, gridExp.Top, gridExp.Width + SystemInformation.VerticalScrollBarWidth, FormHead.Height - (gridExp.Top + 10 + cmdCancel.Height + mdlMe.gnTitleHeight))
                gridExp.ScrollBars = ScrollBars.Vertical
            End If

            ' Cancel is right-aligned with the grid and placed 10 pixels below it; OK sits 6
            ' pixels to its left.
            rect.X = gridExp.Left + gridExp.Width - cmdCancel.Width
            rect.Y = gridExp.Top + gridExp.Height + 10
            cmdCancel.SetBounds(rect.X, rect.Y, 0, 0, BoundsSpecified.X Or BoundsSpecified.Y)

            rect.X = cmdCancel.Left - cmdOK.Width - 6
            rect.Y = cmdCancel.Top
            cmdOK.SetBounds(rect.X, rect.Y, 0, 0, BoundsSpecified.X Or BoundsSpecified.Y)


        End With

        With Me
            ' Width minus ClientRectangle.Width is the window border size, so the form ends up 10
            ' pixels wider than Cancel's right edge in client terms.
            .Width = cmdCancel.Left + cmdCancel.Width + .Width - Me.ClientRectangle.Width + 10
            .Height = cmdCancel.Top + cmdCancel.Height + mdlMe.gnTitleHeight + 10

            Call SetBoundsCenter(Me)
        End With

        If Err.Number <> 0 Then
            Err.Clear()
        End If

    End Sub


    ''' <summary>
    ''' Turns the IME off so grid input arrives as plain characters for the numeric entry checked in
    ''' ValidateEdit.
    ''' </summary>
    Private Sub HandleIme()
        On Error Resume Next


        gridExp.ImeMode = System.Windows.Forms.ImeMode.Off


        If Err.Number <> 0 Then
            Err.Clear()
        End If

    End Sub

    ''' <summary>
    ''' Sets whether the current cell may be edited from its back color alone, so the colors painted
    ''' in DispInit are the only source of editability.
    ''' </summary>
    Private Sub HandleEditable()
        On Error Resume Next

        With gridExp

            ' Guards against moments when no cell is current, such as a row or column of -1.
            If .Row < 0 Or .Row > .Rows.Count - 1 Then Exit Sub
            If .Col < 0 Or .Col > .Cols.Count - 1 Then Exit Sub

            ' The heading color locks the cell and hides the focus rectangle, the not-editable
            ' color locks it but still shows focus, and any other color allows editing.
            Select Case mdlGridConvert.GetGridCellBackColor(gridExp, .Row, .Col)

                Case .Styles.Fixed.BackColor
                    .AllowEditing = False
                    .FocusRect = FocusRectEnum.None
                Case ColorTranslator.FromOle(mlNotEditBackColor)
                    .AllowEditing = False     '編集不可
                    .FocusRect = FocusRectEnum.Light
                Case Else
                    .AllowEditing = True      '編集可能
                    .FocusRect = FocusRectEnum.Light


            End Select


        End With


        If Err.Number <> 0 Then
            Err.Clear()
        End If

    End Sub


    ''' <summary>
    ''' Runs after a value is committed: it formats the value, spreads it to linked rows, then
    ''' refreshes IME and editability for the current cell.
    ''' </summary>
    Private Sub GridExp_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles gridExp.AfterEdit
        On Error Resume Next

        With gridExp
            ' The value is read from the current cell and written to e.Row and e.Col; these are
            ' the same cell when the edit ends on it.
            .Item(e.Row, e.Col) = mdlProc.TenChaun(.Item(.Row, .Col))
        End With

        Call SetDataForeColor(e.Row, e.Col)


        ' SetSameData reads .Row and .Col, so it relies on the edited cell still being the current
        ' one.
        Call SetSameData()


        Call HandleIme()

        Call HandleEditable()

        If Err.Number <> 0 Then
            Err.Clear()
        End If

    End Sub

    Private Sub GridExp_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles gridExp.Enter
        On Error Resume Next

        Call HandleIme()

        Call HandleEditable()

        If Err.Number <> 0 Then
            Err.Clear()
        End If

    End Sub





    ''' <summary>
    ''' Clipboard keys are handled by HandleGridClipBoard.
    ''' </summary>
    Private Sub GridExp_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles gridExp.KeyDown
        On Error Resume Next

        mdlGridConvert.HandleGridClipBoard(sender, e, False)


        If Err.Number <> 0 Then
            Err.Clear()
        End If

    End Sub

    Private Sub GridExp_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles gridExp.MouseDown
        On Error Resume Next

        Call HandleIme()

        Call HandleEditable()



        If Err.Number <> 0 Then
            Err.Clear()
        End If

    End Sub


    ''' <summary>
    ''' Hides rows whose Kind is 2, 3 or 4.
    ''' </summary>
    Private Sub SetMoveWay()
        On Error Resume Next

        Dim nRow As Integer

        '移動区分
        With gridExp

            For nRow = .Rows.Fixed To .Rows.Count - 1
                Select Case mdlProc.ThatsNullNum(.Item(nRow, "Kind"))
                    Case 2, 3
                        .Rows(nRow).Visible = False
                    Case 4
                        .Rows(nRow).Visible = False
                End Select
            Next nRow

        End With


        If Err.Number <> 0 Then
            Err.Clear()
        End If

    End Sub

    Private Sub MenuRightClick_Closing(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripDropDownClosingEventArgs) Handles MenuRightClick.Closing
        On Error Resume Next

        mbMenuRightClickClose = True

        If Err.Number <> 0 Then
            Err.Clear()
        End If

    End Sub

    ''' <summary>
    ''' Draws a ControlText separator on any data row whose next row is a Sml -1 heading, so each
    ''' group is visually closed; the first data row and the last row are never given one.
    ''' </summary>
    Private Sub GridExp_OwnerDrawCell(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.OwnerDrawCellEventArgs) Handles gridExp.OwnerDrawCell
        On Error Resume Next

        With gridExp
            ' Testing e.Row against Rows.Count - 1 keeps e.Row + 1 inside the grid.
            If e.Row > .Rows.Fixed And e.Row < .Rows.Count - 1 Then
                If mdlProc.ThatsNullNum(.Item(e.Row + 1, "Sml")) = -1 Then
                    Call mdlGridConvert.DrawGridLine(gridExp, e, SystemColors.ControlText, 0, 0, 1, 0)
                End If
            End If

        End With

        If Err.Number <> 0 Then
            Err.Clear()
        End If

    End Sub

    Private Sub GridExp_RowColChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles gridExp.RowColChange
        On Error Resume Next

        Call HandleIme()

        Call HandleEditable()



        If Err.Number <> 0 Then
            Err.Clear()
        End If

    End Sub

    ''' <summary>
    ''' Cleans the editor text before the value is stored: it shortens it, treats empty as 0,
    ''' validates it as a quantity, and rounds accepted values down with 0 digits.
    ''' </summary>
    Private Sub GridExp_ValidateEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.ValidateEditEventArgs) Handles gridExp.ValidateEdit

        On Error GoTo gridData_ValidateEdit_Error


        With gridExp
            ' Truncating to 20 before any check keeps overly long input from reaching the numeric
            ' conversion.
            .Editor.Text = mdlProc.CarefulLeftB(.Editor.Text, 20)
            If .Editor.Text = "" Then
                .Editor.Text = "0"
            End If

            ' ValidateEditQuant's result becomes e.Cancel, so True rejects the edit and keeps the
            ' editor open.
            e.Cancel = mdlProc.ValidateEditQuant(.Editor.Text)

            If e.Cancel = False Then
                ' Rounding runs only for accepted text; for example, "1234.9" becomes 1234.
                .Editor.Text = GW_RoundDown(mdlProc.ThatsNullNum(.Editor.Text), 0)
            End If
        End With

' Normal flow also reaches this label, but Err.Number is 0 then, so only a real error rejects the
' edit.
gridData_ValidateEdit_Error:
        If Err.Number <> 0 Then
            Err.Clear()
            e.Cancel = True
        End If


    End Sub


    Private Sub SetDataForeColor(ByVal nRow As Integer, ByVal nCol As Integer)
        On Error Resume Next

    End Sub


    ''' <summary>
    ''' Copies the value and fore color of the current cell to every row linked to it, in the same
    ''' column, so amounts shared between Mdl groups stay equal.
    ''' </summary>
    Private Sub SetSameData()
        On Error Resume Next
        Dim i As Long
        Dim j As Integer
        Dim nMdlOriginal As Long
        Dim nSmlOriginal As Long
        Dim strMitOriginal As String
        Dim lForeColor As Long
        Dim strMoveTo As String = ""
        Dim nMdlMoveTo As Long
        Dim nSmlMoveTo As Long
        Dim strMitMoveTo() As String

        With gridExp


            ' The source is the current row and column, so the caller must run this before the
            ' current cell moves.
            nMdlOriginal = mdlProc.ThatsNullNum(.Item(.Row, "Mdl"))
            nSmlOriginal = mdlProc.ThatsNullNum(.Item(.Row, "Sml"))
            strMitOriginal = .Item(.Row, .Col)
            lForeColor = ColorTranslator.ToOle(.GetCellStyleDisplay(.Row, .Col).ForeColor)

            'データの関連付け
            Select Case nMdlOriginal
                ' Each Mdl,Sml pair lists its linked pairs as "Mdl,Sml" separated by ";", with
                ' itself included. For example, editing 81,3 to 5000 writes 5000 into rows 80,5
                ' and 82,2. Pairs not listed, or mapped to "", copy nothing.
                Case 80


                    Select Case nSmlOriginal

                        Case 1
                            strMoveTo = "80,1; 81,1"

                        Case 2
                            strMoveTo = "80,2"

                        Case 3
                            strMoveTo = "80,3"

                        Case 4
                            strMoveTo = "80,4"

                        Case 5
                            strMoveTo = "80,5; 81,3; 82,2"

                        Case 6
                            strMoveTo = "80,6; 83,1"

                        Case 7
                            strMoveTo = "80,7; 81,4; 82,3"

                        Case 8
                            strMoveTo = "80,8; 81,5"

                        Case 9
                            strMoveTo = ""

                        Case 10
                            strMoveTo = "80,10; 81,8"

                        Case 11
                            strMoveTo = ""

                    End Select

                Case 81
                    Select Case nSmlOriginal

                        Case 1
                            strMoveTo = "80,1; 81,1"

                        Case 2
                            strMoveTo = ""

                        Case 3
                            strMoveTo = "80,5; 81,3; 82,2"

                        Case 4
                            strMoveTo = "80,7; 81,4; 82,3"

                        Case 5
                            strMoveTo = "80,8; 81,5"

                        Case 6
                            strMoveTo = ""

                        Case 7
                            strMoveTo = ""

                        Case 8
                            strMoveTo = "80,10; 81,8"

                    End Select

                Case 82
                    Select Case nSmlOriginal

                        Case 1
                            strMoveTo = "82,1"

                        Case 2
                            strMoveTo = "80,5; 81,3; 82,2"

                        Case 3
                            strMoveTo = "80,7; 81,4; 82,3"

                        Case 4
                            strMoveTo = ""

                        Case 5
                            strMoveTo = ""

                    End Select
                Case 83
                    Select Case nSmlOriginal

                        Case 0
                            strMoveTo = "83,0"

                        Case 1
                            strMoveTo = "80,6;83,1"

                    End Select


            End Select
            ' Trim on each piece allows spaces after the semicolons, as in "80,1; 81,1", and none,
            ' as in "80,6;83,1".
            strMitMoveTo = Split(strMoveTo, ";")

            For i = 0 To UBound(strMitMoveTo)

                Dim strMitTarget() As String

                strMitTarget = Split(Trim(strMitMoveTo(i)), ",")
                ' Padding to three elements keeps strMitTarget(1) readable even for an empty
                ' entry.
                ReDim Preserve strMitTarget(2)

                nMdlMoveTo = mdlProc.ThatsNullNum(strMitTarget(0))
                nSmlMoveTo = mdlProc.ThatsNullNum(strMitTarget(1))


                ' The source's own pair is skipped, so its value is not written back onto itself.
                If nMdlMoveTo <> nMdlOriginal Or nSmlMoveTo <> nSmlOriginal Then

                    For j = .Rows.Fixed To .Rows.Count - 1
                        If (mdlProc.ThatsNullNum(.Item(j, "Mdl")) = nMdlMoveTo) And (mdlProc.ThatsNullNum(.Item(j, "Sml")) = nSmlMoveTo) Then
                            ' Only the first row matching each target pair is updated, because of
                            ' the Exit For; hidden rows are updated too, since visibility is not
                            ' checked.
                            .Item(j, .Col) = strMitOriginal
                            Call SetGridForeColorOLE(gridExp, j, .Col, lForeColor)
                            Exit For
                        End If
                    Next j
                End If


            Next i


        End With


        If Err.Number <> 0 Then
            Err.Clear()
        End If

    End Sub


End Class
