' Handles the criteria grids of the package specification form and builds the result code from the
' form's input objects. GetNewValCode walks mudObjects in order and appends one 14-character
' segment per input box or grid, pads the result to 115 characters, then compares msHistoryVal
' against SpeHistory rows sharing the first 22 characters. It either reuses a matching row's Code
' or adds a new five-digit suffix. The grid handlers share msBeforeText from StartEdit to
' AfterEdit so that only real changes set the EDIT bit flags. Cancel and user closing both set
' msResultCode to "-2", and nearly every procedure swallows runtime errors with On Error Resume
' Next.
Imports EldeBex.LpSpeInfo2023

Partial Public Class FormPackageSpe
    Inherits System.Windows.Forms.Form

    '*********************************************************************
    '   処理概要：標準コードに該当する土地コードを返す
    '*********************************************************************
    Private Function GetLandCodeFromStandardCode(sStandardCode As String, ByRef dtCriPackageSource As DataTable) As String
        ' Any runtime error leaves sLandCode at whatever it held last, so callers get a string
        ' rather than an exception.
        On Error Resume Next
        Dim sLandCode As String = ""

        ' A Nothing table returns the empty string, while a table with no matching row returns the
        ' fixed fallback code below.
        If Not (dtCriPackageSource Is Nothing) Then
            ' Single quotes are doubled so the code can sit inside the Select filter literal, so
            ' O'K becomes 'O''K'.
            Dim rows() As DataRow = dtCriPackageSource.Select("PStandCode='" & Replace(sStandardCode, "'", "''") & "'")
            If rows Is Nothing OrElse rows.Length = 0 Then
                sLandCode = "0000000100"
            Else
                ' Only the first matching row is used when several rows share the standard code.
                sLandCode = ThatsNull(rows(0)("LandCode"))
            End If
        End If

        If Err.Number <> 0 Then Err.Clear()
        Return sLandCode
    End Function

    ' 戻り値　次のコード（仕上条件は含まず）
    Private Function GetNewValCode(sNewValCode As String, bOverWrite As Boolean) As String
        '2010/06/03 0.0.47 戻り値の文字列長を固定(JEF側)
        Dim nRec As Integer
        ' Set only when a history row matches every compared value, and then it blocks new suffix
        ' numbering.
        Dim bAlreadyExists As Boolean
        Dim saVals As String()
        Dim saCodes As String()
        Dim sCode As String
        Dim datTemp As DataTable
        Dim i As Integer

        On Error Resume Next

        ' The order of mudObjects fixes the order of segments in the code, so reordering the
        ' objects changes every code built afterwards.
        For i = 0 To mnObjectCount - 1
            Select Case mudObjects(i).eKind
                Case menumObjectKind.eSelectBox

                Case menumObjectKind.eInputBox
                    Dim sInp As String = ""
                    With CType(mudObjects(i).objSelf, TextBox)
                        Dim cur As Decimal
                        ' Input boxes that use rounding are scaled by 10000 before padding, so the
                        ' stored digits carry no decimal point.
                        cur = ThatsNullNum(.Text, 0)
                        If mudObjects(i).nInputNumRound > 0 Then
                            cur = cur * 10000.0
                        End If
                        ' Left-pads with 14 zeros and keeps the rightmost 14 characters, so "12"
                        ' becomes "00000000000012" and longer values lose their leading digits.
                        sInp = New String("0"c, 14) & ThatsNull(cur)
                        sInp = sInp.Substring(sInp.Length - 14, 14)
                    End With
                    sNewValCode &= sInp
                Case menumObjectKind.eGrid, menumObjectKind.eDataGrid
                    UpdateGridPrice(i)
                    ' Stays empty when no data row is selected and no later rule replaces it, and
                    ' then the grid adds nothing and later segments shift left.
                    Dim sCri As String = ""
                    With CType(mudObjects(i).objSelf, C1.Win.C1FlexGrid.C1FlexGrid)
                        If .Row >= .Rows.Fixed Then
                            ' The selected row's CODE is right-padded with zeros and cut to 14
                            ' characters, so "0000000100" becomes "00000001000000".
                            sCri = (ThatsNull(.Item(.Row, "CODE")) & New String("0"c, 14)).Substring(0, 14)
                        End If
                        ' With a check box, an unchecked box replaces the row's code with a fixed
                        ' value; without a check box, a disabled grid contributes 14 zeros.
                        If mudObjects(i).bCriShowCheckAdd Then
                            If mudObjects(i).objCheckCri.CheckState = CheckState.Unchecked Then
                                sCri = ("0000000105" & New String("0"c, 14)).Substring(0, 14)
                            End If
                        Else
                            If .Enabled = False Then sCri = New String("0"c, 14)
                        End If
                        sNewValCode &= sCri
                    End With
            End Select
        Next i

        ' Forces the code to exactly 115 characters, so the Left(…, 115) calls below keep the
        ' whole body and the five-digit suffix always follows it.
        sNewValCode &= New String("0"c, 115)
        sNewValCode = sNewValCode.Substring(0, 115)
        bAlreadyExists = False

        'セパレータごとに分割
        saVals = Split(msHistoryVal, ChrW(1))
        'ファイナルコードを取得（最後の３桁（仕上分担コードも含む）まで一致すれば同一データとする）
        sCode = "0"
        ' Candidates share the first 22 characters and come back ordered by Code, so if nothing
        ' matches, sCode ends as the last row's Code and seeds the next suffix.
        datTemp = gclsDbVal.DataTable("SELECT Code,Vals FROM SpeHistory WHERE LEFT([Code],22)='" & Replace(sNewValCode.Substring(0, 22), "'", "''") & "' ORDER BY Code;")
            If Not (datTemp Is Nothing) Then
                For i = 0 To datTemp.Rows.Count - 1
                    sCode = ThatsNull(datTemp.Rows(i)("Code"))
                    saCodes = Split(ThatsNull(datTemp.Rows(i)("Vals")), ChrW(1))
                    ' Entries are compared position by position, up to but not including the last
                    ' element of saVals, against the saved Vals of the same row.
                    For nRec = 0 To saVals.GetUpperBound(0) - 1
                        ' Characters 3 to 5 of each entry hold the object kind; grid entries whose
                        ' next six characters equal 100001, and kind 25, are left out of the
                        ' comparison.
                        Dim vSavedCode = ThatsNullInt(saVals(nRec).Substring(3, 3), 0)
                        Dim isCheck As Boolean = True
                        Select Case vSavedCode

                            Case menumObjectKind.eGrid, menumObjectKind.eDataGrid
                                'コードだけ判別
                                If ThatsNullInt(saVals(nRec).Substring(6, 6), 0) = 100001 Then isCheck = False
                            Case 25
                                isCheck = False
                        End Select
                        If isCheck Then
                            If saVals(nRec) <> saCodes(nRec) Then Exit For
                        End If
                    Next nRec
                    ' The loop ends with nRec equal to the upper bound only when no entry
                    ' differed, so that row's full Code is reused unchanged.
                    If Not (nRec <= saVals.GetUpperBound(0) - 1) Then
                        sNewValCode = sCode
                        bAlreadyExists = True
                        Exit For
                    End If
                Next i
            End If
            If Not (datTemp Is Nothing) Then datTemp.Dispose()

        If bAlreadyExists = False Then
            ' データベースに登録されていないデータの場合、新しいFinalCode("00001")を採番する
            If sCode.Length > 1 Then
                ' The last five characters of the highest candidate Code are incremented, so a
                ' suffix of "00007" gives "00008"; with no candidates sCode is still "0" and the
                ' suffix is "00001".
                sNewValCode = Strings.Left(sNewValCode, 115) & FormatPaddingZero(CType(Strings.Right(sCode, 5), Integer) + 1, "00000")
            Else
                sNewValCode = Strings.Left(sNewValCode, 115) & "00001"
            End If
        End If
        If Err.Number <> 0 Then Err.Clear()

        Return sNewValCode

    End Function

    Private Sub ButtonCancel_Click(sender As System.Object, e As System.EventArgs) Handles ButtonCancel.Click
        On Error Resume Next
        ' "-2" marks a cancelled dialog, the same value FormClosing sets when the user closes the
        ' window.
        msResultCode = "-2"
        Me.DialogResult = DialogResult.Cancel
        If Err.Number <> 0 Then Err.Clear()
    End Sub

    Private Sub FormPackageSpe_FormClosing(sender As System.Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        On Error Resume Next
        ' Only user closes without an OK result are marked, so closing after a successful OK keeps
        ' the result already stored.
        If e.CloseReason = CloseReason.UserClosing AndAlso DialogResult <> DialogResult.OK Then
            msResultCode = "-2"
        End If
        If Err.Number <> 0 Then Err.Clear()
    End Sub

    '*********************************************************************
    '   処理概要：指定したオブジェクトに該当する要素番号を返す
    '
    '  引数　obj    : 要素番号を探すオブジェクト
    '　戻値  index  : オブジェクトの要素番号
    '*********************************************************************
    Private Function GetIndexFromObject(obj As Object) As Integer
        On Error Resume Next
        Dim index As Integer

        For index = 0 To mnObjectCount - 1
            ' Matches by reference identity, not by equal contents.
            If mudObjects(index).objSelf Is obj Then
                Exit For
            End If
        Next
        ' When nothing matches, the loop leaves index at mnObjectCount; with three objects that is
        ' 3, which becomes -1.
        If index > mnObjectCount - 1 Then index = -1

        Return index
    End Function

    Private Sub GridCri_AfterEdit(sender As System.Object, e As C1.Win.C1FlexGrid.RowColEventArgs)
        On Error Resume Next
        Dim grid As C1.Win.C1FlexGrid.C1FlexGrid
        grid = CType(sender, C1.Win.C1FlexGrid.C1FlexGrid)

        gsProcName = "formPackageSpe.gridCri_AfterEdit"

        Dim sTempVal As String
        sTempVal = ThatsNull(grid(e.Row, e.Col))
        ' msBeforeText was captured in StartEdit, so retyping the same text sets no flags.
        If msBeforeText <> sTempVal Then
            mbGridCriEdited = True
            Select Case e.Col
                '  項番＋名称＋規格＋単位
                Case 2, 3, 4, 5
                    ' Or keeps earlier bits: text columns 2 to 5 set bit 2, and the price column
                    ' sets bit 1.
                    grid(e.Row, "EDIT") = ThatsNullInt(grid(e.Row, "EDIT"), 0) Or 2
                    ' Columns 2 to 6 of the row take the colour for hand-entered values.
                    SetGridForeColorOLE(grid, e.Row, 2, e.Row, 6, glColorHand)
                Case 6
                    grid(e.Row, "EDIT") = ThatsNullInt(grid(e.Row, "EDIT"), 0) Or 1

                    ' The price cell is rewritten in display format right after the edit.
                    grid(e.Row, e.Col) = GetNumFormat(FormatToString(sTempVal))
                    sTempVal = ThatsNullCur(sTempVal, 0)

            End Select
        End If

        HandleGridIME(grid)

        If Err.Number <> 0 Then Err.Clear()
    End Sub

    Private Sub GridCri_AfterRowColChange(sender As System.Object, e As C1.Win.C1FlexGrid.RangeEventArgs)
        On Error Resume Next
        Dim grid As C1.Win.C1FlexGrid.C1FlexGrid
        grid = CType(sender, C1.Win.C1FlexGrid.C1FlexGrid)
        HandleGridIME(grid)
        ' The "LOADING" tag suppresses linking while the grid is being filled.
        If ThatsNull(grid.Tag) <> "LOADING" Then
            If grid.Enabled = True AndAlso grid.Row > -1 Then SetPropLinkObject(sender)
        End If
        If Err.Number <> 0 Then Err.Clear()
    End Sub

    ''' <summary>
    ''' Sorting moves rows, so the merged ranges are rebuilt to follow the "NOTHING" rows to their
    ''' new positions.
    ''' </summary>
    Private Sub GridCri_AfterSort(sender As System.Object, e As C1.Win.C1FlexGrid.SortColEventArgs)
        On Error Resume Next
        Dim gridTarget As C1.Win.C1FlexGrid.C1FlexGrid
        gridTarget = CType(sender, C1.Win.C1FlexGrid.C1FlexGrid)

        ' グリッドのセル結合情報を再設定
        SetGridMergeRange(gridTarget)

        If Err.Number <> 0 Then Err.Clear()
    End Sub

    Private Sub SetGridMergeRange(gridTarget As C1.Win.C1FlexGrid.C1FlexGrid)
        On Error Resume Next

        Dim ret As Integer
        Dim rng As C1.Win.C1FlexGrid.CellRange

        ' 初期化
        gridTarget.MergedRanges.Clear()

        With gridTarget
            For ret = .Rows.Fixed To .Rows.Count - 1
                ' Each "NOTHING" row is merged across the span from the NAME column to the PRICE
                ' column.
                If .Item(ret, "CODE") = "NOTHING" Then
                    rng = .GetCellRange(ret, .Cols.Item("NAME").Index, ret, .Cols.Item("PRICE").Index)
                    gridTarget.MergedRanges.Add(rng)
                End If
            Next
        End With

        If Err.Number <> 0 Then Err.Clear()
    End Sub

    Private Sub GridCri_StartEdit(sender As System.Object, e As C1.Win.C1FlexGrid.RowColEventArgs)
        On Error Resume Next
        Dim grid As C1.Win.C1FlexGrid.C1FlexGrid
        Dim nEditFlg As Integer

        grid = CType(sender, C1.Win.C1FlexGrid.C1FlexGrid)
        nEditFlg = ThatsNullInt(grid.Tag, 0)

        Dim nTemp As Integer
        ' Bits of nTemp: 1 or 2 allow PRICE, 2 allows the other columns, and 8 locks UNIT; 10 sets
        ' bits 2 and 8, and "NOTHING" rows drop to 0, which cancels every edit.
        nTemp = 10
        With grid
            If .Row >= .Rows.Fixed Then
                If .Item(.Row, "CODE") = "NOTHING" Then nTemp = 0
            End If
        End With

        Select Case grid.Cols(e.Col).Name
            Case "PRICE"
                e.Cancel = Not ((nTemp And 1) <> 0 OrElse (nTemp And 2) <> 0)
            Case "UNIT"
                If nTemp And 8 Then
                    e.Cancel = True
                Else
                    e.Cancel = (nTemp And 2) = 0
                End If
            Case Else
                e.Cancel = (nTemp And 2) = 0
        End Select

        ' Captured for GridCri_AfterEdit, which compares the committed value against it.
        msBeforeText = ThatsNull(grid.Item(grid.Row, grid.Col))

        If Err.Number <> 0 Then Err.Clear()
    End Sub
    Private Sub GridCri_DoubleClick(sender As System.Object, e As System.EventArgs)
        On Error Resume Next
        Dim sList As String
        Dim sValues() As String
        Dim sUnit As String
        Dim nGridEditFlg As Integer
        Dim vColor As Integer
        Dim grid As C1.Win.C1FlexGrid.C1FlexGrid

        grid = CType(sender, C1.Win.C1FlexGrid.C1FlexGrid)

        gsProcName = "formPackageSpe.gridCri_DblClick"

        With grid
            ' Double-clicks on fixed header rows are ignored.
            If .MouseRow < .Rows.Fixed Then Exit Sub
            If .Row >= .Rows.Fixed Then
                '2010/06/09 0.0.52 値の設定されていない項目（"NOTHING"）では処理しないようにする
                If .Item(.Row, "CODE") = "NOTHING" Then
                    Exit Sub
                End If
            End If
            nGridEditFlg = ThatsNullInt(grid.Tag, 0)
            Dim nEditFlg As Integer
            ' The value 10 includes bit 8, so the row's current UNIT is passed to the dialog.
            nEditFlg = 10
            If (nEditFlg And 1) > 0 OrElse (nEditFlg And 2) > 0 Then
                ' 入力可能な項目の場合、ダイアログを表示する
                .FinishEditing()
                If nEditFlg And 8 Then
                    sUnit = ThatsNull(.Item(.Row, "UNIT"))
                Else
                    sUnit = ""
                End If
                Using formIntoCriObj As New FormIntoCri
                    ' 条件選択ダイアログを表示
                    sList = formIntoCriObj.ShowCriDetail(ThatsNull(.Item(.Row, "CODE")), sUnit)
                    ' An "EDITED;" prefix is stripped and adds bit 4, which later stores 2 in EDIT
                    ' instead of 0.
                    If sList.StartsWith("EDITED;") Then
                        sList = sList.Substring("EDITED;".Length)
                        nEditFlg = nEditFlg Or 4
                    End If
                End Using
                ' An empty result leaves the row unchanged; otherwise the first five
                ' gsSep-separated fields fill CODE, NAME, STAND, UNIT and PRICE, and ANSWERSTAND
                ' is cleared.
                If Len(sList) > 0 Then
                    sValues = Split(sList, gsSep)
                    .Item(.Row, "CODE") = sValues(0)
                    .Item(.Row, "NAME") = sValues(1)
                    .Item(.Row, "STAND") = sValues(2)
                    .Item(.Row, "UNIT") = sValues(3)
                    .Item(.Row, "PRICE") = GetNumFormat(sValues(4))
                    .Item(.Row, "ANSWERSTAND") = ""
                    If (nEditFlg And 4) = 4 Then   '2010/07/21 0.0.66
                        .Item(.Row, "EDIT") = 2
                    Else
                        .Item(.Row, "EDIT") = 0
                    End If
                    ' 手入力分については環境設定で設定された色とする
                    Select Case Len(sValues(0))
                        Case 10
                            vColor = 0
                        Case 11
                            If InStr((ThatsNull(.Item(.Row, "STAND"))), "⇒") > 0 Then
                                vColor = glColorArrow
                            Else
                                vColor = glColorLand
                            End If
                        Case 12
                            vColor = glColorUser
                        Case 14
                            vColor = glColorKen
                        Case Else
                            vColor = glColorHand
                    End Select
                    SetGridForeColorOLE(grid, .Row, 2, .Row, 6, vColor)
                End If
            End If
        End With

        If Err.Number <> 0 Then Err.Clear()
    End Sub
    Private Sub GridCri_Enter(sender As System.Object, e As System.EventArgs)
        On Error Resume Next
        Dim grid As C1.Win.C1FlexGrid.C1FlexGrid
        grid = CType(sender, C1.Win.C1FlexGrid.C1FlexGrid)

        HandleGridIME(grid)

        If Err.Number <> 0 Then Err.Clear()
    End Sub

    Private Sub GridCri_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs)
        On Error Resume Next
        Dim grid As C1.Win.C1FlexGrid.C1FlexGrid
        Dim bIsCopy, bIsPaste, bIsDelete As Boolean

        grid = CType(sender, C1.Win.C1FlexGrid.C1FlexGrid)

        If e.KeyCode = Keys.C And e.Control Then
            bIsCopy = True
        End If
        ' Ctrl+X sets both the copy flag and the delete flag, so a cut copies the selection and
        ' then clears the cell.
        If e.KeyCode = Keys.X And e.Control Then
            bIsCopy = True
        End If
        If e.KeyCode = Keys.Insert And e.Control Then
            bIsCopy = True
        End If

        If e.KeyCode = Keys.V And e.Control Then
            bIsPaste = True
        End If
        If e.KeyCode = Keys.Insert And e.Shift Then
            bIsPaste = True
        End If

        If e.KeyCode = Keys.Delete Then
            bIsDelete = True
        End If
        If e.KeyCode = Keys.X And e.Control Then
            bIsDelete = True
        End If

        If bIsCopy = True Then
            My.Computer.Clipboard.Clear()
            ' grid.Clip holds the text of the current selection.
            My.Computer.Clipboard.SetText(grid.Clip)
        End If
        ' Paste only opens the editor when the clipboard has text; the text is not inserted here.
        If bIsPaste Then
            If Len(My.Computer.Clipboard.GetText) > 0 Then
                grid.StartEditing()
            End If
        End If
        If bIsDelete Then
            ' Clearing the editor's text sends the deletion through ValidateEdit and AfterEdit
            ' like a typed edit.
            grid.StartEditing()
            grid.Editor.Text = ""
        End If

        If Err.Number <> 0 Then Err.Clear()

    End Sub

    Private Sub HandleGridIME(gridTarget As C1.Win.C1FlexGrid.C1FlexGrid)
        On Error Resume Next

        ' Column 6 holds numeric prices, so the IME is switched off there; the other columns get
        ' Hiragana input.
        Select Case gridTarget.Col
            Case 6
                gridTarget.ImeMode = ImeMode.Off
            Case Else
                gridTarget.ImeMode = ImeMode.Hiragana
        End Select

        If Err.Number <> 0 Then Err.Clear()
    End Sub

    Private Sub GridCri_ValidateEdit(sender As System.Object, e As C1.Win.C1FlexGrid.ValidateEditEventArgs)
        On Error Resume Next
        Dim grid As C1.Win.C1FlexGrid.C1FlexGrid
        Dim s As String
        Dim errMsg As String

        grid = CType(sender, C1.Win.C1FlexGrid.C1FlexGrid)

        errMsg = ""

        s = grid.Editor.Text

        ' Limits are counted with GetLenB, not character counts: 128 for name and spec and 8 for
        ' unit, and the name must also be non-blank; when several checks fail, the later message
        ' wins.
        Select Case e.Col
            Case 3
                If Len(Trim(s)) = 0 Then
                    errMsg = "名称を入力してください。"
                End If
                If GetLenB(s) > 128 Then
                    errMsg = "名称が長すぎます。"
                End If
            Case 4
                If GetLenB(s) > 128 Then
                    errMsg = "規格が長すぎます。"
                End If
            Case 5
                If GetLenB(s) > 8 Then
                    errMsg = "単位が長すぎます。"
                End If
            Case 6
                ' The price text is checked by CheckGridPriceErr, and any message it returns
                ' rejects the edit like the length checks.
                errMsg = CheckGridPriceErr(s)
        End Select

        If Len(errMsg) > 0 Then
            MsgBox(errMsg, MsgBoxStyle.Critical, "入力エラー")
            ' Cancelling rejects the typed value, and the user sees the message first.
            e.Cancel = True
        End If

        If Err.Number <> 0 Then Err.Clear()

    End Sub

End Class
