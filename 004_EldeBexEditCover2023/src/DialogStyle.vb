' Shows a modal dialog where the user picks a cover or single-sheet print layout and an
' orientation from a FlexGrid, and can rename layouts inline, with names stored in the 印刷 table of
' the built-in or user database. On load the grid is filled with the built-in rows, then with user
' rows when gbExistCoverUserFile is set, and the row matching the preset Ptn1/Ptn3 is selected.
' Callers set Ptn1, Ptn2 and Normal, then call ShowForm and read the decoded choice through the
' properties. Each data row carries a PtnID of Ptn1*10+Ptn3, with Ptn1 raised by 100 for user
' rows, and each heading row has Ptn1 = -1. Nearly every member runs under On Error Resume Next,
' so a failing statement is skipped and the method carries on.
Imports C1.Win.C1FlexGrid
Imports LpHandleDao

Friend Class DialogStyle
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Result code that ShowForm returns: 0 after OK, -1 after Cancel and -2 after End.
    ''' </summary>
    Private mlButtonIndex As Integer
    Private mnStyle As Integer              '選択したスタイルの行
    Private mnPtn1 As Integer               '選択したスタイルのパターン番号１
    Private mnPtn2 As Integer               '選択したスタイルのパターン番号２

    Private mnPtn3 As Integer               '選択したスタイルのパターン番号３
    Private mbCancel As Boolean             'スタイル－キャンセル/そのままかを示すフラグ
    Private msStyleShortName As String
    Private msStyleTitle As String
    Private mbCopyMode As Boolean
    Private mbNormal As Boolean
    ''' <summary>
    ''' Stays 0 until ShowUserCoverList first sizes the rows and resizes the form; after that, fills
    ''' reuse this height and leave the layout alone.
    ''' </summary>
    Private mnStandardRowHeight As Integer
    ''' <summary>
    ''' True only while OnShown opens and commits an edit, so grid_AfterEdit skips its database
    ''' write-back during that step.
    ''' </summary>
    Private mbShown As Boolean

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
        MyBase.New()
        InitializeComponent()
        Form_Initialize_Renamed()
    End Sub

    ''' <summary>
    ''' Opens an edit on the current cell and commits it right away, with mbShown raised so that no
    ''' names get saved to the database.
    ''' </summary>
    Protected Overrides Sub OnShown(ByVal e As EventArgs)
        MyBase.OnShown(e)
        On Error Resume Next
        mbShown = True
        grid.StartEditing()
        grid.FinishEditing(True)
        mbShown = False
        If Err.Number Then
            Err.Clear()
        End If
    End Sub
    Friend WriteOnly Property CopyMode() As Boolean
        Set(ByVal Value As Boolean)
            On Error Resume Next
            mbCopyMode = Value
            If Err.Number Then
                Err.Clear()
            End If
        End Set
    End Property
    Friend Property Ptn1() As Integer
        Get
            On Error Resume Next
            Ptn1 = mnPtn1
            If Err.Number Then
                Err.Clear()
            End If
        End Get
        Set(ByVal Value As Integer)
            On Error Resume Next
            mnPtn1 = Value
            If Err.Number Then
                Err.Clear()
            End If
        End Set
    End Property
    Friend Property Ptn2() As Integer
        Get
            On Error Resume Next
            Ptn2 = mnPtn2
            If Err.Number Then
                Err.Clear()
            End If
        End Get
        Set(ByVal Value As Integer)
            On Error Resume Next
            mnPtn2 = Value
            If Err.Number Then
                Err.Clear()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Set only by cmdOK_Click from the chosen row: 1 for cover layouts and 3 for single-sheet
    ''' layouts.
    ''' </summary>
    Friend ReadOnly Property Ptn3() As Integer
        Get
            On Error Resume Next
            Ptn3 = mnPtn3
            If Err.Number Then
                Err.Clear()
            End If
        End Get
    End Property
    ''' <summary>
    ''' For example, a short name of "表紙 ｽﾀｲﾙ2 縦" and a title of "A" give "表紙 ｽﾀｲﾙ2 縦 [A]".
    ''' </summary>
    Friend ReadOnly Property StyleLongName() As String
        Get
            On Error Resume Next
            StyleLongName = msStyleShortName & " [" & msStyleTitle & "]"
            If Err.Number Then
                Err.Clear()
            End If
        End Get
    End Property
    Friend ReadOnly Property StyleShortName() As String
        Get
            On Error Resume Next
            StyleShortName = msStyleShortName
            If Err.Number Then
                Err.Clear()
            End If
        End Get
    End Property
    Friend ReadOnly Property StyleTitle() As String
        Get
            On Error Resume Next
            StyleTitle = msStyleTitle
            If Err.Number Then
                Err.Clear()
            End If
        End Get
    End Property
    ''' <summary>
    ''' True for both -1 (Cancel) and -2 (End), so End counts as a cancel here even though it closes
    ''' with DialogResult.OK.
    ''' </summary>
    Friend ReadOnly Property Cancel() As Boolean
        Get
            On Error Resume Next
            Cancel = (mlButtonIndex <> 0)
            If Err.Number Then
                Err.Clear()
            End If
        End Get
    End Property
    Friend Property Normal() As Boolean
        Get
            On Error Resume Next
            Normal = mbNormal
            If Err.Number Then
                Err.Clear()
            End If
        End Get
        Set(ByVal vbNewValue As Boolean)
            On Error Resume Next
            mbNormal = vbNewValue
            If Err.Number Then
                Err.Clear()
            End If
        End Set
    End Property
    ''' <summary>
    ''' True only for a user row whose Ptn1 is 2 once the 100 offset is removed, which is the grid
    ''' row with Ptn1 102.
    ''' </summary>
    Friend ReadOnly Property Nidan() As Boolean
        Get
            On Error Resume Next
            Nidan = ((Not mbNormal) And (mnPtn1 = 2))
            If Err.Number Then
                Err.Clear()
            End If
        End Get
    End Property
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        On Error Resume Next
        mlButtonIndex = -1
        DialogResult = System.Windows.Forms.DialogResult.Cancel
        If Err.Number Then
            Err.Clear()
        End If
    End Sub
    Private Sub cmdEnd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdEnd.Click
        On Error Resume Next
        mlButtonIndex = -2
        DialogResult = System.Windows.Forms.DialogResult.OK
        If Err.Number Then
            Err.Clear()
        End If
    End Sub
    ''' <summary>
    ''' Rejects the click when no row is selected or the row is a heading (Ptn1 -1). Otherwise it
    ''' decodes the row into the pattern fields and closes the dialog.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        On Error Resume Next
        With grid
            If .Row < .Rows.Fixed Then
                MsgBox("編集する書式を選択してください", MsgBoxStyle.OkOnly, "確認メッセージ")
            ElseIf ThatsNullInt(.Item(.Row, "Ptn1")) < 0 Then
                MsgBox("編集する書式を選択してください", MsgBoxStyle.OkOnly, "確認メッセージ")
            Else
                mbCancel = False
                mnStyle = .Row
                ' A Ptn1 of 100 or more marks a user row. For example, 102 becomes mnPtn1 2 with
                ' mbNormal False, while 3 stays 3 with mbNormal True.
                If ThatsNullInt(.Item(.Row, "Ptn1")) < 100 Then
                    mnPtn1 = ThatsNullInt(.Item(.Row, "Ptn1"))
                    mbNormal = True
                Else
                    mnPtn1 = ThatsNullInt(.Item(.Row, "Ptn1")) - 100
                    mbNormal = False
                End If
                ' The orientation comes from the option buttons: 1 for 縦 and 2 for 横. The same
                ' value is cast to genumPrintOrientation below.
                If optMukiTate.Checked Then
                    mnPtn2 = 1
                Else
                    mnPtn2 = 2
                End If
                mnPtn3 = ThatsNullInt(.Item(.Row, "Ptn3"))
                ' Built-in rows get a generated name. For example, Ptn1 3 with Ptn3 3 in portrait
                ' gives "単票 ｽﾀｲﾙ3 縦". User rows start from their grid name instead.
                If mbNormal Then
                    If mnPtn3 = 1 Then
                        msStyleShortName = "表紙"
                    Else
                        msStyleShortName = "単票"
                    End If
                    msStyleShortName &= " ｽﾀｲﾙ" & mnPtn1 & " "
                Else
                    msStyleShortName = ThatsNull(.Item(.Row, "Name"))
                End If
                If mnPtn2 = 1 Then
                    msStyleShortName &= "縦"
                Else
                    msStyleShortName &= "横"
                End If
                msStyleTitle = ThatsNull(.Item(.Row, "Name"))
                ' Resets the shared print settings to A4 on a single page with the chosen
                ' orientation, and returns the tool to the pointer before the dialog closes.
                gtPrintStyle.sStyleName = ""
                gtPrintStyle.ePrintOrientation = CType(mnPtn2, genumPrintOrientation)
                gtPrintStyle.ePrintSize = genumPrintSize.eA4
                gtPrintStyle.ePrintPageType = genumPrintPage.e1Page
                frmTool.ButtonIndex = genumToolButton.ePointer
                mlButtonIndex = 0
                DialogResult = System.Windows.Forms.DialogResult.OK
            End If
        End With
        If Err.Number Then
            Err.Clear()
        End If
    End Sub
    ''' <summary>
    ''' Starting state: no style chosen (-1) and landscape (2), so Load falls back to the first
    ''' cover row.
    ''' </summary>
    Private Sub Form_Initialize_Renamed()
        On Error Resume Next
        mnStyle = -1
        mnPtn1 = -1
        mnPtn2 = 2
        If Err.Number Then
            Err.Clear()
        End If
    End Sub
    ''' <summary>
    ''' Sets up help, fills the grid, then selects the row for the preset pattern and sets the
    ''' orientation buttons from mnPtn2.
    ''' </summary>
    Private Sub frmStyle_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        On Error Resume Next
        Text = "編集する書式を選択してください"
        hlp.HelpNamespace = gsAppPath & "Help\EditCover.chm"
        hlp.SetHelpNavigator(Me, HelpNavigator.TopicId)
        hlp.SetHelpKeyword(Me, ThatsNullNum(genumHelpId.eStyle).ToString)
        ShowNormalCoverList()
        If gbExistCoverUserFile Then
            ShowUserCoverList()
        End If
        With grid
            Dim lRow As Integer = -1
            ' Rebuilds the PtnID of the preset choice. Built-in Ptn1 2 with Ptn3 3 gives "23". A
            ' user choice adds 1000, so Ptn1 2 with Ptn3 1 gives "1021", which matches the user
            ' row's (102)*10+1. On a fresh instance mnPtn3 is 0, so no row matches.
            If mnPtn1 <> -1 Then
                If mbNormal Then
                    lRow = .FindRow((mnPtn1 * 10 + mnPtn3).ToString, 0, .Cols("PtnID").Index, True, True, False)
                Else
                    lRow = .FindRow((1000 + mnPtn1 * 10 + mnPtn3).ToString, 0, .Cols("PtnID").Index, True, True, False)
                End If
                If lRow >= 0 Then
                    .Select(lRow, .Cols("Name").Index)
                    .ShowCell(lRow, .Cols("Name").Index)
                End If
            End If
            ' With no match, the row with PtnID "11" is selected, which is cover style 1 in row 1.
            If lRow < 0 Then
                .Select(.FindRow((1 * 10 + 1).ToString, 0, .Cols("PtnID").Index, True, True, False), .Cols("Name").Index)
            End If
        End With
        If mnPtn2 = 1 Then
            optMukiTate.Checked = True
        Else
            optMukiYoko.Checked = True
        End If
        If Err.Number Then
            Err.Clear()
        End If
    End Sub
    ''' <summary>
    ''' Builds 12 fixed rows. Row 0 is the 表紙 heading, rows 1-5 are cover styles 1-5 (Ptn3 1, PtnID
    ''' j*10+1), row 6 is the 単票 heading, and rows 7-11 are sheet styles 1-5 (Ptn3 3, PtnID j*10+3).
    ''' </summary>
    Private Sub ShowNormalCoverList()
        On Error Resume Next
        Dim i As Integer
        Dim j As Integer
        With grid
            .BeginUpdate()
            .Rows.Count = 12
            .Rows.Fixed = 0
            .Cols.Count = 5
            .Cols.Fixed = 0
            .Cols(0).Name = "Style"
            .Cols(1).Name = "Name"
            .Cols(2).Name = "Ptn1"
            .Cols(3).Name = "Ptn3"
            .Cols(4).Name = "PtnID"
            SetGridAllColTextAlignFixed(.Cols, TextAlignEnum.CenterCenter)
            SetGridAllColTextAlign(.Cols, TextAlignEnum.LeftCenter)
            .Cols("Style").Width = 80
            ' The Name column fills the client width left after the Style column, less 33 pixels.
            .Cols("Name").Width = .ClientSize.Width - .Cols("Style").Width - 33
            ' The pattern columns are shown only in developer mode. They stay in the grid either
            ' way, because selection and saving read them.
            .Cols("Ptn1").Visible = geUserMode = genumUserMode.eModeDev
            .Cols("Ptn3").Visible = geUserMode = genumUserMode.eModeDev
            .Cols("PtnID").Visible = geUserMode = genumUserMode.eModeDev
            .ScrollBars = ScrollBars.Vertical
            .AllowMerging = AllowMergingEnum.Free
            i = 0
            .Item(i, "Style") = "表紙"
            .Item(i, "Name") = "表紙"
            .Item(i, "Ptn1") = -1
            .Rows(i).AllowMerging = True
            ' Heading rows are tinted and allow merging, so the identical Style and Name text
            ' shows as one cell.
            SetGridBackColor(grid, i, 0, i, .Cols.Count - 1, ColorTranslator.FromOle(RGB(224, 224, 255)))
            For j = 1 To 5
                .Item(j + i, "Style") = " スタイル" & j
                .Item(j + i, "Ptn1") = j
                .Item(j + i, "Ptn3") = 1
                .Item(j + i, "PtnID") = j * 10 + 1
            Next
            i = 6
            .Item(i, "Style") = "単票"
            .Item(i, "Name") = "単票"
            .Item(i, "Ptn1") = -1
            .Rows(i).AllowMerging = True
            SetGridBackColor(grid, i, 0, i, .Cols.Count - 1, ColorTranslator.FromOle(RGB(224, 224, 255)))
            For j = 1 To 5
                .Item(j + i, "Style") = " スタイル" & j
                .Item(j + i, "Ptn1") = j
                .Item(j + i, "Ptn3") = 3
                .Item(j + i, "PtnID") = j * 10 + 3
            Next
            '名称は、印刷テーブルから取得
            Using dtSource As DataTable = gclsDbCover.DataTable(
                "SELECT * FROM 印刷 WHERE Ptn3=0 ORDER BY Ptn1,Flg;")
                ' Each table row with Ptn3=0 is matched to a grid row by Ptn1*10+Flg against
                ' PtnID, so the table's Flg plays the role of the grid's Ptn3. For example, Ptn1 4
                ' with Flg 3 names row "43". A record with no matching PtnID is ignored.
                For j = 0 To dtSource.Rows.Count - 1
                    i = .FindRow((ThatsNullInt(dtSource.Rows(j).Item("Ptn1")) * 10 + ThatsNullInt(dtSource.Rows(j).Item("Flg"))).ToString, 0, .Cols("PtnID").Index, True, True, False)
                    If i >= 0 Then
                        .Item(i, "Name") = ThatsNull(dtSource.Rows(j).Item("Ptn_Nm"))
                    End If
                Next
            End Using
            ' Before a standard height exists, the client height is split evenly over the 12 rows,
            ' and the grid is shrunk to its rows with no scrollbar.
            If mnStandardRowHeight = 0 Then
                SetGridAllRowHeight(.Rows, ThatsNullInt(.ClientSize.Height / .Rows.Count))
                .ScrollBars = ScrollBars.None
                .Height = GetTotalRowHeight(grid)
            End If
            .EndUpdate()
        End With
        If Err.Number Then
            Err.Clear()
        End If
    End Sub
    ''' <summary>
    ''' Appends the user section: a 表紙（控）heading, rows with Ptn1 101 and 102, a ユーザー設定 heading, and
    ''' then one row per user record with Ptn1 11-16.
    ''' </summary>
    Private Sub ShowUserCoverList()
        On Error Resume Next
        Dim i As Integer
        Dim j As Integer
        With grid
            .BeginUpdate()
            i = .Rows.Count
            .Rows.Count += 4
            '表紙（控）
            .Item(i, "Style") = "表紙（控）"
            .Item(i, "Name") = "表紙（控）"
            .Item(i, "Ptn1") = -1
            .Rows(i).AllowMerging = True
            SetGridBackColor(grid, i, 0, i, .Cols.Count - 1, ColorTranslator.FromOle(RGB(224, 224, 255)))
            i += 1
            .Item(i, "Style") = ""
            .Item(i, "Ptn1") = 101
            .Item(i, "Ptn3") = 1
            .Item(i, "PtnID") = 1011
            ' These two names are read one at a time from the user database by Ptn1 1 and 2.
            .Item(i, "Name") = gclsDbCoverUser.ExecuteScalarString("SELECT Ptn_Nm FROM 印刷 WHERE Ptn1=1 AND Ptn3=0")
            i += 1
            .Item(i, "Style") = ""
            .Item(i, "Ptn1") = 102
            .Item(i, "Ptn3") = 1
            .Item(i, "PtnID") = 1021
            .Item(i, "Name") = gclsDbCoverUser.ExecuteScalarString("SELECT Ptn_Nm FROM 印刷 WHERE Ptn1=2 AND Ptn3=0")
            'ユーザー設定
            i += 1
            .Item(i, "Style") = "ユーザー設定"
            .Item(i, "Name") = "ユーザー設定"
            .Item(i, "Ptn1") = -1
            .Rows(i).AllowMerging = True
            SetGridBackColor(grid, i, 0, i, .Cols.Count - 1, ColorTranslator.FromOle(RGB(224, 224, 255)))
            '名称は、印刷テーブルから取得
            Using dtSource As DataTable = gclsDbCoverUser.DataTable(
                "SELECT * FROM 印刷 WHERE Ptn1>=11 AND Ptn1<=16 AND Ptn3=0 ORDER BY Ptn1;")
                For j = 0 To dtSource.Rows.Count - 1
                    ' User records get 100 added to Ptn1 and Ptn3 fixed at 1. For example, record
                    ' Ptn1 12 becomes Ptn1 112 with PtnID 1121.
                    Dim lPtn1 As Integer = ThatsNullInt(dtSource.Rows(j).Item("Ptn1")) + 100
                    .Rows.Count += 1
                    i = .Rows.Count - 1
                    .Item(i, "Style") = ""
                    .Item(i, "Ptn1") = lPtn1
                    .Item(i, "Ptn3") = 1
                    .Item(i, "PtnID") = lPtn1 * 10 + 1
                    .Item(i, "Name") = ThatsNull(dtSource.Rows(j).Item("Ptn_Nm"))
                Next
            End Using
            ' On the first fill, the grid grows to the new row count and the rows are resized.
            ' cmdEnd then moves down by exactly the amount the grid grew, and the form grows to
            ' fit. The row height is saved so later fills only reapply it.
            If mnStandardRowHeight = 0 Then
                Dim lHeight = .Height
                .Height = .Rows.Count * .Rows(0).Height
                SetGridAllRowHeight(.Rows, ThatsNullInt(.ClientSize.Height / .Rows.Count))
                .Height = GetTotalRowHeight(grid)
                lHeight = .Height - lHeight
                cmdEnd.Top += lHeight
                ' Height - ClientSize.Height is the caption and border size, so the form ends a
                ' grid.Top margin below cmdEnd.
                Height = cmdEnd.Top + cmdEnd.Height + grid.Top + (Height - ClientSize.Height)
                mnStandardRowHeight = .Rows(0).Height
            Else
                SetGridAllRowHeight(.Rows, mnStandardRowHeight)
            End If
            .EndUpdate()
        End With
        If Err.Number Then
            Err.Clear()
        End If
    End Sub
    ''' <summary>
    ''' After any name edit, writes the name of every row with a PtnID back to its database. Heading
    ''' rows have no PtnID and are skipped. Single quotes are doubled for the SQL text.
    ''' </summary>
    Private Sub grid_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles grid.AfterEdit
        On Error Resume Next
        If mbShown Then
            Exit Sub
        End If
        With grid
            For i As Integer = .Rows.Fixed To .Rows.Count - 1
                Dim lPtnNo As String = ThatsNull(.Item(i, "PtnID"))
                If lPtnNo.Length > 0 Then
                    ' Splits PtnID into Ptn1 and Flg. For example, "1021" gives Int(102.1)=102 and
                    ' 1021-1020=1. Since that is at least 100, it goes to the user database with
                    ' Ptn1 2 and Flg 1, while "23" goes to the built-in database with Ptn1 2 and
                    ' Flg 3.
                    Dim lPtn1 As Integer = Int(ThatsNullInt(lPtnNo) * 0.1)
                    Dim lPtn2 As Integer = ThatsNullInt(lPtnNo) - lPtn1 * 10
                    If lPtn1 < 100 Then
                        gclsDbCover.Execute("UPDATE 印刷 SET Ptn_Nm='" & Replace(ThatsNull(.Item(i, "Name")), "'", "''") & "' WHERE Ptn1=" & lPtn1.ToString & " AND Ptn3=0 AND Flg=" & lPtn2.ToString & ";")
                    Else
                        lPtn1 -= 100
                        gclsDbCoverUser.Execute("UPDATE 印刷 SET Ptn_Nm='" & Replace(ThatsNull(.Item(i, "Name")), "'", "''") & "' WHERE Ptn1=" & lPtn1.ToString & " AND Ptn3=0 AND Flg=" & lPtn2.ToString & ";")
                    End If
                End If
            Next
        End With
        grid.ImeMode = ImeMode.Hiragana
        If Err.Number Then
            Err.Clear()
        End If
    End Sub
    ''' <summary>
    ''' Editing and Hiragana input are on only in the Name column, index 1, and never on the 101/102
    ''' rows.
    ''' </summary>
    Private Sub grid_AfterRowColChange(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RangeEventArgs) Handles grid.AfterRowColChange
        On Error Resume Next
        If e.NewRange.c1 = 1 Then
            Select Case ThatsNullInt(grid.Item(e.NewRange.r1, "Ptn1"))
                Case 101, 102
                    grid.AllowEditing = False
                    grid.ImeMode = ImeMode.Off
                Case Else
                    grid.AllowEditing = True
                    grid.ImeMode = ImeMode.Hiragana
            End Select
        Else
            grid.AllowEditing = False
            grid.ImeMode = ImeMode.Off
        End If
        If Err.Number Then
            Err.Clear()
        End If
    End Sub
    ''' <summary>
    ''' Blocks moving onto any heading row (negative Ptn1). Moving from 5 to 6 or from 7 to 6 jumps
    ''' over the 単票 heading to 7 or 5 instead. Other heading rows just block the move.
    ''' </summary>
    Private Sub grid_BeforeRowColChange(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RangeEventArgs) Handles grid.BeforeRowColChange
        On Error Resume Next
        With grid
            If e.NewRange.r1 >= 0 Then
                If ThatsNullNum(.Item(e.NewRange.r1, "Ptn1")) < 0 Then
                    If e.OldRange.r1 = 5 And e.NewRange.r1 = 6 Then
                        .Row = 7
                    ElseIf e.OldRange.r1 = 7 And e.NewRange.r1 = 6 Then
                        .Row = 5
                    End If
                    e.Cancel = True
                End If
            End If
        End With
        If Err.Number Then
            Err.Clear()
        End If
    End Sub
    ''' <summary>
    ''' Selects the double-clicked row below row 0 and runs the same path as the OK button.
    ''' </summary>
    Private Sub grid_DblClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles grid.DoubleClick
        On Error Resume Next
        With grid
            If .MouseRow >= 1 And .MouseRow <= .Rows.Count - 1 Then
                .Row = .MouseRow
                cmdOK_Click(cmdOK, New System.EventArgs())
            End If
        End With
        If Err.Number Then
            Err.Clear()
        End If
    End Sub
    ''' <summary>
    ''' Works only while editing is allowed. Ctrl+C, Ctrl+X and Ctrl+Insert all copy the selection
    ''' text to the clipboard. Ctrl+V and Shift+Insert open the editor when the clipboard holds
    ''' text.
    ''' </summary>
    Private Sub grid_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles grid.KeyDown
        On Error Resume Next
        Dim lCopy As Boolean
        Dim lPaste As Boolean
        With grid
            If .AllowEditing Then
                If (eventArgs.KeyCode = System.Windows.Forms.Keys.C) And eventArgs.Control = True Then
                    lCopy = True
                End If
                If (eventArgs.KeyCode = System.Windows.Forms.Keys.X) And eventArgs.Control = True Then
                    lCopy = True
                End If
                If eventArgs.KeyCode = System.Windows.Forms.Keys.Insert And eventArgs.Control = True Then
                    lCopy = True
                End If
                If (eventArgs.KeyCode = System.Windows.Forms.Keys.V) And eventArgs.Control = True Then
                    lPaste = True
                End If
                If eventArgs.KeyCode = System.Windows.Forms.Keys.Insert And eventArgs.Shift = True Then
                    lPaste = True
                End If
            End If
            If lCopy Then
                My.Computer.Clipboard.Clear()
                My.Computer.Clipboard.SetText(.Clip)
            End If
            If lPaste Then
                If Len(My.Computer.Clipboard.GetText) > 0 Then
                    grid.StartEditing()
                End If
            End If
        End With
        If Err.Number Then
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Only the Name column can be edited.
    ''' </summary>
    Private Sub grid_StartEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles grid.StartEdit
        On Error Resume Next
        If e.Col <> 1 Then
            e.Cancel = True
        End If
        If Err.Number Then
            Err.Clear()
        End If
    End Sub
    ''' <summary>
    ''' Trailing spaces are trimmed. An empty result cancels the edit, so the old name stays. Longer
    ''' text is cut to 25 characters.
    ''' </summary>
    Private Sub grid_ValidateEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.ValidateEditEventArgs) Handles grid.ValidateEdit
        On Error Resume Next
        Dim lText As String
        With grid
            lText = RTrim(.Editor.Text)
            If Len(lText) = 0 Then
                e.Cancel = True
            Else
                .Editor.Text = Strings.Left(lText, 25)
            End If
        End With
        If Err.Number Then
            Err.Clear()
        End If
    End Sub
    ''' <summary>
    ''' Cancel is enabled only when frmTop exists and a style was preset (mnPtn1 &gt; -1), so a
    ''' first-time choice cannot be cancelled. The dialog is shown modally over frmMain, and the
    ''' button code is returned afterwards.
    ''' </summary>
    Friend Function ShowForm() As Integer
        On Error Resume Next
        If frmTop IsNot Nothing Then
            If mnPtn1 > -1 Then
                cmdCancel.Enabled = True
            Else
                cmdCancel.Enabled = False
            End If
        Else
            cmdCancel.Enabled = False
        End If
        Me.ShowDialog(frmMain)
        ShowForm = mlButtonIndex
        If Err.Number Then
            Err.Clear()
        End If
    End Function
    ''' <summary>
    ''' Saves a new title for the current choice using the decoded mnPtn1 and mnPtn3 as Ptn1 and
    ''' Flg, in the database picked by mbNormal. Unlike the other members, errors are not caught
    ''' here. StyleTitle and StyleLongName reflect the new title afterwards.
    ''' </summary>
    Friend Sub SaveTitle(ByVal sTitle As String)
        If mbNormal Then
            gclsDbCover.Execute("UPDATE 印刷 Set Ptn_Nm='" & Replace(sTitle, "'", "''") & "' WHERE Ptn3=0 AND Ptn1=" & mnPtn1 & " AND Flg=" & mnPtn3)
        Else
            gclsDbCoverUser.Execute("UPDATE 印刷 Set Ptn_Nm='" & Replace(sTitle, "'", "''") & "' WHERE Ptn3=0 AND Ptn1=" & mnPtn1 & " AND Flg=" & mnPtn3)
        End If
        msStyleTitle = sTitle
    End Sub

End Class
