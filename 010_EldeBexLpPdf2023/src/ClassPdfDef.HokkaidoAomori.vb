' Rewrites rows of the shared table gdtHead for particular report layouts, each routine working on
' the rows of one ReportId. Most routines take an array of rows with DataTable.Select, ordered by
' ReportNo and LineNo descending, so the detail rows of a ReportNo are visited before its LineNo 0
' head row. Locals carry a quantity, a unit or a saved row index forward until that head row is
' reached. Marker rows that only supply such values are deleted or flagged, and some routines move
' rows into other ReportIds and renumber ReportNo, LineNo and PageNo. The routines share state
' only through gdtHead, and each ends by clearing any pending Err value.
Partial Friend Class ClassPdfDef

    '民間単価調査時、品名作成のため工種と種別を最初に検索する（工種と種別は先頭データ）


    Private Sub SetMdbStreamHeadSpecialHokkaido(ByVal eTargetReport As EnumReport)
        ' Any runtime error in a statement is skipped and the next statement runs, so a bad row
        ' value leaves that one step undone instead of stopping the pass.
        On Error Resume Next
        Dim lPreReportNo As Integer
        ' True while the first row of the current ReportNo has been recognised as a per-unit total
        ' row and its head row has not yet been reached.
        Dim bSokaFound As Boolean
        ' Set on each change of ReportNo, so that only the first row of each group, the one with
        ' the highest LineNo, is tested as a total row.
        Dim bAlterHeadFound As Boolean
        ' Index in rowHead of that total row, used later to delete it or to zero the rows after
        ' it.
        Dim lSaveRow As Integer
        Dim lSaveIndex As Integer

        Dim sSaveHeadName As String = ""
        Dim sHeadUnit As String = ""

        Dim dblNum As Double

        'Modifiedロジックを使っているので、もしModified状態のデータが残っているとおかしくなる。
        'なのでここですべてクリアする
        SetMdbStreamHeadMusiDel()

        Dim rowHead() As DataRow
        ' Within each ReportNo the rows come highest LineNo first, so the LineNo 0 head row is the
        ' last of its group.
        rowHead = gdtHead.Select( _
             "ReportId=" & eTargetReport & _
             " AND ReportNo>-1", "ReportNo,LineNo DESC")

        If Not rowHead Is Nothing Then
            If rowHead.Length > 0 Then
                lPreReportNo = -1
                bSokaFound = False
                bAlterHeadFound = False
                For lRow As Integer = 0 To rowHead.Length - 1
                    If lPreReportNo <> ThatsNullNum(rowHead(lRow).Item("ReportNo")) Then
                        bAlterHeadFound = True
                        bSokaFound = False
                        lPreReportNo = ThatsNullNum(rowHead(lRow).Item("ReportNo"))
                    End If
                    ' At the head row, any pending total row is resolved: either its number moves
                    ' into the head's Quantity1, or the detail quantities are zeroed.
                    If rowHead(lRow).Item("LineNo") = 0 Then
                        If bSokaFound Then
                            sHeadUnit = ThatsNull(rowHead(lRow).Item("hUnit"))
                            sSaveHeadName = ReplaceText(sSaveHeadName, "当り計", "")
                            ' The name left after removing "当り計" must end with the head's unit.
                            ' For example, "100m当り計" with head unit "m" leaves "100m", which
                            ' passes, and a positive number that GetNumInText returns for it is
                            ' stored.
                            If Right(sSaveHeadName, Len(sHeadUnit)) = sHeadUnit Then
                                dblNum = GetNumInText(sSaveHeadName)
                                If dblNum > 0 Then
                                    '数量を移し、工種行は削除
                                    rowHead(lRow).Item("Quantity1") = dblNum
                                    ' lRow points at the saved total row only long enough to
                                    ' delete it, then is restored so the For loop carries on from
                                    ' the head row.
                                    lSaveIndex = lRow
                                    lRow = lSaveRow
                                    rowHead(lRow).Delete()
                                    lRow = lSaveIndex
                                    bSokaFound = False
                                End If
                            End If
                            ' With a unit mismatch or no positive number, every row from just
                            ' after the total row up to the next LineNo 0 row gets Quantity1 0.
                            ' That next LineNo 0 row is this head row, so lRow ends back where it
                            ' was.
                            If bSokaFound Then
                                'その後の行の数量は全て０にする
                                lRow = lSaveRow
                                lRow += 1
                                Do While lRow <= rowHead.Length - 1
                                    If rowHead(lRow).Item("LineNo") = 0 Then Exit Do
                                    rowHead(lRow).Item("Quantity1") = 0
                                    lRow += 1
                                Loop
                            End If
                        End If
                        bSokaFound = False
                    End If
                    ' A row counts as a total only if hName contains "当り計", hUnit is empty and
                    ' Quantity1 is 0; a total row that already has a unit or quantity is left
                    ' untouched.
                    If bAlterHeadFound Then
                        sSaveHeadName = ThatsNull(rowHead(lRow).Item("hName"))
                        bSokaFound = (InStr(sSaveHeadName, "当り計") > 0 _
                                        And Len(ThatsNull(rowHead(lRow).Item("hUnit"))) = 0 _
                                        And rowHead(lRow).Item("Quantity1") = 0)
                        If bSokaFound Then
                            sSaveHeadName = ThatsNull(rowHead(lRow).Item("hName"))
                            lSaveRow = lRow
                        End If
                        bAlterHeadFound = False
                    End If
                Next
            End If
        End If

        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Gives each head row the quantity and unit taken from a marker row of its ReportNo,
    ''' defaulting to 1 and "式", and deletes the marker rows.
    ''' </summary>
    Private Sub SetMdbStreamHeadSpecialOsakafu(ByVal eTargetReport As EnumReport)
        On Error Resume Next
        Dim lReportNo As Integer = -1
        Dim dblQuantity As Double
        Dim sHeadUnit As String = ""

        Dim rowHead() As DataRow
        ' Descending LineNo puts the marker rows ahead of their head row, which is what lets their
        ' values reach it.
        rowHead = gdtHead.Select( _
             "ReportId=" & eTargetReport & _
             " AND ReportNo>-1", "ReportNo,LineNo DESC")

        If Not rowHead Is Nothing Then
            If rowHead.Length > 0 Then
                For lRow As Integer = 0 To rowHead.Length - 1
                    ' The defaults are reset for each ReportNo, so a marker in one report does not
                    ' carry into the next.
                    If lReportNo <> ThatsNullNum(rowHead(lRow).Item("ReportNo")) Then
                        lReportNo = ThatsNullNum(rowHead(lRow).Item("ReportNo"))
                        dblQuantity = 1
                        sHeadUnit = "式"
                    End If
                    If ThatsNullNum(rowHead(lRow).Item("LineNo")) = 0 Then
                        ' A head row whose Outline1 is empty is deleted instead of filled, and
                        ' UserCode otherwise takes Outline1 as a number through ThatsNullNum.
                        If ThatsNull(rowHead(lRow).Item("Outline1")) = "" Then
                            rowHead(lRow).Delete()
                        Else
                            rowHead(lRow).Item("Quantity1") = dblQuantity
                            rowHead(lRow).Item("hUnit") = sHeadUnit
                            rowHead(lRow).Item("UserCode") = ThatsNullNum(rowHead(lRow).Item("Outline1"))
                        End If
                    Else
                        ' Either marker text supplies the values; if a report has several markers,
                        ' the one with the lowest LineNo is visited last and wins. For example, a
                        ' marker with Quantity1 10 and hUnit "m2" makes the head 10 m2, while a
                        ' report with no marker gets 1 式.
                        Select Case ThatsNull(rowHead(lRow).Item("hStand"))
                            Case "＊＊単位当り＊＊", "＊＊＊合計＊＊＊"
                                dblQuantity = ThatsNullNum(rowHead(lRow).Item("Quantity1"))
                                sHeadUnit = ThatsNull(rowHead(lRow).Item("hUnit"))
                                rowHead(lRow).Delete()
                        End Select
                    End If
                Next
            End If
        End If

        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Flattens a quantity sheet: it drops title pages, folds item text into level columns, moves
    ''' level-less item rows into new erepDaika1 reports linked by UserCode, and renumbers the rows
    ''' that stay.
    ''' </summary>
    Private Sub SetMdbStreamHeadSpecialAomoriSuryoukeisan(ByVal eTargetReport As EnumReport)
        Dim lReportNo As Integer
        Dim lLineNo As Integer
        Dim lLevel As Integer
        Dim lDelPage As Integer
        Dim rowHead() As DataRow
        Dim lRow As Integer

        ' There is no ReportNo filter here, so rows with ReportNo -1 are processed too.
        rowHead = gdtHead.Select( _
             "ReportId=" & eTargetReport, "ReportNo,LineNo DESC")
        If Not rowHead Is Nothing Then
            If rowHead.Length > 0 Then
                ' lDelPage holds the PageNo of a deleted title row. Following rows on that page
                ' are deleted until a row on another page appears, which resets it.
                lDelPage = -1
                For lRow = 0 To rowHead.Length - 1
                    If rowHead(lRow).Item("PageNo") = lDelPage Then
                        rowHead(lRow).Delete()
                    Else
                        lDelPage = -1
                        ' StrConv with vbWide turns half-width characters into full-width ones, so
                        ' "レベル1" written with a half-width digit also matches.
                        Select Case Trim(StrConv(ThatsNull(rowHead(lRow).Item("Level1")), vbWide))
                            Case "レベル１", "工事区分"
                                lDelPage = rowHead(lRow).Item("PageNo")
                                rowHead(lRow).Delete()
                            Case Else
                                ' The first non-empty column among Level1, Level2 and Level3
                                ' receives the row's text.
                                If ThatsNull(rowHead(lRow).Item("Level1")) <> "" Then
                                    lLevel = 1
                                ElseIf ThatsNull(rowHead(lRow).Item("Level2")) <> "" Then
                                    lLevel = 2
                                ElseIf ThatsNull(rowHead(lRow).Item("Level3")) <> "" Then
                                    lLevel = 3
                                Else
                                    lLevel = -1
                                End If
                                If lLevel > -1 Then
                                    If ThatsNull(rowHead(lRow).Item("hName")) <> "" _
                                        Or ThatsNull(rowHead(lRow).Item("hStand")) <> "" _
                                        Or ThatsNull(rowHead(lRow).Item("Temp1")) <> "" Then
                                        ' hName, hStand and Temp1 are joined by spaces and
                                        ' trimmed, then appended after the level text. For
                                        ' example, Level2 "基礎" with hName "掘削" and the other two
                                        ' empty becomes "基礎 掘削", and the three source columns are
                                        ' cleared.
                                        rowHead(lRow).Item("Level" & lLevel) = ThatsNull(rowHead(lRow).Item("Level" & lLevel)) _
                                        & " " & (Trim(ThatsNull(rowHead(lRow).Item("hName")) & " " _
                                        & ThatsNull(rowHead(lRow).Item("hStand")) & " " & ThatsNull(rowHead(lRow).Item("Temp1"))))
                                        rowHead(lRow).Item("hName") = ""
                                        rowHead(lRow).Item("hStand") = ""
                                        rowHead(lRow).Item("Temp1") = ""
                                    End If
                                End If
                        End Select
                    End If
                Next
            End If
        End If

        '内訳書をコード順に並び替える(連番の付け直し)
        lReportNo = 0
        lLevel = 1 : lLineNo = -1
        ' Ascending LineNo here, so a name row is met before the item rows that follow it.
        rowHead = gdtHead.Select("ReportId=" & eTargetReport, "ReportNo,LineNo")
        If Not rowHead Is Nothing Then
            If rowHead.Length > 0 Then
                For lRow = 0 To rowHead.Length - 1
                    ' Only rows without level text take part; any row with level text ends the
                    ' chain by setting lLineNo and lLevel to -1.
                    If ThatsNull(rowHead(lRow).Item("Level1")) = "" _
                                AndAlso ThatsNull(rowHead(lRow).Item("Level2")) = "" _
                                AndAlso ThatsNull(rowHead(lRow).Item("Level3")) = "" Then
                        'Level0(大項目)にセットされている品名数量は単位当り。大項目はないので、品名数量はその項目へ移す。
                        If ThatsNull(rowHead(lRow).Item("hName")) <> "" Then
                            If ThatsNull(rowHead(lRow).Item("Temp1")) <> "" Then
                                rowHead(lRow).Item("hStand") = Trim(ThatsNull(rowHead(lRow).Item("hStand")) _
                                                                        & " " & ThatsNull(rowHead(lRow).Item("Temp1")))
                                rowHead(lRow).Item("Temp1") = ""
                            End If
                            ' A row with hName becomes the pending name row, and its index is kept
                            ' until an item row with Temp1 follows.
                            lLineNo = lRow
                            lLevel = 1
                        Else
                            'Level0(大項目)にセットされている品名数量は単位当り。数量欄にセットする
                            If ThatsNull(rowHead(lRow).Item("Temp1")) <> "" Then
                                ' lLevel is -1 after a row with level text until the next name
                                ' row; in that stretch an item only has Temp1 moved into hName and
                                ' stays in place.
                                If lLevel > -1 Then
                                    ' The first item after a name row opens a new erepDaika1
                                    ' report: lReportNo goes up by one, the name row gets UserCode
                                    ' and UserCodeType pointing to it, and a LineNo 0 head row
                                    ' copying its name, standard and unit is added.
                                    If lLineNo > -1 Then
                                        ' lRow is switched to the name row for these updates and
                                        ' restored before the item row itself is handled.
                                        Dim lNo = lRow
                                        lRow = lLineNo
                                        lReportNo += 1
                                        rowHead(lRow).Item("hStand") = _
                                            Trim(ThatsNull(rowHead(lRow).Item("hStand")) & " " & ThatsNull(rowHead(lRow).Item("Temp1")))
                                        rowHead(lRow).Item("UserCode") = lReportNo
                                        rowHead(lRow).Item("UserCodeType") = EnumReport.erepDaika1
                                        rowHead(lRow).Item("Temp1") = ""
                                        Dim rowNewHead As DataRow = gdtHead.NewRow()
                                        rowNewHead.Item("ReportId") = EnumReport.erepDaika1
                                        rowNewHead.Item("ReportNo") = lReportNo
                                        rowNewHead.Item("LineNo") = 0
                                        rowNewHead.Item("PageNo") = 1
                                        rowNewHead.Item("Musi") = 0
                                        rowNewHead.Item("BodyDelimiter") = 0
                                        rowNewHead.Item("hName") = rowHead(lRow).Item("hName")
                                        rowNewHead.Item("hStand") = rowHead(lRow).Item("hStand")
                                        rowNewHead.Item("hUnit") = rowHead(lRow).Item("hUnit")
                                        ' The head's quantity is Quantity2 when that is non-zero,
                                        ' otherwise Quantity1.
                                        If ThatsNullNum(rowHead(lRow).Item("Quantity2")) <> 0 Then
                                            rowNewHead.Item("Quantity1") = rowHead(lRow).Item("Quantity2")
                                        Else
                                            rowNewHead.Item("Quantity1") = rowHead(lRow).Item("Quantity1")
                                        End If
                                        rowNewHead.Item("Quantity2") = 0
                                        rowNewHead.Item("Outline1") = ""
                                        rowNewHead.Item("Price1") = 0
                                        rowNewHead.Item("Price2") = 0
                                        rowNewHead.Item("Total1") = 0
                                        rowNewHead.Item("Total2") = 0
                                        rowNewHead.Item("UserCode") = lReportNo
                                        rowNewHead.Item("UserCodeType") = EnumReport.erepDaika1
                                        rowNewHead.Item("KanriCode") = ""
                                        ' The new row goes into gdtHead but not into the rowHead
                                        ' array, so this loop never visits it.
                                        gdtHead.Rows.Add(rowNewHead)
                                        lLineNo = -1
                                        lRow = lNo
                                    End If

                                    ' Item rows move into the current new report at LineNo 1, 2, 3
                                    ' in the order met. Their old hName and hStand are joined into
                                    ' hStand, Temp1 becomes hName, and Quantity2 becomes
                                    ' Quantity1.
                                    rowHead(lRow).Item("ReportId") = EnumReport.erepDaika1
                                    rowHead(lRow).Item("ReportNo") = lReportNo
                                    rowHead(lRow).Item("LineNo") = lLevel
                                    rowHead(lRow).Item("PageNo") = 1
                                    rowHead(lRow).Item("hStand") = Trim(ThatsNull(rowHead(lRow).Item("hName")) _
                                                                    & " " & ThatsNull(rowHead(lRow).Item("hStand")))
                                    rowHead(lRow).Item("hName") = ThatsNull(rowHead(lRow).Item("Temp1"))
                                    rowHead(lRow).Item("Quantity1") = ThatsNullNum(rowHead(lRow).Item("Quantity2"))
                                    rowHead(lRow).Item("Quantity2") = 0
                                    rowHead(lRow).Item("Temp1") = ""
                                    lLevel += 1
                                Else
                                    rowHead(lRow).Item("hName") = ThatsNull(rowHead(lRow).Item("Temp1"))
                                    rowHead(lRow).Item("Temp1") = ""
                                End If
                            End If
                        End If
                    Else
                        lLineNo = -1
                        lLevel = -1
                    End If
                Next
            End If
        End If
        ' Selecting again leaves out deleted rows, and also rows whose ReportId was changed above
        ' unless eTargetReport is erepDaika1.
        rowHead = gdtHead.Select("ReportId=" & eTargetReport, "ReportNo,LineNo")
        If Not rowHead Is Nothing Then
            If rowHead.Length > 0 Then
                lLevel = 1
                For lRow = 0 To rowHead.Length - 1
                    ' LineNo counts 1, 2, 3 through the whole selection without restarting at each
                    ' ReportNo, and every row gets PageNo 1 and Quantity2 0.
                    rowHead(lRow).Item("LineNo") = lLevel
                    rowHead(lRow).Item("PageNo") = 1
                    rowHead(lRow).Item("Quantity2") = 0
                    lLevel += 1
                Next
            End If
        End If

        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Moves the text in TEMP1 into one of Level0 to Level3 or hName, chosen by the even code in
    ''' TEMP2, and empties the other four columns.
    ''' </summary>
    Private Sub SetMdbStreamHeadSpecialItinoseki(ByVal eTargetReport As EnumReport)
        Dim rowHead() As DataRow
        Dim lRow As Integer

        rowHead = gdtHead.Select( _
             "ReportId=" & eTargetReport, "ReportNo,LineNo DESC")
        If Not rowHead Is Nothing Then
            If rowHead.Length > 0 Then
                For lRow = 0 To rowHead.Length - 1
                    ' Only a non-empty TEMP1 with a positive even TEMP2 is moved; rows with odd or
                    ' zero codes keep both TEMP columns.
                    If ThatsNull(rowHead(lRow).Item("TEMP1")) <> "" _
                        AndAlso ThatsNullNum(rowHead(lRow).Item("TEMP2")) > 0 _
                        AndAlso ThatsNullNum(rowHead(lRow).Item("TEMP2")) Mod 2 = 0 _
                        Then
                        ' The codes 2, 4, 6, 8 and 10 pick Level0, Level1, Level2, Level3 and
                        ' hName; for example, TEMP2 6 with TEMP1 "X" leaves Level2 "X". Another
                        ' even code such as 12 matches no case, so only TEMP1 and TEMP2 are
                        ' cleared below.
                        Select Case ThatsNullNum(rowHead(lRow).Item("TEMP2"))
                            Case 2
                                rowHead(lRow).Item("Level0") = rowHead(lRow).Item("TEMP1")
                                rowHead(lRow).Item("Level1") = ""
                                rowHead(lRow).Item("Level2") = ""
                                rowHead(lRow).Item("Level3") = ""
                                rowHead(lRow).Item("hName") = ""
                            Case 4
                                rowHead(lRow).Item("Level0") = ""
                                rowHead(lRow).Item("Level1") = rowHead(lRow).Item("TEMP1")
                                rowHead(lRow).Item("Level2") = ""
                                rowHead(lRow).Item("Level3") = ""
                                rowHead(lRow).Item("hName") = ""
                            Case 6
                                rowHead(lRow).Item("Level0") = ""
                                rowHead(lRow).Item("Level1") = ""
                                rowHead(lRow).Item("Level2") = rowHead(lRow).Item("TEMP1")
                                rowHead(lRow).Item("Level3") = ""
                                rowHead(lRow).Item("hName") = ""
                            Case 8
                                rowHead(lRow).Item("Level0") = ""
                                rowHead(lRow).Item("Level1") = ""
                                rowHead(lRow).Item("Level2") = ""
                                rowHead(lRow).Item("Level3") = rowHead(lRow).Item("TEMP1")
                                rowHead(lRow).Item("hName") = ""
                            Case 10
                                rowHead(lRow).Item("Level0") = ""
                                rowHead(lRow).Item("Level1") = ""
                                rowHead(lRow).Item("Level2") = ""
                                rowHead(lRow).Item("Level3") = ""
                                rowHead(lRow).Item("hName") = rowHead(lRow).Item("TEMP1")
                        End Select
                        rowHead(lRow).Item("TEMP1") = ""
                        rowHead(lRow).Item("TEMP2") = ""
                    End If
                Next
            End If
        End If

        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    Private Sub SetMdbStreamHeadSpecialFukui(ByVal eTargetReport As EnumReport)
        Dim lPage As Integer
        Dim lOrgReportId As Integer
        Dim lOrgReportNo As Integer

        'mlMUSI_ON_THIS_FIRST処理用
        For lRow As Integer = 0 To gdtHead.Rows.Count - 1
            '工事区分-工事名(-9)は該当ページが自動で作られていればなくていい
            If gdtHead.Rows(lRow).Item("UserCodeType") = 9 Then
                gdtHead.Rows(lRow).Item("UserCodeType") = 8
            End If
            '代価②がある場合は代価③をなくす
            If gdtHead.Rows(lRow).Item("ReportId") = EnumReport.erepDaika3 AndAlso gdtHead.Rows(lRow).Item("ReportNo") > -1 Then
                ' Existing erepDaika3 rows with ReportNo 0 or more are moved to erepEnd first, so
                ' they cannot mix with the reports renumbered into erepDaika3 below.
                gdtHead.Rows(lRow).Item("ReportId") = EnumReport.erepEnd
            End If
        Next

        Dim rowHead() As DataRow
        ' Only LineNo 0 rows are selected, so each stands for one whole report, and sorting by
        ' UserCode fixes the new numbering order.
        rowHead = gdtHead.Select("(ReportId=" & mlMUSI_ON_THIS_FIRST & " OR ReportId=" & 9 _
                         & ") AND LineNo=0", "UserCode")
        If Not rowHead Is Nothing Then
            If rowHead.Length > 0 Then
                For lRow As Integer = 0 To rowHead.Length - 1
                    lPage += 1
                    'Ver5.1.8 (2004.07.08)
                    lOrgReportId = rowHead(lRow).Item("ReportId")
                    lOrgReportNo = rowHead(lRow).Item("ReportNo")
                    ' Every row in gdtHead with the same ReportId and ReportNo, head and details
                    ' alike, is moved. For example, the second head in UserCode order takes its
                    ' whole report to erepDaika3 ReportNo 2.
                    For lRow2 As Integer = 0 To gdtHead.Rows.Count - 1
                        If gdtHead.Rows(lRow2).Item("ReportId") = lOrgReportId _
                                    AndAlso gdtHead.Rows(lRow2).Item("ReportNo") = lOrgReportNo Then
                            gdtHead.Rows(lRow2).Item("ReportId") = EnumReport.erepDaika3
                            gdtHead.Rows(lRow2).Item("ReportNo") = lPage
                        End If
                    Next
                Next
            End If
        End If

        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Fills each head row's unit and quantity from a row in the same ReportNo whose hStand ends in
    ''' "当り", defaulting to 1 式, and flags that row through Musi instead of deleting it.
    ''' </summary>
    Private Sub SetMdbStreamHeadSpecialZamaTankahyo(ByVal eTargetReport As EnumReport)

        Dim rowHead() As DataRow
        ' ReportNo 0 and below and negative LineNo are left out, and descending LineNo brings the
        ' "当り" row before its head row.
        rowHead = gdtHead.Select( _
             "ReportId=" & eTargetReport & " AND ReportNo > 0" & " AND LineNo >= 0", _
             "ReportNo,LineNo DESC")

        If Not rowHead Is Nothing Then
            If rowHead.Length > 0 Then
                Dim strUnitPrice As String
                Dim strPriceUnit As String
                Dim saveReportNo As Integer
                strUnitPrice = ""
                strPriceUnit = ""
                saveReportNo = -999

                For intLoop As Integer = 0 To rowHead.Length - 1

                    ' ThatsNullInt with default 0 reads a null ReportNo as 0, and on each new
                    ' ReportNo the values restart at "1" and "式".
                    If saveReportNo <> ThatsNullInt(rowHead(intLoop).Item("ReportNo"), 0) Then
                        strUnitPrice = "1"
                        strPriceUnit = "式"
                        saveReportNo = ThatsNullInt(rowHead(intLoop).Item("ReportNo"), 0)
                    End If

                    ' TEMP1 holds the quantity text and TEMP2 the unit. When several such rows
                    ' exist, the last one visited, with the lowest LineNo, wins.
                    If ThatsNull(rowHead(intLoop).Item("hStand")) Like "*当り" Then

                        strUnitPrice = ThatsNull(rowHead(intLoop).Item("TEMP1"))
                        strPriceUnit = ThatsNull(rowHead(intLoop).Item("TEMP2"))

                        rowHead(intLoop).Item("Musi") = 3       ' As the first "工種行" 
                    ElseIf saveReportNo = ThatsNullInt(rowHead(intLoop).Item("ReportNo"), 0) Then
                        ' Only the LineNo 0 row is filled. For example, TEMP1 "100" and TEMP2 "m"
                        ' on the marker give the head hUnit "m" and Quantity1 from ThatsNullNum of
                        ' "100", with the head's own Temp1 appended to hStand.
                        If ThatsNullInt(rowHead(intLoop).Item("LineNo"), 0) = 0 Then
                            rowHead(intLoop).Item("hUnit") = strPriceUnit
                            rowHead(intLoop).Item("Quantity1") = ThatsNullNum(strUnitPrice)
                            If ThatsNull(rowHead(intLoop).Item("Temp1")).Length > 0 Then
                                rowHead(intLoop).Item("hStand") = Trim(ThatsNull(rowHead(intLoop).Item("hStand")) & " " & ThatsNull(rowHead(intLoop).Item("Temp1")))
                                rowHead(intLoop).Item("Temp1") = ""
                            End If
                        End If
                    End If
                Next
            End If
        End If

        If Err.Number <> 0 Then
            Err.Clear()
        End If

    End Sub

End Class
