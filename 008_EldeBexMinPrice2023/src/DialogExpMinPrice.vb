' Shows a modal dialog that checks estimate prices against a selected rule set evaluated by a
' ClassMinPrice instance. InitGrid copies qualifying expense rows and their four head prices from
' FormHead's grids into the main grid and registers them with the class. It then corrects the two
' tax rows and has the class adjust its head prices, while InitCombo fills the two estimate
' selectors. Each change (a combo selection, a rule picked in DialogExpMinPriceList, or an edited
' input in gridExplain) is written into the class and followed by Calc and then SetResult, which
' rebuilds gridExplain and marks offending rows in the main grid. LoadForm is the entry point
' because it does all setup before ShowDialog.
Option Strict Off
Option Explicit On

Imports C1.Win.C1FlexGrid

Friend Class DialogExpMinPrice
    ''' <summary>
    ''' Holds the registered head data, both estimate selections, the chosen rule index and the
    ''' calculation results; the grids only display what SetResult reads back from it.
    ''' </summary>
    Dim mclsMinPrice As New ClassMinPrice


    '===============================================================================
    '   機      能  : フォームのロード
    '===============================================================================
    Public Sub LoadForm()

        ' With error resumption, a failure in any step is skipped and the next line still runs, so
        ' the dialog is shown even if setup or the saved setting fails.
        On Error Resume Next

        InitGrid()
        InitCombo()

        Dim lBigIndex As Long
        ' The default of -1 means no rule has been chosen yet, in which case nothing is calculated
        ' and gridExplain stays empty until the rule button is used.
        lBigIndex = GetDBSettingNumValue(GEnumSettingType.FormSet, "制限価格BigIndex", True, -1) '### 0007

        ' InitGrid and InitCombo have already run here, so Calc sees the full head data and both
        ' estimate selections before the saved rule is applied.
        If lBigIndex > -1 Then

            mclsMinPrice.BigIndex = lBigIndex
            mclsMinPrice.Calc()
            SetResult()

        End If

        ' Blocks until the user closes the dialog, with the OK button or otherwise.
        Me.ShowDialog()

        If Err.Number <> 0 Then Err.Clear()

    End Sub


    '===============================================================================
    '   機      能  : コンボ選択変更時
    '===============================================================================
    Private Sub ComboMit_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _cboMit_1.SelectedIndexChanged, _cboMit_0.SelectedIndexChanged

        On Error Resume Next

        Dim oMit As ComboBox
        Dim lMitIndex As Integer
        Dim lColIndex As Integer
        Dim lPriceColIndex As Integer
        Dim lRowIndex As Integer

        ' One handler serves both selectors; _cboMit_0 drives Price1 and index 0 of the class, and
        ' the other drives Price2 and index 1.
        oMit = DirectCast(sender, ComboBox)

        lMitIndex = IIf(oMit Is _cboMit_0, 0, 1)

        With grid

            ' Guards against the event that fires while a selector has no selection.
            If oMit.SelectedIndex < 0 Then Exit Sub

            ' ItemData (0 to 3) is an offset from PriceHead1, so ItemData 2 picks PriceHead3;
            ' ItemData is used rather than SelectedIndex because optional items may be missing,
            ' which shifts positions.
            lColIndex = .Cols("PriceHead1").Index + oMit.Items(oMit.SelectedIndex).ItemData
            lPriceColIndex = IIf(lMitIndex = 0, .Cols("Price1").Index, .Cols("Price2").Index)

            ' Copies the chosen head price of every data row, passed through TenChaun, into the
            ' visible price column, so the two visible columns always mirror the current
            ' selections.
            For lRowIndex = .Rows.Fixed To .Rows.Count - 1

                .Item(lRowIndex, lPriceColIndex) = TenChaun(.Item(lRowIndex, lColIndex))

            Next lRowIndex

            'クラスに設定
            mclsMinPrice.MitIndex(lMitIndex) = oMit.Items(oMit.SelectedIndex).ItemData

            '再計算
            mclsMinPrice.Calc()

            'グリッドに表示
            SetResult()

        End With

    End Sub

    '===============================================================================
    '   機      能  : ＯＫボタンのクリック
    '===============================================================================
    Private Sub ButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click

        On Error Resume Next

        ' Setting DialogResult closes the modal dialog opened in LoadForm.
        Me.DialogResult = Windows.Forms.DialogResult.OK

        If Err.Number <> 0 Then Err.Clear()

    End Sub

    '===============================================================================
    '   機      能  : 基準選択ボタンのクリック
    '===============================================================================
    Private Sub ButtonRule_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRule.Click

        On Error Resume Next

        ' The list dialog receives the current rule index and reports the chosen one through the
        ' same property; a value of -1 afterwards leaves the current rule unchanged.
        Using oDlg As New DialogExpMinPriceList

            oDlg.BigIndex = mclsMinPrice.BigIndex
            oDlg.ShowDialog()

            If oDlg.BigIndex > -1 Then
                mclsMinPrice.BigIndex = oDlg.BigIndex
                mclsMinPrice.Calc()
                SetResult()


                ' The chosen index is stored under the same setting name that LoadForm reads, so
                ' the next opening recalculates with this rule at once.
                SaveDBSetting(GEnumSettingType.FormSet, "制限価格BigIndex", vbTab & "NotSave" & vbTab, mclsMinPrice.BigIndex, True)

            End If

        End Using

    End Sub

    '===============================================================================
    '   機      能  : フォームのロード
    '===============================================================================
    Private Sub DialogExpMinPrice_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' All initialization is done in LoadForm before ShowDialog, so this handler does no work.
        On Error Resume Next

        If Err.Number <> 0 Then Err.Clear()

    End Sub

    '===============================================================================
    '   機      能  : グリッドの初期化
    '===============================================================================
    Private Sub InitGrid()

        On Error Resume Next

        Dim lRowIndex As Integer
        Dim sCode As String
        Dim bFlg As Boolean

        With Me.grid

            ' Resets to the single header row; data rows are appended below while scanning
            ' FormHead.
            .Rows.Count = 1

            .Cols.Count = 16

            .Rows.Fixed = 1

            .Cols.Fixed = 0

            ' Columns are addressed by these names everywhere else, so renaming one here breaks
            ' every lookup such as Cols("PriceHead1").Index.
            .Cols(0).Name = "Code"
            .Cols(1).Name = "Recode"

            .Cols(2).Name = "Level1"
            .Cols(3).Name = "Level2"
            .Cols(4).Name = "Level3"
            .Cols(5).Name = "Level4"
            .Cols(6).Name = "Name"
            .Cols(7).Name = "Sep1"
            .Cols(8).Name = "Price1"
            .Cols(9).Name = "Sep2"
            .Cols(10).Name = "Price2"
            .Cols(11).Name = "PriceHead1"
            .Cols(12).Name = "PriceHead2"
            .Cols(13).Name = "PriceHead3"
            .Cols(14).Name = "PriceHead4"
            .Cols(15).Name = "Outline"

            .Item(0, "Code") = "Code"
            .Item(0, "Recode") = "Recode"
            .Item(0, "Level1") = "経費名"
            .Item(0, "Level2") = "経費名"
            .Item(0, "Level3") = "経費名"
            .Item(0, "Level4") = "経費名"
            .Item(0, "Name") = "経費名"
            .Item(0, "Price1") = "予定価格"
            .Item(0, "Price2") = "入札価格"
            .Item(0, "Outline") = "摘 要"

            ' The code columns and the four head-price columns stay hidden; they feed the
            ' selectors and the row searches by recode.
            .Cols("Code").Visible = False
            .Cols("Recode").Visible = False
            .Cols("Sep1").Visible = False
            .Cols("Sep2").Visible = False
            .Cols("PriceHead1").Visible = False
            .Cols("PriceHead2").Visible = False
            .Cols("PriceHead3").Visible = False
            .Cols("PriceHead4").Visible = False

            .Cols("Level1").Width = 13
            .Cols("Level2").Width = 13
            .Cols("Level3").Width = 13
            .Cols("Level4").Width = 13
            .Cols("Name").Width = 130
            .Cols("Price1").Width = 80
            .Cols("Price2").Width = 80

            SetGridAllColTextAlignFixed(.Cols, TextAlignEnum.CenterCenter)

            .Cols("Level1").TextAlign = TextAlignEnum.LeftCenter
            .Cols("Level2").TextAlign = TextAlignEnum.LeftCenter
            .Cols("Level3").TextAlign = TextAlignEnum.LeftCenter
            .Cols("Level4").TextAlign = TextAlignEnum.LeftCenter
            .Cols("Name").TextAlign = TextAlignEnum.LeftCenter
            .Cols("Price1").TextAlign = TextAlignEnum.RightCenter
            .Cols("Price2").TextAlign = TextAlignEnum.RightCenter
            .Cols("Outline").TextAlign = TextAlignEnum.LeftCenter

            ' With free merging, the four Level columns and Name share a header text so they can
            ' merge into one heading.
            .AllowMerging = AllowMergingEnum.Free

            With FormHead

                ' Scans FormHead's header rows up to gSetPos(1) - 1.
                For lRowIndex = .GridHead0.Rows.Fixed To gSetPos(1) - 1

                    sCode = .GridHead0.Item(lRowIndex, 1)

                    ' Only five-character codes starting with "5", other than "50001", become
                    ' visible rows of this grid.
                    If Len(sCode) = 5 AndAlso sCode.StartsWith("5") AndAlso sCode <> "50001" Then

                        grid.Rows.Count = grid.Rows.Count + 1

                        grid.Item(grid.Rows.Count - 1, "Code") = .GridHead0.Item(lRowIndex, 1)
                        grid.Item(grid.Rows.Count - 1, "Recode") = .GridHead0.Item(lRowIndex, 2)
                        grid.Item(grid.Rows.Count - 1, "Level1") = .GridHead0.Item(lRowIndex, 4)
                        grid.Item(grid.Rows.Count - 1, "Level2") = .GridHead0.Item(lRowIndex, 5)
                        grid.Item(grid.Rows.Count - 1, "Level3") = .GridHead0.Item(lRowIndex, 6)
                        grid.Item(grid.Rows.Count - 1, "Level4") = .GridHead0.Item(lRowIndex, 7)
                        grid.Item(grid.Rows.Count - 1, "Name") = .GridHead0.Item(lRowIndex, 8)
                        ' Each GridHead0 row r pairs with GridHead1 row 2r-1 (row 3 reads row 5),
                        ' and columns 6, 9, 12 and 15 hold the four head prices.
                        grid.Item(grid.Rows.Count - 1, "PriceHead1") = .GridHead1.Item((lRowIndex * 2) - 1, 6)
                        grid.Item(grid.Rows.Count - 1, "PriceHead2") = .GridHead1.Item((lRowIndex * 2) - 1, 9)
                        grid.Item(grid.Rows.Count - 1, "PriceHead3") = .GridHead1.Item((lRowIndex * 2) - 1, 12)
                        grid.Item(grid.Rows.Count - 1, "PriceHead4") = .GridHead1.Item((lRowIndex * 2) - 1, 15)

                        ' Add mclsMinPrice
                        mclsMinPrice.SetHeadData(ThatsNull(grid.Item(grid.Rows.Count - 1, "Recode")), ThatsNull(grid.Item(grid.Rows.Count - 1, "Code")), _
                                                 ThatsNullNum(grid.Item(grid.Rows.Count - 1, "PriceHead1"), 0), ThatsNullNum(grid.Item(grid.Rows.Count - 1, "PriceHead2"), 0), _
                                                 ThatsNullNum(grid.Item(grid.Rows.Count - 1, "PriceHead3"), 0), ThatsNullNum(grid.Item(grid.Rows.Count - 1, "PriceHead4"), 0))

                        ' Hidden source rows stay hidden here; SetResult may later unhide rows it
                        ' flags.
                        grid.Rows(grid.Rows.Count - 1).Visible = .GridHead0.Rows(lRowIndex).Visible

                        ' Marks that the first qualifying row was seen; rows before it are never
                        ' registered with the class.
                        bFlg = True

                    Else

                        ' After the first qualifying row, other rows that have a recode are
                        ' registered with the class for calculation but get no row in this grid.
                        If bFlg Then

                            If ThatsNull(.GridHead0.Item(lRowIndex, 2)).Length > 0 Then
                                ' Add mclsMinPrice
                                mclsMinPrice.SetHeadData(ThatsNull(.GridHead0.Item(lRowIndex, 2)), ThatsNull(.GridHead0.Item(lRowIndex, 1)), _
                                                         ThatsNullNum(.GridHead1.Item((lRowIndex * 2) - 1, 6), 0), ThatsNullNum(.GridHead1.Item((lRowIndex * 2) - 1, 9), 0), _
                                                         ThatsNullNum(.GridHead1.Item((lRowIndex * 2) - 1, 12), 0), ThatsNullNum(.GridHead1.Item((lRowIndex * 2) - 1, 15), 0))
                            End If

                        End If

                    End If

                Next lRowIndex

            End With

            '-----

            'http://www.keisan.nta.go.jp/h23/ad/0019001012.htm 中小企業の消費税の経理処理の選択
            CheckSyouhizei()

            '-----

            'キーセットして法定福利費の計算
            mclsMinPrice.HoseiHeadPrice()

            ' Colors each Level column across all data rows with the color configured for that
            ' level.
            SetGridBackColorOLE(grid, .Rows.Fixed, .Cols("Level1").Index, .Rows.Count - 1, .Cols("Level1").Index, gtColorValue.Kousyumei.Level1)
            SetGridBackColorOLE(grid, .Rows.Fixed, .Cols("Level2").Index, .Rows.Count - 1, .Cols("Level2").Index, gtColorValue.Kousyumei.Level2)
            SetGridBackColorOLE(grid, .Rows.Fixed, .Cols("Level3").Index, .Rows.Count - 1, .Cols("Level3").Index, gtColorValue.Kousyumei.Level3)
            SetGridBackColorOLE(grid, .Rows.Fixed, .Cols("Level4").Index, .Rows.Count - 1, .Cols("Level4").Index, gtColorValue.Kousyumei.Level4)

            ' The hidden separator columns are filled with the same marker text on every data row.
            SetGridText(grid, .Rows.Fixed, .Cols("Sep1").Index, .Rows.Count - 1, .Cols("Sep1").Index, "@@@")
            SetGridText(grid, .Rows.Fixed, .Cols("Sep2").Index, .Rows.Count - 1, .Cols("Sep2").Index, "@@@")

            SetGridAllRowAllowMerging(.Rows, True)

        End With

        ' gridExplain starts empty, with one fixed label column and a value column stretched to
        ' the grid width; SetResult fills it.
        With gridExplain

            .Rows.Count = 0
            .Cols.Count = 2
            .Cols.Fixed = 1
            .Cols(0).Width = 80

            .ExtendLastCol = True

            .Cols(0).TextAlign = TextAlignEnum.CenterCenter
            .Cols(1).TextAlign = TextAlignEnum.LeftCenter

        End With

    End Sub


    '===============================================================================
    '   機      能  : 消費税３つのチェック
    '===============================================================================
    Private Sub CheckSyouhizei()

        On Error Resume Next

        Dim lRowIndex As Integer
        Dim dHoseiPrice(3) As Decimal
        Dim sCode As String

        ' Looks up exact recode matches in the Recode column; the tax corrections depend on the
        ' row with recode "4000", and nothing is changed without it.
        lRowIndex = grid.FindRow("4000", 0, grid.Cols("Recode").Index, True, True, False)

        If lRowIndex > -1 Then

            ' Empty or null prices count as 0.
            dHoseiPrice(0) = ThatsNullNum(grid.Item(lRowIndex, grid.Cols("PriceHead1").Index), 0)
            dHoseiPrice(1) = ThatsNullNum(grid.Item(lRowIndex, grid.Cols("PriceHead2").Index), 0)
            dHoseiPrice(2) = ThatsNullNum(grid.Item(lRowIndex, grid.Cols("PriceHead3").Index), 0)
            dHoseiPrice(3) = ThatsNullNum(grid.Item(lRowIndex, grid.Cols("PriceHead4").Index), 0)

            lRowIndex = grid.FindRow("4001", 0, grid.Cols("Recode").Index, True, True, False)

            If lRowIndex > -1 Then

                ' The row with recode "4001" is rewritten only when at least one of its four
                ' prices differs from CalcSyouhizei(base, False) of the matching "4000" price.
                If ThatsNullNum(grid.Item(lRowIndex, grid.Cols("PriceHead1").Index), 0) <> CalcSyouhizei(dHoseiPrice(0), False) Or _
                   ThatsNullNum(grid.Item(lRowIndex, grid.Cols("PriceHead2").Index), 0) <> CalcSyouhizei(dHoseiPrice(1), False) Or _
                   ThatsNullNum(grid.Item(lRowIndex, grid.Cols("PriceHead3").Index), 0) <> CalcSyouhizei(dHoseiPrice(2), False) Or _
                   ThatsNullNum(grid.Item(lRowIndex, grid.Cols("PriceHead4").Index), 0) <> CalcSyouhizei(dHoseiPrice(3), False) Then

                    grid.Item(lRowIndex, grid.Cols("PriceHead1").Index) = CalcSyouhizei(dHoseiPrice(0), False)
                    grid.Item(lRowIndex, grid.Cols("PriceHead2").Index) = CalcSyouhizei(dHoseiPrice(1), False)
                    grid.Item(lRowIndex, grid.Cols("PriceHead3").Index) = CalcSyouhizei(dHoseiPrice(2), False)
                    grid.Item(lRowIndex, grid.Cols("PriceHead4").Index) = CalcSyouhizei(dHoseiPrice(3), False)

                    ' The corrected prices are registered with the class again so Calc uses them
                    ' instead of the values read in InitGrid.
                    mclsMinPrice.SetHeadData(ThatsNull(grid.Item(lRowIndex, "ReCode")), _
                                                 ThatsNull(grid.Item(lRowIndex, "Code")), _
                                                 ThatsNullNum(grid.Item(lRowIndex, grid.Cols("PriceHead1").Index), 0), _
                                                 ThatsNullNum(grid.Item(lRowIndex, grid.Cols("PriceHead2").Index), 0), _
                                                 ThatsNullNum(grid.Item(lRowIndex, grid.Cols("PriceHead3").Index), 0), _
                                                 ThatsNullNum(grid.Item(lRowIndex, grid.Cols("PriceHead4").Index), 0))

                End If

            End If


            ' Same check for the row with recode "5000", using CalcSyouhizei with True.
            lRowIndex = grid.FindRow("5000", 0, grid.Cols("Recode").Index, True, True, False)

            If lRowIndex > -1 Then

                If ThatsNullNum(grid.Item(lRowIndex, grid.Cols("PriceHead1").Index), 0) <> CalcSyouhizei(dHoseiPrice(0), True) Or _
                   ThatsNullNum(grid.Item(lRowIndex, grid.Cols("PriceHead2").Index), 0) <> CalcSyouhizei(dHoseiPrice(1), True) Or _
                   ThatsNullNum(grid.Item(lRowIndex, grid.Cols("PriceHead3").Index), 0) <> CalcSyouhizei(dHoseiPrice(2), True) Or _
                   ThatsNullNum(grid.Item(lRowIndex, grid.Cols("PriceHead4").Index), 0) <> CalcSyouhizei(dHoseiPrice(3), True) Then

                    grid.Item(lRowIndex, grid.Cols("PriceHead1").Index) = CalcSyouhizei(dHoseiPrice(0), True)
                    grid.Item(lRowIndex, grid.Cols("PriceHead2").Index) = CalcSyouhizei(dHoseiPrice(1), True)
                    grid.Item(lRowIndex, grid.Cols("PriceHead3").Index) = CalcSyouhizei(dHoseiPrice(2), True)
                    grid.Item(lRowIndex, grid.Cols("PriceHead4").Index) = CalcSyouhizei(dHoseiPrice(3), True)

                    mclsMinPrice.SetHeadData(ThatsNull(grid.Item(lRowIndex, "ReCode")), _
                                                 ThatsNull(grid.Item(lRowIndex, "Code")), _
                                                 ThatsNullNum(grid.Item(lRowIndex, grid.Cols("PriceHead1").Index), 0), _
                                                 ThatsNullNum(grid.Item(lRowIndex, grid.Cols("PriceHead2").Index), 0), _
                                                 ThatsNullNum(grid.Item(lRowIndex, grid.Cols("PriceHead3").Index), 0), _
                                                 ThatsNullNum(grid.Item(lRowIndex, grid.Cols("PriceHead4").Index), 0))

                End If

            End If

        End If

        If Err.Number <> 0 Then Err.Clear()

    End Sub


    '===============================================================================
    '   機      能  : コンボの初期化
    '===============================================================================
    Private Sub InitCombo()

        On Error Resume Next

        ' The second argument is the offset used by ComboMit_SelectedIndexChanged to select
        ' PriceHead1 to PriceHead4.
        _cboMit_0.Items.Add(New ClassComboBoxItem(" 標準見積書 ", 0))
        _cboMit_0.Items.Add(New ClassComboBoxItem(" 実行予算書 ", 1))

        ' The two extra estimates are offered only when their gMoveWay flags are nonzero; either
        ' can appear without the other.
        If gMoveWay(20) <> 0 Then _cboMit_0.Items.Add(New ClassComboBoxItem(" 予備見積書.1 ", 2))
        If gMoveWay(21) <> 0 Then _cboMit_0.Items.Add(New ClassComboBoxItem(" 予備見積書.2 ", 3))

        _cboMit_1.Items.Add(New ClassComboBoxItem(" 標準見積書 ", 0))
        _cboMit_1.Items.Add(New ClassComboBoxItem(" 実行予算書 ", 1))

        If gMoveWay(20) <> 0 Then _cboMit_1.Items.Add(New ClassComboBoxItem(" 予備見積書.1 ", 2))
        If gMoveWay(21) <> 0 Then _cboMit_1.Items.Add(New ClassComboBoxItem(" 予備見積書.2 ", 3))

        ' Setting the index raises SelectedIndexChanged for each selector, which fills Price1 and
        ' Price2 from PriceHead1 and runs a first Calc.
        _cboMit_0.SelectedIndex = 0
        _cboMit_1.SelectedIndex = 0

        If Err.Number <> 0 Then Err.Clear()

    End Sub

    '===============================================================================
    '   機      能  : グリッドの値更新後
    '===============================================================================
    Private Sub GridExplain_AfterEdit(ByVal sender As System.Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles gridExplain.AfterEdit

        On Error Resume Next

        Dim lMinRow As Integer
        Dim lTopRow As Integer
        Dim sTagData As String
        Dim sTagArray() As String

        With gridExplain

            ' Only input rows carry a tag, which SetResult sets to "target,input" with zero-based
            ' indexes.
            sTagData = ThatsNull(.Rows(e.Row).UserData)

            If sTagData <> "" Then

                lMinRow = e.Row
                ' The row and scroll position are saved because SetResult clears and rebuilds
                ' every row of gridExplain.
                lTopRow = .TopRow

                sTagArray = Split(sTagData, ",")
                ' Forces two elements so a tag lacking a comma still yields an index of 0 for the
                ' second part.
                ReDim Preserve sTagArray(1)

                ' Writes the edited text into the class through its two-index default property,
                ' where the first index is the rule target and the second is the input slot.
                mclsMinPrice(CInt(ThatsNullNum(sTagArray(0), 0)), CInt(ThatsNullNum(sTagArray(1), 0))) = .Item(e.Row, 1)

                mclsMinPrice.Calc()
                SetResult()

                ' Restoring scroll and selection by row number works because the rebuild produces
                ' the same row layout while the rule and its inputs are unchanged.
                .TopRow = lTopRow

                .Select(lMinRow, 1)

                .Focus()

            End If

        End With

        ' Input cells take numbers only, so the IME is switched off after each edit, on entry, on
        ' click and on every cell move.
        gridExplain.ImeMode = Windows.Forms.ImeMode.Off

        SetEnabledGrid()

        If Err.Number <> 0 Then Err.Clear()

    End Sub

    '===============================================================================
    '   機      能  : グリッドへのフォーカス時
    '===============================================================================
    Private Sub GridExplain_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles gridExplain.Enter

        On Error Resume Next

        gridExplain.ImeMode = Windows.Forms.ImeMode.Off

        SetEnabledGrid()

        If Err.Number <> 0 Then Err.Clear()

    End Sub


    '===============================================================================
    '   機      能  : グリッドのキー押下時
    '   備      考  : クリップボードチェック
    '===============================================================================
    Private Sub GridExplain_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles gridExplain.KeyDown

        On Error Resume Next

        ' Clipboard keys are passed to a shared helper with False as its third argument.
        HandleGridClipBoard(DirectCast(sender, C1FlexGrid), e, False)

        If Err.Number <> 0 Then Err.Clear()

    End Sub

    '===============================================================================
    '   機      能  : グリッドのマウスボタン押下時
    '===============================================================================
    Private Sub GridExplain_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles gridExplain.MouseDown

        On Error Resume Next

        gridExplain.ImeMode = Windows.Forms.ImeMode.Off

        SetEnabledGrid()

        If Err.Number <> 0 Then Err.Clear()

    End Sub


    '===============================================================================
    '   機      能  : グリッドの行列の移動
    '===============================================================================
    Private Sub GridExplain_RowColChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles gridExplain.RowColChange

        On Error Resume Next

        gridExplain.ImeMode = Windows.Forms.ImeMode.Off

        SetEnabledGrid()

        If Err.Number <> 0 Then Err.Clear()

    End Sub


    '===============================================================================
    '   機      能  : グリッドの更新前のチェック
    '===============================================================================
    Private Sub GridExplain_ValidateEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.ValidateEditEventArgs) Handles gridExplain.ValidateEdit

        On Error Resume Next

        With gridExplain

            ' Non-numeric text is refused with a beep and the editor stays open, so the class only
            ' ever receives numeric text.
            If Not IsNumeric(.Editor.Text) Then
                Call Beep()
                e.Cancel = True
            End If

        End With

        If Err.Number <> 0 Then Err.Clear()

    End Sub

    '===============================================================================
    '   機      能  : グリッドの使用変更
    '===============================================================================
    Private Sub SetEnabledGrid()

        On Error Resume Next

        With gridExplain

            ' Leaves editing unchanged when no cell is current, for example while gridExplain has
            ' no rows.
            If .Row < 0 Or .Row > .Rows.Count - 1 Then Exit Sub
            If .Col < 0 Or .Col > .Cols.Count - 1 Then Exit Sub

            ' Only tagged input rows can be edited; names, descriptions, results and formulas are
            ' read-only.
            If ThatsNull(.Rows(.Row).UserData) <> "" Then
                .AllowEditing = True
            Else
                .AllowEditing = False
            End If

        End With

        If Err.Number <> 0 Then Err.Clear()

    End Sub

    '===============================================================================
    '   機      能  : 計算状況の表示
    '===============================================================================
    Private Sub SetResult()

        On Error Resume Next

        Dim sTarget As String
        Dim lCompareTarget As Integer
        Dim lIndex As Integer
        Dim lTargetCount As Integer = 0
        Dim lTargetRow() As Integer = Nothing
        Dim sSubName As String
        Dim sAnswer As String
        Dim sValue() As String
        Dim dTargetPrice As Decimal
        Dim dCalcPrice As Decimal
        Dim dCalcPrice2 As Decimal
        Dim lStyle As Integer

        With grid

            ' Clears earlier flags first: empties the Outline column and restores the default text
            ' color of both price columns before the results are written again.
            SetGridText(grid, .Rows.Fixed, .Cols("Outline").Index, .Rows.Count - 1, .Cols("Outline").Index, "")

            SetGridForeColor(grid, .Rows.Fixed, .Cols("Price1").Index, .Rows.Count - 1, .Cols("Price2").Index, .ForeColor)

        End With

        With gridExplain

            ' BeginUpdate and EndUpdate hold painting while all rows are rebuilt.
            .BeginUpdate()

            ' Saves the scroll position so it can be restored after the rebuild.
            lStyle = .TopRow

            ' gridExplain has no fixed rows, so this removes every row.
            .Rows.Count = .Rows.Fixed

            ' With no rule chosen (-1), gridExplain stays empty and no main-grid row is flagged.
            If mclsMinPrice.BigIndex > -1 Then

                .Rows.Count = .Rows.Count + 1

                ' The rule name is shown both in lblRule and in the first row.
                sTarget = mclsMinPrice.GetData("MainName", 0, 0)

                lblRule.Text = sTarget

                .Item(.Rows.Count - 1, 0) = "名称"
                .Item(.Rows.Count - 1, 1) = sTarget

                .AutoSizeRow(.Rows.Count - 1)

                ' A 2-pixel row filled with the window text color serves as a separator line.
                .Rows.Count = .Rows.Count + 1
                SetGridBackColor(gridExplain, .Rows.Count - 1, 0, .Rows.Count - 1, .Cols.Count - 1, SystemColors.WindowText)
                .Rows(.Rows.Count - 1).Height = 2

                ' Rule targets are numbered from 1 when read from the class, and the tags written
                ' below store them zero-based.
                For lCompareTarget = 1 To mclsMinPrice.SubCount

                    .Rows.Count = .Rows.Count + 1

                    sSubName = mclsMinPrice.GetData("SubName", lCompareTarget, 0)

                    .Item(.Rows.Count - 1, 0) = "基準名"
                    .Item(.Rows.Count - 1, 1) = sSubName

                    sTarget = mclsMinPrice.GetData("CompareTargetRecode", lCompareTarget, 0)

                    ' CompareTargetRecode holds comma-separated recodes; the matching main-grid
                    ' rows are the ones flagged when this target has an answer.
                    Call GetTargetRow(sTarget, lTargetRow, lTargetCount)

                    For lIndex = 1 To 3

                        sTarget = mclsMinPrice.GetData("InputValue" & lIndex, lCompareTarget, 0)

                        ' Each input is stored as "label<tab>value<tab>description"; forcing three
                        ' elements lets a shorter string yield empty parts instead of failing.
                        sValue = Split(sTarget, vbTab)

                        ReDim Preserve sValue(2)

                        ' Inputs stop at the first one with an empty label, so there are at most
                        ' three.
                        If Len(sValue(0)) = 0 Then Exit For

                        .Rows.Count = .Rows.Count + 1

                        .Item(.Rows.Count - 1, 0) = sValue(0)
                        .Item(.Rows.Count - 1, 1) = sValue(1)

                        ' The tag links the row to the class slot; target 2, input 1 gives "1,0",
                        ' which GridExplain_AfterEdit writes back.
                        .Rows(.Rows.Count - 1).UserData = lCompareTarget - 1 & "," & lIndex - 1

                        SetGridStyle(gridExplain, .Rows.Count - 1, 1, "Nidan")

                        ' A description row is added only when the third part is present.
                        If Len(sValue(2)) > 0 Then
                            .Rows.Count = .Rows.Count + 1
                            .Item(.Rows.Count - 1, 0) = "説明"
                            .Item(.Rows.Count - 1, 1) = sValue(2)
                        End If

                    Next lIndex

                    .AutoSizeRow(.Rows.Count - 1)


                    ' Missing values read as 0.
                    dTargetPrice = ThatsNullNum(mclsMinPrice.GetData("TargetPrice", lCompareTarget, 0), 0)
                    dCalcPrice = ThatsNullNum(mclsMinPrice.GetData("CalcPrice", lCompareTarget, 0), 0)
                    dCalcPrice2 = ThatsNullNum(mclsMinPrice.GetData("CalcPrice2", lCompareTarget, 0), 0)

                    .Rows.Count = .Rows.Count + 1
                    .Item(.Rows.Count - 1, 0) = "基準額"
                    .Item(.Rows.Count - 1, 1) = mclsMinPrice.GetData("CompareTarget", lCompareTarget, 0) & " = " & TenChaun(dCalcPrice) & "　"

                    ' A second reference amount is shown only when CalcPrice2 is nonzero.
                    If dCalcPrice2 <> 0 Then
                        .Item(.Rows.Count - 1, 1) &= "  " & mclsMinPrice.GetData("CompareTarget2", lCompareTarget, 0) & " = " & TenChaun(dCalcPrice2) & "　"
                    End If

                    .AutoSizeRow(.Rows.Count - 1)

                    .Rows.Count = .Rows.Count + 1
                    .Item(.Rows.Count - 1, 0) = "判断基準"

                    ' An empty answer means the target passes and shows "◎"; any text is shown as
                    ' the answer and flags the target rows.
                    sAnswer = mclsMinPrice.GetData("Answer", lCompareTarget, 0)

                    If Len(sAnswer) = 0 Then
                        .Item(.Rows.Count - 1, 1) = "◎"
                    Else
                        .Item(.Rows.Count - 1, 1) = sAnswer
                        SetGridForeColor(gridExplain, .Rows.Count - 1, 1, 0, 0, Color.Red)

                        ' Each flagged main-grid row is unhidden, gets the answer and rule name in
                        ' Outline, and has its prices colored red; when several targets flag one
                        ' row, the last one's Outline text remains.
                        For lIndex = 0 To lTargetCount - 1

                            grid.Rows(lTargetRow(lIndex)).Visible = True

                            grid.Item(lTargetRow(lIndex), grid.Cols("Outline").Index) = sAnswer & " " & sSubName
                            SetGridForeColor(grid, lTargetRow(lIndex), grid.Cols("Price1").Index, lTargetRow(lIndex), grid.Cols("Price2").Index, Color.Red)

                        Next lIndex
                    End If

                    ' The bid amount is compared with CalcPrice only; a TargetPrice of 900 and a
                    ' CalcPrice of 1000 append " < 基準額".
                    .Item(.Rows.Count - 1, 1) = .Item(.Rows.Count - 1, 1) & "　入札用見積書:" & TenChaun(dTargetPrice) & "" & _
                                                            IIf(dTargetPrice < dCalcPrice, " < 基準額", IIf(dTargetPrice > dCalcPrice, " > 基準額", " = 基準額")) & _
                                                            ":" & TenChaun(dCalcPrice)

                    .AutoSizeRow(.Rows.Count - 1)

                    .Rows.Count = .Rows.Count + 1
                    .Item(.Rows.Count - 1, 0) = "計算式"
                    .Item(.Rows.Count - 1, 1) = mclsMinPrice.GetData("FormulaCalc", lCompareTarget, 0) & _
                                                "= " & _
                                                mclsMinPrice.GetData("FormulaResult", lCompareTarget, 0)

                    For lIndex = 1 To 9

                        sTarget = mclsMinPrice.GetData("FormulaCalc", lCompareTarget, lIndex)

                        If Len(sTarget) > 0 Then
                            .Item(.Rows.Count - 1, 1) = .Item(.Rows.Count - 1, 1) & vbCrLf & _
                                                        sTarget & "= " & mclsMinPrice.GetData("FormulaResult", lCompareTarget, lIndex)

                        End If

                    Next lIndex

                    .AutoSizeRow(.Rows.Count - 1)

                    ' Closes each target's block with another separator line.
                    .Rows.Count = .Rows.Count + 1
                    SetGridBackColor(gridExplain, .Rows.Count - 1, 0, .Rows.Count - 1, .Cols.Count - 1, SystemColors.WindowText)
                    .Rows(.Rows.Count - 1).Height = 2

                Next lCompareTarget

                ' The scroll position is restored before EndUpdate, so the rebuild does not
                ' visibly jump.
                .TopRow = lStyle

            End If

            .EndUpdate()

            .AutoSizeCol(0)

        End With

    End Sub

    '================================================================================
    '機能：カンマ区切りの行番号から、ターゲットのリストを獲得
    '
    '
    '引数：sValue                       - カンマ区切りの行番号
    '      lTargetRow                   - 行番号格納域（戻り）
    '      lTargetCount                 - 行数（戻り）
    '
    '戻値：なし
    '================================================================================
    Private Sub GetTargetRow(ByVal sValue As String, ByRef lTargetRow() As Integer, ByRef lTargetCount As Integer)

        On Error Resume Next

        Dim lIndex As Integer
        Dim lFindRow As Integer
        Dim sVal() As String

        ' Resets the outputs so a list with no matches returns a count of 0; callers must loop by
        ' the count, because the array keeps one unused element.
        lTargetCount = 0
        ReDim lTargetRow(0)

        sVal = Split(sValue, ",")


        For lIndex = 0 To UBound(sVal)

            ' Each recode is matched exactly against the main grid's Recode column; recodes with
            ' no row are skipped, so "4001,5000" with both present gives a count of 2 and their
            ' two row indexes.
            lFindRow = grid.FindRow(sVal(lIndex), 0, grid.Cols("Recode").Index, True, True, False)

            If lFindRow > -1 Then

                lTargetCount = lTargetCount + 1
                ' The array grows by one for each match and keeps the order of the list.
                ReDim Preserve lTargetRow(lTargetCount - 1)
                lTargetRow(lTargetCount - 1) = lFindRow

            End If

        Next lIndex

        If Err.Number <> 0 Then Err.Clear()

    End Sub

End Class
