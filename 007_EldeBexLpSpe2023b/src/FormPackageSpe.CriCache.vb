' Restores a saved set of screen inputs onto the dynamically built controls in mudObjects, fills a
' "CriCache" DataTable with construction-price records for a list of codes, swaps a correction
' reference text, and shifts controls after a layout height change. SetBeforeCondition and
' AdjustObjectLocation both walk mudObjects, each entry pairing a control (objSelf) with its
' labels. GetCriCache creates its table through MakeDataTable, then fills it with repeated
' GetCriCache2 range queries. Each query only adds codes not already in the table, so the order of
' calls decides which copy of a duplicate code is kept.
Imports C1.Win.C1FlexGrid
Imports System.Drawing.Color

Partial Public Class FormPackageSpe
    Inherits System.Windows.Forms.Form

#Region "実根分"
    ''' <summary>
    ''' 画面の入力を復元する
    ''' </summary>
    Private Function SetBeforeCondition(ByVal sCondition As String) As Boolean
        Dim sAry() As String
        ' The caller must pass a string that begins with a prefix as long as msOldCondition. Only
        ' the text after that prefix is split on gsSep, one control setting per entry.
        sAry = sCondition.Substring(msOldCondition.Length, sCondition.Length - msOldCondition.Length).Split(CChar(gsSep))
        Dim nCh2 As Integer
        ' Kept outside the loop so that one grid row's fields, spread over several consecutive
        ' entries, build up here until the 100011 entry applies them.
        Dim sGridVal(10) As String
        For nCh1 As Integer = 0 To sAry.GetUpperBound(0)
            If ThatsNull(sAry(nCh1)).Length > 0 Then
                ' Each entry is fixed-width: 3 digits of object index, 3 of kind, 6 of item index,
                ' then the value text. For example, "004004100003" followed by text sets slot 2 of
                ' grid object 4.
                Dim nObjectIndex As Integer = ThatsNullInt(sAry(nCh1).Substring(0, 3), 0)
                Dim nObjectKind As Integer = ThatsNullInt(sAry(nCh1).Substring(3, 3), 0)
                Dim nItemIndex As Integer = ThatsNullInt(sAry(nCh1).Substring(6, 6), 0)
                Dim sItem As String = ThatsNull(sAry(nCh1).Substring(12))
                Select Case nObjectKind
                    Case 1
                        If TypeOf mudObjects(nObjectIndex).objSelf Is ComboBox Then
                            Dim cmbObj As ComboBox = DirectCast(mudObjects(nObjectIndex).objSelf, ComboBox)
                            ' Only item index 100000 restores a selection by its text. Other
                            ' indexes leave the combo unchanged but still count as success.
                            If nItemIndex = 100000 Then
                                For nCh2 = 0 To cmbObj.Items.Count - 1
                                    If ThatsNull(cmbObj.Items(nCh2)) = sItem Then
                                        cmbObj.SelectedIndex = nCh2
                                        Exit For
                                    End If
                                Next
                                ' If the loop finishes without Exit For, the counter ends at
                                ' Items.Count, so this means no item matched. An empty list gives
                                ' 0 > -1 and also returns False.
                                If nCh2 > cmbObj.Items.Count - 1 Then
                                    Return False
                                End If
                            End If
                        Else
                            Return False
                        End If
                    Case 2
                        If TypeOf mudObjects(nObjectIndex).objSelf Is userOptionBox Then
                            Dim obObject As userOptionBox = DirectCast(mudObjects(nObjectIndex).objSelf, userOptionBox)
                            If nItemIndex = 100000 Then
                                For nCh2 = 0 To obObject.ListCount - 1
                                    If obObject.ItemText(nCh2) = sItem Then
                                        obObject.ListIndex = nCh2
                                        Exit For
                                    End If
                                Next
                                ' Same not-found test as for the combo box, using the option box's
                                ' ListCount.
                                If nCh2 > obObject.ListCount - 1 Then
                                    Return False
                                End If
                            End If
                        Else
                            Return False
                        End If
                    Case 3
                        If TypeOf mudObjects(nObjectIndex).objSelf Is TextBox Then
                            If nItemIndex = 100001 Then
                                DirectCast(mudObjects(nObjectIndex).objSelf, TextBox).Text = sItem
                            End If
                        Else
                            Return False
                        End If
                    Case 4, 5
                        If TypeOf mudObjects(nObjectIndex).objSelf Is C1.Win.C1FlexGrid.C1FlexGrid Then
                            Select Case nItemIndex
                                ' Item indexes from 100001 up are positions within one grid
                                ' record. 100001 starts a record, and 100011 ends it and writes it
                                ' to the grid.
                                Case Is >= 100001
                                    If nItemIndex = 100001 Then
                                        ' Clearing the buffer at the start of each record stops
                                        ' values from the previous row carrying over.
                                        ReDim sGridVal(10)
                                        sGridVal(0) = sItem
                                    ElseIf nItemIndex < 100010 Then
                                        ' Indexes 100002 to 100009 fill slots 1 to 8. For example,
                                        ' 100003 goes to slot 2, which is matched against CODE
                                        ' below; slots 3 to 5 are matched against NAME, STAND and
                                        ' UNIT.
                                        sGridVal(nItemIndex - 100001) = sItem
                                    ElseIf nItemIndex = 100011 Then
                                        sGridVal(10) = sItem
                                        Dim gcGrid As C1.Win.C1FlexGrid.C1FlexGrid = DirectCast(mudObjects(nObjectIndex).objSelf, C1.Win.C1FlexGrid.C1FlexGrid)
                                        Dim nGridRowIndex As Integer = 0
                                        For nGridRowIndex = gcGrid.Rows.Fixed To gcGrid.Rows.Count - 1
                                            ' The first pass wants an exact match on all four
                                            ' identifying columns and selects the first such row.
                                            If ThatsNull(gcGrid.Item(nGridRowIndex, "CODE")) = sGridVal(2) AndAlso ThatsNull(gcGrid.Item(nGridRowIndex, "NAME")) = sGridVal(3) AndAlso ThatsNull(gcGrid.Item(nGridRowIndex, "STAND")) = sGridVal(4) AndAlso ThatsNull(gcGrid.Item(nGridRowIndex, "UNIT")) = sGridVal(5) Then
                                                gcGrid.Row = nGridRowIndex
                                                Exit For
                                            End If
                                        Next nGridRowIndex
                                        If nGridRowIndex > gcGrid.Rows.Count - 1 Then
                                            ' Fallback: the first row whose CODE matches,
                                            ' searching from the first non-fixed row. A result of
                                            ' -1 means none.
                                            nGridRowIndex = gcGrid.FindRow(sGridVal(2), gcGrid.Rows.Fixed, gcGrid.Cols("CODE").Index, False)
                                            If nGridRowIndex > -1 Then
                                                gcGrid.Row = nGridRowIndex
                                            Else
                                                ' Last fallback ignores CODE and matches NAME, STAND
                                                ' and UNIT. If this also fails, the restore stops
                                                ' with False.
                                                For nGridRowIndex = gcGrid.Rows.Fixed To gcGrid.Rows.Count - 1
                                                    If ThatsNull(gcGrid.Item(nGridRowIndex, "NAME")) = sGridVal(3) AndAlso ThatsNull(gcGrid.Item(nGridRowIndex, "STAND")) = sGridVal(4) AndAlso ThatsNull(gcGrid.Item(nGridRowIndex, "UNIT")) = sGridVal(5) Then
                                                        Exit For
                                                    End If
                                                Next nGridRowIndex
                                                If nGridRowIndex > gcGrid.Rows.Count - 1 Then
                                                    Return False
                                                End If
                                                gcGrid.Row = nGridRowIndex
                                            End If
                                        End If
                                        ' Slot 0 holds bit flags. With value 2 set (for example
                                        ' "3", since 3 And 2 = 2), every stored column of the row
                                        ' is overwritten. With only 1 set (for example "1"), the
                                        ' price branch below is tried instead.
                                        If (ThatsNullInt(sGridVal(0), 0) And 2) = 2 Then
                                            gcGrid.Item(gcGrid.Row, "EDIT") = sGridVal(0)
                                            gcGrid.Item(gcGrid.Row, "CODE") = sGridVal(2)
                                            gcGrid.Item(gcGrid.Row, "NAME") = sGridVal(3)
                                            gcGrid.Item(gcGrid.Row, "STAND") = sGridVal(4)
                                            gcGrid.Item(gcGrid.Row, "UNIT") = sGridVal(5)
                                            gcGrid.Item(gcGrid.Row, "PRICE") = GetNumFormat(sGridVal(6))
                                            gcGrid.Item(gcGrid.Row, "ANSWERSTAND") = sGridVal(7)
                                        ElseIf (ThatsNullInt(sGridVal(0), 0) And 1) = 1 Then
                                            ' The price is restored only when the row currently
                                            ' has no price, or its code cell is drawn in
                                            ' glColorHand. Colors are compared as OLE color
                                            ' values.
                                            If ThatsNullInt(gcGrid.Item(gcGrid.Row, "PRICE"), 0) = 0 OrElse ColorTranslator.ToOle(GetGridCellForeColor(gcGrid, gcGrid.Row, gcGrid.Cols("CODE").Index)) = glColorHand Then
                                                gcGrid.Item(gcGrid.Row, "EDIT") = sGridVal(0)
                                                gcGrid.Item(gcGrid.Row, "PRICE") = GetNumFormat(sGridVal(6))
                                            End If
                                        End If
                                    End If
                            End Select
                        Else
                            Return False
                        End If
                End Select
            End If
        Next nCh1
        Return True
    End Function

    '建設物価、公共単価から見積名称を取得する
    Private Function GetCriCache(ByVal sCodes() As String) As DataTable
        ' With On Error Resume Next, a failing statement is skipped and processing carries on.
        On Error Resume Next

        Dim cdt As DataTable = MakeDataTable()

        Dim sBeginCode As String
        Dim nCh1 As Integer
        Dim sBaseCode As String
        For nCh1 = 0 To sCodes.GetUpperBound(0)
            Dim sCode As String = sCodes(nCh1)
            Dim sTmp As String = ""
            Dim nSkips As Integer = 0
            Dim sBase As String = ""
            ' Splits a code at its first non-digit. For "1234567~1234599", slot nCh1 becomes
            ' "1234567" and sBase becomes "1234567". After the "~", digits collect again into
            ' "1234599". A second non-digit, or any first non-digit other than "~", ends the scan.
            For nPt1 As Integer = 0 To sCode.Length - 1
                Dim sPt1 As String = sCode.Substring(nPt1, 1)
                If "0" <= sPt1 AndAlso sPt1 <= "9" Then
                    sTmp &= sPt1
                Else
                    Select Case nSkips
                        Case 0
                            '単価取得用コード取得
                            sCodes(nCh1) = sTmp
                            '基礎コード
                            sBase = sTmp
                        Case 1
                            Exit For
                    End Select
                    sTmp = ""
                    If sPt1 = "~" Then
                        nSkips += 1
                    Else
                        Exit For
                    End If
                End If
            Next nPt1
            '基礎コード~補正有りコード
            If nSkips > 0 AndAlso sTmp.Length > 0 AndAlso sBase.Length > 0 Then
                GetCriCache2(cdt, sBase, sTmp)
            End If
        Next nCh1
        ' Because the array is passed by reference, sorting reorders the caller's array, which now
        ' holds the shortened codes. Empty strings sort first, so the next loop finds the first
        ' real code.
        Array.Sort(sCodes)
        Dim nIndex As Integer
        For nIndex = 0 To sCodes.GetUpperBound(0)
            If sCodes(nIndex).Length > 0 Then
                Exit For
            End If
        Next
        ' If every code is empty, nIndex ends past the upper bound and no grouping query runs.
        If nIndex <= sCodes.GetUpperBound(0) Then
            sBeginCode = sCodes(nIndex).Substring(0, 7)
            sBaseCode = sCodes(nIndex)
            ' Sorted codes that share their first 7 characters form one group, and each group
            ' needs one range query. Codes containing "NewCode;" are skipped and do not move the
            ' group's end.
            For nCh2 As Integer = nIndex + 1 To sCodes.GetUpperBound(0)
                If sCodes(nCh2).IndexOf("NewCode;") = -1 Then
                    If Not sCodes(nCh2).StartsWith(sBeginCode) Then
                        ' For a group running from "1234567001" to "1234567005", this queries from
                        ' "1234567" up to, but not including, "123456700500000". The appended
                        ' zeros keep the last code itself inside the exclusive upper bound.
                        GetCriCache2(cdt, sBeginCode, sBaseCode & "00000")
                        sBeginCode = sCodes(nCh2).Substring(0, 7)
                    End If
                    sBaseCode = sCodes(nCh2)
                End If
            Next nCh2
            ' The final group has no following code to trigger its query, so it is sent here.
            GetCriCache2(cdt, sBeginCode, sBaseCode & "00000")
        End If
        Return cdt
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Function

    ''' <summary>
    ''' The column names must match what GetCriCache2's query returns, because rows are copied by
    ''' column name.
    ''' </summary>
    Private Function MakeDataTable() As DataTable
        On Error Resume Next
        Dim dt As New DataTable("CriCache")
        '建設物価、公共単価データ
        dt.Columns.Add("Index", Type.GetType("System.Int32"))
        Dim dc As DataColumn = dt.Columns.Add("Code", Type.GetType("System.String"))
        dc.MaxLength = 15
        dc = dt.Columns.Add("cName", Type.GetType("System.String"))
        dc.MaxLength = 255
        dc = dt.Columns.Add("cStand", Type.GetType("System.String"))
        dc.MaxLength = 255
        dc = dt.Columns.Add("cUnit", Type.GetType("System.String"))
        dc.MaxLength = 12
        dt.Columns.Add("Used", Type.GetType("System.Int32"))
        dt.Columns.Add("種別ID", Type.GetType("System.Int32"))
        For nCh1 As Integer = 1 To 10
            dt.Columns.Add("Price" & nCh1.ToString, Type.GetType("System.Decimal"))
        Next nCh1
        ' If GetPriceFieldCnt returns 10 or less, this loop adds nothing and only Price1 to
        ' Price10 exist.
        For nCh1 As Integer = 11 To GetPriceFieldCnt()
            dt.Columns.Add("Price" & nCh1.ToString, Type.GetType("System.Decimal"))
        Next nCh1
        ' Select filters on this table, such as the duplicate-code check in GetCriCache2, compare
        ' strings under the invariant culture.
        dt.Locale = Globalization.CultureInfo.InvariantCulture
        If Err.Number <> 0 Then
            Err.Clear()
        End If
        Return dt
    End Function

    ''' <summary>
    ''' Queries Cri for codes from sBegin up to, but not including, sEnd and appends each returned
    ''' row whose Code is not yet in dt. Earlier calls therefore win on duplicates.
    ''' </summary>
    Private Sub GetCriCache2(ByVal dt As DataTable, ByVal sBegin As String, ByVal sEnd As String)
        Dim sSql As String = "SELECT [Index],[Code],[cName],[cStand],[cUnit],0 AS Used," & GetSqlFindPrice(1) & ", 0 AS 種別ID "

        sSql &= "FROM Cri "
        sSql &= "WHERE "
        sSql &= "(Cri.Code >= '" & sBegin.Replace("'", "''") & "' AND Cri.Code < '" & sEnd.Replace("'", "''") & "') AND "
        ' The first part covers codes shorter than 14 characters and excludes codes below '0003'.
        sSql &= "(LEN(Cri.Code)<14) AND (Cri.Code>='0003') AND "
        ' Rows with a change code are kept only when it equals the current GetHarborLevel value.
        ' Rows with no change code are always kept.
        sSql &= "(Cri.ChangeCode IS NULL OR LEN(Cri.ChangeCode)=0 OR Cri.ChangeCode='" & GetHarborLevel() & "') AND "
        ' Drops 11-character codes whose cStand contains '⇒'. A null cStand is kept.
        sSql &= "(ISNULL(Cri.cStand) OR NOT(LEN(Cri.Code)=11 AND INSTR(Cri.cStand,'⇒')>0)) "

        Dim nKenId As Integer = GetKenId()
        ' Codes of 14 or more characters are added only when GetKenId gives an id. They are
        ' limited to Cri_Base rows for that 県ID and carry its 種別ID, while the first part reports
        ' 0.
        If nKenId > -1 Then
            sSql &= " UNION "

            sSql &= "SELECT Cri.[Index], Cri.Code, Cri.cName, Cri.cStand, Cri.cUnit, 0 AS Used, " & GetSqlFindPrice(2) & ", 種別ID "

            sSql &= "FROM (Cri INNER JOIN Cri_Base ON Cri.Code = Cri_Base.Code) "
            sSql &= "WHERE "
            sSql &= "(Cri.Code>='" & sBegin.Replace("'", "''") & "' AND Cri.Code<'" & sEnd.Replace("'", "''") & "') AND "
            sSql &= "(LEN(Cri.Code)>=14) AND (Cri.Code>='0003') AND "
            sSql &= "(Cri_Base.県ID=" & nKenId & ") AND "
            sSql &= "(Cri.ChangeCode IS NULL OR LEN(Cri.ChangeCode)=0 OR Cri.ChangeCode='" & GetHarborLevel() & "') "
        End If
        ' Ordering by Index decides which row comes first when one code appears in both parts.
        sSql &= " ORDER BY [Index]"

        Using rsWk As DataTable = gclsDbCri.DataTable(sSql)
            For nCh1 As Integer = 0 To rsWk.Rows.Count - 1
                ' Codes are escaped for the filter, and a code already present is skipped, so
                ' repeated ranges never add a code twice.
                If dt.Select("Code='" & ThatsNull(rsWk.Rows(nCh1)("Code")).Replace("'", "''") & "'").Length = 0 Then
                    Dim drWk As DataRow = dt.NewRow
                    For nCh2 As Integer = 0 To rsWk.Columns.Count - 1
                        ' Values are copied by the result column's caption into the same-named
                        ' column of dt.
                        drWk(rsWk.Columns(nCh2).Caption) = rsWk.Rows(nCh1)(nCh2)
                    Next nCh2
                    dt.Rows.Add(drWk)
                End If
            Next nCh1
        End Using
    End Sub

    ''' <summary>
    ''' Returns the reference unchanged unless mnSpecialCodeHosei is positive.
    ''' </summary>
    Private Function GetHoseiReference(ByVal sReference As String) As String
        If mnSpecialCodeHosei > 0 Then
            Dim sNoHoseiTitle As String = "", sHoseiTitle As String = "", sHoseiReference As String = ""
            Using rsCode As DataTable = gclsDbVal.DataTable("SELECT * FROM Special_Package WHERE SpecialCode=-1 AND DataOrder>0")
                For nCh As Integer = 0 To rsCode.Rows.Count - 1
                    ' The J2 = 0 row supplies the uncorrected title. The row whose J2 equals
                    ' mnSpecialCodeHosei supplies the corrected title and its full reference.
                    If ThatsNullInt(rsCode.Rows(nCh).Item("J2"), 0) = 0 Then
                        sNoHoseiTitle = ThatsNull(rsCode.Rows(nCh).Item("J3"))
                    ElseIf ThatsNullInt(rsCode.Rows(nCh).Item("J2"), 0) = mnSpecialCodeHosei Then
                        sHoseiTitle = ThatsNull(rsCode.Rows(nCh).Item("J3"))
                        sHoseiReference = ThatsNull(rsCode.Rows(nCh).Item("J4"))
                        ' Scanning stops at the matching row, so J2 = 0 rows after it are not
                        ' read.
                        Exit For
                    End If
                Next nCh
            End Using
            ' The preferred result replaces the uncorrected title inside the given text. If that
            ' is not possible, the whole reference is replaced whenever a corrected reference
            ' exists.
            If sNoHoseiTitle.Length > 0 AndAlso sHoseiTitle.Length > 0 AndAlso sReference.IndexOf(sNoHoseiTitle) > -1 Then
                sReference = sReference.Replace(sNoHoseiTitle, sHoseiTitle)
            ElseIf sHoseiReference.Length > 0 Then
                sReference = sHoseiReference
            End If
        End If
        Return sReference
    End Function

    ''' <summary>
    ''' Moves every object from nBeginIndex on by nHoseiY, grows the scroll panel by the same
    ''' amount, then fits the form to the screen and centers it vertically.
    ''' </summary>
    Private Sub AdjustObjectLocation(ByVal nBeginIndex As Integer, ByVal nHoseiY As Integer)
        On Error Resume Next
        Dim nScreenHeight As Integer
        Dim nBottomMargin As Integer
        Dim nScreenBottomMargin As Integer
        ' Each kind moves its label and control. Grid and input kinds also move their optional
        ' check box or unit label.
        For nCh1 As Integer = nBeginIndex To mnObjectCount - 1
            Select Case mudObjects(nCh1).eKind
                Case menumObjectKind.eComboBox
                    mudObjects(nCh1).objLabel.Top += nHoseiY
                    mudObjects(nCh1).objSelf.top += nHoseiY
                Case menumObjectKind.eOptionButton
                    mudObjects(nCh1).objLabel.Top += nHoseiY
                    mudObjects(nCh1).objSelf.top += nHoseiY
                Case menumObjectKind.eCriGrid, menumObjectKind.eCriGridHosei
                    mudObjects(nCh1).objLabel.Top += nHoseiY
                    mudObjects(nCh1).objSelf.top += nHoseiY
                    If mudObjects(nCh1).objCheckCri IsNot Nothing Then
                        mudObjects(nCh1).objCheckCri.Top += nHoseiY
                    End If
                Case menumObjectKind.eCriGrid2
                    mudObjects(nCh1).objLabel.Top += nHoseiY
                    mudObjects(nCh1).objSelf.top += nHoseiY
                Case menumObjectKind.eInputBox
                    mudObjects(nCh1).objLabel.Top += nHoseiY
                    mudObjects(nCh1).objSelf.top += nHoseiY
                    If mudObjects(nCh1).objLabelUnit IsNot Nothing Then
                        mudObjects(nCh1).objLabelUnit.Top += nHoseiY
                    End If
                Case menumObjectKind.eLabel
                    mudObjects(nCh1).objLabel.Top += nHoseiY
                    mudObjects(nCh1).objSelf.top += nHoseiY
                    If mudObjects(nCh1).objLabelUnit IsNot Nothing Then
                        mudObjects(nCh1).objLabelUnit.Top += nHoseiY
                    End If
                Case menumObjectKind.eLabelHelp
                    mudObjects(nCh1).objLabel.Top += nHoseiY
                    mudObjects(nCh1).objSelf.top += nHoseiY
            End Select
        Next nCh1
        picScrollBase.Height += nHoseiY
        ButtonCancel.Top += nHoseiY
        ButtonOK.Top += nHoseiY
        ' nScreenHeight ends as the bottom of the last visible control in this order: OK button,
        ' line, book condition, then the show-previous-values button.
        nScreenHeight = ButtonOK.Top + ButtonOK.Height
        If lblLine.Visible Then
            lblLine.Top += nHoseiY
            nScreenHeight = lblLine.Top + lblLine.Height
        End If
        If lblBookCondition.Visible Then
            lblSanko.Top += nHoseiY
            lblBookCondition.Top += nHoseiY
            nScreenHeight = lblBookCondition.Top + lblBookCondition.Height
        End If
        If ButtonShowBeforeVal.Visible Then
            ButtonShowBeforeVal.Top += nHoseiY
            nScreenHeight = ButtonShowBeforeVal.Top + ButtonShowBeforeVal.Height
        End If
        nBottomMargin = 10
        nScreenBottomMargin = Screen.GetWorkingArea(Me).Bottom - Screen.GetWorkingArea(Me).Top
        ' This is the room left on the working area after the content, a 10-pixel margin, the
        ' caption and two 3D borders. For example, with a working height of 1040, content 1100,
        ' caption 23 and border 2, the result is 1040 - 1133 - 4 = -97.
        nScreenBottomMargin -= (nScreenHeight + nBottomMargin + SystemInformation.CaptionHeight) + SystemInformation.Border3DSize.Height * 2
        ' When the content does not fit, the panel turns on scrolling and shrinks by the overflow.
        ' Every control below it moves up by the same amount, so in the example above
        ' nScreenHeight becomes 1003.
        If nScreenBottomMargin < 0 Then
            picScrollBase.AutoScroll = True
            nScreenHeight += nScreenBottomMargin
            picScrollBase.Height += nScreenBottomMargin
            ButtonCancel.Top += nScreenBottomMargin
            ButtonOK.Top += nScreenBottomMargin
            ' Here the line's move depends on the book condition text and gsBeforeValCode, not on
            ' Visible. The line is also widened by a vertical scroll bar width.
            If ThatsNull(lblBookCondition.Text).Length > 0 OrElse gsBeforeValCode.Length > 0 Then
                lblLine.Top += nScreenBottomMargin
                lblLine.Width += SystemInformation.VerticalScrollBarWidth
            End If
            If ThatsNull(lblBookCondition.Text).Length > 0 Then
                lblSanko.Top += nScreenBottomMargin
                lblBookCondition.Top += nScreenBottomMargin
            End If
            If gsBeforeValCode.Length > 0 Then
                ButtonShowBeforeVal.Top += nScreenBottomMargin
            End If
        End If
        ' Sets the client area to the content height plus the bottom margin by adding the
        ' difference to the outer height.
        Me.Height += nScreenHeight + nBottomMargin - Me.ClientRectangle.Height
        ' Centers the form vertically within the screen bounds.
        Me.Top = Screen.GetBounds(Me).Top + (Screen.GetBounds(Me).Height - Me.Height) / 2
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub
#End Region

End Class
