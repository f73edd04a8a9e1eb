' Keeps the per-control property table mcCtr in step with the form's controls, and re-evaluates
' the controls that depend on a changed value. Each control carries its mcCtr index in its Tag.
' Event handlers write user input into every RealValue slot of the matching property and then call
' RefreshCtr. RefreshCtr follows that property's Link records and calls SetCtrProp on any
' dependent whose conditions or values reference the change; RefreshArgv does the same for
' references to ARGVn arguments. Command buttons open child forms in frmSpecials, copy their ten
' answers into properties 32 to 41 and refresh the dependents, and the shared flag mbEventPass
' silences the handlers while code itself writes to a control.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports C1.Win.C1FlexGrid
Partial Friend Class FormSpe
	Inherits System.Windows.Forms.Form

    '2020/04/13 追加：gcArgv→mvArgvに置き換える。1～：共通引数：　（0～：個別引数)
    Public Sub RefreshArgv(ByRef vArgv As Object)
        ' Stores the new arguments, then rechecks each built control except type codes 12 and 13,
        ' property by property. A property is rebuilt by SetCtrProp when a condition naming an
        ' ARGVn argument now calculates differently from its stored result, or when a set whose
        ' stored condition is true has value text that names an argument.
        Dim nCondSet, nCtr, nArgv As Integer, nProp As genmProperty, bCondTrue As Boolean
        gsProcName = "formSpe.RefreshArgv"
        'ARGV0は、SpeCode
        For nArgv = 0 To UBound(vArgv)
            mvArgv(nArgv) = vArgv(nArgv)
        Next
        ' When the copy loop ends, nArgv equals UBound(vArgv)+1, so this loop blanks only the
        ' trailing slots. For example, three new arguments clear mvArgv(3) onward, which removes
        ' values left by an earlier, longer list.
        For nArgv = nArgv To UBound(mvArgv)
            mvArgv(nArgv) = ""
        Next

        For nCtr = 0 To mnAlready

            ' Item(0) of property 1 holds the control's type code as text.
            If mcCtr(nCtr, 1).Item(0) <> CStr(12) And _
                mcCtr(nCtr, 1).Item(0) <> CStr(13) Then
                ' gePropertyOrder maps the loop position to the property actually checked, so
                ' properties are visited in that table's order.
                For nProp = genmProperty.eType To 45
                    ' Sets are scanned from Count down to 0, and the first set that triggers ends
                    ' the scan, so each property gets at most one SetCtrProp call.
                    For nCondSet = mcCtr(nCtr, gePropertyOrder(nProp)).Count To 0 Step -1
                        bCondTrue = False
                        For nArgv = 0 To UBound(vArgv)
                            ' Plain substring search: only conditions whose text contains ARGV0 to
                            ' ARGVn, for the current argument count, are recalculated with
                            ' ProcCalc.
                            If InStr(mcCtr(nCtr, gePropertyOrder(nProp)).FancyCondition(nCondSet), "ARGV" & CStr(nArgv)) Then
                                If Not ProcCalc(mcCtr(nCtr, gePropertyOrder(nProp)).FancyCondition(nCondSet)) = mcCtr(nCtr, gePropertyOrder(nProp)).RealCondition(nCondSet) Then
                                    bCondTrue = True : Exit For
                                End If
                            End If
                        Next
                        ' Even with an unchanged condition result, a currently true set whose
                        ' value text uses an argument must be recomputed, because its value
                        ' follows the new argument.
                        If Not bCondTrue And mcCtr(nCtr, gePropertyOrder(nProp)).RealCondition(nCondSet) Then
                            For nArgv = 0 To UBound(vArgv)
                                If InStr(mcCtr(nCtr, gePropertyOrder(nProp)).Item(nCondSet), "ARGV" & CStr(nArgv)) Then
                                    bCondTrue = True : Exit For
                                End If
                            Next
                        End If

                        '' TRUE ⇒ 全部のPropertyを再処理
                        If bCondTrue Then
                            Call SetCtrProp(nCtr, gePropertyOrder(nProp)) : Exit For
                        End If
                    Next
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' Re-evaluates the dependents of one changed property. sYourSelf holds "$control.property"
    ''' tokens for the changed property and its group. Each control named in the property's Link
    ''' string is checked with the same two triggers as RefreshArgv, matching these tokens instead
    ''' of ARGV names.
    ''' </summary>
    Friend Sub RefreshCtr(ByRef nCtrNoOya As Integer, ByRef ePropertyOya As genmProperty)
        Dim nCtr, nCtr1, nCtr2, nArgv As Integer, sLink As String
        Dim ePropertyChild As genmProperty, bTrue As Boolean
        Dim sYourSelf(5) As String, MaxProperty As Integer

        ' For example, control 3 with property 5 yields the tokens "$3.4", "$3.5" and "$3.9",
        ' tested at indexes 0 to MaxProperty.
        Select Case ePropertyOya
            ' Properties 4, 5 and 9 count as one group, so a change to 4 or 5 matches references
            ' to any of the three.
            Case 4, 5
                MaxProperty = 2
                sYourSelf(0) = "$" & nCtrNoOya & "." & CStr(4)
                sYourSelf(1) = "$" & nCtrNoOya & "." & CStr(5)
                sYourSelf(2) = "$" & nCtrNoOya & "." & CStr(9)
            ' Properties 25 to 29 are grouped with 42, giving six tokens (MaxProperty 5).
            Case 25 To 29
                MaxProperty = 5
                sYourSelf(0) = "$" & nCtrNoOya & "." & CStr(25)
                sYourSelf(1) = "$" & nCtrNoOya & "." & CStr(26)
                sYourSelf(2) = "$" & nCtrNoOya & "." & CStr(27)
                sYourSelf(3) = "$" & nCtrNoOya & "." & CStr(28)
                sYourSelf(4) = "$" & nCtrNoOya & "." & CStr(29)
                sYourSelf(5) = "$" & nCtrNoOya & "." & CStr(42)
            Case Else
                MaxProperty = 0
                sYourSelf(0) = "$" & nCtrNoOya & "." & CStr(ePropertyOya)
        End Select

        gsProcName = "formSpe.RefreshCtr"
        sLink = mcCtr(nCtrNoOya, ePropertyOya).Link

        For nCtr = 1 To Len(sLink) Step 6
            bTrue = False
            ' The Link string is a run of 6-character records: a 3-digit control number followed
            ' by a 3-digit property number. For example, "012004" names control 12, property 4.
            nCtr1 = CInt(VB.Mid(sLink, nCtr, 3))
            ePropertyChild = CInt(VB.Mid(sLink, nCtr + 3, 3))
            ' Condition sets of the linked property are walked from Count down to 0.
            For nCtr2 = mcCtr(nCtr1, ePropertyChild).Count To 0 Step -1
                For nArgv = 0 To MaxProperty
                    If InStr(mcCtr(nCtr1, ePropertyChild).FancyCondition(nCtr2), sYourSelf(nArgv)) Then
                        If ProcCalc(mcCtr(nCtr1, ePropertyChild).FancyCondition(nCtr2)) <> mcCtr(nCtr1, ePropertyChild).RealCondition(nCtr2) Then
                            bTrue = True : Exit For
                        End If
                    End If
                Next
                ' A set whose stored condition is true depends on this control when its value text
                ' contains one of the tokens.
                If Not bTrue And mcCtr(nCtr1, ePropertyChild).RealCondition(nCtr2) Then
                    For nArgv = 0 To MaxProperty
                        If InStr(mcCtr(nCtr1, ePropertyChild).Item(nCtr2), sYourSelf(nArgv)) Then
                            bTrue = True
                        End If
                    Next
                End If
                ' Only controls numbered up to mnAlready are rebuilt, so links to controls not yet
                ' built are passed over. bTrue is not cleared between sets, so once it is set for
                ' a link it stays set for that link's remaining sets.
                If bTrue And nCtr1 <= mnAlready Then
                    Call SetCtrProp(nCtr1, ePropertyChild) : Exit For
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Finds the WinForms object that shows a given property of control nCtrNo, by counting the
    ''' controls before it. For example, with controls 1 to 4 of types 2, 3, 2, 3 and control 5 of
    ''' type 3: nG=2, nC2=3 and nF=5. That gives label index 5-2=3 and control index 3 in its type's
    ''' collection.
    ''' </summary>
    Private Function GetCtrNo2Object(ByRef nCtrNo As Integer, Optional ByRef eProperty As genmProperty = genmProperty.eValue) As Object
        Dim newObj As Object
        Dim i, nC2, nF, nG As Integer
        Dim eType As genmControl
        gsProcName = "formSpe.GetCtrNo2Object"
        newObj = Nothing
        eType = mcCtr(nCtrNo, 1).Item(0)
        nC2 = 1 : nF = 1 : nG = 0
        ' nG counts earlier controls of type code 2, and nC2 becomes this control's 1-based
        ' position among controls of its own type. nF ends equal to nCtrNo.
        For i = 1 To nCtrNo - 1
            If CInt(mcCtr(i, 1).Item(0)) = 2 Then
                nG = nG + 1
            End If
            If CInt(mcCtr(i, 1).Item(0)) = eType Then
                nC2 = nC2 + 1
            End If
            nF = nF + 1
        Next
        Select Case eProperty
            ' These properties have no object of their own, so Nothing is returned.
            Case 32 To 41, genmProperty.eOther, genmProperty.eOther2, genmProperty.eHistory
            Case genmProperty.eTitleBold, genmProperty.eLimit
                ' Label collections are indexed by control number minus the earlier type-2
                ' controls; an index past the collection returns Nothing.
                If nF - nG <= LabelTitles.Count - 1 Then  'TitleBold,Limit
                    newObj = LabelTitles.Item(nF - nG)
                End If
            Case genmProperty.eHeadBold, genmProperty.eHead
                If nF - nG <= LabelHeads.Count - 1 Then  'Head,Headbold
                    newObj = LabelHeads.Item(nF - nG)
                End If
            Case genmProperty.eHip   'Hip
                If nF - nG <= LabelHips.Count - 1 Then
                    newObj = LabelHips.Item(nF - nG)
                End If
            Case genmProperty.eInfo1 'Info1
                If nF - nG <= LabelInfo1s.Count - 1 Then
                    newObj = LabelInfo1s.Item(nF - nG)
                End If
            Case genmProperty.eTitle  'Title/Info2
                ' A frame's title is chosen by nG+1, but its Info2 is chosen by nC2, its position
                ' among frames.
                If eType = genmControl.eFrame Then
                    If nG + 1 <= LabelFraTitles.Count - 1 Then
                        newObj = LabelFraTitles.Item(nG + 1)
                    End If
                Else
                    If nF - nG <= LabelTitles.Count - 1 Then
                        newObj = LabelTitles.Item(nF - nG)
                    End If
                End If
            Case genmProperty.eInfo2  'Title/Info2
                If eType = genmControl.eFrame Then
                    If nC2 <= LabelFraTitles.Count - 1 Then
                        newObj = LabelFraTitles.Item(nC2)
                    End If
                Else
                    If nF - nG <= LabelTitles.Count - 1 Then
                        newObj = LabelTitles.Item(nF - nG)
                    End If
                End If

            ' Every other property resolves to the control itself, taken from the collection for
            ' its type by nC2; the form type returns this form.
            Case Else
                Select Case eType
                    Case genmControl.eFrame : newObj = Frames.Item(nC2)
                    Case genmControl.eCboList : newObj = ComboLists.Item(nC2)
                    Case genmControl.eCboText : newObj = ComboTexts.Item(nC2)
                    Case genmControl.eOptionBox : newObj = UserOpts.Item(nC2)
                    Case genmControl.eTextBox : newObj = Texts.Item(nC2)
                    Case genmControl.eLabel : newObj = Labels.Item(nC2)
                    Case genmControl.eCheckBox : newObj = Checks.Item(nC2)
                    Case genmControl.eListBox : newObj = Lists.Item(nC2)
                    Case genmControl.eGrid : newObj = GridCris.Item(nC2)
                    Case genmControl.eCommandButton : newObj = Buttons.Item(nC2)
                    Case genmControl.eForm : newObj = Me
                End Select
        End Select
        GetCtrNo2Object = newObj
    End Function

    ''' <summary>
    ''' On leaving a numeric-only text box, the current eText value is rounded with the eRound
    ''' setting and stored in every eText slot. The box is written back only when its text differs.
    ''' </summary>
    Private Sub Text_Validating(ByVal eventSender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs)
        Dim txtSender As System.Windows.Forms.TextBox = TryCast(eventSender, System.Windows.Forms.TextBox)
        Dim sValue As String
        Dim nCtr As Integer
        gsProcName = "formSpe.Text_Validating"
        nCtr = txtSender.Tag
        If GetToBln(mcCtr(nCtr, genmProperty.eNumOnly).TrueValue) Then
            sValue = CStr(mcCtr(nCtr, genmProperty.eText).TrueValue)
            sValue = ProcRoundValue(sValue, mcCtr(nCtr, genmProperty.eRound).TrueValue)
            For i As Integer = 0 To mcCtr(nCtr, genmProperty.eText).Count
                mcCtr(nCtr, genmProperty.eText).RealValue(i) = sValue
            Next
            If txtSender.Text <> sValue Then txtSender.Text = sValue
        End If
    End Sub

    ''' <summary>
    ''' Returns the key code unchanged for control keys, digits and the decimal point.
    ''' </summary>
    Private Function TenKeyOnly(ByRef KeyAscii As Integer, ByRef cTextBox As System.Windows.Forms.Control) As Integer
        Dim bAns As Boolean
        ' Keys outside the accepting cases return 0. Codes 0 to 31 cover control keys such as
        ' backspace (8) and Enter (13).
        Select Case KeyAscii
            Case 0 To 31 : bAns = True    '改行
            Case 48 To 57 : bAns = True
            ' The minus sign has its own case but sets nothing, so it gets the same 0 as any
            ' rejected key.
            Case Asc("-")
            Case Asc(".") : bAns = True
        End Select
        If bAns Then
            TenKeyOnly = KeyAscii
        End If
    End Function

    ''' <summary>
    ''' Filters keystrokes for numeric-only text boxes. A rejected key becomes Chr(0) and is marked
    ''' handled, so no character is inserted.
    ''' </summary>
    Private Sub Text_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim txtSender As System.Windows.Forms.TextBox = TryCast(eventSender, System.Windows.Forms.TextBox)
        Dim nKey As Integer
        Dim nCtr As Integer
        nKey = Asc(e.KeyChar)
        nCtr = txtSender.Tag
        'Text
        If GetToBln(mcCtr(nCtr, genmProperty.eNumOnly).TrueValue) Then
            nKey = TenKeyOnly(nKey, txtSender)
        End If
        e.KeyChar = Chr(nKey)
        If nKey = 0 Then e.Handled = True
    End Sub

    ''' <summary>
    ''' Same filtering as Text_KeyPress, applied to editable combo boxes.
    ''' </summary>
    Private Sub ComboText_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim cboSender As System.Windows.Forms.ComboBox = TryCast(eventSender, System.Windows.Forms.ComboBox)
        Dim nKey As Integer
        Dim nCtr As Integer
        nKey = Asc(e.KeyChar)
        nCtr = cboSender.Tag
        'Text
        If GetToBln(mcCtr(nCtr, genmProperty.eNumOnly).TrueValue) Then
            nKey = TenKeyOnly(nKey, cboSender)
        End If
        e.KeyChar = Chr(nKey)
        If nKey = 0 Then e.Handled = True
    End Sub

    ''' <summary>
    ''' Stores edited text in every eText slot and refreshes dependents. Numeric-only boxes are
    ''' first cleaned: trimmed to a numeric prefix, cut to the allowed decimals, and written back
    ''' with the caret kept in place.
    ''' </summary>
    Private Sub Text_TextChanged(ByVal eventSender As System.Object, ByVal e As System.EventArgs)
        Dim txtSender As System.Windows.Forms.TextBox = TryCast(eventSender, System.Windows.Forms.TextBox)
        Dim sText As String
        Dim nCtr, nSrt As Integer, bEventPass As Boolean
        Dim nDigit, i, nPosi As Integer, bFirst As Boolean
        gsProcName = "formSpe.Text_TextChanged"
        ' mbEventPass is true while code is writing to controls, and then this handler does
        ' nothing.
        If mbEventPass = False Then
            nCtr = txtSender.Tag
            sText = txtSender.Text
            nSrt = txtSender.SelectionStart
            If GetToBln(mcCtr(nCtr, genmProperty.eNumOnly).TrueValue) Then
                'Text
                If sText <> "." And IsNumeric(sText) = False Then
                    For i = Len(sText) To 1 Step -1
                        sText = VB.Left(sText, i - 1)
                        If IsNumeric(sText) = True Then
                            Exit For
                        End If
                    Next i
                    ' When no numeric prefix is found, bFirst selects the whole new text so the
                    ' next keystroke replaces it.
                    If i <= 0 Then
                        bFirst = True
                    End If
                End If
                ' eRound's last digit (nDigit Mod 10) gives the allowed decimals.
                nDigit = GetInNum(CStr(mcCtr(nCtr, genmProperty.eRound).TrueValue))
                If nDigit > 0 Then
                    'Text
                    nPosi = InStr(sText, ".")
                    ' nPosi becomes the number of digits after the point. For example, with
                    ' nDigit=2, "3.456" gives nPosi 3, and Left(…, 5-3+2) leaves "3.45".
                    If nPosi <> 0 Then nPosi = Len(sText) - nPosi

                    If nPosi > nDigit Mod 10 Then sText = VB.Left(sText, Len(sText) - nPosi + nDigit Mod 10)
                    ' Empty text is replaced by "0", padded with nDigit zeros after a point only
                    ' when nDigit is below 10. For example, 2 gives "0.00".
                    If Len(sText) = 0 Then
                        sText = "0"
                        If nDigit < 10 Then
                            sText = sText & "." & New String("0", nDigit)
                        End If
                    End If
                Else
                    'Text
                    sText = ThatsNullInt(sText, 0)
                End If
                ' The flag is raised around the write-back so that setting Text does not re-enter
                ' this handler, and its previous value is restored afterward.
                bEventPass = mbEventPass : mbEventPass = True
                txtSender.Text = sText
                If bFirst Then
                    txtSender.SelectionStart = 0
                    txtSender.SelectionLength = Len(sText)
                Else
                    txtSender.SelectionStart = nSrt
                End If
                mbEventPass = bEventPass
                'Text
                sText = ThatsNullCur(sText, 0)
            End If
            ' Non-numeric boxes reach here with their raw text.
            For i = 0 To mcCtr(nCtr, genmProperty.eText).Count
                mcCtr(nCtr, genmProperty.eText).RealValue(i) = sText
            Next
            Call RefreshCtr(nCtr, genmProperty.eText)
        End If
    End Sub

    ''' <summary>
    ''' Records the chosen entry of a combo box as list index, item number (the item's ItemData) and
    ''' text, in every slot of each property. Dependents are then refreshed through eNo only.
    ''' </summary>
    Private Sub ComboText_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal e As System.EventArgs)
        Dim cboList As System.Windows.Forms.ComboBox = TryCast(eventSender, System.Windows.Forms.ComboBox)
        Dim cboIndex As Integer = ComboTexts.IndexOf(cboList)
        Dim nCtr, nItemNo, i, nIndex As Integer

        gsProcName = "formSpe.ComboText_SelectedIndexChanged(" & CStr(cboIndex) & ")"
        If mbEventPass = False Then
            nCtr = cboList.Tag
            nIndex = cboList.SelectedIndex
            For i = 0 To mcCtr(nCtr, genmProperty.eListIndex).Count
                mcCtr(nCtr, genmProperty.eListIndex).RealValue(i) = nIndex
            Next
            nItemNo = cboList.Items.Item(nIndex).ItemData
            For i = 0 To mcCtr(nCtr, genmProperty.eNo).Count
                mcCtr(nCtr, genmProperty.eNo).RealValue(i) = nItemNo
            Next
            For i = 0 To mcCtr(nCtr, genmProperty.eText).Count
                mcCtr(nCtr, genmProperty.eText).RealValue(i) = cboList.Text
            Next
            Call RefreshCtr(nCtr, genmProperty.eNo)
        End If
    End Sub

    ''' <summary>
    ''' Stores the CheckState value in every eValue slot, then refreshes the controls linked to
    ''' eValue.
    ''' </summary>
    Private Sub Check_CheckStateChanged(ByVal eventSender As System.Object, ByVal e As System.EventArgs)
        Dim chkBox As System.Windows.Forms.CheckBox = TryCast(eventSender, System.Windows.Forms.CheckBox)
        Dim nIndex As Integer = Checks.IndexOf(chkBox)
        Dim nCtr, i As Integer

        gsProcName = "formSpe.Check_CheckStateChanged(" & CStr(nIndex) & ")"
        If mbEventPass = False Then
            nCtr = chkBox.Tag
            For i = 0 To mcCtr(nCtr, genmProperty.eValue).Count
                mcCtr(nCtr, genmProperty.eValue).RealValue(i) = chkBox.CheckState
            Next
            Call RefreshCtr(nCtr, genmProperty.eValue)
        End If
    End Sub

    ''' <summary>
    ''' Re-reads answers from child forms that are already open. For each command button, the
    ''' caption comes from the first set of property 31 whose stored condition is true; it locates
    ''' the child through GetFormNumber, and a result of 0 skips the button.
    ''' </summary>
    Public Sub RefreshButton()
        Dim i, nCtr, nSpe As Integer, sCapt As String
        Dim v(9) As Object, w As Integer
        For nCtr = 0 To mnAlready
            If mcCtr(nCtr, 1).Item(0) = CStr(genmControl.eCommandButton) Then
                sCapt = ""
                For w = 0 To mcCtr(nCtr, 31).Count
                    If mcCtr(nCtr, 31).RealCondition(w) Then
                        sCapt = mcCtr(nCtr, 31).RealValue(w) : Exit For
                    End If
                Next
                nSpe = GetFormNumber(sCapt)
                If nSpe Then
                    ' The old values of properties 32 to 41 are saved first, so that only
                    ' properties whose value actually changed trigger RefreshCtr. Answer i goes to
                    ' property 32+i; for example, answer 3 goes to property 35.
                    For i = 0 To 9
                        v(i) = mcCtr(nCtr, 32 + i).TrueValue
                    Next
                    For i = 0 To 9
                        For w = 0 To mcCtr(nCtr, 32 + i).Count
                            mcCtr(nCtr, 32 + i).RealValue(w) = frmSpecials(nSpe).GetPropAns(i)
                        Next
                    Next
                    For i = 0 To 9
                        If v(i) <> mcCtr(nCtr, 32 + i).TrueValue Then
                            Call RefreshCtr(nCtr, 32 + i)
                        End If
                    Next
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Opens the child form named by the first entry of property 31's value list, passing the whole
    ''' list and the history flag from property 42. Nothing happens when that first entry is empty.
    ''' </summary>
    Private Sub ExecuteButton(ByRef nCtrNo As Integer, ByRef bVisible As Boolean)
        gsProcName = "ExecuteButton(" & nCtrNo & ")"
        Dim vListNames As Object, bHistoryCalc As Boolean
        Dim nLastSpe, i, w As Integer
        Dim v(9) As Object
        vListNames = mcCtr(nCtrNo, 31).TrueValueList
        bHistoryCalc = GetToBln(mcCtr(nCtrNo, 42).TrueValue)

        If Len(vListNames(0)) Then
            For i = 0 To 9
                v(i) = mcCtr(nCtrNo, 32 + i).TrueValue
            Next
            nLastSpe = ShowSpecialForm(vListNames(0), "", gsSpeCode, "", vListNames, bVisible, bHistoryCalc, "")
            ' Result 0 copies the ten answers into properties 32 to 41 and refreshes those that
            ' changed. Result -2 applies the child's history, or unloads the child and its
            ' descendants when there is none. Any other result leaves everything unchanged.
            Select Case frmSpecials(nLastSpe).gnResult
                Case 0
                    For i = 0 To 9
                        For w = 0 To mcCtr(nCtrNo, 32 + i).Count
                            mcCtr(nCtrNo, 32 + i).RealValue(w) = frmSpecials(nLastSpe).GetPropAns(i)
                        Next
                    Next
                    For i = 0 To 9
                        If v(i) <> mcCtr(nCtrNo, 32 + i).TrueValue Then
                            Call RefreshCtr(nCtrNo, 32 + i)
                        End If
                    Next
                Case -2
                    If Len(frmSpecials(nLastSpe).gsHistory) Then
                        SetHistoryChild(frmSpecials(nLastSpe).gsHistory)
                    Else
                        Call UnloadChildObject(frmSpecials(nLastSpe).gsSpeCode)
                    End If
            End Select

        End If
    End Sub
    ''' <summary>
    ''' The button's Tag holds its mcCtr index, and the child form is shown visibly.
    ''' </summary>
    Private Sub Button_Click(ByVal eventSender As System.Object, ByVal e As System.EventArgs)
        Dim btnClick As System.Windows.Forms.Button = TryCast(eventSender, System.Windows.Forms.Button)
        Dim nIndex As Integer = Buttons.IndexOf(btnClick)
        Dim nCtr As Integer
        gsProcName = "Button_Click(" & nIndex & ")"
        nCtr = btnClick.Tag
        Call ExecuteButton(nCtr, True)
    End Sub

    ''' <summary>
    ''' Closes a child form and, recursively, every form whose parent code matches it. Removal moves
    ''' the last frmSpecials entry into the freed slot and shrinks the array, so the order of
    ''' entries is not kept.
    ''' </summary>
    Private Sub UnloadChildObject(ByRef sSpeCode As String)
        Dim i As Integer, nSubscript As Integer
        gsProcName = "formSpe.UnloadChildObject"
        i = 1
        Do While i <= gnSpeCount
            If sSpeCode = frmSpecials(i).gsSpeCode Then
                nSubscript = i
            End If
            If sSpeCode = frmSpecials(i).gsParentCode Then
                ' The recursive call can move the former last entry into slot i, so i is stepped
                ' back to examine that slot again.
                Call UnloadChildObject(frmSpecials(i).gsSpeCode) : i = i - 1
            End If
            i = i + 1
        Loop
        frmSpecials(nSubscript).Close()
        frmSpecials(nSubscript).Dispose()  '2014/09/18
        frmSpecials(nSubscript) = frmSpecials(gnSpeCount)
        frmSpecials(gnSpeCount) = Nothing
        gnSpeCount = gnSpeCount - 1
        ReDim Preserve frmSpecials(gnSpeCount)
    End Sub

    '2015/03/11
    Private Sub SetHistoryChild(ByRef sHistory As String)
        ' Splits a history string into one piece per form and hands each piece to the form it
        ' belongs to. Split drops the delimiter, so "-01" is restored on every piece after the
        ' first; for example, "A" & gsSep & "-01B" gives "A" and "-01B".
        Dim nSubscript As Integer, nCnt As Integer, sNewHistory() As String
        Dim sSpeCode2 As String = "", sNull2 As String = ""
        gsProcName = "formSpe.SetHistoryChild"

            '2015/03/11 追加
            sNewHistory = Split(sHistory, gsSep & "-01")
            For nCnt = 1 To UBound(sNewHistory)
                sNewHistory(nCnt) = "-01" & sNewHistory(nCnt)
            Next
            For nCnt = 0 To UBound(sNewHistory)
                Call GetSpeCodeValCode(sSpeCode2, sNull2, sNewHistory(nCnt))
                nSubscript = GetFormNumber(sSpeCode2)
                ' The spe code read from the piece by GetSpeCodeValCode selects the target form
                ' through GetFormNumber; that form takes the history and then refreshes its rank
                ' from the same piece.
                Call frmSpecials(nSubscript).SetHistory(sNewHistory(nCnt))
                Call frmSpecials(nSubscript).RefreshRank(sNewHistory(nCnt)) '2015/04/21
            Next

    End Sub

    ''' <summary>
    ''' List-box counterpart of ComboText_SelectedIndexChanged: it stores index, item number and
    ''' text in every slot, then refreshes dependents through eNo.
    ''' </summary>
    Private Sub List_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal e As System.EventArgs)
        Dim lstBox As System.Windows.Forms.ListBox = TryCast(eventSender, System.Windows.Forms.ListBox)
        Dim nIndex As Integer = Lists.IndexOf(lstBox)
        Dim nCtr, nItemNo, i, nListIndex As Integer

        gsProcName = "formSpe.List_SelectedIndexChanged(" & CStr(nIndex) & ")"
        If mbEventPass = False Then
            nCtr = lstBox.Tag
            nListIndex = lstBox.SelectedIndex
            For i = 0 To mcCtr(nCtr, genmProperty.eListIndex).Count
                mcCtr(nCtr, genmProperty.eListIndex).RealValue(i) = nListIndex
            Next
            nItemNo = lstBox.Items.Item(nListIndex).ItemData
            For i = 0 To mcCtr(nCtr, genmProperty.eNo).Count
                mcCtr(nCtr, genmProperty.eNo).RealValue(i) = nItemNo
            Next
            For i = 0 To mcCtr(nCtr, genmProperty.eText).Count
                mcCtr(nCtr, genmProperty.eText).RealValue(i) = lstBox.Text
            Next
            Call RefreshCtr(nCtr, genmProperty.eNo)
        End If


    End Sub

End Class
