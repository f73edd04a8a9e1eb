' Prepares the expense-calculation dialog for one calculation mode and makes its option grids act
' as single-choice lists. LoadForm stores the mode and resets the equipment arrays. It then builds
' the layout through DispInit, sizes the window, reads data, replays two check-box handlers and
' shows the dialog modally unless hidden mode is requested. Each per-mode routine picks the grids
' it needs and also calls DispInitCheckbox, which hides the optional controls and then shows only
' those the Expenses and ExpOption tables list for the mode, setting Tag "1" on most of them.
' SetGridOpt finds a grid row by its Sml value and passes it to ChangeGridOpt, which moves the
' single 1 in the Value column to the current row.
Option Strict Off
Option Explicit On

Imports C1.Win.C1FlexGrid

Partial Friend Class FormExpCalc
    Inherits Form

    ''' <summary>
    ''' Makes the grid's current row the only checked row, with Value 1 on that row and 0 on every
    ''' other data row. It enables ButtonRenewal when the previously checked row differs from the
    ''' current one, and shows the current row's ToolTip text.
    ''' </summary>
    Private Sub ChangeGridOpt(ByRef grid As C1FlexGrid)
        On Error Resume Next

        Dim nRow As Integer

        With grid
            ' Because of On Error Resume Next, a failing step inside the With block still reaches
            ' EndUpdate, so the grid does not stay frozen.
            .BeginUpdate()

            ' Cleared first so that a grid with only fixed rows leaves the tooltip box empty.
            TextToolTip.Text = ""

            If .Rows.Fixed <= .Rows.Count - 1 Then

                ' Finds the first row still marked 1 before the marks are rewritten; if the user
                ' has moved to another row, this counts as a change. Example: row 3 holds 1 and
                ' .Row is 5, so ButtonRenewal is enabled.
                For nRow = .Rows.Fixed To .Rows.Count - 1
                    If (ThatsNullInt(.Item(nRow, "Value")) = 1) Then
                        If .Row <> nRow Then
                            ButtonRenewal.Enabled = True
                        End If
                        Exit For
                    End If
                Next

                ' Rewrites every data row so that exactly one row, the current one, holds 1.
                For nRow = .Rows.Fixed To .Rows.Count - 1
                    Select Case nRow
                        Case .Row
                            .Item(nRow, "Value") = 1
                        Case Else
                            .Item(nRow, "Value") = 0
                    End Select
                Next

                TextToolTip.Text = ThatsNull(.Item(.Row, "ToolTip"))

                ' Runs after the Value column is rewritten, so it sees the new selection.
                SetColImage(grid)
            End If

            TextToolTip.BringToFront()
            .EndUpdate()

        End With

        If Err.Number Then Err.Clear()
    End Sub

    ''' <summary>
    ''' Selects the row whose Sml equals nValue and lets ChangeGridOpt mark it; only the five named
    ''' grids get that follow-up. If no row matches, it falls back to the row with Sml 1. If neither
    ''' exists, the selection is left unchanged.
    ''' </summary>
    Private Sub SetGridOpt(ByRef grid As C1FlexGrid, ByRef nValue As Integer)
        On Error Resume Next

        Dim nRow As Integer
        Dim bResult As Boolean

        With grid

            ' nValue is ByRef, so a negative argument is also reset to 0 in the caller's variable.
            ' Example: -3 becomes 0, and if no row has Sml 0 the Sml 1 row is chosen.
            If nValue < 0 Then nValue = 0

            bResult = False

            For nRow = .Rows.Fixed To .Rows.Count - 1
                If ThatsNullInt(.Item(nRow, "Sml")) = nValue Then
                    bResult = True
                    .Row = nRow
                    ' Grids are compared by reference, so the grid passed in must be one of these
                    ' form fields for the selection to be marked.
                    If grid Is GridKousyu Then
                        ChangeGridOpt(GridKousyu)
                    ElseIf grid Is GridBasyo Then
                        If .Row <> nRow Then
                            SetGridForeColor(GridBasyo, nRow, 0, nRow, .Cols.Count - 1, SystemColors.WindowText)
                            .Row = nRow
                            SetGridForeColor(GridBasyo, nRow, 0, nRow, .Cols.Count - 1, SystemColors.ControlDark)
                        End If

                        ChangeGridOpt(GridBasyo)
                    ElseIf grid Is GridMaebarai Then
                        ChangeGridOpt(GridMaebarai)
                    ElseIf grid Is GridKeiyaku Then
                        ChangeGridOpt(GridKeiyaku)
                    ElseIf grid Is GridAnything Then
                        ChangeGridOpt(GridAnything)

                    End If
                    ' Stops at the first matching row, so later rows with a duplicate Sml are
                    ' ignored.
                    Exit For
                End If
            Next

            ' Fallback used when the requested Sml is absent, such as after the clamp to 0.
            If bResult = False Then
                For nRow = .Rows.Fixed To .Rows.Count - 1
                    If ThatsNullInt(.Item(nRow, "Sml")) = 1 Then
                        .Row = nRow
                        If grid Is GridKousyu Then
                            ChangeGridOpt(GridKousyu)
                        ElseIf grid Is GridBasyo Then
                            ChangeGridOpt(GridBasyo)
                        ElseIf grid Is GridMaebarai Then
                            ChangeGridOpt(GridMaebarai)
                        ElseIf grid Is GridKeiyaku Then
                            ChangeGridOpt(GridKeiyaku)
                        ElseIf grid Is GridAnything Then
                            ChangeGridOpt(GridAnything)
                        End If

                        Exit For
                    End If
                Next
            End If

        End With

        If Err.Number Then Err.Clear()
    End Sub

    ''' <summary>
    ''' Sets up the form for the given mode and caption, shows it modally unless bHideMode is True,
    ''' and returns meExpTemp as it stands when this returns. In hidden mode the form is prepared
    ''' but never shown.
    ''' </summary>
    Public Function LoadForm(ByRef FormType As GEnumExpCalcMode, ByRef sCaption As String, ByVal bHideMode As Boolean) As GEnumExpCalcMode
        On Error Resume Next

        meExpTemp = FormType
        Me.Text = sCaption

        mbHideMode = bHideMode

        ' Resets every equipment array to one element before any initialisation routine fills
        ' them.
        ReDim mudtKiki.sCode(0)
        ReDim mudtKiki.cQuantA(0)
        ReDim mudtKiki.cQuantB(0)

        ReDim mudtKiki.sCodeSI(0)
        ReDim mudtKiki.cQuantSIA(0)
        ReDim mudtKiki.cQuantSIB(0)

        mudtKiki.bInit = True

        ' Runs before DispInit, so the per-mode routines start from the state it leaves.
        DispInitJikiHosei()

        DispInit() 'テンプフォームの初期表示設定

        'MainFormのＳａｖｅ
        ' The layouts read TabMainPage0/1.Top as the height of the tab headers. Windows makes the tab's window when its
        ' page area is asked for; Mono places the pages below the headers only once the window is made.
        Dim hTabMain As IntPtr = TabMain.Handle
        ' Sizing comes after DispInit because it must lay out the controls DispInit made visible.
        ResizeMain()

        ReadData()
        ' Enables or disables the location grid from the index GetGridOptIndex reports for the
        ' work-type grid, after ReadData has set the selections.
        Call SetGridBasyoEnabled(GetGridOptIndex(GridKousyu))
        ' The handlers are called directly so that dependent controls match the check boxes'
        ' initial state without a user click.
        CheckImageUp_CheckStateChanged(CheckImageUp, New EventArgs)
        CheckKikiKansetu_CheckStateChanged(CheckKikiKansetu, New EventArgs)

        ' Disabled last because ChangeGridOpt, called while loading, can enable it; the button
        ' should only react to changes the user makes.
        ButtonRenewal.Enabled = False

        ' ShowDialog blocks until the form closes, so the return value reflects anything changed
        ' while it was open.
        If bHideMode = False Then Me.ShowDialog()

        If Err.Number Then Err.Clear()

        LoadForm = meExpTemp
    End Function
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ''メソッド名称 : DispInit
    ''機能 : コスト計算表示のタイプ－選択に応じて、経費計算フォームの表示を設定する
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub DispInit()
        On Error Resume Next

        ' Page 1 is removed for every mode here; none of the per-mode routines below adds it back.
        TabMain.TabPages.Remove(TabMainPage1)
        TabMainPage1.Visible = False

        ' Exactly one layout routine runs for each mode; any mode not listed gets the generic
        ' "other" layout.
        Select Case meExpTemp
            Case GEnumExpCalcMode.eKenchiku
                DispInitExpKenchiku()
            Case GEnumExpCalcMode.eMinkan
                DispInitExpMinkan()
            ' A range test on the enum values, so any value from eUser1 through eUser5 takes the
            ' user layout.
            Case GEnumExpCalcMode.eUser1 To GEnumExpCalcMode.eUser5
                DispInitExpUser()
            Case GEnumExpCalcMode.eDenryoku
                DispInitExpDenryoku()
            Case GEnumExpCalcMode.eSuidouSai
                DispInitExpSuidouSai()
            Case GEnumExpCalcMode.eOkugai
                DispInitExpOkugai()
            Case Else
                DispInitExpOther()


        End Select

        If Err.Number Then Err.Clear()
    End Sub

#Region "コスト計算の種類で選択用のテンプフォームの表示設定"
    '''<summary>
    '''コスト計算 - 建築
    '''</summary>
    Private Sub DispInitExpKenchiku()
        On Error Resume Next

        ' The building mode builds the check boxes before the grids, while the "other" and water
        ' modes build their grids first.
        DispInitCheckbox()

        DispInitGridRituKenchiku()
        DispInitGridKousyu()
        DispInitGridMaebarai()
        DispInitGridKeiyaku()
        DispInitRound()
        DispInitGridRitu(1)

        ' Called after all the grids and the rate grid are built.
        SetGridKenchikuPrice()

        If Err.Number Then Err.Clear()
    End Sub
    '''<summary>
    '''コスト計算 - 民間
    '''</summary>
    Private Sub DispInitExpMinkan()
        On Error Resume Next

        '機器
        '設備
        '資材
        DispInitCheckbox()

        '再計算率
        DispInitGridRitu(0)
        ' Only this mode builds rate grid 0 as well as rate grid 1.
        DispInitGridRitu(1)

        '千円未満
        DispInitRound()

        If Err.Number Then Err.Clear()

    End Sub
    '''<summary>
    '''コスト計算 - その他
    '''</summary>
    Private Sub DispInitExpOther()
        On Error Resume Next

        ' This mode has the fullest layout: all four option grids, plus the total-price setup at
        ' the end.
        DispInitGridKousyu()
        DispInitGridBasyo()
        DispInitGridMaebarai()
        DispInitGridKeiyaku()

        DispInitCheckbox()

        DispInitGridRitu(1)
        DispInitRound()
        ' Runs last, after the rate and rounding controls exist.
        DispInitOtherTotalPrice()

        If Err.Number Then Err.Clear()
    End Sub
    '''<summary>
    '''コスト計算 - 電力
    '''</summary>
    Private Sub DispInitExpDenryoku()
        On Error Resume Next

        ' Only the work-type grid among the option grids is built for this mode.
        DispInitGridKousyu()
        DispInitCheckbox()
        DispInitGridRitu(1)
        DispInitRound()

        If Err.Number Then Err.Clear()
    End Sub
    '''<summary>
    '''コスト計算 - ユーザー1-5
    '''</summary>
    Private Sub DispInitExpUser()
        On Error Resume Next

        ' The user modes build no option grids, only the check boxes, rate grid 1 and rounding.
        DispInitCheckbox()
        DispInitGridRitu(1)
        DispInitRound()

        If Err.Number Then Err.Clear()
    End Sub
    '''<summary>
    '''コスト計算 - 水道
    '''</summary>
    Private Sub DispInitExpSuidouSai()
        On Error Resume Next

        ' Unlike the "other" mode, the water mode does not build the contract grid.
        DispInitGridKousyu()
        DispInitGridBasyo()
        DispInitGridMaebarai()
        DispInitCheckbox()
        DispInitGridRitu(1)
        DispInitRound()

        If Err.Number Then Err.Clear()
    End Sub
    '''<summary>
    '''コスト計算 - 屋外
    '''</summary>
    Private Sub DispInitExpOkugai()
        On Error Resume Next

        ' Same set of steps as the electric-power mode.
        DispInitGridKousyu()
        DispInitCheckbox()
        DispInitGridRitu(1)
        DispInitRound()

        If Err.Number Then Err.Clear()
    End Sub
