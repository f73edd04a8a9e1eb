' A dialog for choosing one option from each of two lists read from the Expenses table, marking
' which technician rows count toward the normal and SI totals, and entering technician quantities
' and unit prices. The three grids are built first, in a fixed order, and two fixed technician
' rows are added. Only then are saved choices read back through
' dlgExpCalc.GetStructureKikiKansetu, because that read finds rows by their Sml and Code values.
' On OK the choices go back through dlgExpCalc.SetStructureKikiKansetu and the prices are saved.
' GetNumGijyutusya lets a caller run the same setup with "INIT" and then read quantities by row
' code without showing the form.
Imports C1.Win.C1FlexGrid
Imports VB = Microsoft.VisualBasic

Friend Class DialogExpCalcKiki
        Inherits System.Windows.Forms.Form

        '技術者間接費の代価コード
        Dim msGijyutuCode(1) As String
        ''' <summary>
        ''' When True, Load skips ReadSetting and both price reads and calls ReadInitQuant instead.
        ''' Every non-"INIT" call to GetNumGijyutusya resets it to False.
        ''' </summary>
        Private mbNotReadSetting As Boolean

        Friend WriteOnly Property NotReadSetting() As Boolean
            Set
                ' Most routines here use this pattern: a runtime error moves on to the next
                ' statement, and the trailing check clears Err so the caller never sees the
                ' failure.
                On Error Resume Next
                mbNotReadSetting = Value
                If Err.Number <> 0 Then Err.Clear()
            End Set
        End Property
        ''' <summary>
        ''' When set before the form is shown, Load moves the form two screen heights down, off the
        ''' primary screen, while its setup still runs.
        ''' </summary>
        Private mbHideMode As Boolean = False
        Friend WriteOnly Property HideMode() As Boolean
            Set
                On Error Resume Next
                mbHideMode = Value
                If Err.Number <> 0 Then Err.Clear()
            End Set
        End Property



    '＝＝＝［技術・技術員］＝＝＝============================================================================================

    '******************************************************************************************************
    'サブルーチン:指定行の品数量データを取得する（設備等設置調整工の時は合計を求める）
    '******************************************************************************************************
    Friend Sub GetNumGijyutusya(ByRef sValCode As String, ByRef c() As Decimal, ByRef sCodeA As String, ByRef sCodeB As String)
        ' Works in three modes chosen by sValCode. An empty string returns at once. "INIT" builds
        ' the grids and loads saved settings without showing the form. Any other value is looked
        ' up as a row Code in gridGijyutu, and that row's quantities and codes are returned
        ' through the ByRef arguments.
        On Error Resume Next

        ' Gives the caller eight zeroed elements (0 to 7). So an empty code, or a code that
        ' matches no row, returns all zeros and leaves sCodeA and sCodeB as passed in.
        ReDim c(7)
        Dim myRow As Integer
        '
        If VB.Len(sValCode) = 0 Then
            Exit Sub
            '
        ElseIf sValCode = "INIT" Then

            ' Follows the same order as Load. Unlike Load, it always calls ReadSetting whatever
            ' mbNotReadSetting holds, and it never reads the two unit prices.
            msGijyutuCode(0) = "8103050010"
            msGijyutuCode(1) = "8103050020"
            Call InitGridSetubiList()
            Call InitGridKikiHosei()
            Call InitGridGijyutusya()
            Call EmulateCalcNumGijyutusya()
            Call ReadSetting()
            '
        Else
            mbNotReadSetting = False

            If True Then
                With gridGijyutu
                    ' Case-sensitive, full-match search of the Code column from row 0 with no
                    ' wrap. It returns -1 when nothing matches, and then the zeros from ReDim
                    ' stand.
                    myRow = .FindRow(sValCode, 0, .Cols("Code").Index, True, True, False)
                    If myRow > -1 Then
                        ' The first four slots all take Q1 and the last four all take QS1; the
                        ' hidden Q2–Q4 and QS2–QS4 columns are not read. For example, Q1 = 2 and
                        ' QS1 = 1 give c = {2,2,2,2,1,1,1,1}. A blank cell gives the fallback 0.
                        c(0) = ThatsNullNum(.Item(myRow, "Q1"), 0)
                        c(1) = ThatsNullNum(.Item(myRow, "Q1"), 0)
                        c(2) = ThatsNullNum(.Item(myRow, "Q1"), 0)
                        c(3) = ThatsNullNum(.Item(myRow, "Q1"), 0)
                        c(4) = ThatsNullNum(.Item(myRow, "QS1"), 0)
                        c(5) = ThatsNullNum(.Item(myRow, "QS1"), 0)
                        c(6) = ThatsNullNum(.Item(myRow, "QS1"), 0)
                        c(7) = ThatsNullNum(.Item(myRow, "QS1"), 0)
                        sCodeA = ThatsNull(.Item(myRow, "CodeA"))
                        sCodeB = ThatsNull(.Item(myRow, "CodeB"))
                    End If
                End With
            End If

            If Err.Number <> 0 Then Err.Clear()
        End If
    End Sub

    Private Sub ButtonCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
            On Error Resume Next
            ' Assigning DialogResult closes the form when it is shown modally, and nothing is
            ' saved on this path.
            DialogResult = System.Windows.Forms.DialogResult.Cancel
            If Err.Number <> 0 Then Err.Clear()
        End Sub

        Private Sub ButtonOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click
            On Error Resume Next

            Dim iKikiKansetu1 As Integer
            Dim iKikiKansetu2 As Integer
            Dim sKikiKansetu1Code() As String
            Dim sKikiKansetu2Code() As String
            Dim sCode As String
            Dim iRow As Integer
            Dim i As Integer
            Dim iCnt1 As Integer
            Dim iCnt2 As Integer
            Dim d1 As Decimal
            Dim C() As Decimal
            Dim QS() As Decimal
            Dim C2() As Decimal
            Dim QS2() As Decimal
            Dim kikiKanri As Decimal

            ' This loop has no Exit For, so the Sml of the last row whose Value is "1" wins.
            ' HandleGridLikeOptionChange keeps at most one such row. If no row is marked,
            ' iKikiKansetu1 stays 0.
            With gridSetubiList
                For i = .Rows.Fixed To .Rows.Count - 1
                    If .Item(i, "Value") = "1" Then
                        iKikiKansetu1 = .Item(i, "Sml")
                    End If
                Next
            End With

            ' Stops at the first marked row. As in the list above, no marked row leaves the value
            ' at 0.
            With gridKikiHosei
                For i = .Rows.Fixed To .Rows.Count - 1
                    If .Item(i, "Value") = "1" Then
                        iKikiKansetu2 = .Item(i, "Sml")
                        Exit For
                    End If
                Next
            End With

            ' Each array starts with one element, so the callee always receives at least index 0
            ' even when no row is checked. ReadSetting relies on that when it reads C(0), QS(0),
            ' C2(0) and QS2(0).
            iCnt1 = 0
            iCnt2 = 0
            ReDim sKikiKansetu1Code(0)
            ReDim C(0), QS(0)
            ReDim sKikiKansetu2Code(0)
            ReDim C2(0), QS2(0)
            With gridGijyutu
                ' Truncates the grid to the header plus the two rows added by
                ' EmulateCalcNumGijyutusya. Row 1 takes its quantities from txtSetubiMan0/1 and
                ' row 2 from txtSetubiMan2/3, because the grid itself blocks editing of Q1 and
                ' QS1.
                .Rows.Count = 3
                .Item(1, "Q1") = ThatsNullNum(txtSetubiMan0.Text, 0)
                .Item(1, "QS1") = ThatsNullNum(txtSetubiMan1.Text, 0)
                .Item(2, "Q1") = ThatsNullNum(txtSetubiMan2.Text, 0)
                .Item(2, "QS1") = ThatsNullNum(txtSetubiMan3.Text, 0)

                ' Each row checked in Chk1 appends its code, Q1 and QS1 at the same index of the
                ' first three arrays; Chk2 rows go to the second set. With the default checks and
                ' boxes 3, 1, 2, 0, the first set is {"990000000000001"}, {3}, {1} and the second
                ' is {"990000000000002"}, {2}, {0}.
                For iRow = .Rows.Fixed To .Rows.Count - 1
                    '設備等調整工単価の場合
                    If .GetCellCheck(iRow, .Cols("Chk1").Index) = CheckEnum.Checked Then
                        iCnt1 = iCnt1 + 1
                        ' ReDim Preserve grows the array by one and keeps earlier entries. The
                        ' first match just reuses the pre-sized element 0.
                        ReDim Preserve sKikiKansetu1Code(iCnt1 - 1)
                        ReDim Preserve C(iCnt1 - 1)
                        ReDim Preserve QS(iCnt1 - 1)
                        sKikiKansetu1Code(iCnt1 - 1) = .Item(iRow, "Code")
                        C(iCnt1 - 1) = .Item(iRow, "Q1")
                        QS(iCnt1 - 1) = .Item(iRow, "QS1")
                    End If
                    If .GetCellCheck(iRow, .Cols("Chk2").Index) = CheckEnum.Checked Then
                        iCnt2 = iCnt2 + 1
                        ReDim Preserve sKikiKansetu2Code(iCnt2 - 1)
                        ReDim Preserve C2(iCnt2 - 1)
                        ReDim Preserve QS2(iCnt2 - 1)
                        sKikiKansetu2Code(iCnt2 - 1) = .Item(iRow, "Code")
                        C2(iCnt2 - 1) = .Item(iRow, "Q1")
                        QS2(iCnt2 - 1) = .Item(iRow, "QS1")
                    End If
                Next
            End With

            '機器管理費の補正率
            kikiKanri = ThatsNullNum(txtKikiHosei.Text, 0)

            ' Argument order mirrors GetStructureKikiKansetu in ReadSetting, with kikiKanri in the
            ' slot ReadSetting reads as d1. kikiKanri comes from txtKikiHosei, which
            ' GridKikiHosei_Click fills with the selected correction row's Hosei text. It holds
            ' the edited Sml-4 value only while that row is selected.
            Call dlgExpCalc.SetStructureKikiKansetu(iKikiKansetu1, iKikiKansetu2, sKikiKansetu1Code, sKikiKansetu2Code, kikiKanri, C, QS, C2, QS2)

            '機器単体費の追加
            Call SaveKikiTantaiPrice()
            ' Both price saves run before DialogResult is set, because setting it closes the form.
            Call SaveKikiRoumuPrice()
            DialogResult = DialogResult.OK    'この式でフォームは閉じる
            If Err.Number <> 0 Then Err.Clear()
        End Sub

        Private Sub DialogExpCalcKiki_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
            On Error Resume Next

            'ヘルププロバイダの設定
            hlp.HelpNamespace = gsAppPath & "Help\MinPrice.chm"
            hlp.SetHelpNavigator(Me, HelpNavigator.TopicId)
            hlp.SetHelpKeyword(Me, CStr(1))	 '0だと目次が開いてしまう．

            ' Same build order as the "INIT" path. The option lists and the technician grid must
            ' exist before ReadSetting searches them by Sml and Code.
            msGijyutuCode(0) = "8103050010"
            msGijyutuCode(1) = "8103050020"

            Call InitGridSetubiList()
            Call InitGridKikiHosei()
            Call InitGridGijyutusya()
            Call EmulateCalcNumGijyutusya()

            ' The saved structure and both unit prices are read only when the caller has not set
            ' NotReadSetting. Otherwise ReadInitQuant runs and the grids keep their defaults.
            If mbNotReadSetting = False Then
                Call ReadSetting()
                Call ReadKikiTantaiPrice()
                Call ReadKikiRoumuPrice()

            Else
                Call ReadInitQuant()

            End If

            ' Adding twice the primary screen height to Top puts the form below the visible area.
            If mbHideMode Then Me.Top = Me.Top + Screen.PrimaryScreen.Bounds.Height * 2

            If Err.Number <> 0 Then Err.Clear()

        End Sub

        '----------------------------------------------------------------------------------
        '※以下は変更してはいけない（フレックスグリッド）
        '----------------------------------------------------------------------------------

        '******************************************************************************************************
        'サブルーチン:［技術者間接］グリッドの初期表示
        '******************************************************************************************************
        Private Sub InitGridGijyutusya()
            On Error Resume Next
            '
            Dim i As Integer
            '
            With gridGijyutu
                ' Rows.Count = 1 with one fixed row leaves only the header, so a rebuild starts
                ' from no data rows. The 15 named columns place Q1..QS4 at indexes 5–12. CalcTotal
                ' walks those eight slots into its arrays of size 8.
                .Rows.Count = 1
                .Cols.Count = 15
                .Rows.Fixed = 1
                .Cols.Fixed = 1
                .Cols(0).Name = "Code"
                .Cols(1).Name = "Chk1"
                .Cols(2).Name = "Chk2"
                .Cols(3).Name = "Name"
                .Cols(4).Name = "Stand"
                .Cols(5).Name = "Q1"
                .Cols(6).Name = "Q2"
                .Cols(7).Name = "Q3"
                .Cols(8).Name = "Q4"
                .Cols(9).Name = "QS1"
                .Cols(10).Name = "QS2"
                .Cols(11).Name = "QS3"
                .Cols(12).Name = "QS4"
                .Cols(13).Name = "CodeA"
                .Cols(14).Name = "CodeB"
                '
                .Item(0, "Code") = "Code"
                .Item(0, "Chk1") = "対象"
                .Item(0, "Chk2") = "SI" & vbCrLf & "対象"
                .Item(0, "Name") = "名称"
                .Item(0, "Stand") = "規格"
                .Item(0, "Q1") = "技術者数"
                .Item(0, "QS1") = "技術員数"
                Call SetGridAllColTextAlignFixed(.Cols, TextAlignEnum.CenterCenter)
                .Cols("Name").TextAlign = TextAlignEnum.LeftCenter
                .Cols("Stand").TextAlign = TextAlignEnum.LeftCenter
                .Cols("Code").Visible = False
                .Cols("Chk1").Width = 33
                .Cols("Chk2").Width = 33
                ' Name and Stand share what is left of the client width after 4 × 34, 50 and the
                ' scrollbar. For example, a 600-pixel client with a 17-pixel scrollbar gives (600
                ' − 136 − 50 − 17) / 2 = 198.5 for each.
                .Cols("Name").Width = (.ClientSize.Width - 34 * 4 - 50 - SystemInformation.VerticalScrollBarWidth) / 2
                .Cols("Stand").Width = (.ClientSize.Width - 34 * 4 - 50 - SystemInformation.VerticalScrollBarWidth) / 2
                .Cols("Q1").Width = 60
                .Cols("Q2").Visible = False
                .Cols("Q3").Visible = False
                .Cols("Q4").Visible = False
                .Cols("QS1").Width = 60
                .Cols("QS2").Visible = False
                .Cols("QS3").Visible = False
                .Cols("QS4").Visible = False
                .Cols("CodeA").Visible = False
                .Cols("CodeB").Visible = False
                ' Doubled header height makes room for the two-line Chk2 caption built with
                ' vbCrLf.
                .Rows(0).Height = .Rows(0).HeightDisplay * 2
                .ScrollBars = ScrollBars.Both
                .Enabled = True
                .AllowEditing = True
                .AllowResizing = AllowResizingEnum.Columns
                .Cols.MinSize = 10
                ' Frozen is set to Chk2's index, 2, so the Chk1 and Chk2 columns after the fixed
                ' Code column stay in view when scrolling sideways.
                .Cols.Frozen = .Cols("Chk2").Index
            End With

            ' The total grid has no fixed rows. Row 0 shows Chk1 totals and row 1 shows Chk2
            ' totals. It copies name, alignment, visibility and displayed width from gridGijyutu
            ' column by column, so each total lines up under its column and CalcTotal can write by
            ' the same index.
            With gridGijyutuTotal
                .Rows.Count = 2
                .Cols.Count = gridGijyutu.Cols.Count
                .Rows.Fixed = 0
                .Cols.Fixed = 0
                '
                For i = 0 To .Cols.Count - 1
                    .Cols(i).TextAlign = gridGijyutu.Cols(i).TextAlign
                    .Cols(i).Name = gridGijyutu.Cols(i).Name
                    .Cols(i).Visible = gridGijyutu.Cols(i).Visible
                    .Cols(i).Width = gridGijyutu.Cols(i).WidthDisplay
                Next
                ' The label is written across the Chk1 to Stand columns of each row. Free merging
                ' then joins those equal cells into one span.
                Call SetGridText(gridGijyutuTotal, 0, .Cols("Chk1").Index, 0, .Cols("Stand").Index, "対象数量合計")
                Call SetGridText(gridGijyutuTotal, 1, .Cols("Chk1").Index, 1, .Cols("Stand").Index, "対象数量合計（SI：システム・インテグレーション）")
                .AllowMerging = AllowMergingEnum.Free
                Call SetGridAllRowAllowMerging(.Rows, True)
                ' The height is two rows plus the control's border (Height − ClientSize.Height).
                ' The grid sits flush with the bottom of fraSetubi, and gridGijyutu is then
                ' shortened to stop 6 pixels above it.
                .Height = .Rows(0).HeightDisplay + .Rows(1).HeightDisplay + (.Height - .ClientSize.Height)
                .Top = fraSetubi.Top + fraSetubi.Height - .Height
                '
                gridGijyutu.Height = .Top - gridGijyutu.Top - 6
            End With
            '
            If Err.Number <> 0 Then Err.Clear()
        End Sub

        '******************************************************************************************************
        'サブルーチン:［技術者間接］グリッドのＹ行について各金額を計算し，合計に反映させる
        '******************************************************************************************************
        Private Sub GridGijyutu_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles gridGijyutu.AfterEdit
            On Error Resume Next
            Dim iColCheck As Integer
            With gridGijyutu
                ' Only checkbox cells reach this point, because StartEdit cancels every other
                ' edit. Checking Chk1 clears Chk2 in the same row, and the reverse. So a user edit
                ' never leaves a row counted in both totals.
                If .GetCellCheck(e.Row, e.Col) = CheckEnum.Checked Then
                    Select Case e.Col
                        Case .Cols("Chk1").Index
                            iColCheck = .Cols("Chk2").Index
                        Case .Cols("Chk2").Index
                            iColCheck = .Cols("Chk1").Index
                    End Select
                    Dim myRange As CellRange = .GetCellRange(e.Row, iColCheck)
                    myRange.Checkbox = CheckEnum.Unchecked
                End If
            End With
            Call CalcTotal()
            If Err.Number <> 0 Then Err.Clear()
        End Sub

        '******************************************************************************************************
        'サブルーチン:［技術者間接］グリッドの編集スタート制御（チェックボックスのないセルは，編集無効）
        '******************************************************************************************************
        Private Sub GridGijyutu_StartEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles gridGijyutu.StartEdit
            On Error Resume Next
            ' Cancels the edit for any cell without a checkbox. Only the Chk1 and Chk2 cells given
            ' checkboxes by EmulateCalcNumGijyutusya or ReadSetting can be edited here. Quantities
            ' come from the text boxes instead.
            e.Cancel = (gridGijyutu.GetCellCheck(e.Row, e.Col) = CheckEnum.None)
            If Err.Number <> 0 Then Err.Clear()
        End Sub

        '******************************************************************************************************
        'サブルーチン:技術者間接の合計の金額を計算する
        '******************************************************************************************************
        Private Sub CalcTotal()
            On Error Resume Next
            Dim i As Integer
            Dim j As Integer
            Dim A1(7) As Decimal    '品数量合計
            Dim A2(7) As Decimal    '品数量合計（SI)
            Dim myC1 As Integer
            Dim myC2 As Integer
            Dim myCS1 As Integer
            Dim myCS2 As Integer

            ' Columns 1 and 2 are Chk1 and Chk2 by the order set in InitGridGijyutusya. Each
            ' checked row adds columns Q1..QS4 (indexes 5–12) into A1 or A2 at offset j − 5. For
            ' example, two Chk1 rows with Q1 of 3 and 2 give A1(0) = 5.
            With gridGijyutu
                '品数量の合計を求める
                For i = .Rows.Fixed To .Rows.Count - 1

                    If .GetCellCheck(i, 1) = CheckEnum.Checked Then

                        myC1 = .Cols("Q1").Index
                        myC2 = .Cols("QS4").Index
                        For j = myC1 To myC2
                            A1(j - .Cols("Q1").Index) = A1(j - .Cols("Q1").Index) + .Item(i, j)
                        Next
                    End If
                    '
                    If .GetCellCheck(i, 2) = CheckEnum.Checked Then
                        myCS1 = .Cols("Q1").Index
                        myCS2 = .Cols("QS4").Index
                        For j = myCS1 To myCS2
                            A2(j - .Cols("Q1").Index) = A2(j - .Cols("Q1").Index) + .Item(i, j)
                        Next
                    End If

                Next

                ' サマリー表の出力
                Dim myCol1 As Integer
                Dim myCol2 As Integer
                myCol1 = .Cols("Q1").Index
                myCol2 = .Cols("QS4").Index
                ' Writes each sum to the same column index of the total grid, prefixed by j
                ' spaces. Q1 at index 5 gets five leading spaces before the TenChaun text, and QS4
                ' at index 12 gets twelve.
                For j = myCol1 To myCol2
                    gridGijyutuTotal.Item(0, j) = Space(j) & TenChaun(A1(j - .Cols("Q1").Index))
                    gridGijyutuTotal.Item(1, j) = Space(j) & TenChaun(A2(j - .Cols("Q1").Index))
                    '
                Next
            End With
            If Err.Number <> 0 Then Err.Clear()
        End Sub

        ''******************************************************************************************************
        'サブルーチン:［設備種類］グリッドの初期表示
        '******************************************************************************************************
        Private Sub InitGridSetubiList()
            On Error Resume Next
            Dim iData As Integer
            Dim i As Integer
            Dim iSml As Decimal
            '
            Dim mySQL As String
            With gridSetubiList
                ' No fixed rows, so every row is an option. Sml and Value have zero width and stay
                ' hidden. Value holds 1 for the selected row and 0 otherwise.
                .Rows.Count = 0
                .Rows.Fixed = 0
                .Cols.Count = 5
                .Cols.Fixed = 2
                .Styles.Normal.Border.Style = BorderStyleEnum.None
                .ExtendLastCol = True
                .ScrollBars = ScrollBars.None
                .Cols(0).Name = "Sml"
                .Cols("Sml").Width = 0
                .Cols(1).Name = "Value"
                .Cols("Value").Width = 0
                .Cols(2).Name = "Opt"
                .Cols("Opt").Width = 20
                .Cols(3).Name = "Name"
                .Cols("Name").Width = 1
                .Cols(4).Name = "ToolTip"
                .Cols("ToolTip").Width = 0
                '
                mySQL = "SELECT Sml, 経費Name, 経費ToolTip" _
                        & " FROM Expenses" _
                        & " WHERE [Big] = 1" _
                        & " And [Mdl] = 35" _
                        & " ORDER BY [ID] ;"
                '
                Using tbl = gclsDbExp.DataTable(mySQL)

                    If Not tbl Is Nothing AndAlso tbl.Rows.Count > 0 Then
                        For iData = 0 To (tbl.Rows.Count - 1)
                            iSml = ThatsNullNum(tbl.Rows(iData)("Sml"), 0)
                            ' Only Sml values from 1 to 98 become rows; any other value, including
                            ' a null read as 0, is skipped.
                            If iSml >= 1 AndAlso iSml <= 98 Then
                                gridSetubiList.Rows.Count = gridSetubiList.Rows.Count + 1
                                gridSetubiList.Item(gridSetubiList.Rows.Count - 1, gridSetubiList.Cols("Sml").Index) = ThatsNullNum(tbl.Rows(iData)("Sml"), 0)
                                ' Every row starts unselected; ReadSetting or a click decides
                                ' which one is set to 1.
                                gridSetubiList.Item(gridSetubiList.Rows.Count - 1, gridSetubiList.Cols("Value").Index) = 0
                                gridSetubiList.Item(gridSetubiList.Rows.Count - 1, "Name") = ThatsNull(tbl.Rows(iData)("経費Name"))
                                gridSetubiList.Item(gridSetubiList.Rows.Count - 1, gridSetubiList.Cols("ToolTip").Index) = ThatsNull(tbl.Rows(iData)("経費ToolTip"))
                            End If
                        Next iData
                    End If
                End Using

                ' Row heights and grid height are only adjusted when there are at least two rows.
                ' With one row or none, the grid keeps its designer size.
                If gridSetubiList.Rows.Count - 1 > gridSetubiList.Rows.Fixed Then
                    Call SetGridImageAlign(gridSetubiList, .Rows.Fixed, .Cols("Opt").Index, .Rows.Count - 1, .Cols("Opt").Index, ImageAlignEnum.CenterCenter)
                    ' 行数でそれぞれの行の高さを分割する
                    Call SetGridAllRowHeight(.Rows, .ClientSize.Height / .Rows.Count)
                    .Height = .Rows(0).HeightDisplay * .Rows.Count
                End If
                '
                Call SetGridAllColTextAlign(.Cols, TextAlignEnum.LeftCenter)
            End With
            If Err.Number <> 0 Then Err.Clear()
        End Sub
        '
        Private Sub InitGridKikiHosei()
            On Error Resume Next
            Dim iData As Integer
            Dim i As Integer
            Dim iSml As Decimal
            '
            Dim mySQL As String
            With gridKikiHosei
                .Rows.Count = 0
                .Rows.Fixed = 0
                .Cols.Count = 6
                .Cols.Fixed = 2
                .Styles.Normal.Border.Style = BorderStyleEnum.None
                .ExtendLastCol = True
                .ScrollBars = ScrollBars.None
                .Cols(0).Name = "Sml"
                .Cols("Sml").Width = 0
                .Cols(1).Name = "Value"
                .Cols("Value").Width = 0
                .Cols(2).Name = "Opt"
                .Cols("Opt").Width = 20
                .Cols(3).Name = "Name"
                .Cols("Name").Width = 1
                .Cols(4).Name = "ToolTip"
                .Cols("ToolTip").Width = 0
                ' Holds the Field1 value of each row. It is shown in and edited through
                ' txtKikiHosei, not in the grid.
                .Cols(5).Name = "Hosei"
                .Cols("Hosei").Width = 0
                '
                mySQL = "SELECT Sml, 経費Name, 経費ToolTip, Field1" _
                        & " FROM Expenses" _
                        & " WHERE [Big] = 1" _
                        & " And [Mdl] = 37" _
                        & " ORDER BY [ID] ;"
                '
                Using tbl = gclsDbExp.DataTable(mySQL)

                    If Not tbl Is Nothing AndAlso tbl.Rows.Count > 0 Then
                        '
                        For iData = 0 To (tbl.Rows.Count - 1)
                            iSml = ThatsNullNum(tbl.Rows(iData)("Sml"), 0)
                            If iSml >= 1 AndAlso iSml <= 98 Then
                                gridKikiHosei.Rows.Count = gridKikiHosei.Rows.Count + 1
                                gridKikiHosei.Item(gridKikiHosei.Rows.Count - 1, "Sml") = ThatsNullNum(tbl.Rows(iData)("Sml"), 0)
                                gridKikiHosei.Item(gridKikiHosei.Rows.Count - 1, "Value") = 0
                                gridKikiHosei.Item(gridKikiHosei.Rows.Count - 1, "Name") = ThatsNull(tbl.Rows(iData)("経費Name"))
                                gridKikiHosei.Item(gridKikiHosei.Rows.Count - 1, "ToolTip") = ThatsNull(tbl.Rows(iData)("経費ToolTip"))
                                gridKikiHosei.Item(gridKikiHosei.Rows.Count - 1, "Hosei") = ThatsNull(tbl.Rows(iData)("Field1"))
                            End If
                        Next iData
                    End If
                End Using

                If gridKikiHosei.Rows.Count - 1 > gridKikiHosei.Rows.Fixed Then
                    ' Past four rows, the grid, its frames and the form each grow by 16 pixels per
                    ' extra row. For example, 6 rows add 32 pixels.
                    If gridKikiHosei.Rows.Count > 4 Then
                        Dim A As Integer
                        A = 16 * (gridKikiHosei.Rows.Count - 4)
                        gridKikiHosei.Height += A
                        fraKikiHosei.Height += A
                        fraKikiTantai.Height += A
                        fraKiki.Height += A
                        Me.Height += A
                    End If

                    Call SetGridImageAlign(gridKikiHosei, .Rows.Fixed, .Cols("Opt").Index, .Rows.Count - 1, .Cols("Opt").Index, ImageAlignEnum.CenterCenter)
                    ' 行数でそれぞれの行の高さを分割する
                    Call SetGridAllRowHeight(.Rows, .ClientSize.Height / .Rows.Count)
                    .Height = .Rows(0).HeightDisplay * .Rows.Count
                End If

                ' The text box stays disabled until the row whose Sml is 4 is selected in
                ' GridKikiHosei_Click.
                txtKikiHosei.Enabled = False
                Call SetGridAllColTextAlign(.Cols, TextAlignEnum.LeftCenter)
            End With
            If Err.Number <> 0 Then Err.Clear()
        End Sub

        '******************************************************************************************************
        'サブルーチン:[工種・種別・種類・細別]グリッドのオプションフィールドのイメージを設定する
        '******************************************************************************************************
        Private Sub HandleGridLikeOptionSetImage(ByRef grid As _
        C1.Win.C1FlexGrid.C1FlexGrid)
            On Error Resume Next
            Dim row As Integer
            Dim iImgECheck As Integer
            Dim iImgEUncheck As Integer
            With grid
                ' Works on any grid with Opt and Value columns. It picks image 1 or 0 for selected
                ' or unselected rows when the grid is enabled, and 3 or 2 when it is disabled.
                If Not .Cols("Opt").Index < 0 Then
                    .BeginUpdate()
                    '
                    If grid.Enabled = True Then
                        iImgECheck = 1
                        iImgEUncheck = 0
                    Else
                        iImgECheck = 3
                        iImgEUncheck = 2
                    End If
                    '
                    For row = .Rows.Fixed To .Rows.Count - 1
                        If .Item(row, .Cols("Value").Index) = 1 Then
                            .SetCellImage(row, .Cols("Opt").Index, imgList.Images(iImgECheck))
                        Else
                            .SetCellImage(row, .Cols("Opt").Index, imgList.Images(iImgEUncheck))
                        End If
                    Next
                    .EndUpdate()
                End If
            End With
            If Err.Number <> 0 Then Err.Clear()
        End Sub

        '******************************************************************************************************
        'サブルーチン:[種類・規格]グリッドのオプションの排他制御
        '******************************************************************************************************
        Private Sub HandleGridLikeOptionChange(ByRef grid As _
        C1.Win.C1FlexGrid.C1FlexGrid)
            On Error Resume Next
            Dim row As Integer
            With grid
                ' Gives the lists radio-button behaviour: the current row (.Row) gets Value 1 and
                ' every other row 0. The images are then redrawn, with repaint held off by
                ' BeginUpdate until EndUpdate.
                .BeginUpdate()
                If .Rows.Count > .Rows.Fixed Then
                    For row = .Rows.Fixed To .Rows.Count - 1
                        Select Case row
                            Case .Row
                                .Item(row, "Value") = 1
                            Case Else
                                .Item(row, "Value") = 0
                        End Select
                    Next
                    Call HandleGridLikeOptionSetImage(grid)
                End If
                .EndUpdate()
            End With
            If Err.Number <> 0 Then Err.Clear()
        End Sub
        '
        Private Sub GridSetubiList_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles gridSetubiList.Click
            On Error Resume Next
            Call HandleGridLikeOptionChange(gridSetubiList)
            If Err.Number <> 0 Then Err.Clear()
        End Sub

        Private Sub GridKikiHosei_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles gridKikiHosei.Click
            On Error Resume Next
            ' Returns early when no Hosei column exists, which is the case before
            ' InitGridKikiHosei has run.
            If gridKikiHosei.Cols("Hosei") Is Nothing Then Return
            Call HandleGridLikeOptionChange(gridKikiHosei)
            '
            With gridKikiHosei
                Dim myRow As Integer = -1
                Dim i As Integer
                ' Finds the row whose Sml is 4; it is the only row whose Hosei can be edited
                ' through the text box.
                For i = .Rows.Fixed To .Rows.Count - 1
                    If ThatsNullInt(.Item(i, "Sml")) = 4 Then
                        myRow = i
                        Exit For
                    End If
                Next
                ' While the box is enabled, the previous selection was the Sml-4 row, so its typed
                ' text is first stored back into that row. For example, typing 1.10 there and then
                ' clicking another row keeps "1.10" in the Sml-4 row, disables the box and shows
                ' the new row's Hosei.
                If txtKikiHosei.Enabled AndAlso myRow > -1 Then .Item(myRow, "Hosei") = txtKikiHosei.Text
                txtKikiHosei.Enabled = (.Row = myRow)
                txtKikiHosei.Text = .Item(.Row, "Hosei")
            End With
            '
            If Err.Number <> 0 Then Err.Clear()
        End Sub

        '******************************************************************************************************
        'サブルーチン:［設定値］を画面に読み込む
        '******************************************************************************************************
        Private Sub ReadSetting()
            On Error Resume Next
            Dim iKikiKansetu1 As Integer
            Dim iKikiKansetu2 As Integer
            Dim sKikiKansetu1Code() As String
            Dim sKikiKansetu2Code() As String
            Dim sCode As String
            Dim iRow As Integer
            Dim i As Integer
            Dim d1 As Decimal
            Dim C() As Decimal
            Dim QS() As Decimal
            Dim C2() As Decimal
            Dim QS2() As Decimal
            '
            ReDim C(0), QS(0)
            ReDim C2(0), QS2(0)

            '値を取得
            Call dlgExpCalc.GetStructureKikiKansetu(iKikiKansetu1, iKikiKansetu2, sKikiKansetu1Code, sKikiKansetu2Code, d1, C, QS, C2, QS2)

            With gridSetubiList
                For i = .Rows.Fixed To .Rows.Count - 1
                    ' Selects the option whose Sml matches the saved value.
                    If ThatsNullInt(.Item(i, "Sml")) = iKikiKansetu1 Then
                        .Item(i, "Value") = 1
                        Exit For
                    End If
                Next
                ' When no row matched, the For loop ends with i equal to Rows.Count. The first row
                ' becomes selected, which is also what a saved value of 0 gives.
                If i > .Rows.Count - 1 Then .Item(.Rows.Fixed, .Cols("Value").Index) = 1
                Call HandleGridLikeOptionSetImage(gridSetubiList)
            End With

            With gridKikiHosei
                For i = .Rows.Fixed To .Rows.Count - 1
                    If ThatsNullInt(.Item(i, "Sml")) = 4 Then
                        ' The saved rate goes into the Sml-4 row before the click below, so
                        ' choosing that row shows it, formatted "0.00", in txtKikiHosei.
                        .Item(i, "Hosei") = FormatNumericDecimal(d1, "0.00")
                        Exit For
                    End If
                Next

                For i = .Rows.Fixed To .Rows.Count - 1
                    If ThatsNullInt(.Item(i, "Sml")) = iKikiKansetu2 Then
                        ' Setting Row and calling the click handler marks Value, redraws images
                        ' and syncs txtKikiHosei exactly as a user click would.
                        .Row = i
                        Call GridKikiHosei_Click(gridKikiHosei, New System.EventArgs())
                        Exit For
                    End If
                Next
                ' In this fallback only Value is set; .Row and txtKikiHosei are not updated for
                ' the first row.
                If i > .Rows.Count - 1 Then .Item(.Rows.Fixed, .Cols("Value").Index) = 1
                Call HandleGridLikeOptionSetImage(gridKikiHosei)
            End With

            ' Only element 0 of each array reaches the text boxes. That matches OK, which fills
            ' the arrays from grid rows 1 and 2 whose quantities come from these boxes.
            txtSetubiMan0.Text = TenChaun(C(0))
            txtSetubiMan1.Text = TenChaun(QS(0))
            txtSetubiMan2.Text = TenChaun(C2(0))
            txtSetubiMan3.Text = TenChaun(QS2(0))

            Dim rngCells As CellRange
            With gridGijyutu
                ' For each saved code, every row with that Code is checked and given the saved
                ' quantities. The search restarts at iRow + 1 until it returns -1. The loop also
                ' runs once for the default one-element arrays.
                For i = 0 To UBound(sKikiKansetu1Code)
                    sCode = ThatsNull(sKikiKansetu1Code(i))
                    iRow = .FindRow(sCode, 0, .Cols("Code").Index, True, True, False)
                    Do While iRow > -1
                        rngCells = .GetCellRange(iRow, .Cols("Chk1").Index)
                        rngCells.Checkbox = CheckEnum.Checked
                        .Item(iRow, "Q1") = C(i)
                        .Item(iRow, "QS1") = QS(i)
                        iRow = .FindRow(sCode, iRow + 1, .Cols("Code").Index, True, True, False)
                    Loop
                Next
                For i = 0 To UBound(sKikiKansetu2Code)
                    sCode = ThatsNull(sKikiKansetu2Code(i))
                    iRow = .FindRow(sCode, 0, .Cols("Code").Index, True, True, False)
                    Do While iRow > -1
                        rngCells = .GetCellRange(iRow, .Cols("Chk2").Index)
                        rngCells.Checkbox = CheckEnum.Checked
                        .Item(iRow, "Q1") = C2(i)
                        .Item(iRow, "QS1") = QS2(i)
                        iRow = .FindRow(sCode, iRow + 1, .Cols("Code").Index, True, True, False)
                    Loop
                Next
            End With

            ' Refreshes the total grid from the restored checks and quantities.
            Call CalcTotal()

            If Err.Number <> 0 Then Err.Clear()
        End Sub

        '******************************************************************************************************
        'サブルーチン:わくぐみ名「技術者間接費」を設定し、予めメニューが選択されていることにする
        '******************************************************************************************************
        Private Sub EmulateCalcNumGijyutusya()
            On Error Resume Next
            With gridGijyutu
                ' Adds the two rows that OK later keeps with Rows.Count = 3. The first is counted
                ' in the Chk1 total by default and the second in the Chk2 total. Assigning
                ' Checkbox is what gives these cells checkboxes, so StartEdit lets them be edited.
                .Rows.Count = .Rows.Count + 1

                .Item(.Rows.Count - 1, "Code") = "990000000000001"
                Dim myRange1 As CellRange = .GetCellRange(.Rows.Count - 1, .Cols("Chk1").Index)
                myRange1.Checkbox = CheckEnum.Checked
                Dim myRange2 As CellRange = .GetCellRange(.Rows.Count - 1, .Cols("Chk2").Index)
                myRange2.Checkbox = CheckEnum.Unchecked

                .Item(.Rows.Count - 1, "Name") = "通常作業"
                ' Both rows carry the same pair of codes from msGijyutuCode, which must already be
                ' set; GetNumGijyutusya returns them as sCodeA and sCodeB.
                .Item(.Rows.Count - 1, "CodeA") = msGijyutuCode(0)
                .Item(.Rows.Count - 1, "CodeB") = msGijyutuCode(1)
                '
                .Rows.Count = .Rows.Count + 1
                ' These two Code strings are the keys ReadSetting and GetNumGijyutusya search for
                ' with FindRow.
                .Item(.Rows.Count - 1, "Code") = "990000000000002"
                Dim myRange11 As CellRange = .GetCellRange(.Rows.Count - 1, .Cols("Chk1").Index)
                myRange11.Checkbox = CheckEnum.Unchecked
                Dim myRange22 As CellRange = .GetCellRange(.Rows.Count - 1, .Cols("Chk2").Index)
                myRange22.Checkbox = CheckEnum.Checked

                .Item(.Rows.Count - 1, "Name") = "システムインテグレーション作業"
                .Item(.Rows.Count - 1, "CodeA") = msGijyutuCode(0)
                .Item(.Rows.Count - 1, "CodeB") = msGijyutuCode(1)
                '
            End With
        End Sub

        Private Sub TextSetubiMan_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSetubiMan0.TextChanged, txtSetubiMan1.TextChanged, txtSetubiMan2.TextChanged, txtSetubiMan3.TextChanged
            On Error Resume Next
            ' One handler serves all four quantity boxes and passes whichever box raised the
            ' event.
            SetCommaText(CType(sender, System.Windows.Forms.TextBox))
            If Err.Number <> 0 Then Err.Clear()
        End Sub

        Private Sub TextSetubiMan_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSetubiMan0.GotFocus, txtSetubiMan1.GotFocus, txtSetubiMan2.GotFocus, txtSetubiMan3.GotFocus
            On Error Resume Next
            With CType(sender, System.Windows.Forms.TextBox)
                ' Selecting the whole text on focus makes typing replace the old number rather
                ' than append to it.
                .SelectionStart = 0
                .SelectionLength = .Text.Length
            End With
            If Err.Number <> 0 Then Err.Clear()
        End Sub

        Private Sub TextKikiTantai_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtKikiTantai.TextChanged
            On Error Resume Next
            ' Only txtKikiTantai is wired to this handler, so the box is referenced directly.
            SetCommaText(txtKikiTantai)
            If Err.Number <> 0 Then Err.Clear()
        End Sub

        Private Sub TextKikiTantai_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtKikiTantai.GotFocus
            On Error Resume Next
            With CType(sender, System.Windows.Forms.TextBox)
                .SelectionStart = 0
                .SelectionLength = .Text.Length
            End With
            If Err.Number <> 0 Then Err.Clear()
        End Sub

        Private Sub ReadInitQuant()
            On Error Resume Next

        End Sub

        '******************************************************************************************************
        'サブルーチン:［技術者間接設定追加データベース］に保存されている設定を読み，画面を初期状態にする
        '******************************************************************************************************
        Private Sub ReadKikiTantaiPrice()
            On Error Resume Next
            '
            gclsDataExp.FindFirst(-1, 80, 7, -999999, 0)
            If Not gclsDataExp.NoMatch Then
                txtKikiTantai.Text = TenChaun(ThatsNull(gclsDataExp.Result))
            Else
                txtKikiTantai.Text = "0"
            End If
            If Err.Number <> 0 Then Err.Clear()
        End Sub

        '******************************************************************************************************
        'サブルーチン:画面の設定を［技術者間接設定追加データベース］に保存する
        '******************************************************************************************************
        Private Sub SaveKikiTantaiPrice()
            On Error Resume Next
            Dim sVal As String
            Dim dPrice As Decimal
            sVal = txtKikiTantai.Text
            ' Empty or non-numeric text falls back to 0.
            dPrice = ThatsNullNum(sVal, 0)

            ' The same price is written under three argument sets. The first set matches the key
            ' ReadKikiTantaiPrice looks up.
            SaveWorkDbExpHoseiAPrice(gclsDataExp, 80, 7, 0, dPrice)
            SaveWorkDbExpHoseiAPrice(gclsDataExp, 81, 4, 0, dPrice)
            SaveWorkDbExpHoseiAPrice(gclsDataExp, 82, 3, 0, dPrice)       'この２行が肝です

            If Err.Number <> 0 Then Err.Clear()
        End Sub
        Private Sub ReadKikiRoumuPrice()
            On Error Resume Next

            Dim used As classDataUsedCri
            Dim sData As String

            ' Index 0 fills txtRoumu1 and index 1 fills txtRoumu2, each for the code at the same
            ' index of msGijyutuCode.
            For j As Integer = 0 To 1    '0:技術者単価 1:技術員単価
                sData = "0"

                ' An entry already held in gclsDataUsedCris takes priority, and its UsedPrice1 is
                ' shown. Only when none exists is the Cri table read.
                used = gclsDataUsedCris.IsExist(msGijyutuCode(j))
                If Not used Is Nothing Then
                    sData = TenChaun(used.GetData("UsedPrice1"))
                Else
                    Using tbl = gclsDbCri.DataTable("SELECT * FROM Cri WHERE Code='" & msGijyutuCode(j) & "'")
                        If Not tbl Is Nothing AndAlso tbl.Rows.Count > 0 Then

                            If tbl.Rows.Count > 0 Then
                                ' The price column is picked by gnUseCriNo(0, 0); a value of 2,
                                ' for example, reads Price2. With no matching row, sData stays
                                ' "0".
                                sData = TenChaun(tbl.Rows(0)("Price" & CStr(gnUseCriNo(0, 0))))
                            End If
                        End If
                    End Using
                End If

                If j = 0 Then
                    txtRoumu1.Text = sData
                Else
                    txtRoumu2.Text = sData
                End If
            Next

            If Err.Number <> 0 Then Err.Clear()
        End Sub
        Private Sub SaveKikiRoumuPrice()
            On Error Resume Next

            Dim dPrice As Decimal
            ' For each of the two codes, Add is called on gclsDataUsedCris, then all four
            ' UsedPrice properties are set to the same price. ReadKikiRoumuPrice later reads it
            ' back from UsedPrice1.
            For j As Integer = 0 To 1

                If j = 0 Then
                    ' Empty or non-numeric text falls back to 0.
                    dPrice = ThatsNullNum(txtRoumu1.Text, 0)
                Else
                    dPrice = ThatsNullNum(txtRoumu2.Text, 0)
                End If

                gclsDataUsedCris.Add(msGijyutuCode(j))
                gclsDataUsedCris.UsedPrice1 = dPrice
                gclsDataUsedCris.UsedPrice2 = dPrice
                gclsDataUsedCris.UsedPrice3 = dPrice
                gclsDataUsedCris.UsedPrice4 = dPrice
            Next

            If Err.Number <> 0 Then Err.Clear()
        End Sub
    End Class
