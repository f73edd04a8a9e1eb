' Handles the unit-price grids and the text combos on the spec form, and loads each control's
' property values from the SpeExe table. LoadCtr fills the two-dimensional mcCtr array of ClassCtr
' objects, indexed by control number and property id. It calls SetLink so that every property
' referenced from a value or condition records which properties depend on it. Grid and combo
' handlers write user edits into mcCtr and then call RefreshCtr. UpdateGridPrice later commits
' edited grid rows, using GetNewCriCode to give newly registered prices a code and passing each
' row to AddUsedCri. The long-running routines post a progress message through RaiseEventProgress
' and clear it with an empty string when they finish.
Option Explicit On

Imports C1.Win.C1FlexGrid

Partial Friend Class FormSpe
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Builds the next free code in a family of codes. A 14-character code is cut back to its first
    ''' 10 characters. The highest code in gdtUsedCri that starts with that prefix is found by
    ''' string comparison. That code is padded and cut to 13 characters, and its last three digits
    ''' are incremented. Example: old "1234567890" with used codes ending "001" and "003" gives
    ''' "1234567890004"; with no used codes it gives "1234567890001".
    ''' </summary>
    Private Function GetNewCriCode(ByRef sOldCode As String) As String
        gsProcName = "formSpe.GetNewCriCode"
        gClsSpe.RaiseEventProgress(gsSpeCode, "新しい単価コードを作成中...") '<<ADD 2010/05/28

        Dim sCode As String
        Dim sMemCode As String
        Dim i As Integer

        sCode = sOldCode
        If Len(sCode) = 14 Then
            sCode = Strings.Left(sCode, 10)
        End If
        sMemCode = sCode

        ' sMemCode starts as the prefix itself, so any longer matching code compares greater and
        ' replaces it.
        For i = 0 To gdtUsedCri.Rows.Count - 1
            If (Strings.Left(gdtUsedCri.Rows(i).Item("Code"), Len(sCode)) = sCode) Then
                If (sMemCode < gdtUsedCri.Rows(i).Item("Code")) Then
                    sMemCode = gdtUsedCri.Rows(i).Item("Code")
                End If
            End If
        Next
        If (sCode <> sMemCode) Then
            sCode = sMemCode
        End If
        ' Padding with zeros before cutting to 13 characters makes sure a bare 10-character prefix
        ' has a three-digit counter, "000", to increment.
        sCode = Strings.Left(sCode & "0000", 13)
        sCode = Strings.Left(sCode, 10) & FormatPaddingZero(CInt(CDbl(Strings.Right(sCode, 3)) + 1), "000")

        GetNewCriCode = sCode

        gClsSpe.RaiseEventProgress(gsSpeCode, "") '<<ADD 2010/05/28
    End Function

    ''' <summary>
    ''' Commits pending edits. For each grid after index 0, only the current row is examined, and
    ''' only if its EDIT flag is non-zero. Bit 2 of EDIT means the price is being registered, so it
    ''' gets a new code from GetNewCriCode. Otherwise the row keeps its existing code.
    ''' </summary>
    Public Sub UpdateGridPrice()
        gsProcName = "formSpe.UpdateGridPrice"
        gClsSpe.RaiseEventProgress(gsSpeCode, "グリッドでの単価打ち変えを反映中...") '<<ADD 2010/05/28

        Dim i As Integer
        Dim j As Integer
        Dim sCriCode As String
        Dim sCriName As String
        Dim sStandard As String
        Dim sUnit As String
        Dim dPrice As String
        Dim nCtrNo As Integer

        Dim nEditType As genumGridCriEdited

        With GridCris
            For i = 1 To .Count - 1

                If (Not IsNothing(GridCris(i))) Then
                    With GridCris(i)

                        j = .Row
                        ' Skips grids whose cursor sits on a fixed header row or outside the row
                        ' range.
                        If (j >= .Rows.Fixed And j < .Rows.Count) Then
                            If (ThatsNullInt(.Item(j, "EDIT")) <> 0) Then

                                ' The grid's Tag holds its control number in mcCtr.
                                nCtrNo = CInt(GridCris(i).Tag)

                                '登録されれば、新しい単価が作成
                                If (ThatsNullInt(.Item(j, "EDIT")) And 2) <> 0 Then
                                    ' GetNewCriCode scans gdtUsedCri, so the code it returns
                                    ' depends on which codes are already recorded there at the
                                    ' time of this call.
                                    sCriCode = GetNewCriCode(.Item(j, "CODE"))
                                Else
                                    sCriCode = .Item(j, "CODE")
                                End If

                                '非表示の×も反映  2011/3/18
                                For iCnt As Integer = 0 To mcCtr(nCtrNo, CInt(genmProperty.ecCode)).Count
                                    ' The loop bound includes Count itself. LoadCtr leaves Count
                                    ' equal to the highest stored index, so every stored slot is
                                    ' overwritten, hidden ones included.
                                    mcCtr(nCtrNo, CInt(genmProperty.ecCode)).RealValue(iCnt) = sCriCode
                                Next

                                ' The code sent to AddUsedCri is read back through TrueValue
                                ' rather than taken from the grid cell, so it is whatever value
                                ' the control resolves from the slots just written.
                                sCriCode = mcCtr(nCtrNo, CInt(genmProperty.ecCode)).TrueValue
                                sCriName = .Item(j, "NAME")
                                sStandard = .Item(j, "STAND")
                                sUnit = .Item(j, "UNIT")
                                dPrice = ThatsNullNum(.Item(j, "PRICE"))

                                Call AddUsedCri(sCriCode, sCriName, sStandard, sUnit, dPrice)

                            End If
                        End If

                    End With
                End If
            Next

        End With

        gClsSpe.RaiseEventProgress(gsSpeCode, "") '<<ADD 2010/05/28

    End Sub

    ''' <summary>
    ''' Opens the price detail dialog for the clicked data row. This happens only when the control's
    ''' grid-line flags include eCheckLand or eCheckKen. An empty result from the dialog means
    ''' nothing is changed.
    ''' </summary>
    Private Sub GridCri_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs)

        On Error Resume Next

        Dim GridCri As C1FlexGrid = sender

        gsProcName = "formSpe.GridCri_DoubleClick"

        Dim sKeys As String
        Dim asKeys() As String
        Dim i As Integer
        Dim nCtrNo As Integer
        Dim nCriNo As Integer
        Dim nEditFlg As Integer
        Dim sCriCode As String
        Dim nColor As Integer
        Dim sUnit As String

        With GridCri

            If (.MouseRow >= .Rows.Fixed) Then

                nCtrNo = CInt(GridCri.Tag)
                nCriNo = ThatsNullInt(mcCtr(nCtrNo, CInt(genmProperty.ethisGridLine)).TrueValue)
                If CBool(nCriNo And genumGridCriLine.eCheckLand) OrElse CBool(nCriNo And genumGridCriLine.eCheckKen) Then

                    ' Commits any open cell edit first, so the CODE and UNIT read below are the
                    ' current values.
                    .FinishEditing()

                    ' The unit is passed to the dialog only when the line flags include
                    ' eCheckUnit; otherwise an empty unit is sent.
                    If nCriNo And genumGridCriLine.eCheckUnit Then
                        sUnit = .Item(.Row, "UNIT")
                    Else
                        sUnit = ""
                    End If
                    Using frmIntoCri As New FormIntoCri
                        sKeys = frmIntoCri.ShowCriDetail(ThatsNull(.Item(.Row, "CODE")), sUnit)
                        ' The "EDITED;" prefix is stripped before splitting. It sets eCheckEdited
                        ' in the local flags only, and that flag decides the row's EDIT value
                        ' below.
                        If (sKeys.StartsWith("EDITED;")) Then
                            sKeys = sKeys.Substring("EDITED;".Length)
                            nCriNo = nCriNo Or genumGridCriLine.eCheckEdited
                        End If
                    End Using

                    If (Len(sKeys) <> 0) Then

                        ' The result carries five fields separated by gsSep, in this order: code,
                        ' name, standard, unit, price.
                        asKeys = Split(sKeys, gsSep)

                        ' The old code is kept so that mcCtr is rewritten only when the code
                        ' actually changes.
                        sCriCode = ThatsNull(.Item(.Row, "CODE"))
                        .Item(.Row, "CODE") = asKeys(0)
                        .Item(.Row, "NAME") = asKeys(1)
                        .Item(.Row, "STAND") = asKeys(2)
                        .Item(.Row, "UNIT") = asKeys(3)
                        .Item(.Row, "PRICE") = GetNumFormat(asKeys(4))

                        If (nCriNo And genumGridCriLine.eCheckEdited) Then
                            .Item(.Row, "EDIT") = genumGridCriEdited.eTrue
                        Else
                            .Item(.Row, "EDIT") = genumGridCriEdited.eFalse
                        End If

                        ' The text colour follows the length of the new code. A 10-character code
                        ' gets colour 0. An 11-character code gets glColorArrow if its standard
                        ' contains "⇒", otherwise glColorLand. A 12-character code gets
                        ' glColorUser, a 14-character code gets glColorKen, and any other length
                        ' gets glColorHand.
                        Select Case Len(asKeys(0))
                            Case 10
                                nColor = 0
                            Case 11
                                If (InStr(.Item(.Row, "STAND"), "⇒") <> 0) Then
                                    nColor = glColorArrow
                                Else
                                    nColor = glColorLand
                                End If
                            Case 12
                                nColor = glColorUser
                            Case 14
                                nColor = glColorKen
                            Case Else
                                nColor = glColorHand
                        End Select

                        SetGridForeColorOLE(GridCri, .Row, 2, .Row, 6, nColor)

                        ' Name, standard, unit, price and EDIT are copied into every stored slot
                        ' of the control only when the code differs. Then RefreshCtr runs with
                        ' ecCode.
                        If (asKeys(0) <> sCriCode) Then

                            For i = 0 To mcCtr(nCtrNo, CInt(genmProperty.ecCode)).Count
                                mcCtr(nCtrNo, CInt(genmProperty.ecCode)).RealValue(i) = asKeys(0)
                                mcCtr(nCtrNo, CInt(genmProperty.ecName)).RealValue(i) = asKeys(1)
                                mcCtr(nCtrNo, CInt(genmProperty.ecStand)).RealValue(i) = asKeys(2)
                                mcCtr(nCtrNo, CInt(genmProperty.ecUnit)).RealValue(i) = asKeys(3)
                                mcCtr(nCtrNo, CInt(genmProperty.ecPrice)).RealValue(i) = asKeys(4)
                                mcCtr(nCtrNo, CInt(genmProperty.ecEdit)).RealValue(i) = .Item(.Row, "EDIT")
                            Next

                            Call RefreshCtr(nCtrNo, genmProperty.ecCode)

                        End If

                    End If

                End If

            End If

        End With

        If (Err.Number) Then Err.Clear()

    End Sub

    ''' <summary>
    ''' Sets the input method for the cell that has focus as the grid is entered.
    ''' </summary>
    Private Sub GridCri_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs)
        On Error Resume Next

        Dim GridCri As C1FlexGrid = sender

        Call HandleGridIME(GridCri)

        If (Err.Number) Then Err.Clear()
    End Sub

    ''' <summary>
    ''' Ctrl+C, Ctrl+X and Ctrl+Insert copy the grid's Clip text to the clipboard. Ctrl+V and
    ''' Shift+Insert open the editor only when the clipboard holds text. Delete and Ctrl+X open the
    ''' editor with its text emptied, so Ctrl+X both copies and clears.
    ''' </summary>
    Private Sub GridCri_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        On Error Resume Next

        Dim GridCri As C1FlexGrid = sender

        Dim bCopy As Boolean
        Dim bPaste As Boolean
        Dim bDelete As Boolean

        If (e.KeyCode = Keys.C And e.Control) Then bCopy = True
        If (e.KeyCode = Keys.X And e.Control) Then bCopy = True
        If (e.KeyCode = Keys.Insert And e.Control) Then bCopy = True

        If (e.KeyCode = Keys.V And e.Control) Then bPaste = True
        If (e.KeyCode = Keys.Insert And e.Shift) Then bPaste = True

        If (e.KeyCode = Keys.Delete) Then bDelete = True
        If (e.KeyCode = Keys.X And e.Control) Then bDelete = True

        If (bCopy) Then
            My.Computer.Clipboard.Clear()
            My.Computer.Clipboard.SetText(GridCri.Clip)
        End If

        If (bPaste) Then
            If (Len(My.Computer.Clipboard.GetText()) <> 0) Then
                GridCri.StartEditing()
            End If
        End If

        If (bDelete) Then
            GridCri.StartEditing()
            GridCri.Editor.Text = ""
        End If

        If (Err.Number) Then Err.Clear()
    End Sub

    ''' <summary>
    ''' Chooses the IME mode for the current cell. Bit 2 of the control's grid-line flags enables
    ''' Japanese (Hiragana) input. A row whose UserData equals gciChoiTemp is treated as if its
    ''' flags were exactly 2.
    ''' </summary>
    Private Sub HandleGridIME(ByVal gridTarget As C1FlexGrid)
        On Error Resume Next

        Dim nCtrNo As Integer
        Dim nGridCriNo As Integer
        Dim nGridCriEdit As Boolean
        Dim sCol As String

        nCtrNo = CInt(gridTarget.Tag)
        nGridCriNo = ThatsNullInt(mcCtr(nCtrNo, CInt(genmProperty.ethisGridLine)).TrueValue)

        With gridTarget
            If (.Row >= .Rows.Fixed) Then
                If (ThatsNullInt(CType(.Rows.Item(.Row), RowCol).UserData) = gciChoiTemp) Then
                    nGridCriNo = 2
                End If
            End If
        End With

        sCol = gridTarget.Cols(gridTarget.Col).Name
        ' PRICE always has the IME off. UNIT has it off when eCheckUnit is set; otherwise UNIT,
        ' like every other column, follows bit 2.
        Select Case sCol
            Case "PRICE"
                nGridCriEdit = False
            Case "UNIT"
                If (nGridCriNo And genumGridCriLine.eCheckUnit) Then
                    nGridCriEdit = False
                Else
                    nGridCriEdit = nGridCriNo And 2
                End If
            Case Else
                nGridCriEdit = (nGridCriNo And 2)
        End Select

        If (nGridCriEdit) Then
            gridTarget.ImeMode = ImeMode.Hiragana
        Else
            gridTarget.ImeMode = ImeMode.Off
        End If

        If (Err.Number) Then Err.Clear()
    End Sub

    ''' <summary>
    ''' Checks a cell edit by column index before it is accepted. Column 3 (name) must not be blank
    ''' and must be at most 128 by GetLenB. Column 4 (standard) must be at most 128, and column 5
    ''' (unit) at most 8. Column 6 (price) is checked by CheckGridPriceErr.
    ''' </summary>
    Private Sub GridCri_ValidateEdit(ByVal sender As System.Object, ByVal e As C1.Win.C1FlexGrid.ValidateEditEventArgs)

        On Error Resume Next

        Dim GridCri As C1FlexGrid = sender

        Dim sRet As String = ""
        Dim sText As String = GridCri.Editor.Text

        Select Case e.Col
            Case 3
                If (Len(Trim(sText)) = 0) Then
                    sRet = "名称を入力してください。"
                End If
                ' This length check runs after the blank check. For an all-space text longer than
                ' 128, the "too long" message replaces the blank one.
                If (GetLenB(sText) > 128) Then
                    sRet = "名称が長すぎます。"
                End If
            Case 4
                If (GetLenB(sText) > 128) Then
                    sRet = "規格が長すぎます。"
                End If
            Case 5
                If (GetLenB(sText) > 8) Then
                    sRet = "単位が長すぎます。"
                End If
            Case 6
                sRet = CheckGridPriceErr(sText)
            Case Else

        End Select
        ' Any message shows an error box and sets e.Cancel, which keeps the editor open on the bad
        ' value.
        If (Len(sRet) <> 0) Then
            MsgBox(sRet, MsgBoxStyle.Critical, "入力エラー")
            e.Cancel = True
        End If

        If (Err.Number) Then Err.Clear()

    End Sub

    ''' <summary>
    ''' Normalises a combo's text when its control expects numbers, then stores the result in every
    ''' slot of the control's eText property and refreshes the control. mbEventPass is set while
    ''' this routine writes combotext.Text itself, so the TextChanged raised by that write does
    ''' nothing.
    ''' </summary>
    Private Sub ComboText_TextChanged(ByVal eventSender As System.Object, ByVal e As System.EventArgs)

        Dim combotext As ComboBox = TryCast(eventSender, ComboBox)

        Dim nLoop As Integer
        Dim bCtrEnd As Boolean

        Call ComboTexts.IndexOf(combotext)

        gsProcName = "formSpe.ComboText_TextChanged"

        Dim nCtrNo As Integer
        Dim sText As String
        Dim nSelStart As Integer
        Dim vInNum As Boolean
        Dim bPassOld As Boolean
        Dim nDigit As Integer
        Dim sCriCond As String
        Dim vInNumMem As Object

        If (mbEventPass = False) Then

            nCtrNo = CInt(combotext.Tag)
            sText = combotext.Text
            nSelStart = combotext.SelectionStart

            vInNumMem = mcCtr(nCtrNo, CInt(genmProperty.eInNum)).TrueValue
            If GetToBln(vInNumMem) Then

                ' Drops trailing characters until the text is numeric. Example: "12a" becomes
                ' "12". If nothing numeric remains, nLoop ends at 0. An empty text also gives 0,
                ' because the loop does not run. In either case the whole text is selected
                ' afterwards.
                If (Not IsNumeric(sText)) Then
                    For nLoop = Len(sText) To 1 Step -1
                        sText = Strings.Left(sText, nLoop - 1)
                        If (IsNumeric(sText)) Then Exit For
                    Next
                    If (nLoop <= 0) Then
                        bCtrEnd = True
                    End If
                End If

                '入力範囲チェック
                If (Not mcCtr(nCtrNo, CInt(genmProperty.eCondition)).TrueValue Is Nothing) Then

                    sCriCond = mcCtr(nCtrNo, CInt(genmProperty.eCondition)).TrueValue
                    ' When GetInNum returns a positive value, its value Mod 10 is the number of
                    ' decimals allowed.
                    nDigit = GetInNum(sCriCond)
                    If (nDigit > 0) Then

                        ' nLoop becomes the count of characters after the decimal point, or 0 if
                        ' there is none. Example with 2 decimals: "3.14159" has 5 decimals, so
                        ' Left(7 - 5 + 2) leaves "3.14".
                        nLoop = InStr(sText, ".")
                        If (nLoop <> 0) Then
                            nLoop = Len(sText) - nLoop
                        End If

                        If (nLoop > nDigit Mod 10) Then
                            sText = Strings.Left(sText, Len(sText) - nLoop + nDigit Mod 10)
                        End If

                        ' An empty result becomes "0". If the digit value is below 10, it becomes
                        ' "0." followed by that many zeros, e.g. "0.00" for 2.
                        If (Len(sText) = 0) Then
                            sText = "0"
                            If (nDigit < 10) Then
                                sText = sText & "." & New String("0"c, nDigit)
                            End If
                        End If
                    Else
                        ' A non-positive digit value forces an integer. When there is no condition
                        ' at all, the text is taken as a general number instead.
                        sText = ThatsNullInt(sText)
                    End If

                Else
                    sText = ThatsNullNum(sText)
                End If

                ' The earlier guard value is saved and restored rather than simply cleared, so an
                ' enclosing routine that set the guard keeps it set.
                bPassOld = mbEventPass
                mbEventPass = True
                combotext.Text = sText
                If (bCtrEnd) Then
                    combotext.SelectionStart = 0
                    combotext.SelectionLength = Len(sText)
                Else
                    combotext.SelectionStart = nSelStart
                End If
                mbEventPass = bPassOld

                ' The text shown in the combo stays as formatted, but the value stored in eText is
                ' converted by ThatsNullCur.
                sText = ThatsNullCur(sText)

            End If

            For nLoop = 0 To mcCtr(nCtrNo, CInt(genmProperty.eText)).Count
                mcCtr(nCtrNo, CInt(genmProperty.eText)).RealValue(nLoop) = sText
            Next

            Call RefreshCtr(nCtrNo, genmProperty.eText)

        End If

    End Sub

    ''' <summary>
    ''' Rebuilds mcCtr for one spec code. Each SpeExe row whose No is a multiple of 100000 starts a
    ''' new control. The following rows, in No order, belong to that control. Example: No 100000
    ''' starts control 0, and No 100001 to 100009 fill its properties until No 200000 starts control
    ''' 1.
    ''' </summary>
    Private Sub LoadCtr(ByRef sSpeCode As String) '<<ADD 2007/02/20

        Dim nSheetIndex As Integer
        Dim nCtrNo As Integer
        Dim nPropertyIndex As Integer
        Dim sSQLSelect As String
        Dim nGroup As Integer
        Dim ePropety As genmProperty
        Dim nCounts(,) As Integer = Nothing

        gsProcName = "formSpe.LoadCtr"

        gClsSpe.RaiseEventProgress(gsSpeCode, "データベースの値を読み込み中...") '<<ADD 2007/06/18

        ' Counts the control header rows to size mcCtr to one entry per control by 46 property
        ' slots. When the count is 0, mcCtr keeps whatever dimensions it already had.
        nGroup = gclsDbVal.ExecuteScalarInteger("SELECT COUNT(Special) AS Cnt FROM SpeExe WHERE [Special]='" & Replace(sSpeCode, "'", "''") & "' AND [No] MOD 100000=0;")
        If (nGroup > 0) Then
            ReDim mcCtr(nGroup - 1, 45)
            ReDim nCounts(nGroup - 1, 45)
        End If

        For nCtrNo = 0 To mcCtr.GetUpperBound(0)
            For nPropertyIndex = 0 To 45
                mcCtr(nCtrNo, nPropertyIndex) = New ClassCtr
                ' Visible, Enabled and History start at their default, on: the history leaves default values out.
                If GetPropDefault(nPropertyIndex, "-1") Then mcCtr(nCtrNo, nPropertyIndex).RealValue(0) = True
            Next
        Next

        sSQLSelect = "SELECT [No],[Property],[Value],[Condition] FROM SpeExe " & _
                     "WHERE [Special]='" & Replace(sSpeCode, "'", "''") & "' ORDER BY [No];"

        ' Starting at -1 makes the first header row select control 0. Rows must begin with a
        ' header row for the index to be valid.
        nSheetIndex = -1
        Using tbl As DataTable = gclsDbVal.DataTable(sSQLSelect)
            If (Not tbl Is Nothing) Then
                For nRowIndex As Integer = 0 To tbl.Rows.Count - 1
                    If (ThatsNullInt(tbl.Rows(nRowIndex).Item(0)) Mod 100000) = 0 Then
                        nSheetIndex += 1
                    End If
                    ePropety = ThatsNullInt(tbl.Rows(nRowIndex).Item(1))
                    ' Count is set to the index about to be written. After loading, it therefore
                    ' equals the highest stored index, which is why other routines loop from 0 to
                    ' Count inclusive.
                    mcCtr(nSheetIndex, ePropety).Count = nCounts(nSheetIndex, ePropety)
                    ' A value or condition made of two ChrW(&H201D) characters is rewritten as two
                    ' Chr(&H22) characters before being stored.
                    If (ThatsNull(tbl.Rows(nRowIndex).Item(2)) = ChrW(&H201D) & ChrW(&H201D)) Then
                        tbl.Rows(nRowIndex).Item(2) = Chr(&H22) & Chr(&H22)
                    End If
                    If (ThatsNull(tbl.Rows(nRowIndex).Item(3)) = ChrW(&H201D) & ChrW(&H201D)) Then
                        tbl.Rows(nRowIndex).Item(3) = Chr(&H22) & Chr(&H22)
                    End If
                    mcCtr(nSheetIndex, ePropety)(nCounts(nSheetIndex, ePropety)) = ThatsNull(tbl.Rows(nRowIndex).Item(2))
                    mcCtr(nSheetIndex, ePropety).FancyCondition(nCounts(nSheetIndex, ePropety)) = ThatsNull(tbl.Rows(nRowIndex).Item(3))
                    ' Both the value and the condition may hold "$" references, so both are
                    ' scanned for dependencies.
                    Call SetLink(nSheetIndex, ePropety, ThatsNull(tbl.Rows(nRowIndex).Item(2)))
                    Call SetLink(nSheetIndex, ePropety, ThatsNull(tbl.Rows(nRowIndex).Item(3)))
                    nCounts(nSheetIndex, ePropety) += 1
                Next
            End If
        End Using

        gClsSpe.RaiseEventProgress(gsSpeCode, "") '<<ADD 2007/06/18

    End Sub

    ''' <summary>
    ''' Registers the property (nCtrNoKo, ePropertyKo) as a dependent of each property that sLinkKo
    ''' references. sLinkKo is split on tabs, and every part starting with "$" is a reference. The
    ''' dependent's key is its control number and property id, each padded to three digits. Example:
    ''' control 2, property 15 gives "002015". The key is appended to the referenced property's Link
    ''' string unless it is already there.
    ''' </summary>
    Private Function SetLink(ByRef nCtrNoKo As Integer, ByRef ePropertyKo As genmProperty, ByRef sLinkKo As String)

        Dim nLoop As Integer
        Dim nLoop2 As Integer
        Dim nCtrNo As Integer
        Dim sLink As String
        Dim nPosition As Integer
        Dim nPropertyCnt As Integer
        Dim ePropertyArray(5) As genmProperty
        Dim ePropertyNow As genmProperty
        Dim asLinks() As String

        SetLink = Nothing

        sLink = FormatPaddingZero(nCtrNoKo, "000") & FormatPaddingZero(ePropertyKo, "000")
        asLinks = Split(sLinkKo, vbTab)
        For nLoop = 0 To UBound(asLinks)
            If (Strings.Left(asLinks(nLoop), 1) = "$") Then
                nCtrNo = GetCtrNo(asLinks(nLoop))
                If (nCtrNo >= 0) Then
                    ' References to controls whose eObject is a frame or a line record no link.
                    If ((ThatsNullInt(mcCtr(nCtrNo, CInt(genmProperty.eObject))(0)) = genctmCtrKind.vbFrame) = False And _
                        (ThatsNullInt(mcCtr(nCtrNo, CInt(genmProperty.eObject))(0)) = genctmCtrKind.vbLine) = False) Then
                        ePropertyNow = GetName2PropID(asLinks(nLoop))
                        ' Some properties are linked as a group. Referencing No, ListIndex or Text
                        ' links all three. Referencing a price's name, standard, unit or price
                        ' also links its code. Referencing eOther on a price control links the
                        ' code, name, standard, unit, price and eOther itself. Any other reference
                        ' links only the property named.
                        Select Case ePropertyNow
                            Case genmProperty.eNo, genmProperty.eListIndex, genmProperty.eText
                                nPropertyCnt = 2
                                ePropertyArray(0) = genmProperty.eNo
                                ePropertyArray(1) = genmProperty.eListIndex
                                ePropertyArray(2) = genmProperty.eText
                            Case genmProperty.eCName, genmProperty.ecStand, genmProperty.eCUnit, genmProperty.eCPrice
                                nPropertyCnt = 1
                                ePropertyArray(0) = genmProperty.ecCode
                                ePropertyArray(1) = ePropertyNow
                            Case genmProperty.eOther
                                If (ThatsNullInt(mcCtr(nCtrNo, CInt(genmProperty.eObject))(0)) = genctmCtrKind.vbCri) Then
                                    nPropertyCnt = 5
                                    ePropertyArray(0) = genmProperty.ecCode
                                    ePropertyArray(1) = genmProperty.eCName
                                    ePropertyArray(2) = genmProperty.ecStand
                                    ePropertyArray(3) = genmProperty.eCUnit
                                    ePropertyArray(4) = genmProperty.eCPrice
                                    ePropertyArray(5) = ePropertyNow
                                Else
                                    nPropertyCnt = 0
                                    ePropertyArray(0) = ePropertyNow
                                End If
                            Case Else
                                nPropertyCnt = 0
                                ePropertyArray(0) = ePropertyNow
                        End Select
                        ' Link is a sequence of 6-character keys, so it is searched in steps of 6
                        ' from position 1. The loop ends past the end only when the key is absent,
                        ' and an empty Link also appends at once.
                        For nLoop2 = 0 To nPropertyCnt
                            nPosition = 1
                            Do While nPosition < Len(mcCtr(nCtrNo, CInt(ePropertyArray(nLoop2))).Link)
                                If (Mid$(mcCtr(nCtrNo, CInt(ePropertyArray(nLoop2))).Link, nPosition, 6) = sLink) Then
                                    Exit Do
                                End If
                                nPosition = nPosition + 6
                            Loop
                            If (nPosition > Len(mcCtr(nCtrNo, CInt(ePropertyArray(nLoop2))).Link)) Then
                                mcCtr(nCtrNo, CInt(ePropertyArray(nLoop2))).Link = mcCtr(nCtrNo, CInt(ePropertyArray(nLoop2))).Link & sLink
                            End If
                        Next
                    End If
                End If
            End If
        Next

        ReDim asLinks(0)

    End Function

End Class