#End Region
    ''' <summary>
    ''' Resets the optional controls to hidden and clears their Tag so that DispInitCheckbox can
    ''' show and tag only what the table lists for the current mode. Tag "1" is the marker later
    ''' code reads to know a control is in use.
    ''' </summary>
    Private Sub DispInitChkBoxBefore()
        On Error Resume Next

        'Mdl:9
        ButtonHosei.Visible = False  '再計算
        'Mdl:11
        CheckYusou.Visible = False '再計算 運賃
        ' Empty Tag means this option takes no part in the on/off settings; DispInitCheckbox sets
        ' "1" when it does.
        CheckYusou.Tag = "" '運賃がテンプフォームにあるＯＮ／ＯＦＦの対象か否かを証明用
        'Mdl:13
        CheckHoseiSabou.Visible = False '再計算　機器単価（機器調書）の修正
        CheckHoseiSabou.Tag = "" 'テンプフォームにあるＯＮ／ＯＦＦの対象か否かを証明用
        'Mdl:14
        LabelDouroIji.Visible = False '再計算　道路使用許可申請　－　設備敷設道路および撤去
        LabelDouroIji.Tag = "" 'テンプフォームにあるＯＮ／ＯＦＦの対象か否かを証明用
        ComboDouroIji.Visible = False
        'Mdl:27
        ComboDaitoshi.Tag = "" '機械　評価額算定表（大都市の補正）
        ComboDaitoshi.Visible = False
        ComboDaitoshi.Tag = ""
        'Mdl:29
        CheckKikiKansetu.Visible = False '再計算　機器関連施工費（自動を採用）（か手入力）
        CheckKikiKansetu.Tag = "" '再計算　機器関連施工費（自動を採用）（機器関連施工費）

        GroupKouki.Visible = False

        'Mdl:33
        CheckHisaiRoumu.Tag = "" '再計算　機器類が整理統合されて「型枠」を１つにまとめる

        'Mdl:45
        GroupAnything.Tag = "" 'GroupAnything表示する

        'Mdl:46
        CheckHoseiHoliday.Visible = False '建築工事費　／　工期の査定　（諸経費 休日補正を採用しま）[checkBox 中]
        CheckHoseiHoliday.Tag = "" '建築工事費　／　工期の査定　（諸経費 休日補正を採用しま）[checkBox 中]
        ComboHoseiHolidayType.Visible = False
        ComboHoseiHolidayType.Tag = ""

        CheckAnything1.Visible = False
        CheckAnything1.Tag = ""
        CheckAnything2.Visible = False
        CheckAnything2.Tag = ""

        If Err.Number Then Err.Clear()
    End Sub

    Private Sub DispInitCheckbox()
        ' Unlike the other routines, an error here jumps straight to L0, skipping every later
        ' step, including DispInitGridAnything.
        On Error GoTo L0

        DispInitChkBoxBefore()

        Dim gclsRs As DataTable

        Dim sSQL As String
        Dim lExpTemp As Integer
        Dim lMdl As Decimal

        lExpTemp = meExpTemp

        ' Rows with Sml -1 are the header rows for each option; their Mdl decides which control to
        ' show, and ORDER BY ID fixes the order they are applied in.
        sSQL = "SELECT Mdl, 経費Name, 経費ToolTip, Name1 FROM Expenses WHERE [Big]=" & lExpTemp & " AND [Sml]=-1 ORDER BY [ID] ;"
        gclsRs = gclsDbExp.DataTable(sSQL)

        If gclsRs IsNot Nothing AndAlso gclsRs.Rows.Count > 0 Then
            Dim nRow As Integer = 0
            Dim rd As DataRow

            While nRow <= gclsRs.Rows.Count - 1

                rd = gclsRs.Rows(nRow)
                lMdl = ThatsNullNum(rd.Item("Mdl"), 0)

                ' A Mdl value not listed here is ignored. lMdl is Decimal, but the comparison with
                ' these whole-number cases still works.
                Select Case lMdl
                    Case 9 '再計算

                        ButtonHosei.Visible = True
                        ButtonHosei.Tag = "1"

                    Case 11 '再計算 運賃

                        CheckYusou.Visible = True
                        CheckYusou.Text = ThatsNull(rd.Item("経費Name"))

                        ToolTip1.SetToolTip(CheckYusou, ThatsNull(rd.Item("経費ToolTip")))

                        CheckYusou.Tag = "1"

                    Case 13 '再計算　機器単価（機器調書）の修正

                        CheckHoseiSabou.Visible = True
                        CheckHoseiSabou.Text = ThatsNull(rd.Item("経費Name"))

                        ToolTip1.SetToolTip(CheckHoseiSabou, ThatsNull(rd.Item("経費ToolTip")))

                        CheckHoseiSabou.Tag = "1"

                    Case 14 '再計算　道路使用許可申請　－　設備敷設道路および撤去

                        LabelDouroIji.Visible = True
                        LabelDouroIji.Text = ThatsNull(rd.Item("経費Name"))
                        LabelDouroIji.Tag = "1"

                    ' Only tagged here; the combo is made visible after the loop, when its Tag is
                    ' checked.
                    Case 27 '機械　評価額算定表（大都市の補正）

                        ComboDaitoshi.Tag = "1"
                        ToolTip1.SetToolTip(ComboDaitoshi, ThatsNull(rd.Item("経費ToolTip")))

                    Case 29 '再計算　機器関連施工費（自動を採用）（か手入力）
                        CheckKikiKansetu.Visible = True
                        CheckKikiKansetu.Text = ThatsNull(rd.Item("経費Name"))
                        ToolTip1.SetToolTip(CheckKikiKansetu, ThatsNull(rd.Item("経費ToolTip")))
                        CheckKikiKansetu.Tag = "1"
                        ' The button is shown along with its check box but gets no Tag.
                        ButtonKikiKansetu.Visible = True
                    Case 31 '再計算 機器工事費で"自動を採用"を採用する場合
                        CheckHoseiIct.Visible = True
                        CheckHoseiIct.Text = ThatsNull(rd.Item("経費Name"))
                        ToolTip1.SetToolTip(CheckHoseiIct, ThatsNull(rd.Item("経費ToolTip")))
                        CheckHoseiIct.Tag = "1"

                    Case 33 '再計算　機器類が整理統合されて「型枠」を１つにまとめる場合　採用
                        CheckHisaiRoumu.Visible = True
                        CheckHisaiRoumu.Text = ThatsNull(rd.Item("経費Name"))
                        ToolTip1.SetToolTip(CheckHisaiRoumu, ThatsNull(rd.Item("経費ToolTip")))
                        CheckHisaiRoumu.Tag = "1"

                    Case 45
                        GroupAnything.Visible = True
                        GroupAnything.Text = ThatsNull(rd.Item("経費Name"))
                        GroupAnything.Tag = "1"

                    ' Mdl 46 and Mdl 1101 both drive CheckHoseiHoliday; if both rows exist, the
                    ' one later by ID sets the text, and 1101 takes it from Name1.
                    Case 46
                        CheckHoseiHoliday.Visible = True
                        CheckHoseiHoliday.Text = ThatsNull(rd.Item("経費Name"))
                        ToolTip1.SetToolTip(CheckHoseiHoliday, ThatsNull(rd.Item("経費ToolTip")))
                        CheckHoseiHoliday.Tag = "1"

                    Case 1101 '諸経費の中の休日補正「連休補正」[2023追加]
                        CheckHoseiHoliday.Visible = True
                        CheckHoseiHoliday.Text = ThatsNull(rd.Item("Name1"))
                        ToolTip1.SetToolTip(CheckHoseiHoliday, ThatsNull(rd.Item("経費ToolTip")))
                        CheckHoseiHoliday.Tag = "1"

                    Case 1103
                        CheckAnything1.Visible = True
                        CheckAnything1.Text = ThatsNull(rd.Item("経費Name"))
                        ToolTip1.SetToolTip(CheckAnything1, ThatsNull(rd.Item("経費ToolTip")))
                        CheckAnything1.Tag = "1"

                    Case 1104
                        CheckAnything2.Visible = True
                        CheckAnything2.Text = ThatsNull(rd.Item("経費Name"))
                        ToolTip1.SetToolTip(CheckAnything2, ThatsNull(rd.Item("経費ToolTip")))
                        CheckAnything2.Tag = "1"

                End Select
                nRow += 1
            End While
        End If

        ' The combo for Mdl 14 is filled only when its header row was found above. Each item pairs
        ' 経費Name with its Sml value, and the first item is preselected.
        If ThatsNull(LabelDouroIji.Tag) = "1" Then
            ComboDouroIji.Items.Clear()
            ComboDouroIji.Visible = True
            sSQL = "SELECT Mdl, 経費Name, 経費ToolTip, Sml FROM Expenses WHERE [Big] = " & lExpTemp & " And [Mdl] = 14 And [Sml] > -1 ORDER BY [ID] ;"
            gclsRs = gclsDbExp.DataTable(sSQL)

            If gclsRs IsNot Nothing AndAlso gclsRs.Rows.Count > 0 Then
                For row As Integer = 0 To gclsRs.Rows.Count - 1
                    ComboDouroIji.Items.Add(New ClassComboBoxItem(ThatsNull(gclsRs.Rows(row).Item("経費Name")), ThatsNullInt(gclsRs.Rows(row).Item("Sml"))))
                Next
            End If

            If ComboDouroIji.Items.Count > 0 Then ComboDouroIji.SelectedIndex = 0
        End If

        '再計算　機器類が整理統合されて「型枠」を１つにまとめる場合　採用するリスト ComboHisaiTiku
        If gclsDbExp.ExecuteScalarInteger("SELECT Mdl FROM Expenses WHERE [Big]=" & lExpTemp & " And [Mdl]=33 AND [Sml]=2") > 0 Then
            ' Shown when a Mdl 33 row with Sml 2 exists. The list holds every Mdl 33 row with Sml
            ' above 0, labelled by 経費ToolTip, with no item preselected.
            ComboHisaiTiku.Visible = True
            ComboHisaiTiku.Tag = "1"
            ComboHisaiTiku.Items.Clear()
            sSQL = "SELECT 経費ToolTip,Sml FROM Expenses WHERE [Big]=" & lExpTemp & " AND [Mdl]=33 AND [Sml]>0 ORDER BY [ID] ;"
            gclsRs = gclsDbExp.DataTable(sSQL)

            For row As Integer = 0 To gclsRs.Rows.Count - 1
                ComboHisaiTiku.Items.Add(New ClassComboBoxItem(ThatsNull(gclsRs.Rows(row).Item("経費ToolTip")), ThatsNullInt(gclsRs.Rows(row).Item("Sml"))))
            Next
        End If

        '46 諸経費　休日補正
        If gclsDbExp.ExecuteScalarInteger("SELECT Mdl FROM Expenses WHERE [Big]=" & lExpTemp & " And [Mdl]=46 AND ([Sml]=2 OR [Sml]=3)") > 0 Then
            ' Shown when Mdl 46 has a row with Sml 2 or 3. Its items come from Mdl 1105 when that
            ' Mdl has rows with Sml above 0, otherwise from Mdl 46.
            ComboHoseiHoliday.Visible = True
            ComboHoseiHoliday.Tag = "1"
            ComboHoseiHoliday.Items.Clear()
            Dim Mdl As String = "1105"
            ' Example: if the mode has no Mdl 1105 rows, the count is 0 and the list is built from
            ' the Mdl 46 rows.
            If gclsDbExp.ExecuteScalarInteger("SELECT COUNT(Mdl) FROM Expenses WHERE [Big]=" & lExpTemp & " AND [Mdl]=" & Mdl & " AND [Sml]>0;") = 0 Then
                Mdl = "46"
            End If
            sSQL = "SELECT 経費ToolTip,Sml FROM Expenses WHERE [Big]=" & lExpTemp & " AND [Mdl]=" & Mdl & " AND [Sml]>0 ORDER BY [ID] ;"
            gclsRs = gclsDbExp.DataTable(sSQL)

            For row As Integer = 0 To gclsRs.Rows.Count - 1
                ComboHoseiHoliday.Items.Add(New ClassComboBoxItem(ThatsNull(gclsRs.Rows(row).Item("経費ToolTip")), ThatsNullInt(gclsRs.Rows(row).Item("Sml"))))
            Next

            If ComboHoseiHoliday.Items.Count > 0 Then ComboHoseiHoliday.SelectedIndex = 0

        End If

        '再計算 b1101
        If gclsDbExp.ExecuteScalarInteger("SELECT Mdl FROM Expenses WHERE [Big]=" & lExpTemp & " And [Mdl]=1101 AND ([Sml]=1 OR [Sml]=2)") > 0 Then
            ' Shown when Mdl 1101 has a row with Sml 1 or 2.
            ComboHoseiHolidayType.Visible = True
            ComboHoseiHolidayType.Tag = "1"
            ComboHoseiHolidayType.Items.Clear()
            ' Sml > -1 keeps the Sml 0 row but excludes the -1 header row read above.
            sSQL = "SELECT 経費ToolTip,Sml FROM Expenses WHERE [Big]=" & lExpTemp & " AND [Mdl]=1101 AND [Sml]>-1 ORDER BY [ID] ;"
            gclsRs = gclsDbExp.DataTable(sSQL)

            For row As Integer = 0 To gclsRs.Rows.Count - 1
                ComboHoseiHolidayType.Items.Add(New ClassComboBoxItem(ThatsNull(gclsRs.Rows(row).Item("経費ToolTip")), ThatsNullInt(gclsRs.Rows(row).Item("Sml"))))
            Next

            If ComboHoseiHolidayType.Items.Count > 0 Then ComboHoseiHolidayType.SelectedIndex = 0

        End If

        '初期値はオフにする
        CheckImageUp.Visible = False
        ' Hidden first so that only the options listed in ExpOption below are shown.
        CheckTax.Visible = False
        CheckExpDisp.Visible = False


        'ExpOptionの文字チェック
        sSQL = "SELECT * FROM ExpOption WHERE [Big] = " & lExpTemp & " And ([Mdl] = 9 OR [Mdl] BetWeen 17 And 19) ORDER BY [Mdl] ;"
        ' ORDER BY Mdl applies the options in the order 9, then 17, then 18, then 19; the
        ' check-box text comes from the Comment column.
        gclsRs = gclsDbExp.DataTable(sSQL)

        If (gclsRs IsNot Nothing AndAlso gclsRs.Rows.Count > 0) Then
            For row As Integer = 0 To gclsRs.Rows.Count - 1
                ' Mdl 19 is accepted but has no effect here.
                Select Case ThatsNullInt(gclsRs.Rows(row).Item("Mdl"))
                    Case 9
                        ButtonTouki.Visible = True
                    Case 17
                        CheckImageUp.Visible = True
                        CheckImageUp.Text = ThatsNull(gclsRs.Rows(row).Item("Comment"))
                        CheckImageUp.Tag = "1"
                    Case 18
                        CheckTax.Visible = True
                        CheckTax.Text = ThatsNull(gclsRs.Rows(row).Item("Comment"))
                        CheckTax.Tag = "1"
                    Case 19
                        'ここにチェックはございません
                End Select
            Next
        End If

        ' The Mdl 27 combo is shown only after all table reads have finished.
        If ThatsNull(ComboDaitoshi.Tag) = "1" Then
            ComboDaitoshi.Visible = True
        End If

        'GroupAnythingの表示
        If ThatsNull(GroupAnything.Tag) = "1" Then
            ' The grid follows its group's Tag, so it is shown only when the Mdl 45 row exists for
            ' this mode.
            GridAnything.Visible = True
            GridAnything.Tag = "1"
        End If

        ' Always runs at the end of a normal pass, whether or not the grid was made visible.
        DispInitGridAnything()

' Reached both by normal flow and by the error jump, and clears any pending error either way.
L0:     If Err.Number Then Err.Clear()
    End Sub

End Class
