' ShowForm loads the Special_Package rows for one code, ordered by DataOrder, and reads the
' low-numbered rows as a layout description: a title row, a label row, a control-kind row, a
' parent-link row and property rows, where each column Jn describes the object slot
' mudObjects(n-1). After MakeObject runs, rows with DataOrder above 100 supply the values for the
' root combo boxes, option boxes and input boxes, and the first root selectable object gets its
' first entry or first grid row selected. The form is then shown modally, restored from an earlier
' condition and confirmed or cancelled at once, or confirmed at once when it holds a single combo
' with one item. The caller receives whatever msResultCode holds at the end. The method runs under
' On Error Resume Next, so a failing statement is skipped and execution continues with the next
' one.
Partial Public Class FormPackageSpe
    Inherits System.Windows.Forms.Form

    Public Function ShowForm(ByVal frmParent As System.Windows.Forms.Form, ByVal sSpeCode As String, ByVal sValCode As String, ByVal sBookCondition As String, ByVal nSpecialCodeHosei As Integer) As String

        Dim bOneCombo As Boolean '1コンボのとき
        Dim nSpeCode As Integer
        Dim nFirstObj As Integer
        Dim i As Integer
        Dim j As Integer
        Dim nFirstDataOrder As Integer

        '1 この施工パッケージの現在の項目数を求める

        On Error Resume Next

        ' The first character of sSpeCode is dropped and the rest is read as a number with 0 as
        ' fallback, then the correction is added; for example "S123" with nSpecialCodeHosei 1000
        ' queries SpecialCode 1123. If Substring fails, the error is skipped and nSpeCode keeps 0.
        nSpeCode = ThatsNullInt(sSpeCode.Substring(1), 0) + nSpecialCodeHosei
        nFirstObj = -1

        ' The codes and the correction are kept in fields so other members of the form can use
        ' them after this call, and msHistoryVal is reset on each call.
        msSpeCode = sSpeCode
        msValCode = sValCode
        msHistoryVal = ""

        mnSpecialCodeHosei = nSpecialCodeHosei

        ' ORDER BY DataOrder matters: the setup loop below relies on the layout rows (DataOrder
        ' under 100) coming before the data rows, and the list filling relies on data rows coming
        ' in order.
        dtSpe = gclsDbVal.DataTable("SELECT * FROM Special_Package WHERE SpecialCode=" & ThatsNull(nSpeCode) & " ORDER BY DataOrder;")

        If dtSpe Is Nothing OrElse dtSpe.Rows.Count = 0 Then
            dtSpe.Dispose()
            dtSpe = Nothing
            ' With no rows, no controls are built and no dialog is shown; the caller gets this
            ' result code straight away.
            msResultCode = "PackageErrorDataNothing"
            Return msResultCode
        End If

        ' The slot count is the highest N among columns named J plus one or two digits; columns J1
        ' to J12 give 12. A column J0 does not raise it. With no such column the count falls back
        ' to 10.
        mnObjectCount = 0
        For i = 0 To dtSpe.Columns.Count - 1
            Dim sCol As String
            sCol = dtSpe.Columns(i).ColumnName
            If sCol Like "J#" OrElse sCol Like "J##" Then
                If mnObjectCount < ThatsNullInt(sCol.Substring(1), 0) Then
                    mnObjectCount = ThatsNullInt(sCol.Substring(1), 0)
                End If
            End If
        Next
        If mnObjectCount = 0 Then mnObjectCount = 10
        ' Slot i is always described by column J(i+1) in every row.
        ReDim mudObjects(mnObjectCount - 1)


        ' By default each slot depends on the slot before it and slot 0 is a root (-1); a
        ' DataOrder 3 row can override this per slot.
        For i = 0 To mnObjectCount - 1
            mudObjects(i).Init()
            mudObjects(i).nLinkParent = i - 1
        Next

        ' Cleared so that a row 0 without a usable J5 leaves no values from an earlier call.
        msInitValName = ""
        msInitValStand1 = ""
        msInitValStand2 = ""
        msInitValUnit = ""

        For j = 0 To dtSpe.Rows.Count - 1

            Dim asTmpStand() As String

            ' The row's DataOrder decides its role: 0 title, 1 labels, 2 control kinds, 3 parent
            ' links, 4 to 9 ignored, 10 to 99 properties, 100 and above ends the setup loop.
            ' Negative values fall into the ignored branch.
            Select Case ThatsNullNum(dtSpe.Rows(j)("DataOrder"), 0)

                Case 0
                    Dim sNameStand As String
                    ' J5 of row 0 holds tab-separated name, standard 1, standard 2 and unit.
                    sNameStand = ThatsNull(dtSpe.Rows(j)("J5"))
                    If ThatsNull(sNameStand).Length > 0 Then
                        asTmpStand = ThatsNull(sNameStand).Split(CChar(vbTab))
                    End If
                    ' Padding to four elements lets indexes 0 to 3 be read even when J5 had fewer
                    ' fields or was empty.
                    ReDim Preserve asTmpStand(3)

                    If ThatsNull(asTmpStand(0)).Length > 0 Then
                        msInitValName = asTmpStand(0)
                        msInitValStand1 = asTmpStand(1)
                        msInitValStand2 = asTmpStand(2)
                        msInitValUnit = asTmpStand(3)
                        ' The inner Trim drops the gap when a standard is empty; for example
                        ' "Pipe", "100", "" gives the title "Pipe 100（施工パッケージ型）".
                        Me.Text = Trim(msInitValName & " " & Trim(msInitValStand1 & " " & msInitValStand2)) & "（施工パッケージ型）"
                    Else
                        ' Without a name in J5, the title is built from J1 and J2 of row 0
                        ' instead.
                        Me.Text = ThatsNull(dtSpe.Rows(j)("J1")) & " " & ThatsNull(dtSpe.Rows(j)("J2")) & "当り　（施工パッケージ型）"
                    End If

                Case 1
                    ' An empty label marks its slot as eNone; the kind row, which sorts after this
                    ' one, can still set a kind for that slot.
                    For i = 0 To mnObjectCount - 1
                        mudObjects(i).sLabelText = ThatsNull(dtSpe.Rows(j)("J" & CType(i + 1, String)))
                        If mudObjects(i).sLabelText = "" Then mudObjects(i).eKind = menumObjectKind.eNone
                    Next

                Case 2
                    For i = 0 To mnObjectCount - 1
                        ' An empty cell keeps whatever kind the slot already has, while any
                        ' unknown word sets eNone.
                        Select Case ThatsNull(dtSpe.Rows(j)("J" & CType(i + 1, String))).ToUpper
                            Case "COMBO"
                                mudObjects(i).eKind = menumObjectKind.eComboBox
                            Case "OPTION"
                                mudObjects(i).eKind = menumObjectKind.eOptionButton
                            Case "INPUT"
                                mudObjects(i).eKind = menumObjectKind.eInputBox
                            Case "CRI"
                                mudObjects(i).eKind = menumObjectKind.eCriGrid
                            Case "CRI2"
                                mudObjects(i).eKind = menumObjectKind.eCriGrid2
                            Case "CRIHOSEI"
                                mudObjects(i).eKind = menumObjectKind.eCriGridHosei
                            Case "LABEL"
                                mudObjects(i).eKind = menumObjectKind.eLabel
                            Case "HELP"
                                mudObjects(i).eKind = menumObjectKind.eLabelHelp
                            Case ""
                            Case Else
                                mudObjects(i).eKind = menumObjectKind.eNone
                        End Select
                    Next

                Case 3
                    For i = 0 To mnObjectCount - 1
                        ' "J1" to "J16" name the parent column and are stored as the zero-based
                        ' slot index, so "J3" gives 2; "J0" makes the slot a root. Any other text
                        ' is read as an index directly, so "3" gives 3 (column J4), not 2. An
                        ' empty cell keeps the default link to the previous slot.
                        Select Case ThatsNull(dtSpe.Rows(j)("J" & CType(i + 1, String))).ToUpper
                            Case "J0"
                                mudObjects(i).nLinkParent = -1
                            Case "J1"
                                mudObjects(i).nLinkParent = 0
                            Case "J2"
                                mudObjects(i).nLinkParent = 1
                            Case "J3"
                                mudObjects(i).nLinkParent = 2
                            Case "J4"
                                mudObjects(i).nLinkParent = 3
                            Case "J5"
                                mudObjects(i).nLinkParent = 4
                            Case "J6"
                                mudObjects(i).nLinkParent = 5
                            Case "J7"
                                mudObjects(i).nLinkParent = 6
                            Case "J8"
                                mudObjects(i).nLinkParent = 7
                            Case "J9"
                                mudObjects(i).nLinkParent = 8
                            Case "J10"
                                mudObjects(i).nLinkParent = 9
                            Case "J11"
                                mudObjects(i).nLinkParent = 10
                            Case "J12"
                                mudObjects(i).nLinkParent = 11
                            Case "J13"
                                mudObjects(i).nLinkParent = 12
                            Case "J14"
                                mudObjects(i).nLinkParent = 13
                            Case "J15"
                                mudObjects(i).nLinkParent = 14
                            Case "J16"
                                mudObjects(i).nLinkParent = 15
                            Case ""
                            Case Else
                                mudObjects(i).nLinkParent = ThatsNullInt(dtSpe.Rows(j)("J" & CType(i + 1, String)), 0)
                        End Select
                    Next

                Case Is < 10

                Case Is < 100
                    ' Each cell has the form NAME:value; several property rows can each set
                    ' different properties for the same slot, and a later row overwrites an
                    ' earlier one for the same name.
                    For i = 0 To mnObjectCount - 1
                        Dim sProperty As String = ThatsNull(dtSpe.Rows(j)("J" & CType(i + 1, String)))
                        Dim sValue As String = ""
                        If sProperty.Length > 0 Then
                            ' Only the first colon splits name from value; the rest are joined
                            ' back, so "PRICEFORMULA:a:b" gives value "a:b". A cell without a
                            ' colon yields an empty value.
                            If InStr(sProperty, ":") > 0 Then
                                Dim asTmp() As String
                                Dim nCnt As Integer
                                asTmp = Split(sProperty, ":")
                                sProperty = asTmp(0) : sValue = asTmp(1)
                                For nCnt = 2 To asTmp.GetUpperBound(0)
                                    sValue = sValue & ":" & asTmp(nCnt)
                                Next nCnt
                            End If
                            Select Case sProperty.ToUpper
                                Case "CRILIST"
                                    ' Entries are appended with Chr(1) as separator, so several
                                    ' property rows build up one list for the same slot.
                                    mudObjects(i).sCriList &= sValue & Chr(1)
                                Case "CRIROWS"
                                    ' A row count of zero or less, or a non-number, leaves the
                                    ' current value.
                                    If ThatsNullNum(sValue, 0) > 0 Then
                                        mudObjects(i).nCriRows = ThatsNullInt(sValue, 0)
                                    End If
                                Case "CRISHOWCHECKADD"
                                    mudObjects(i).bCriShowCheckAdd = True
                                    mudObjects(i).bCriShowCheckAddValue = ThatsNullBln(sValue, False)
                                Case "TARGETCODE", "REPLACECODE"
                                    ' Only a positive numeric value is stored, and it is kept as
                                    ' the original text.
                                    If ThatsNullNum(sValue, 0) > 0 Then
                                        mudObjects(i).sTargetStandardCode = sValue
                                    End If
                                Case "UNIT"
                                    mudObjects(i).sUnitText = sValue
                                Case "WIDTH"
                                    mudObjects(i).cWidth = ThatsNullNum(sValue, 0)
                                Case "INPUTNUMROUND"
                                    mudObjects(i).nInputNumRound = ThatsNullInt(sValue, 0)
                                Case "INPUTNUMRANGE"
                                    Dim sRange(1) As Decimal
                                    Dim asTmp() As String
                                    ' The appended comma guarantees a second element, so "5" reads
                                    ' as 5 and 0. The range is stored only when min is below max,
                                    ' so "5" and "10,1" are ignored while "1,10" gives 1 to 10.
                                    asTmp = (sValue & ",").Split(CType(",", Char))
                                    sRange(0) = ThatsNullNum(asTmp(0), 0)
                                    sRange(1) = ThatsNullNum(asTmp(1), 0)
                                    If sRange(0) < sRange(1) Then
                                        mudObjects(i).nInputNumMin = sRange(0)
                                        mudObjects(i).nInputNumMax = sRange(1)
                                    End If
                                Case "STANDFORMULA", "FORMULASTAND"
                                    mudObjects(i).sTargetStandFormula = sValue
                                Case "UNITFORMULA", "FORMULAUNIT"
                                    mudObjects(i).sTargetUnitFormula = sValue
                                Case "PRICEFORMULA", "FORMULAPRICE"
                                    mudObjects(i).sTargetPriceFormula = sValue
                                Case "OUTLINEFORMULA", "FORMULAOUTLINE"
                                    mudObjects(i).sTargetOutlineFormula = sValue
                                Case "STANDARDPRICEFORMULA", "FORMULASTANDARDPRICE"
                                    mudObjects(i).sTargetStandardPriceFormula = sValue
                                Case "CRILISTANSWERTEXTCOL"
                                    mudObjects(i).nCriListAnswerTextCol = ThatsNullInt(sValue, 0)
                                Case "CRILISTTARGETCODECOL"
                                    mudObjects(i).nCriListTargetCodeCol = ThatsNullInt(sValue, 0)
                                Case "CRILISTANSWERSTANDCOL"
                                    mudObjects(i).nCriListAnswerStandCol = ThatsNullInt(sValue, 0)
                                Case "CRILISTNEWSTANDARDCODE"
                                    mudObjects(i).nCriListNewStandardCodeCol = ThatsNullInt(sValue, 0)
                                Case "CRILISTNOTADDSTAND"
                                    mudObjects(i).bCriListNotAddStand = GetBool(sValue)
                                Case "ADDSTANDWORD"
                                    mudObjects(i).sAddStandWord = ThatsNull(sValue)
                                Case "TARGETCRIJ"
                                    mudObjects(i).nTargetCriJ = ThatsNullInt(sValue, 0)
                            End Select
                        End If
                    Next
                Case Else
                    ' DataOrder 100 or more means the layout rows are finished; because rows are
                    ' sorted, the rest are data rows.
                    Exit For

            End Select
        Next

        ' When the condition does not start with msOldCondition it is shown on the label;
        ' otherwise the label is blanked and the condition is restored further down by
        ' SetBeforeCondition.
        If sBookCondition.StartsWith(msOldCondition) = False Then
            lblBookCondition.Text = sBookCondition
        Else
            lblBookCondition.Text = ""
        End If

        ' The objSelf controls are read only after MakeObject runs, so every slot field it may use
        ' has been set above.
        MakeObject()

        ' Only root slots (link -1) are filled here from data rows, and the first root combo,
        ' option box or grid is remembered for the initial selection.
        For i = 0 To mnObjectCount - 1
            Dim j1 As Integer
            Dim sTmp1 As String
            Dim j2 As Integer

            Select Case mudObjects(i).eKind

                Case menumObjectKind.eComboBox
                    Dim cboOne As ComboBox
                    cboOne = TryCast(mudObjects(i).objSelf, ComboBox)
                    If mudObjects(i).nLinkParent = -1 Then
                        If nFirstObj = -1 Then nFirstObj = i
                        sTmp1 = ""
                        ' A value is added only when it differs from the previous data row's value
                        ' in this column, so values A, A, B, A give items A, B, A. Leading empty
                        ' values are skipped because sTmp1 starts empty.
                        For j1 = 0 To dtSpe.Rows.Count - 1
                            If ThatsNullNum(dtSpe.Rows(j1)("DataOrder"), 0) > 100 Then
                                If sTmp1 <> ThatsNull(dtSpe.Rows(j1)("J" & i + 1)) Then
                                    sTmp1 = ThatsNull(dtSpe.Rows(j1)("J" & i + 1))
                                    cboOne.Items.Add(sTmp1)
                                End If
                            End If
                        Next
                    End If

                Case menumObjectKind.eOptionButton
                    Dim optOne As userOptionBox
                    optOne = TryCast(mudObjects(i).objSelf, userOptionBox)
                    If mudObjects(i).nLinkParent = -1 Then
                        If nFirstObj = -1 Then nFirstObj = i
                        sTmp1 = ""
                        For j1 = 0 To dtSpe.Rows.Count - 1
                            If ThatsNullNum(dtSpe.Rows(j1)("DataOrder"), 0) > 100 Then
                                If sTmp1 <> ThatsNull(dtSpe.Rows(j1)("J" & i + 1)) Then
                                    sTmp1 = ThatsNull(dtSpe.Rows(j1)("J" & i + 1))
                                    optOne.AddItem(sTmp1)
                                    ' Each item added here is enabled.
                                    optOne.ItemEnabled(optOne.ListCount - 1) = True
                                End If
                            End If
                        Next
                    End If

                ' Grids get no values here; they are only candidates for the first selected
                ' object.
                Case menumObjectKind.eCriGrid, menumObjectKind.eCriGrid2, menumObjectKind.eCriGridHosei
                    If mudObjects(i).nLinkParent = -1 Then
                        If nFirstObj = -1 Then
                            nFirstObj = i
                        End If
                    End If

                Case menumObjectKind.eInputBox
                    Dim txtOne As TextBox
                    txtOne = TryCast(mudObjects(i).objSelf, TextBox)
                    If mudObjects(i).nLinkParent = -1 Then
                        ' A root input box takes the first non-empty value in its column among the
                        ' data rows.
                        For j2 = 0 To dtSpe.Rows.Count - 1
                            If ThatsNullNum(dtSpe.Rows(j2)("DataOrder"), 0) > 100 Then
                                If ThatsNull(dtSpe.Rows(j2)("J" & i + 1)) <> "" Then
                                    txtOne.Text = ThatsNull(dtSpe.Rows(j2)("J" & i + 1))
                                    Exit For
                                End If
                            End If
                        Next
                        ' The first combo, option or grid slot in the array is then made a root.
                        ' If that slot lies after the current one, the outer loop later fills it
                        ' as a root; if it lies before, it was already handled with its old link.
                        For j2 = 0 To mnObjectCount - 1
                            Select Case mudObjects(j2).eKind
                                Case menumObjectKind.eComboBox, menumObjectKind.eOptionButton, _
                                    menumObjectKind.eCriGrid, menumObjectKind.eCriGrid2, menumObjectKind.eCriGridHosei
                                    mudObjects(j2).nLinkParent = -1
                                    Exit For
                            End Select
                        Next
                    End If

            End Select

        Next

        ' Selecting index 0 here only applies to the first root selectable slot; with no such slot
        ' nothing is selected.
        If nFirstObj <> -1 Then
            Select Case mudObjects(nFirstObj).eKind
                Case menumObjectKind.eComboBox
                    Dim cbo1 As ComboBox = CType(mudObjects(nFirstObj).objSelf, ComboBox)
                    If cbo1.Items.Count > 0 Then
                        cbo1.SelectedIndex = 0
                    End If
                Case menumObjectKind.eOptionButton
                    Dim opt1 As userOptionBox = CType(mudObjects(nFirstObj).objSelf, userOptionBox)
                    If opt1.ListCount > 0 Then
                        opt1.ListIndex = 0
                    End If
                Case menumObjectKind.eCriGrid, menumObjectKind.eCriGrid2, menumObjectKind.eCriGridHosei
                    Dim cri1 As C1.Win.C1FlexGrid.C1FlexGrid
                    cri1 = CType(mudObjects(nFirstObj).objSelf, C1.Win.C1FlexGrid.C1FlexGrid)
                    ' The grid cursor moves to the first non-fixed row in the "Price" column only
                    ' when the grid has at least one data row.
                    If cri1.Rows.Count > cri1.Rows.Fixed Then
                        cri1.Row = cri1.Rows.Fixed
                        cri1.Col = cri1.Cols("Price").Index
                    End If
            End Select
        End If

        ' nFirstDataOrder counts the slots before the first eNone; kinds Combo, Option, None give
        ' 2. It stays 1 when slot 0 itself is eNone.
        nFirstDataOrder = 1
        For i = 0 To mnObjectCount - 1
            If mudObjects(i).eKind = menumObjectKind.eNone Then Exit For
            nFirstDataOrder = i + 1
        Next
        ' With a single leading slot that is a combo with exactly one item, there is nothing to
        ' choose, so the dialog is skipped.
        If nFirstDataOrder = 1 Then
            If mudObjects(0).eKind = menumObjectKind.eComboBox Then
                Dim cbo1 As ComboBox
                cbo1 = TryCast(mudObjects(0).objSelf, ComboBox)
                If cbo1.Items.Count = 1 Then bOneCombo = True
            End If
        End If


        If bOneCombo = False Then
            If sBookCondition.StartsWith(msOldCondition) = False Then
                ' Modal display lets the user choose; otherwise the earlier condition is applied
                ' and the OK or Cancel handler is called directly, depending on whether
                ' SetBeforeCondition succeeded.
                Me.ShowDialog(frmParent)
            Else
                If SetBeforeCondition(sBookCondition) = False Then
                    Call ButtonCancel_Click(ButtonCancel, Nothing)
                Else
                    Call ButtonOK_Click(ButtonOK, Nothing)
                End If
            End If
        Else
            Call ButtonOK_Click(ButtonOK, Nothing)
        End If

        ' The table is released only after all controls are filled, so dtSpe is Nothing once this
        ' method returns.
        dtSpe.Dispose()
        dtSpe = Nothing

        ' Clears any error skipped under On Error Resume Next so it is not left in Err for the
        ' caller.
        If Err.Number <> 0 Then Err.Clear()

        ShowForm = msResultCode

    End Function

End Class
