' Runs the unit-price search for this form. It saves the entered search terms to history, walks
' the visible rows of gridCriGroup0, builds one SQL query per price kind, and fills gridFind with
' the matches grouped under category heading rows. Each result row gets a category ID by merging
' its code against an index table loaded once up front, and the rows are then put in category and
' Index order, with a heading row added whenever the category changes. Each price comes either
' from a Cri_Base price column picked through _CriBaseInd or from GetCriPrice. After the input
' check, every exit goes through NormalExit, and DoEvents calls let a nonzero mnFindStop end the
' search early.
Partial Friend Class FormIntoCri
    Inherits System.Windows.Forms.Form

    '------------------------------------------------------------------------------------
    '   機能：資材単価の検索
    '------------------------------------------------------------------------------------
    Private Sub FindCri()
        Dim cri_base_cnt As Integer
        Dim I As Integer, iRow As Integer, iNo As Integer
        Dim iNext As Integer, no As Integer, nDispRows As Integer
        Dim nCriLevel1 As Integer, nCriLevel2 As Integer, nCriLevel3 As Integer
        Dim iDbCount As Integer
        Dim sCriType As String

        ' Any runtime error from here on jumps to NormalExit, so the tables are released and the
        ' controls are restored the same way as on a normal finish.
        On Error GoTo NormalExit
        If CheckInputError() = True Then Exit Sub

        Me.Cursor = Cursors.WaitCursor

        Dim cri_rsx1 As DataTable = Nothing
        Dim cri_base_rsx1 As DataTable = Nothing
        Dim cri_rsx2 As DataTable = Nothing
        Dim pRecordCount As Integer

        Dim col As Integer

        Dim nCriTypeNow, iMokujiID As Integer
        Dim nFindCount As Integer

        ' The grid row for each result is computed as cri_base_cnt + nCriLevel2, so both counters
        ' must start from zero before the first kind is processed.
        cri_base_cnt = 0
        nCriLevel2 = 0

        mnFindStop = 0
        ' A prefecture ID greater than -1 enables the extra UNION over Cri_Base for the
        ' eSizaiSekisan and eOther kinds; -1 or less leaves those kinds with standard rows only.
        Dim nKenId As Integer = GetKenId()

        lblKenCode.Text = ""
        lblKenCode.Refresh()

        cboFind0.Enabled = False
        cboFind1.Enabled = False
        cboCase.Enabled = False
        gridFind.Enabled = False
        ButtonOK.Enabled = False
        ButtonCancel.Enabled = False
        cmdFind0.Visible = False
        cmdFind1.Visible = True
        ' Focus can fail while the form is not ready to take it, so errors are ignored for this
        ' one call and the error trap is set again right after.
        On Error Resume Next
        cmdFind1.Focus()
        On Error GoTo NormalExit

        ' Setting the row count back to the fixed count drops every result from the previous
        ' search but keeps the header rows.
        gridFind.Rows.Count = gridFind.Rows.Fixed

        lblHelp.Text = "検索条件を保存中です。しばらくお待ちください..."
        lblHelp.Refresh()

        ' Len of a non-empty text is nonzero and so counts as True, which means history is written
        ' only for combo boxes that hold text.
        If Len(cboFind0.Text) Then
            SetCombo(0)
            WriteFindHistory(cboFind0.Text, 851, 899)
        End If

        If Len(cboFind1.Text) Then
            SetCombo(1)
            WriteFindHistory(cboFind1.Text, 901, 949)
        End If

        lblHelp.Text = "検索の準備中です。しばらくお待ちください..."
        lblHelp.Refresh()

        ' DoEvents lets queued UI events run. If mnFindStop is nonzero afterwards, the search
        ' stops at NormalExit before any query runs.
        System.Windows.Forms.Application.DoEvents()
        If mnFindStop Then GoTo NormalExit

        ' The price and name/standard SQL fragments are built once and shared by every kind.
        ' Variant 1 serves the standard part of each query and variant 2 serves the Cri_Base UNION
        ' part.
        Dim sSqlPrice1 As String = GetSqlFindPrice(1)
        Dim sSqlPrice2 As String = GetSqlFindPrice(2)

        Dim sFindName1 As String = GetSqlFindNameStand(1)
        Dim sFindName2 As String = GetSqlFindNameStand(2)

        ' The three index tables are loaded once and reused for every kind. Their StrtCode/EndCode
        ' ranges or IDs are what give each result row its category.
        cri_rsx1 = gclsDbCri.DataTable("SELECT [ID],StrtCode,EndCode,BigIndex,MdlIndex,SmlIndex FROM Cri_Ind ORDER BY [ID];")
        cri_base_rsx1 = gclsDbCri.DataTable("SELECT [ID],StrtCode,EndCode,BigIndex,MdlIndex,SmlIndex FROM Cri_IndKB ORDER BY [ID];")
        cri_rsx2 = gclsDbCri.DataTable("SELECT * FROM Woody_Index ORDER BY [ID];")

        Dim dvwCri As DataView
        dvwCri = New DataView(cri_rsx1)
        dvwCri.Sort = "StrtCode"

        Dim dvwCriBase As DataView
        dvwCriBase = New DataView(cri_base_rsx1)
        dvwCriBase.Sort = "StrtCode"

        ' _CriBaseInd comes from the work database and is used only to pick the Cri_Base price
        ' column for 14-character codes. The Using block disposes it when the kind loop ends.
        Using dtCriBaseInd As DataTable = gclsDbWork.DataTable("SELECT * FROM _CriBaseInd;")

            ' The loop starts at 1 because row 0 of gridCriGroup0 is not read as a kind. Column 0
            ' holds the kind value and column 1 holds the display name used in headings.
            For iRow = 1 To gridCriGroup0.Rows.Count - 1
                sCriType = ""
                If gridCriGroup0.Rows(iRow).Visible Then
                    nCriTypeNow = ModuleSpeProc.ThatsNullInt(gridCriGroup0(iRow, 0), 0)
                Else
                    ' A hidden kind row is mapped to eEnd. That gives it an empty SQL string, so
                    ' it is skipped without a query.
                    nCriTypeNow = genumTabCriKindIndex.eEnd
                End If

                Dim sKindName As String = ModuleSpeProc.ThatsNull(gridCriGroup0(iRow, 1))
                cri_base_cnt = 0
                ' Each kind is filtered by the first two or four characters of Cri.Code, compared
                ' as strings. For example, a code starting "0123" is >= '0001' and < '8100', so it
                ' matches both Sizai kinds.
                Select Case nCriTypeNow    ' now_type: 検索中資材区分
                    Case genumTabCriKindIndex.eRoumu    '労務費は　81 のみ
                        sCriType = "MID(Cri.Code, 1, 2) = '81'"
                    Case genumTabCriKindIndex.eSizaiSekisan
                        sCriType = "((MID(Cri.Code, 1, 4)>='0001' AND MID(Cri.Code, 1, 4)<'8100') OR MID(Cri.Code, 1, 2) = '85' OR MID(Cri.Code, 1, 2) = '87' OR (MID(Cri.Code, 1,4)>='8900' AND MID(Cri.Code, 1,4)<'9700'))"
                    Case genumTabCriKindIndex.eSizaiKensetu
                        sCriType = "((MID(Cri.Code, 1, 4)>='0001' AND MID(Cri.Code, 1, 4)<'8100') OR MID(Cri.Code, 1, 2) = '85' OR MID(Cri.Code, 1, 2) = '87' OR (MID(Cri.Code, 1,4)>='8900' AND MID(Cri.Code, 1,4)<'9700'))"
                    Case genumTabCriKindIndex.eKikai    '機械費　82,86,88 は、検索に含まれる。
                        sCriType = "((MID(Cri.Code, 1, 4)>='8200' AND MID(Cri.Code, 1, 4)<'8500') OR MID(Cri.Code, 1, 2) = '86' OR MID(Cri.Code, 1, 2) = '88')"
                    Case genumTabCriKindIndex.eOther
                        sCriType = "(MID(Cri.Code, 1, 4)<'0001' OR (MID(Cri.Code, 1, 4)>='9700' AND MID(Cri.Code, 1, 4)<'9850') OR (MID(Cri.Code, 1,4)>='9900' AND MID(Cri.Code, 1,4)<'9950') OR MID(Cri.Code, 1,4)>='9990')"
                    Case genumTabCriKindIndex.eExterior   '外格は、必ず検索に含まれる
                        sCriType = "(MID(Cri.Code, 1, 4) >= '9950' AND MID(Cri.Code, 1, 4) < '9960')"
                    Case genumTabCriKindIndex.eUserMade   'ユーザー作成は、必ず検索に含まれる
                        sCriType = "(MID(Cri.Code, 1, 4) >= '9850' And MID(Cri.Code, 1, 4) < '9900')"
                    Case genumTabCriKindIndex.eWoodSekisan
                        ' Both wood kinds run with no code-range filter and rely on the name
                        ' condition alone.
                        sCriType = ""
                    Case genumTabCriKindIndex.eWoodKensetu
                        sCriType = ""
                End Select

                Dim strSQL As String
                Select Case nCriTypeNow
                    Case genumTabCriKindIndex.eEnd
                        strSQL = ""
                    Case genumTabCriKindIndex.eSizaiKensetu
                        ' Every branch selects the same column list with constant placeholders
                        ' (MokujiID, Used, 県ID, 種別ID). This keeps the UNION valid and lets the
                        ' later code read the same column names for every kind. MokujiID is filled
                        ' in memory after the query.
                        strSQL = "SELECT 0 AS MokujiID, Cri.[Index], "
                        strSQL = strSQL & "       Cri.Code, Cri.cName, Cri.cStand, Cri.cUnit,"
                        strSQL = strSQL & "       0 AS Used, " & sSqlPrice1 & ", 0 AS 県ID, 0 AS 種別ID "

                        strSQL = strSQL & "FROM   Cri_KB AS Cri "
                        strSQL = strSQL & "WHERE  (" & sFindName1 & ") AND "
                        strSQL = strSQL & sCriType & " "

                        strSQL = strSQL & "ORDER BY Cri.[Code];"
                        iMokujiID = -1
                        cri_base_cnt = 0
                    Case genumTabCriKindIndex.eWoodSekisan
                        strSQL = "SELECT 0 AS MokujiID, 0 AS[Index], "
                        strSQL = strSQL & "       Woody.Code, Woody.cName, Woody.cStand, Woody.cUnit,"
                        ' The shared fragments are written against the alias Cri, so the text
                        ' replacement retargets them to the Woody table without building them
                        ' again.
                        strSQL = strSQL & "       0 AS Used, " & sSqlPrice1.Replace("Cri.", "Woody.") & ", 0 AS 県ID, 0 AS 種別ID "

                        strSQL = strSQL & "FROM   Woody "
                        strSQL = strSQL & "WHERE  (" & sFindName1.Replace("Cri.", "Woody.") & ")"

                        strSQL = strSQL & "ORDER BY MID(Woody.[Code],1,4),cName,HC;"
                    Case genumTabCriKindIndex.eWoodKensetu
                        strSQL = "SELECT 0 AS MokujiID, 0 AS [Index], "
                        strSQL = strSQL & "       Woody_KB.Code, Woody_KB.cName, Woody_KB.cStand, Woody_KB.cUnit,"
                        strSQL = strSQL & "       0 AS Used, " & sSqlPrice1.Replace("Cri.", "Woody_KB.") & ", 0 AS 県ID, 0 AS 種別ID "

                        strSQL = strSQL & "FROM   Woody_KB "
                        strSQL = strSQL & "WHERE  (" & sFindName1.Replace("Cri.", "Woody_KB.") & ")"

                        strSQL = strSQL & "ORDER BY MID(Woody_KB.[Code],1,4),cName,HC;"

                    Case Else   '標準地都の単価 (３社単価データのみ)
                        strSQL = "SELECT 0 AS MokujiID, Cri.[Index], "
                        strSQL = strSQL & "       Cri.Code, Cri.cName, Cri.cStand, Cri.cUnit,"
                        strSQL = strSQL & "       0 AS Used, " & sSqlPrice1 & ", 0 AS 県ID, 0 AS 種別ID "

                        strSQL = strSQL & "FROM   Cri "
                        strSQL = strSQL & "WHERE  (" & sFindName1 & ")"
                        strSQL = strSQL & " AND (" & sCriType & ")"
                        ' Standard rows are limited to codes shorter than 14 characters.
                        ' 14-character codes enter only through the prefecture UNION below, and
                        ' only their price is read from Cri_Base.
                        strSQL = strSQL & " AND (LEN(Cri.Code)<14)"
                        ' A row passes when it has no ChangeCode or its ChangeCode equals the
                        ' current harbor level, so only one variant of a changed item is listed.
                        strSQL = strSQL & " AND (Cri.ChangeCode IS NULL OR LEN(Cri.ChangeCode)=0 OR Cri.ChangeCode='" & GetHarborLevel() & "')"
                        ' 11-character codes whose standard text contains the arrow mark are left
                        ' out of the standard part; rows with a null cStand are kept.
                        strSQL = strSQL & " AND (ISNULL(Cri.cStand) OR NOT(LEN(Cri.Code)=11 AND INSTR(Cri.cStand,'⇒')>0)) "

                        If nKenId > -1 Then
                            If nCriTypeNow = genumTabCriKindIndex.eSizaiSekisan OrElse nCriTypeNow = genumTabCriKindIndex.eOther Then
                                ' UNION merges the prefecture-specific Cri_Base rows for the
                                ' selected 県ID into the same result. The ORDER BY appended after
                                ' this block sorts the combined set.
                                strSQL = strSQL & "UNION "
                                strSQL = strSQL & "SELECT 0 AS MokujiID,Cri.[Index], "
                                strSQL = strSQL & "       Cri.Code, Cri.cName, Cri.cStand, Cri.cUnit,"
                                strSQL = strSQL & "       0 AS Used, " & sSqlPrice2 & ", Cri_Base.県ID, Cri_Base.種別ID "

                                strSQL = strSQL & "FROM  (Cri INNER JOIN Cri_Base ON Cri.Code = Cri_Base.Code) "
                                strSQL = strSQL & "WHERE (" & sFindName2 & ")"
                                strSQL = strSQL & " AND(" & sCriType & ")"
                                strSQL = strSQL & " AND (LEN(Cri.Code) >= 14)"
                                strSQL = strSQL & " AND (Cri_Base.県ID = " & nKenId & ")"
                                strSQL = strSQL & " AND (ISNULL(Cri.ChangeCode) OR LEN(Cri.ChangeCode)=0 OR Cri.ChangeCode='" & GetHarborLevel() & "') "
                            End If
                        End If
                        strSQL = strSQL & "ORDER BY Cri.[Code];"
                End Select

                If strSQL <> "" Then
                    ' The Using block disposes this kind's result table before the next kind is
                    ' queried.
                    Using rsx = gclsDbCri.DataTable(strSQL)
                        pRecordCount = rsx.Rows.Count

                        ' Resetting the current category to 0 makes sure the first shown row of
                        ' every kind gets a heading, because only rows with MokujiID above 0 are
                        ' displayed.
                        iMokujiID = 0
                        lblHelp.Text = sKindName & "の検索中..."
                        lblHelp.Refresh()

                        If rsx IsNot Nothing AndAlso rsx.Rows.Count > 0 Then
                            Dim dvw As DataView
                            Dim dtIndex As DataTable
                            If nCriTypeNow <> genumTabCriKindIndex.eWoodSekisan AndAlso nCriTypeNow <> genumTabCriKindIndex.eWoodKensetu Then
                                ' Both lists are sorted by code, so a single merge walk assigns
                                ' categories. A code inside [StrtCode, EndCode) takes that range's
                                ' ID. A code past the range moves to the next range. A code before
                                ' the range keeps MokujiID 0. Example: range '0100'–'0200' with
                                ' codes '0050', '0150', '0250' leaves '0050' at 0, tags '0150',
                                ' then advances to the next range for '0250'.
                                dvw = If(nCriTypeNow <> genumTabCriKindIndex.eSizaiKensetu, dvwCri, dvwCriBase)
                                If dvw IsNot Nothing AndAlso dvw.Count > 0 Then

                                    Dim intIndex As Integer = 0
                                    Dim intCriBase As Integer = 0
                                    Do
                                        If dvw.Count - 1 < intIndex OrElse rsx.Rows.Count - 1 < intCriBase Then
                                            Exit Do
                                        ElseIf ThatsNull(dvw.Item(intIndex)("StrtCode")) <= ThatsNull(rsx.Rows(intCriBase)("Code")) AndAlso ThatsNull(dvw.Item(intIndex)("EndCode")) > ThatsNull(rsx.Rows(intCriBase)("Code")) Then
                                            rsx.Rows(intCriBase)("MokujiID") = dvw.Item(intIndex)("ID")
                                            intCriBase += 1
                                        ElseIf ThatsNull(dvw.Item(intIndex)("StrtCode")) < ThatsNull(rsx.Rows(intCriBase)("Code")) Then
                                            intIndex += 1
                                        Else
                                            intCriBase += 1
                                        End If
                                    Loop
                                End If
                            ElseIf cri_rsx2 IsNot Nothing AndAlso cri_rsx2.Rows.Count > 0 Then
                                ' Wood rows are matched by equality between a Woody_Index ID and
                                ' the first four characters of the code. On a mismatch only the
                                ' index advances, so the rows and the IDs must run in the same
                                ' ascending order for later rows to be tagged.
                                Dim intIndex As Integer = 0
                                Dim intCriBase As Integer = 0
                                Do
                                    If cri_rsx2.Rows.Count - 1 < intIndex OrElse rsx.Rows.Count - 1 < intCriBase Then
                                        Exit Do
                                    ElseIf ThatsNull(cri_rsx2.Rows(intIndex)("ID")) = ThatsNull(rsx.Rows(intCriBase)("Code")).Substring(0, 4) Then
                                        rsx.Rows(intCriBase)("MokujiID") = cri_rsx2.Rows(intIndex)("ID")
                                        intCriBase += 1
                                    Else
                                        intIndex += 1
                                    End If
                                Loop
                            End If
                            System.Windows.Forms.Application.DoEvents()
                            If mnFindStop Then GoTo NormalExit

                            If nCriTypeNow <> genumTabCriKindIndex.eWoodSekisan AndAlso nCriTypeNow <> genumTabCriKindIndex.eWoodKensetu Then
                                ' The heading text has to be read from the same index table that
                                ' supplied the category IDs: Cri_IndKB for eSizaiKensetu, Cri_Ind
                                ' for the other non-wood kinds and Woody_Index for wood.
                                dtIndex = If(nCriTypeNow <> genumTabCriKindIndex.eSizaiKensetu, cri_rsx1, cri_base_rsx1)
                            Else
                                dtIndex = cri_rsx2
                            End If
                            If dtIndex IsNot Nothing AndAlso dtIndex.Rows.Count > 0 Then
                                System.Windows.Forms.Application.DoEvents()
                                If mnFindStop Then GoTo NormalExit
                                With gridFind
                                    Dim bForeColor As Boolean = True
                                    If iRow = 0 Then
                                        nCriLevel1 = rsx.Rows.Count
                                        nDispRows = .BottomRow - .TopRow
                                    Else
                                        ' nCriLevel2 starts each kind at the last existing grid
                                        ' row and grows by one per shown item. cri_base_cnt counts
                                        ' the headings added within this kind, so their sum is the
                                        ' grid row being written. With one fixed row, the first
                                        ' item adds two rows: its heading at row 1 and the item at
                                        ' row 2.
                                        nCriLevel2 = .Rows.Count - 1
                                        nCriLevel1 += rsx.Rows.Count
                                        nDispRows = .BottomRow - .TopRow
                                    End If
                                    ' vntNo is a one-row buffer for swapping the values of two
                                    ' result rows column by column.
                                    Dim vntNo(rsx.Columns.Count - 1) As Object
                                    I = 0
                                    Do While I < rsx.Rows.Count
                                        If I Mod 100 = 0 Then
                                            System.Windows.Forms.Application.DoEvents()
                                            If mnFindStop Then GoTo NormalExit
                                        End If
                                        If I <= rsx.Rows.Count - 1 - 1 Then
                                            iNo = I
                                            For iNext = I + 1 To rsx.Rows.Count - 1
                                                If ThatsNullInt(rsx.Rows(iNo)("MokujiID"), 0) > ThatsNullInt(rsx.Rows(iNext)("MokujiID"), 0) Then
                                                    iNo = iNext
                                                ElseIf ThatsNullInt(rsx.Rows(iNo)("MokujiID"), 0) = ThatsNullInt(rsx.Rows(iNext)("MokujiID"), 0) AndAlso ThatsNullNum(rsx.Rows(iNo)("Index"), 0) > ThatsNullNum(rsx.Rows(iNext)("Index"), 0) Then
                                                    iNo = iNext
                                                End If
                                            Next
                                            For col = 0 To rsx.Columns.Count - 1
                                                vntNo(col) = rsx.Rows(I).Item(col)
                                                rsx.Rows(I).Item(col) = rsx.Rows(iNo).Item(col)
                                                rsx.Rows(iNo).Item(col) = vntNo(col)
                                            Next
                                        End If
                                        ' Only rows that received a category are shown. Rows left
                                        ' at MokujiID 0 are just counted in the Else branch.
                                        If ThatsNullInt(rsx.Rows(I).Item("MokujiID"), 0) > 0 Then
                                            .Rows.Count += 1
                                            nCriLevel2 += 1
                                            nFindCount += 1
                                            If iMokujiID <> ThatsNullInt(rsx.Rows(I).Item("MokujiID"), 0) Then

                                                ' A change of category adds one extra grid row for
                                                ' the heading. The heading is written at the current
                                                ' row, and the item then lands one row below once
                                                ' cri_base_cnt is incremented.
                                                .Rows.Count += 1
                                                Dim strBig, strMdl As String

                                                strBig = ""
                                                strMdl = ""
                                                If nCriTypeNow <> genumTabCriKindIndex.eWoodSekisan AndAlso nCriTypeNow <> genumTabCriKindIndex.eWoodKensetu Then
                                                    ' The scan keeps the last BigIndex seen at an ID
                                                    ' ending in 0001 and the last MdlIndex seen at an ID
                                                    ' ending in 01, and stops at the first ID not below
                                                    ' MokujiID. For MokujiID 20305, it keeps BigIndex
                                                    ' from 20001 and MdlIndex from 20301, and stops at
                                                    ' 20305 to take its SmlIndex.
                                                    For no = 0 To dtIndex.Rows.Count - 1
                                                        If ThatsNullInt(dtIndex.Rows(no)("ID"), 0) Mod 10000 = 1 Then
                                                            strBig = ThatsNull(dtIndex.Rows(no)("BigIndex"))
                                                        End If
                                                        If ThatsNullInt(dtIndex.Rows(no)("ID"), 0) Mod 100 = 1 Then
                                                            strMdl = ThatsNull(dtIndex.Rows(no)("MdlIndex"))
                                                        End If
                                                        If ThatsNullInt(rsx.Rows(I).Item("MokujiID"), 0) <= ThatsNullInt(dtIndex.Rows(no)("ID"), 0) Then Exit For
                                                    Next no
                                                    ' If the scan ran off the end without stopping, no
                                                    ' heading text or colour is set, but the heading row
                                                    ' is still counted.
                                                    If no <= dtIndex.Rows.Count - 1 Then
                                                        .Item(cri_base_cnt + nCriLevel2, "NAME") = sKindName & " / " & strBig & " / " & strMdl & " / " & ThatsNull(dtIndex.Rows(no)("SmlIndex"))
                                                        Call SetGridBackColorOLE(gridFind, cri_base_cnt + nCriLevel2, 1, cri_base_cnt + nCriLevel2, .Cols.Count - 1, glColorCellTitleBackColor)
                                                    End If
                                                Else
                                                    For no = 0 To dtIndex.Rows.Count - 1
                                                        If (ThatsNullInt(rsx.Rows(I).Item("MokujiID"), 0) = ThatsNullInt(dtIndex.Rows(no)("ID"), 0)) Then
                                                            strBig = ThatsNull(dtIndex.Rows(no)("BigIndex"))
                                                            Exit For
                                                        End If
                                                    Next no
                                                    If no <= dtIndex.Rows.Count - 1 Then
                                                        .Item(cri_base_cnt + nCriLevel2, "NAME") = sKindName & " / " & strBig
                                                        Call SetGridBackColorOLE(gridFind, cri_base_cnt + nCriLevel2, 1, cri_base_cnt + nCriLevel2, .Cols.Count - 1, glColorCellTitleBackColor)
                                                    End If
                                                End If

                                                cri_base_cnt += 1
                                                iMokujiID = ThatsNullInt(rsx.Rows(I).Item("MokujiID"), 0)
                                                ' bForeColor is cleared after a heading, so the
                                                ' first item under each heading keeps the default
                                                ' background and the stripes restart from there.
                                                bForeColor = False
                                            End If
                                            Dim strPrice As String = "0"
                                            If Len(rsx.Rows(I).Item("Code")) = 14 Then
                                                ' For 14-character codes, the row's 県ID and 種別ID
                                                ' select a _CriBaseInd entry. A positive Used value
                                                ' names the Cri_Base price column, so Used 3 reads
                                                ' Price3. Without such an entry the price stays "0".
                                                Dim rows = dtCriBaseInd.Select("PrefId=" & CStr(rsx.Rows(I).Item("県ID")) & " AND Kind=" & CStr(rsx.Rows(I).Item("種別ID")))
                                                If rows.Length > 0 AndAlso ThatsNullNum(rows(0).Item("Used"), 0) > 0 Then
                                                    ' Single quotes in the code are doubled so that the
                                                    ' code can sit inside the SQL string literal.
                                                    strPrice = ThatsNull(gclsDbCri.ExecuteScalarDecimal("SELECT Price" & ThatsNull(rows(0).Item("Used")) & " FROM Cri_Base WHERE Code = '" & ThatsNull(rsx.Rows(I).Item("Code")).Replace("'", "''") & "'"))
                                                End If

                                            Else
                                                Dim str労務区 As String = ""
                                                Dim rendou As Decimal
                                                Dim Price As Decimal
                                                Dim Price2 As Decimal
                                                Dim Price3 As Decimal
                                                ' The flag passed to GetCriPrice is False for the
                                                ' two Kensetu kinds and True for all other kinds.
                                                ' Only the main Price output is shown in the grid.
                                                GetCriPrice(rsx.Rows(I), Price, rendou, (nCriTypeNow <> genumTabCriKindIndex.eSizaiKensetu AndAlso nCriTypeNow <> genumTabCriKindIndex.eWoodKensetu), str労務区, Price2, Price3)
                                                strPrice = ThatsNull(Price)
                                            End If
                                            .Item(cri_base_cnt + nCriLevel2, "ID") = ThatsNullInt(rsx.Rows(I).Item("Index"), 0)
                                            .Item(cri_base_cnt + nCriLevel2, "CODE") = ThatsNull(rsx.Rows(I).Item("Code"))
                                            .Item(cri_base_cnt + nCriLevel2, "NAME") = ThatsNull(rsx.Rows(I).Item("cName"))
                                            .Item(cri_base_cnt + nCriLevel2, "STAND") = ThatsNull(rsx.Rows(I).Item("cStand"))
                                            .Item(cri_base_cnt + nCriLevel2, "UNIT") = ThatsNull(rsx.Rows(I).Item("cUnit"))
                                            .Item(cri_base_cnt + nCriLevel2, "PRICE") = GetNumFormat(strPrice)

                                            Dim ForeColor As Integer
                                            ' The text colour is chosen by code length. For length
                                            ' 11, the arrow mark in the standard text switches
                                            ' between two colours.
                                            Select Case Len(rsx.Rows(I).Item("Code"))
                                                Case 10, 15
                                                    ForeColor = glColorCri
                                                Case 11     'ADD START 2018/10/18
                                                    If InStr(ThatsNull(rsx.Rows(I).Item("cStand")), "⇒") Then
                                                        ForeColor = glColorArrow
                                                    Else
                                                        ForeColor = glColorLand
                                                    End If      'ADD END   2018/10/18
                                                Case 12 : ForeColor = glColorUser
                                                Case 9, 13 : ForeColor = glColorAuto
                                                Case 14 : ForeColor = glColorKen
                                                Case Else : ForeColor = glColorArrow
                                            End Select
                                            Call SetGridForeColorOLE(gridFind, cri_base_cnt + nCriLevel2, 1, cri_base_cnt + nCriLevel2, .Cols.Count - 1, ForeColor)
                                            ' Rows where the flag is set get the alternate
                                            ' background. Toggling the flag after each item
                                            ' produces stripes on every second row.
                                            If bForeColor Then
                                                Call SetGridBackColorOLE(gridFind, cri_base_cnt + nCriLevel2, 1, cri_base_cnt + nCriLevel2, .Cols.Count - 1, glColorCellBackColor)
                                            End If
                                            bForeColor = Not bForeColor

                                            ' Once the row being written passes the number of
                                            ' visible rows, TopRow is moved so that the newest row
                                            ' stays in view. For example, with 20 visible rows,
                                            ' writing row 25 sets TopRow to 5 plus the fixed row
                                            ' count.
                                            If cri_base_cnt + nCriLevel2 > nDispRows Then
                                                .TopRow = cri_base_cnt + nCriLevel2 - nDispRows + .Rows.Fixed
                                            End If
                                        Else
                                            nCriLevel3 += 1
                                            If nCriLevel1 <= rsx.Rows.Count - 1 Then
                                                nCriLevel1 += 1
                                            End If
                                        End If
                                        I = I + 1
                                        ' iDbCount counts every result row processed, shown or
                                        ' not. A search whose rows all lacked a category therefore
                                        ' reports zero found rather than the not-found message.
                                        iDbCount = iDbCount + 1   '下限チェック
                                    Loop
                                    ' After each kind, the view returns to the top and the first
                                    ' data row is selected, so the grid does not stay scrolled to
                                    ' the end of the last kind.
                                    .TopRow = .Rows.Fixed
                                    If .Rows.Count > .Rows.Fixed Then
                                        .Row = .Rows.Fixed
                                    End If
                                End With
                            End If
                        End If
                    End Using
                End If
                System.Windows.Forms.Application.DoEvents()
                If mnFindStop Then GoTo NormalExit
            Next
        End Using

        ' The not-found message appears only when no query returned any row for any kind. The grid
        ' is then cleared back to its header rows.
        If iDbCount = 0 Then
            lblHelp.Text = "見つかりませんでした。"
            gridFind.Rows.Count = gridFind.Rows.Fixed
        Else
            gridFind.TopRow = gridFind.Rows.Fixed
            If gridFind.Rows.Count > gridFind.Rows.Fixed Then
                gridFind.Row = gridFind.Rows.Fixed
            End If
            lblHelp.Text = "検索結果: " & nFindCount & " 件"
            lblHelp.Refresh()
        End If

        Me.Cursor = Cursors.Default

NormalExit:
        ' Both tables are disposed here, so the release happens on a normal finish, a stop request
        ' or an error.
        If cri_rsx1 IsNot Nothing Then cri_rsx1.Dispose()
        If cri_rsx2 IsNot Nothing Then cri_rsx2.Dispose()

        ' This is reached after success, cancel and error alike. Unless mnFindStop is 2, the label
        ' is set to the count of shown rows, except when the not-found message is showing, and the
        ' controls are re-enabled.
        If mnFindStop <> MsgBoxResult.Cancel Then
            If lblHelp.Text <> "見つかりませんでした。" Then
                lblHelp.Text = "検索結果: " & nFindCount & " 件"
            End If
            lblHelp.Refresh()

            cboFind0.Enabled = True
            cboFind1.Enabled = True
            cboCase.Enabled = True
            gridFind.Enabled = True
            cmdFind1.Visible = False
            cmdFind0.Visible = True
            ButtonOK.Enabled = True
            ButtonCancel.Enabled = True

            Me.Cursor = Cursors.Default
        End If

        ' Clearing Err keeps an error caught by the NormalExit trap from remaining set in Err
        ' after the method returns.
        If Err.Number Then
            Err.Clear()
        End If
    End Sub
End Class
