' A modal dialog edits one group of criteria in the MinPrice table, all stored under a single Big
' key. ShowForm sets the key and then InitGrid loads three kinds of rows. The Mdl=0 row gives the
' main name. Each Mdl>0, Sml=0 row becomes a GridList entry, and its Sml>0 detail rows are packed
' as tab-joined text into hidden GridList columns. Selecting a GridList row moves that packed text
' into the formula grid, the input grid and the three compare combos (LoadSub), and SaveSub writes
' it back; txtSubName.Tag records which Mdl the editors currently hold. CalcFormula re-runs the
' price check after each change, and OK rewrites every detail row of the group through SaveDB.
Option Strict Off
Option Explicit On

Imports C1.Win.C1FlexGrid
Friend Class DialogExpMinPriceEdit
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Big key of the group being edited; every SELECT, DELETE and INSERT in this form filters or
    ''' writes on it, so it must be set before InitGrid runs.
    ''' </summary>
    Dim mlBigIndex As Integer       'って、戻り値でいいよね
    ''' <summary>
    ''' Dirty flag checked by Cancel and FormClosing; ClearSub and LoadSub save and restore it so
    ''' that programmatic combo and text changes do not count as edits.
    ''' </summary>
    Dim mbEdited As Boolean
    ''' <summary>
    ''' Cell text captured at StartEdit by both GridFormula and GridInput, so AfterEdit can
    ''' recalculate only when the value really changed.
    ''' </summary>
    Dim msBeforeText As String
    Dim mclsObjectEnebled As New ClassHandleObjectEnabledColor
    Dim mclsMinPrice As New ClassMinPrice
    Dim mclsHandleGridInput As New ClassHandleGrid
    ''' <summary>
    ''' The flag is read from or written to the Mdl=-1, Sml=1 row, and ButtonSetting packs it as bit
    ''' 1.
    ''' </summary>
    Dim mbHoseiIppanBelowTumiage As Boolean
    ''' <summary>
    ''' The flag is read from or written to the Mdl=-1, Sml=2 row, and ButtonSetting packs it as bit
    ''' 2.
    ''' </summary>
    Dim mbHoseiKikiSeparate As Boolean
    ''' <summary>
    ''' Set by SaveDB and read by ButtonOK to keep the dialog open when a statement failed.
    ''' </summary>
    Dim mbSaveFailed As Boolean

    ''' <summary>
    ''' Returns the main name text when the dialog closes with OK, otherwise an empty string.
    ''' mbEdited is reset after CalcFormula because loading fires the combo change handlers, which
    ''' set it.
    ''' </summary>
    Public Function ShowForm(ByVal lBigIndex As Integer) As String
        On Error Resume Next

        mclsObjectEnebled.Init(Me)
        mlBigIndex = lBigIndex
        InitGrid()
        CalcFormula()
        mbEdited = False
        Me.ShowDialog()
        If Me.DialogResult = System.Windows.Forms.DialogResult.OK Then
            ShowForm = txtMainName.Text
            Me.Close()
        Else
            ShowForm = ""
            Me.Close()
        End If
    End Function

    Private Sub ComboCompareAnswer_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboCompareAnswer.SelectedIndexChanged
        On Error Resume Next
        mbEdited = True
    End Sub

    Private Sub ComboCompareFormula_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboCompareFormula.SelectedIndexChanged
        On Error Resume Next
        mbEdited = True
    End Sub

    Private Sub ComboCompareIndex_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboCompareIndex.SelectedIndexChanged
        On Error Resume Next
        mbEdited = True
    End Sub

    ''' <summary>
    ''' ClearSub first saves the open criterion and clears the editors. Setting .Row to the new row
    ''' fires RowColChange, which loads its empty fields; the combos keep ClearSub's defaults
    ''' because the blank Compare text matches no item.
    ''' </summary>
    Private Sub ButtonAdd_Click(sender As Object, e As EventArgs) Handles ButtonAdd.Click
        On Error Resume Next

        With GridList
            ClearSub()
            .Rows.Count = .Rows.Count + 1
            ' The new Mdl is one above the largest in the list, so it never collides with an
            ' existing row while the dialog is open.
            .Item(.Rows.Count - 1, .Cols.Item("Mdl").Index) = GetMaxMdlIndex()
            .Item(.Rows.Count - 1, .Cols.Item("SubName").Index) = "（新しい基準）"
            .Row = .Rows.Count - 1
        End With
        mbEdited = True
    End Sub

    ''' <summary>
    ''' SaveSub runs before copying so that unsaved edits of the selected criterion are carried into
    ''' the copy. Every column, including the hidden packed data, is duplicated, and then Mdl and
    ''' the name are replaced.
    ''' </summary>
    Private Sub ButtonCopy_Click(sender As Object, e As EventArgs) Handles ButtonCopy.Click
        On Error Resume Next
        Dim lMaxMdl As Integer
        Dim sText As String
        Dim iMsg As Integer
        Dim lCol As Integer

        With GridList
            If .Row >= .Rows.Fixed Then
                SaveSub()
                lMaxMdl = GetMaxMdlIndex()
                ' The name gets a copy suffix and is cut by CarefulLeftB at 255, the same limit
                ' the name text boxes apply.
                sText = mdlProc.CarefulLeftB(GridList.Item(.Row, .Cols.Item("SubName").Index) & "のコピー", 255)
                iMsg = MsgBox(sText & "を作成します。よろしいですか？", MsgBoxStyle.YesNo, "確認メッセージ")
                If iMsg = MsgBoxResult.Yes Then
                    With GridList
                        .Rows.Count = .Rows.Count + 1
                        For lCol = 0 To .Cols.Count - 1
                            .Item(.Rows.Count - 1, lCol) = .Item(.Row, lCol)
                        Next
                        .Item(.Rows.Count - 1, .Cols.Item("Mdl").Index) = lMaxMdl
                        .Item(.Rows.Count - 1, .Cols.Item("SubName").Index) = sText
                    End With
                    mbEdited = True
                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' The row is removed before ClearSub, so the SaveSub inside ClearSub finds no row for the old
    ''' Tag and writes nothing. The explicit RowColChange call then loads whichever row is now
    ''' current, or disables the editors if none remain.
    ''' </summary>
    Private Sub ButtonDel_Click(sender As Object, e As EventArgs) Handles ButtonDel.Click
        On Error Resume Next
        Dim iMsg As Integer
        Dim sText As String

        With GridList
            If .Row >= .Rows.Fixed Then
                sText = GridList.Item(.Row, .Cols.Item("SubName").Index)
                iMsg = MsgBox(sText & "を削除してもよろしいですか？", MsgBoxStyle.YesNo, "確認メッセージ")
                If iMsg = MsgBoxResult.Yes Then
                    .RemoveItem(.Row)
                    ClearSub()
                    Call GridList_RowColChange(GridList, New System.EventArgs())
                    mbEdited = True
                End If
            End If
        End With


    End Sub

    ''' <summary>
    ''' The row can move only when it is a data row above the last one. Because SaveDB renumbers Mdl
    ''' in grid order, the move persists as a new order after OK.
    ''' </summary>
    Private Sub ButtonLower_Click(sender As Object, e As EventArgs) Handles ButtonLower.Click
        On Error Resume Next
        With GridList
            If .Row >= .Rows.Fixed And .Row < .Rows.Count - 1 Then
                .Rows(.Row).Move(.Row + 1)
                mbEdited = True
            End If
        End With

    End Sub

    ''' <summary>
    ''' The dialog closes only when SaveDB reports success; on failure the message is shown and
    ''' DialogResult stays unset, so the form remains open.
    ''' </summary>
    Private Sub ButtonOK_Click(sender As Object, e As EventArgs) Handles ButtonOK.Click
        On Error Resume Next

        SaveDB()
        If mbSaveFailed Then
            MsgBox("保存に失敗しました。", MsgBoxStyle.OkOnly, "確認メッセージ")
            Exit Sub
        End If

        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        If Err.Number <> 0 Then Err.Clear()
    End Sub

    Private Sub ButtonCancel_Click(sender As Object, e As EventArgs) Handles ButtonCancel.Click
        On Error Resume Next
        Dim iMsg As Integer

        ' Without edits the dialog closes at once. With edits, DefaultButton2 makes No the
        ' default, so pressing Enter keeps the changes.
        If mbEdited Then
            iMsg = MsgBox("内容が変更されています。" & vbCrLf & "編集内容を破棄してもよろしいですか？", MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, "確認メッセージ")
        Else
            iMsg = MsgBoxResult.Yes
        End If
        If iMsg = MsgBoxResult.Yes Then
            Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        End If
        If Err.Number <> 0 Then Err.Clear()
    End Sub

    ''' <summary>
    ''' The lowest allowed row is Rows.Fixed+1, so the first data row cannot move above the header.
    ''' </summary>
    Private Sub ButtonUpper_Click(sender As Object, e As EventArgs) Handles ButtonUpper.Click
        On Error Resume Next

        With GridList
            If .Row >= .Rows.Fixed + 1 Then
                .Rows(.Row).Move(.Row - 1)
                mbEdited = True
            End If
        End With

    End Sub

    ''' <summary>
    ''' Runs while the form is still hidden, so the Me.Visible checks in the name TextChanged
    ''' handlers keep these loads from setting mbEdited.
    ''' </summary>
    Private Sub InitGrid()
        On Error Resume Next
        Dim lRow As Integer
        Dim lMdlIndex As Integer
        Dim lCol As Integer
        Dim v As Decimal
        Dim sql As String

        ' These texts are stored verbatim as the first Compare part and matched back by text in
        ' LoadSub, so renaming an item breaks the match with saved data.
        With ComboCompareIndex
            .Items.Clear()
            .Items.Add("直接工事費計")
            .Items.Add("共通仮設費")
            .Items.Add("共通仮設費 (積上分)")
            .Items.Add("共通仮設費 (率計上)")
            .Items.Add("ｲﾒｰｼﾞｱｯﾌﾟ経費")
            .Items.Add("純工事費")
            .Items.Add("現場管理費計")
            .Items.Add("現場管理費（積上分）")
            .Items.Add("現場管理費")
            .Items.Add("工事原価")
            .Items.Add("一般管理費等計")
            .Items.Add("一般管理費等（積上分）")
            .Items.Add("一般管理費等")
            .Items.Add("工事価格（税抜）")
            .Items.Add("消費税等相当額")
            .Items.Add("工事費計（税込）")

        End With

        ' There are ten formula lines with no header. Because Rows.Fixed is 0, the grid row number
        ' equals the formula index used in CalcFormula and in the red marking.
        With GridFormula
            .Rows.Count = 10
            .Cols.Count = 1
            .Rows.Fixed = 0
            .Cols.Fixed = 0

            .Cols(0).TextAlign = TextAlignEnum.LeftCenter
        End With

        ' There are three input rows (入力1 to 入力3) and three editable columns: name, initial value
        ' and description. Column 0 holds the fixed labels.
        With GridInput
            .Rows.Count = 4
            .Cols.Count = 4
            .Rows.Fixed = 1
            .Cols.Fixed = 1
            .Item(0, 0) = "既定名"
            .Item(0, 1) = "名　称"
            .Item(0, 2) = "初期値"
            .Item(0, 3) = "説　明"

            .Item(1, 0) = "入力1"
            .Item(2, 0) = "入力2"
            .Item(3, 0) = "入力3"

            .Cols(0).Width = 53
            .Cols(1).Width = 133
            .Cols(2).Width = 66

            mdlGridConvert.SetGridAllColTextAlignFixed(.Cols, TextAlignEnum.CenterCenter)

            .Cols(0).TextAlign = TextAlignEnum.CenterCenter
            .Cols(1).TextAlign = TextAlignEnum.LeftCenter
            .Cols(2).TextAlign = TextAlignEnum.GeneralCenter
            .Cols(3).TextAlign = TextAlignEnum.LeftCenter

            .Styles.Fixed.TextAlign = TextAlignEnum.CenterCenter

        End With

        ClearSub()

        ' Only SubName is visible. The hidden columns hold each criterion's data as tab-joined
        ' text, and Mdl in column 0 is the key searched by FindRow.
        With GridList
            .Rows.Count = 1
            .Cols.Count = 7
            .Rows.Fixed = 1
            .Cols.Fixed = 0
            .Cols(0).Name = "Mdl"
            .Cols(1).Name = "SubName"
            .Cols(2).Name = "Formula"
            .Cols(3).Name = "Input1"
            .Cols(4).Name = "Input2"
            .Cols(5).Name = "Input3"
            .Cols(6).Name = "Compare"

            .Item(0, "Mdl") = "Mdl"
            .Item(0, "SubName") = "基準名"
            .Item(0, "Formula") = "計算式"
            .Item(0, "Input1") = "入力値1"
            .Item(0, "Input2") = "入力値2"
            .Item(0, "Input3") = "入力値3"
            .Item(0, "Compare") = "比較"

            .Cols("Mdl").Visible = False
            .Cols("Formula").Visible = False
            .Cols("Input1").Visible = False
            .Cols("Input2").Visible = False
            .Cols("Input3").Visible = False
            .Cols("Compare").Visible = False

            mdlGridConvert.SetGridAllColTextAlignFixed(.Cols, TextAlignEnum.CenterCenter)
            .Cols("SubName").TextAlign = TextAlignEnum.LeftCenter

            ' Rows with Sml=0 are headers. Mdl 0 holds the main name and each other Mdl becomes
            ' one list row in Mdl order.
            sql = "SELECT * FROM MinPrice WHERE Big=" & mlBigIndex & " AND Sml=0 ORDER BY Mdl"
            Using rsGrid As DataTable = MdlDatabase.gclsDbExp.DataTable(sql)
                If rsGrid IsNot Nothing AndAlso rsGrid.Rows.Count > 0 Then
                    For lRow = 0 To rsGrid.Rows.Count - 1               '積上・率型名を取り出す
                        v = mdlProc.ThatsNullNum(rsGrid.Rows(lRow)("Mdl"))
                        If v = 0 Then
                            txtMainName.Text = mdlProc.ThatsNull(rsGrid.Rows(lRow)("Text1"))
                        Else
                            .Rows.Count = .Rows.Count + 1
                            .Item(.Rows.Count - 1, .Cols.Item("Mdl").Index) = mdlProc.ThatsNullNum(rsGrid.Rows(lRow)("Mdl"))
                            .Item(.Rows.Count - 1, .Cols.Item("SubName").Index) = mdlProc.ThatsNull(rsGrid.Rows(lRow)("Text1"))
                        End If
                    Next
                End If
            End Using

            ' Detail rows are routed by Sml range. 100–199 go to Formula, 200–299 go to Input (Sml
            ' Mod 10) and 300–399 go to Compare, each appended with a trailing tab in Sml order.
            ' For example, Sml 211 falls in 200–299 and 211 Mod 10 is 1, so its text is appended
            ' to Input1 after the text from 201.
            sql = "SELECT * FROM MinPrice WHERE Big=" & mlBigIndex & " AND Mdl>0 AND Sml>0 ORDER BY Sml"
            Using rs As DataTable = MdlDatabase.gclsDbExp.DataTable(sql)
                If rs IsNot Nothing AndAlso rs.Rows.Count > 0 Then
                    For lRow = 0 To rs.Rows.Count - 1
                        ' FindRow searches column 0 from row 0 for an exact, case-sensitive match
                        ' without wrapping, and returns -1 when the Mdl has no header row.
                        lMdlIndex = .FindRow(CStr(mdlProc.ThatsNullNum(rs.Rows(lRow)("Mdl"))), 0, 0, True, True, False)
                        If lMdlIndex > -1 Then
                            v = mdlProc.ThatsNullNum(rs.Rows(lRow)("Sml"))
                            If v < 100 Then
                                lCol = -1
                            ElseIf v < 200 Then
                                lCol = .Cols("Formula").Index
                            ElseIf v < 300 Then
                                lCol = .Cols("Input" & mdlProc.ThatsNullNum(rs.Rows(lRow)("Sml") Mod 10)).Index
                            ElseIf v < 400 Then
                                lCol = .Cols("Compare").Index
                            Else
                                lCol = -1
                            End If
                            If lCol > -1 Then
                                .Item(lMdlIndex, lCol) = .Item(lMdlIndex, lCol) & mdlProc.ThatsNull(rs.Rows(lRow)("Text1")) & vbTab
                            End If
                        End If
                    Next
                End If
            End Using


            ' Mdl=-1 rows hold the two settings flags. Any nonzero Text1 makes the flag True.
            sql = "SELECT * FROM MinPrice WHERE Big=" & mlBigIndex & " AND Mdl=-1"
            Using rsA As DataTable = MdlDatabase.gclsDbExp.DataTable(sql)
                If rsA IsNot Nothing AndAlso rsA.Rows.Count > 0 Then
                    For lRow = 0 To rsA.Rows.Count - 1
                        v = mdlProc.ThatsNullNum(rsA.Rows(lRow)("Sml"))
                        If v = 1 Then
                            mbHoseiIppanBelowTumiage = mdlProc.ThatsNullNum(rsA.Rows(lRow)("Text1")) <> 0
                        ElseIf v = 2 Then
                            mbHoseiKikiSeparate = mdlProc.ThatsNullNum(rsA.Rows(lRow)("Text1")) <> 0
                        End If
                    Next
                End If
            End Using


            ' Selecting the first data row and firing RowColChange fills the editors. With an
            ' empty list, the fraSub controls stay disabled.
            If .Rows.Count > .Rows.Fixed Then
                .Row = .Rows.Fixed
                Call GridList_RowColChange(GridList, New System.EventArgs())
            Else
                '空なので基準変更不能！！
                mclsObjectEnebled.SetEnabledChild(Me, fraSub, False)
            End If
        End With
        If Err.Number <> 0 Then Err.Clear()
    End Sub

    ''' <summary>
    ''' SaveSub runs first so that edits are not lost. Clearing Tag then detaches the editors from
    ''' any row, so a later SaveSub does nothing until LoadSub sets Tag again.
    ''' </summary>
    Private Sub ClearSub()
        On Error Resume Next
        Dim bBefore As Boolean

        bBefore = mbEdited
        SaveSub()
        txtSubName.Tag = ""
        txtSubName.Text = ""
        With GridFormula
            .Clear(ClearFlags.All, .Rows.Fixed, .Cols.Fixed, .Rows.Count - 1, .Cols.Count - 1)
        End With
        With GridInput
            .Clear(ClearFlags.All, .Rows.Fixed, .Cols.Fixed, .Rows.Count - 1, .Cols.Count - 1)
        End With
        ComboCompareIndex.SelectedIndex = 0
        ' Default compare selection for a new or cleared criterion; ComboCompareFormula's items
        ' are not filled in this form.
        ComboCompareFormula.SelectedIndex = 3
        ComboCompareAnswer.SelectedIndex = 0

        mbEdited = bBefore
    End Sub

    ''' <summary>
    ''' Rows with an empty or non-numeric Mdl count as 0. For example, Mdl values 1, 2 and 5 give 6,
    ''' and an empty list gives 1.
    ''' </summary>
    Private Function GetMaxMdlIndex() As Integer
        On Error Resume Next
        Dim lMaxIndex As Integer = 0
        Dim i As Integer

        With GridList
            For i = .Rows.Fixed To .Rows.Count - 1
                If lMaxIndex < mdlProc.ThatsNullNum(.Item(i, .Cols.Item("Mdl").Index)) Then
                    lMaxIndex = .Item(i, .Cols.Item("Mdl").Index)
                End If
            Next
        End With
        GetMaxMdlIndex = lMaxIndex + 1

        If Err.Number <> 0 Then Err.Clear()
    End Function

    Private Sub DialogExpMinPriceEdit_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        On Error Resume Next

        HelpProv.HelpNamespace = gsAppPath & "Help\MinPrice.chm"
        HelpProv.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.TopicId)
        HelpProv.SetHelpKeyword(Me, 52)

        mclsHandleGridInput.InitGrid(GridInput)
    End Sub

    ''' <summary>
    ''' The prompt appears only when the user closes the window directly with unsaved edits. OK and
    ''' Cancel set DialogResult first, so they skip it. The helper objects are released only when
    ''' the close goes ahead.
    ''' </summary>
    Private Sub DialogExpMinPriceEdit_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        On Error Resume Next
        Dim iMsg As Integer

        If mbEdited And e.CloseReason = CloseReason.UserClosing AndAlso Me.DialogResult = DialogResult.None Then
            iMsg = MsgBox("内容が変更されています。" & vbCrLf & "編集内容を破棄してもよろしいですか？", MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, "確認メッセージ")
            If iMsg = MsgBoxResult.No Then
                e.Cancel = True
            End If
        End If
        If Not e.Cancel Then
            mclsObjectEnebled = Nothing
            mclsHandleGridInput = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Inserts the clicked label's text into the formula cell at the caret, replacing any
    ''' selection. If no editor is open, it starts editing the current cell and appends the text.
    ''' For example, with "ab" + "cd" in the editor, the caret at 2, "c" selected and label "+":
    ''' sBefore is "ab", sAfter is Mid(text, 4), which is "d", the result is "ab+d" and the caret
    ''' moves to 3.
    ''' </summary>
    Private Sub lblPrice_Click(sender As Object, e As EventArgs) Handles _lblPrice_0.Click, _lblPrice_1.Click, _lblPrice_2.Click, _lblPrice_3.Click, _lblPrice_4.Click, _lblPrice_5.Click, _lblPrice_6.Click, _lblPrice_7.Click, _lblPrice_8.Click, _lblPrice_9.Click, _lblPrice_10.Click, _lblPrice_11.Click, _lblPrice_12.Click, _lblPrice_13.Click, _lblPrice_14.Click, _lblPrice_15.Click, _lblPrice_16.Click, _lblPrice_17.Click, _lblPrice_18.Click, _lblPrice_19.Click, _lblPrice_20.Click, _lblPrice_21.Click, _lblPrice_22.Click, _lblPrice_23.Click, _lblPrice_24.Click, _lblPrice_25.Click, _lblPrice_26.Click, _lblPrice_27.Click, _lblPrice_28.Click, _lblPrice_29.Click, _lblPrice_30.Click, _lblPrice_31.Click, _lblPrice_32.Click, _lblPrice_33.Click
        On Error Resume Next
        Dim At As Integer
        Dim l As Integer
        Dim lSel As Integer
        Dim sBefore As String
        Dim sAfter As String


        With GridFormula
            If .Editor Is Nothing Then
                .StartEditing()
                .Editor.Text = .Editor.Text & CType(sender, Label).Text
                With DirectCast(.Editor, TextBox)
                    .SelectionStart = .Text.Length
                End With

            Else
                With DirectCast(.Editor, TextBox)
                    lSel = .SelectionStart
                    At = .SelectionStart
                    If .SelectionLength > 0 Then
                        l = Len(.SelectedText)
                    End If
                    sBefore = Microsoft.VisualBasic.Left(GridFormula.Editor.Text, At)
                    sAfter = Mid(GridFormula.Editor.Text, At + l + 1)
                    GridFormula.Editor.Text = sBefore & CType(sender, Label).Text & sAfter
                    .SelectionStart = lSel + CType(sender, Label).Text.Length
                End With
            End If
        End With
    End Sub

    ''' <summary>
    ''' Only the length limit applies here. If GetLenB reports more than 255, the text is cut with
    ''' CarefulLeftB and the caret position is restored.
    ''' </summary>
    Private Sub TextMainName_TextChanged(sender As Object, e As EventArgs) Handles txtMainName.TextChanged
        On Error Resume Next
        Dim selStart As Integer
        Dim v As String

        If Me.Visible Then
            v = txtMainName.Text
            If mdlProc.GetLenB(v) > 255 Then
                selStart = txtMainName.SelectionStart
                txtMainName.Text = mdlProc.CarefulLeftB(txtMainName.Text, 255)
                txtMainName.SelectionStart = selStart
            End If

            mbEdited = True
        End If

    End Sub

    ''' <summary>
    ''' The edited name is mirrored into the GridList row named by Tag, so the list updates as the
    ''' user types. While LoadSub fills the box, Tag is still empty, so nothing is written and
    ''' mbEdited stays unchanged.
    ''' </summary>
    Private Sub TextSubName_TextChanged(sender As Object, e As EventArgs) Handles txtSubName.TextChanged
        On Error Resume Next
        Dim lMdlIndex As Integer
        Dim vText As String
        Dim vSelStart As Integer

        If Me.Visible Then
            If mdlProc.ThatsNullNum(txtSubName.Tag) > 0 Then
                lMdlIndex = GridList.FindRow(CStr(mdlProc.ThatsNullNum(txtSubName.Tag)), 0, 0, True, True, False)
                If lMdlIndex > -1 Then
                    vText = txtSubName.Text
                    If mdlProc.GetLenB(vText) > 255 Then
                        vSelStart = txtSubName.SelectionStart
                        txtSubName.Text = mdlProc.CarefulLeftB(txtSubName.Text, 255)
                        txtSubName.SelectionStart = vSelStart
                    End If

                    GridList.Item(lMdlIndex, GridList.Cols.Item("SubName").Index) = txtSubName.Text
                End If
                mbEdited = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' The stored text is cut to 255 by CarefulLeftB after the message. The result is recalculated
    ''' only if the final text differs from msBeforeText, which StartEdit captured.
    ''' </summary>
    Private Sub GridFormula_AfterEdit(sender As Object, e As RowColEventArgs) Handles GridFormula.AfterEdit
        On Error Resume Next
        Dim WK As String
        Dim lRtn As Integer
        Dim lRow As Integer
        Dim lCol As Integer

        With GridFormula
            lRow = e.Row : lCol = e.Col
            WK = .Item(lRow, lCol)
            lRtn = mdlProc.GetLenB(WK)

            .Item(lRow, lCol) = WK

            If lRtn > 255 Then
                MsgBox("入力した文字が長すぎます。1つの式は半角255文字までで作成してください。", MsgBoxStyle.OkOnly, "確認メッセージ")
                GridFormula.Item(e.Row, e.Col) = mdlProc.CarefulLeftB(GridFormula.Item(e.Row, e.Col), 255)
            End If

            If Not (msBeforeText = GridFormula.Item(e.Row, e.Col)) Then
                CalcFormula()
                mbEdited = True
            End If

            .ImeMode = System.Windows.Forms.ImeMode.Off

        End With
        If Err.Number <> 0 Then Err.Clear()
    End Sub

    Private Sub GridFormula_KeyDown(sender As Object, e As KeyEventArgs) Handles GridFormula.KeyDown
        On Error Resume Next
        Call HandleGridClipBoard(CType(sender, C1FlexGrid), e, False)
        If Err.Number <> 0 Then Err.Clear()
    End Sub


    Private Sub GridFormula_StartEdit(sender As Object, e As RowColEventArgs) Handles GridFormula.StartEdit
        On Error Resume Next
        With GridFormula
            msBeforeText = .Item(e.Row, e.Col)
        End With
    End Sub

    ''' <summary>
    ''' GridInput_StartEdit fills msBeforeText for this comparison, so a cell left unchanged does
    ''' not trigger recalculation or mark the form edited.
    ''' </summary>
    Private Sub GridInput_AfterEdit(sender As Object, e As RowColEventArgs) Handles GridInput.AfterEdit
        On Error Resume Next
        With GridInput
            If Not (msBeforeText = .Item(e.Row, e.Col)) Then
                CalcFormula()
                mbEdited = True
            End If
            Call HandleImeGridInput()
        End With
    End Sub

    Private Sub GridInput_KeyDown(sender As Object, e As KeyEventArgs) Handles GridInput.KeyDown
        On Error Resume Next
        Call HandleGridClipBoard(CType(sender, C1FlexGrid), e, False)
        If Err.Number <> 0 Then Err.Clear()
    End Sub

    Private Sub GridInput_StartEdit(sender As Object, e As RowColEventArgs) Handles GridInput.StartEdit
        On Error Resume Next

        With GridInput
            msBeforeText = .Item(e.Row, e.Col)
        End With
    End Sub

    ''' <summary>
    ''' Name and description columns (1 and 3) are cut to 255 and the edit is cancelled, so the
    ''' truncated text stays in the editor for review. The initial-value column (2) accepts only
    ''' empty or numeric text.
    ''' </summary>
    Private Sub GridInput_ValidateEdit(sender As Object, e As ValidateEditEventArgs) Handles GridInput.ValidateEdit
        On Error Resume Next
        Dim v As String
        Dim lRtn As Integer

        With GridInput
            Select Case e.Col
                Case 1, 3
                    v = .Editor.Text
                    lRtn = mdlProc.GetLenB(v)
                    .Editor.Text = v
                    If lRtn > 255 Then
                        MsgBox("入力した文字が長すぎます。", MsgBoxStyle.OkOnly, "確認メッセージ")
                        .Editor.Text = mdlProc.CarefulLeftB(.Editor.Text, 255)
                        e.Cancel = True
                    End If

                Case 2
                    If GridInput.Editor.Text = "" Then
                    ElseIf Not IsNumeric(GridInput.Editor.Text) Then
                        MsgBox("数値を入力してください。", MsgBoxStyle.OkOnly, "確認メッセージ")
                        e.Cancel = True
                    End If
            End Select
        End With
    End Sub

    ''' <summary>
    ''' The previous criterion is saved before the new one is loaded, so moving between rows keeps
    ''' edits. A header-row selection clears and disables the editors.
    ''' </summary>
    Private Sub GridList_RowColChange(sender As Object, e As EventArgs) Handles GridList.RowColChange
        On Error Resume Next
        With GridList
            If .Row >= .Rows.Fixed Then
                SaveSub()
                LoadSub(.Row)
                mclsObjectEnebled.SetEnabledChild(Me, fraSub, True)
            Else
                ClearSub()
                mclsObjectEnebled.SetEnabledChild(Me, fraSub, False)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Packs the editors into the GridList row whose Mdl equals Tag. Formula and each Input column
    ''' get one tab-terminated entry per grid row, which is ten formula entries or three input
    ''' entries. Compare gets three parts without a trailing tab: index text, formula item and
    ''' answer item.
    ''' </summary>
    Private Sub SaveSub()
        On Error Resume Next
        Dim lRow As Integer
        Dim i As Integer

        With GridList
            If mdlProc.ThatsNullNum(txtSubName.Tag) > 0 Then
                lRow = .FindRow(CStr(mdlProc.ThatsNullNum(txtSubName.Tag)), 0, 0, True, True, False)
                If lRow > -1 Then
                    .Item(lRow, .Cols.Item("SubName").Index) = txtSubName.Text
                    .Item(lRow, .Cols.Item("Formula").Index) = ""
                    For i = GridFormula.Rows.Fixed To GridFormula.Rows.Count - 1
                        .Item(lRow, .Cols.Item("Formula").Index) = .Item(lRow, .Cols.Item("Formula").Index) & GridFormula.Item(i, 0) & vbTab
                    Next
                    .Item(lRow, .Cols.Item("Input1").Index) = ""
                    .Item(lRow, .Cols.Item("Input2").Index) = ""
                    .Item(lRow, .Cols.Item("Input3").Index) = ""

                    For i = GridInput.Rows.Fixed To GridInput.Rows.Count - 1
                        .Item(lRow, .Cols.Item("Input1").Index) = .Item(lRow, .Cols.Item("Input1").Index) & GridInput.Item(i, 1) & vbTab
                        .Item(lRow, .Cols.Item("Input2").Index) = .Item(lRow, .Cols.Item("Input2").Index) & GridInput.Item(i, 2) & vbTab
                        .Item(lRow, .Cols.Item("Input3").Index) = .Item(lRow, .Cols.Item("Input3").Index) & GridInput.Item(i, 3) & vbTab
                    Next

                    .Item(lRow, .Cols.Item("Compare").Index) = ComboCompareIndex.Text & vbTab & ComboCompareFormula.Items(ComboCompareFormula.SelectedIndex).ToString & vbTab & ComboCompareAnswer.Items(ComboCompareAnswer.SelectedIndex).ToString

                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' ClearSub runs first, which also saves the outgoing criterion. Tag is set last so that the
    ''' text and combo changes made here are not mirrored back or counted as edits.
    ''' </summary>
    Private Sub LoadSub(lRow As Integer)
        On Error Resume Next
        Dim v() As String
        Dim i As Integer
        Dim lCol As Integer
        Dim bBefore As Boolean

        bBefore = mbEdited
        ClearSub()
        With GridList
            txtSubName.Text = .Item(lRow, .Cols.Item("SubName").Index)

            v = Split(.Item(lRow, .Cols.Item("Formula").Index), vbTab)
            ' ReDim Preserve pads short data with empty strings and drops extra parts, such as the
            ' trailing empty part left by the final tab, so the index loop below cannot go out of
            ' range.
            ReDim Preserve v(GridFormula.Rows.Count - GridFormula.Rows.Fixed)
            For i = 0 To GridFormula.Rows.Count - GridFormula.Rows.Fixed - 1
                GridFormula.Item(GridFormula.Rows.Fixed + i, 0) = v(i)
            Next

            For lCol = 1 To 3
                v = Split(.Item(lRow, .Cols.Item("Input" & lCol).Index), vbTab)
                ReDim Preserve v(GridInput.Rows.Count - GridInput.Rows.Fixed)
                For i = 0 To GridInput.Rows.Count - GridInput.Rows.Fixed - 1
                    GridInput.Item(GridInput.Rows.Fixed + i, lCol) = v(i)
                Next
            Next

            v = Split(.Item(lRow, .Cols.Item("Compare").Index), vbTab)
            ReDim Preserve v(2)
            For i = 0 To ComboCompareIndex.Items.Count - 1
                If ComboCompareIndex.Items(i).ToString = v(0) Then ComboCompareIndex.SelectedIndex = i
            Next
            ' The For loop leaves i equal to Items.Count, so this block is entered after every
            ' load. It changes the selection only when one of the three alternate spellings
            ' matches an item.
            If i > ComboCompareIndex.Items.Count - 1 Then
                '変換が必要。
                For i = 0 To ComboCompareIndex.Items.Count - 1
                    If v(0) = "消費税相当額" AndAlso ComboCompareIndex.Items(i).ToString = "消費税等相当額" Then
                        ComboCompareIndex.SelectedIndex = i
                        Exit For
                    ElseIf ComboCompareIndex.Items(i).ToString = v(0) & "（税抜）" Then
                        ComboCompareIndex.SelectedIndex = i
                        Exit For
                    ElseIf ComboCompareIndex.Items(i).ToString = v(0) & "（税込）" Then
                        ComboCompareIndex.SelectedIndex = i
                        Exit For
                    End If
                Next
            End If

            For i = 0 To ComboCompareFormula.Items.Count - 1
                If ComboCompareFormula.Items(i).ToString = v(1) Then ComboCompareFormula.SelectedIndex = i
            Next

            For i = 0 To ComboCompareAnswer.Items.Count - 1
                If ComboCompareAnswer.Items(i).ToString = v(2) Then ComboCompareAnswer.SelectedIndex = i
            Next

            txtSubName.Tag = .Item(lRow, .Cols.Item("Mdl").Index)
        End With
        mbEdited = bBefore
    End Sub

    ''' <summary>
    ''' Rebuilds the whole group. It deletes every row of this Big except the main name row, updates
    ''' or inserts that row, and then re-inserts each criterion with Mdl renumbered 1, 2, 3 in
    ''' current grid order, followed by the two flag rows.
    ''' </summary>
    Private Sub SaveDB()
        On Error Resume Next
        Dim lRow As Integer
        Dim lRowSub As Integer
        Dim vBuf() As String
        Dim i As Integer
        Dim lSml As Integer
        Dim lCol As Integer

        Call SaveSub()
        Err.Clear()
        MdlDatabase.gclsDbExp.ClearErr()
        ' The Mdl=0, Sml=0 row survives the delete, so the lookup below decides between UPDATE and
        ' INSERT.
        MdlDatabase.gclsDbExp.Execute("DELETE FROM MinPrice WHERE Big=" & mlBigIndex & " AND NOT(Mdl=0 AND Sml=0);")

        'メイン
        Using rs As DataTable = MdlDatabase.gclsDbExp.DataTable("SELECT * FROM MinPrice WHERE Big=" & mlBigIndex & " AND Mdl=0 AND Sml=0;")

            If rs IsNot Nothing AndAlso rs.Rows.Count > 0 Then
                MdlDatabase.gclsDbExp.Execute("UPDATE MinPrice SET Text1='" & Replace(txtMainName.Text, "'", "''") & "' WHERE Big=" & mlBigIndex & " AND Mdl=0 AND Sml=0;")
            Else
                MdlDatabase.gclsDbExp.Execute("INSERT INTO MinPrice (Big,Mdl,Sml,Text1) VALUES (" & mlBigIndex & ",0,0,'" & Replace(txtMainName.Text, "'", "''") & "')")
            End If
        End Using


        'Gridのループ
        With GridList
            lRowSub = 1
            For lRow = .Rows.Fixed To .Rows.Count - 1
                'SubName
                'Formula
                'Input1～3
                'Compare
                MdlDatabase.gclsDbExp.Execute("INSERT INTO MinPrice (Big,Mdl,Sml,Text1) VALUES (" & mlBigIndex & "," & lRowSub & ",0,'" & Replace(CStr(.Item(lRow, .Cols.Item("SubName").Index)), "'", "''") & "')")

                ' The packed text ends with a tab, so Split yields one extra empty part. Ten
                ' formula lines therefore become Sml 100 to 110.
                vBuf = Split(.Item(lRow, .Cols.Item("Formula").Index), vbTab)
                lSml = 100
                For i = 0 To UBound(vBuf)
                    MdlDatabase.gclsDbExp.Execute("INSERT INTO MinPrice (Big,Mdl,Sml,Text1) VALUES (" & mlBigIndex & "," & lRowSub & "," & lSml & ",'" & Replace(vBuf(i), "'", "''") & "')")
                    lSml += 1
                Next

                For lCol = 1 To 3
                    vBuf = Split(.Item(lRow, .Cols.Item("Input" & lCol).Index), vbTab)
                    ' Inputs are numbered 200 + column + 10 × row. For Input1, three values plus
                    ' the trailing empty part give Sml 201, 211, 221 and 231, which InitGrid
                    ' routes back by Sml Mod 10.
                    lSml = 200 + lCol
                    For i = 0 To UBound(vBuf)
                        MdlDatabase.gclsDbExp.Execute("INSERT INTO MinPrice (Big,Mdl,Sml,Text1) VALUES (" & mlBigIndex & "," & lRowSub & "," & lSml & ",'" & Replace(vBuf(i), "'", "''") & "')")
                        lSml += 10
                    Next
                Next


                ' Compare has no trailing tab, so its three parts are stored as Sml 300, 301 and
                ' 302.
                vBuf = Split(.Item(lRow, .Cols.Item("Compare").Index), vbTab)
                lSml = 300
                For i = 0 To UBound(vBuf)
                    MdlDatabase.gclsDbExp.Execute("INSERT INTO MinPrice (Big,Mdl,Sml,Text1) VALUES (" & mlBigIndex & "," & lRowSub & "," & lSml & ",'" & Replace(vBuf(i), "'", "''") & "')")
                    lSml += 1
                Next

                lRowSub += 1
            Next
        End With

        ' Both flags are stored as "1" or "0" text, which InitGrid reads back as nonzero for True.
        MdlDatabase.gclsDbExp.Execute("INSERT INTO MinPrice (Big,Mdl,Sml,Text1) VALUES (" & mlBigIndex & ",-1,1,'" & If(mbHoseiIppanBelowTumiage, "1", "0") & "')") '補正設定
        MdlDatabase.gclsDbExp.Execute("INSERT INTO MinPrice (Big,Mdl,Sml,Text1) VALUES (" & mlBigIndex & ",-1,2,'" & If(mbHoseiKikiSeparate, "1", "0") & "')") '補正設定

        ' Execute keeps a failed statement's error for GetLastErrNumber and leaves Err clear.
        mbSaveFailed = (Err.Number <> 0 OrElse MdlDatabase.gclsDbExp.GetLastErrNumber <> 0)
        If Err.Number <> 0 Then Err.Clear()
    End Sub

    ''' <summary>
    ''' Pushes every editor value into mclsMinPrice and then runs Calc. Each input row is sent as
    ''' name, value and description joined by tabs, and each formula line is sent with its
    ''' zero-based index.
    ''' </summary>
    Private Sub CalcFormula()
        On Error Resume Next
        Dim lRow As Integer
        Dim v As String
        Dim vBuf() As String
        Dim i As Integer

        mclsMinPrice.SetData("MainName", 0, txtMainName.Text, 0)
        mclsMinPrice.SetData("SubName", 0, txtSubName.Text, 0)
        With GridFormula
            '計算式を代入するぞう
            For lRow = .Rows.Fixed To .Rows.Count - 1
                mclsMinPrice.SetData("Formula", 0, .Item(lRow, 0), lRow - .Rows.Fixed)
            Next
        End With
        With GridInput
            mclsMinPrice.SetData("InputValue1", 0, .Item(.Rows.Fixed + 0, 1) & vbTab & .Item(.Rows.Fixed + 0, 2) & vbTab & .Item(.Rows.Fixed + 0, 3), 0)
            mclsMinPrice.SetData("InputValue2", 0, .Item(.Rows.Fixed + 1, 1) & vbTab & .Item(.Rows.Fixed + 1, 2) & vbTab & .Item(.Rows.Fixed + 1, 3), 0)
            mclsMinPrice.SetData("InputValue3", 0, .Item(.Rows.Fixed + 2, 1) & vbTab & .Item(.Rows.Fixed + 2, 2) & vbTab & .Item(.Rows.Fixed + 2, 3), 0)
        End With
        With ComboCompareIndex
            mclsMinPrice.SetData("CompareIndex", 0, .Items(.SelectedIndex).ToString, 0)
        End With
        With ComboCompareFormula
            mclsMinPrice.SetData("CompareFormula", 0, .Items(.SelectedIndex).ToString, 0)
        End With
        With ComboCompareAnswer
            mclsMinPrice.SetData("CompareAnswer", 0, .Items(.SelectedIndex).ToString, 0)
        End With


        v = mclsMinPrice.Calc()

        ' All formula rows are first reset to the grid's normal color, so marks from an earlier
        ' run do not persist.
        mdlGridConvert.SetGridForeColor(GridFormula, GridFormula.Rows.Fixed, 0, GridFormula.Rows.Count - 1, 0, GridFormula.ForeColor)
        If Len(v) > 0 Then
            ' The first comma-separated part is skipped. Any later part that starts with 式 carries
            ' a formula row number to mark in red; for example, the result "x,式3" colors row 3. A
            ' part whose number cannot be read gives -1 and is ignored.
            vBuf = Split(v, ",")
            For i = 1 To UBound(vBuf)
                Select Case Microsoft.VisualBasic.Left(vBuf(i), 1)
                    Case "式"
                        lRow = mdlProc.ThatsNullNum(Mid(vBuf(i), 2), -1)
                        If lRow > -1 Then mdlGridConvert.SetGridForeColor(GridFormula, lRow, 0, Color.Red)
                End Select
            Next
        End If
    End Sub

    Private Sub GridFormula_Enter(sender As Object, e As EventArgs) Handles GridFormula.Enter
        On Error Resume Next
        GridFormula.ImeMode = System.Windows.Forms.ImeMode.Off
        If Err.Number <> 0 Then Err.Clear()
    End Sub

    Private Sub GridFormula_MouseDown(sender As Object, e As MouseEventArgs) Handles GridFormula.MouseDown
        On Error Resume Next
        GridFormula.ImeMode = System.Windows.Forms.ImeMode.Off
        If Err.Number <> 0 Then Err.Clear()
    End Sub

    Private Sub GridFormula_RowColChange(sender As Object, e As EventArgs) Handles GridFormula.RowColChange
        On Error Resume Next
        GridFormula.ImeMode = System.Windows.Forms.ImeMode.Off
        If Err.Number <> 0 Then Err.Clear()
    End Sub

    Private Sub GridInput_Click(sender As Object, e As EventArgs) Handles GridInput.Click
        On Error Resume Next
        GridFormula.ImeMode = System.Windows.Forms.ImeMode.Off
        If Err.Number <> 0 Then Err.Clear()
    End Sub

    ''' <summary>
    ''' The name and description columns (1 and 3) switch the IME to Hiragana. The numeric value
    ''' column, and the whole grid when editing is off, turn it off.
    ''' </summary>
    Private Sub HandleImeGridInput()
        On Error Resume Next
        With GridInput
            If .AllowEditing = False Then
                .ImeMode = System.Windows.Forms.ImeMode.Off
            Else
                Select Case .Col
                    Case 1, 3
                        .ImeMode = System.Windows.Forms.ImeMode.Hiragana
                    Case Else
                        .ImeMode = System.Windows.Forms.ImeMode.Off
                End Select
            End If
        End With
        If Err.Number <> 0 Then Err.Clear()
    End Sub

    Private Sub GridInput_Enter(sender As Object, e As EventArgs) Handles GridInput.Enter
        On Error Resume Next
        Call HandleImeGridInput()
        If Err.Number <> 0 Then Err.Clear()
    End Sub

    Private Sub GridInput_MouseDown(sender As Object, e As MouseEventArgs) Handles GridInput.MouseDown
        On Error Resume Next
        Call HandleImeGridInput()
        If Err.Number <> 0 Then Err.Clear()
    End Sub

    Private Sub GridInput_RowColChange(sender As Object, e As EventArgs) Handles GridInput.RowColChange
        On Error Resume Next
        Call HandleImeGridInput()
        If Err.Number <> 0 Then Err.Clear()
    End Sub

    ''' <summary>
    ''' The two flags are passed to the settings dialog as bits, 1 and 2. Both set gives 3, and on
    ''' OK the returned Result is split back the same way. Cancel leaves both flags unchanged.
    ''' </summary>
    Private Sub ButtonSetting_Click(sender As Object, e As EventArgs) Handles ButtonSetting.Click
        On Error Resume Next
        Using frm As New DialogExpSettingCalcMinPrice
            frm.OtherDataInt = mdlProc.ThatsNullInt(If(mbHoseiIppanBelowTumiage, 1, 0)) + mdlProc.ThatsNullInt(If(mbHoseiKikiSeparate, 2, 0))
            frm.ShowDialog()
            If frm.DialogResult = System.Windows.Forms.DialogResult.OK Then
                mbHoseiIppanBelowTumiage = (frm.Result And 1) = 1
                mbHoseiKikiSeparate = (frm.Result And 2) = 2
            End If

        End Using
        If Err.Number <> 0 Then Err.Clear()
    End Sub

End Class
