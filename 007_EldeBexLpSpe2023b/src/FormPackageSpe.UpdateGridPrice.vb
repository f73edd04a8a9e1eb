' Recalculates the current criterion row of a package specification grid after an edit, records it
' in a shared history string, and controls number entry in the form's text boxes. UpdateGridPrice
' first calls UpdateGridPriceCheckOtherObject, which applies formulas held by other objects that
' share the edited object's standard code. Those formulas may rewrite PRICE, STAND or UNIT and set
' bit 2 of EDIT, and a set bit then makes GetNewCriCode assign a fresh code before AddUsedCri
' registers the row. UpdateGridPrice and GetNewStandardCode both append fixed-layout records to
' msHistoryVal. The text box handlers share mbTextBoxEnter to select all text on entry, and
' mbEventPass to rewrite input without re-entering TextChanged.
Imports C1.Win.C1FlexGrid

Partial Public Class FormPackageSpe
    Inherits System.Windows.Forms.Form

    '---------------------------------------------------------------------------------------
    'メンバー変数
    '---------------------------------------------------------------------------------------

    '新規採番した基準コードをキープ

    '特殊コード補正用

    ''' <summary>物件の単価を再計算して表示.変更された再計算値スクリーンに設定</summary>
    Private Sub UpdateGridPrice(nIndex As Integer)

        ' Errors are suppressed for the whole routine and cleared at the end, so a failing
        ' statement is skipped and the update carries on with whatever the variables already hold.
        On Error Resume Next

        Dim cGrid As C1FlexGrid = CType(mudObjects(nIndex).objSelf, C1FlexGrid)
        Dim nRow As Integer
        Dim nEdit As Integer
        Dim sCode As String
        Dim sName As String
        Dim sStand As String
        Dim sUnit As String
        Dim sPrice As String


        gsProcName = "formPackageSpe.UpdateGridPrice"

        With cGrid
            nRow = .Row
            ' Only a data row is processed; a row index below the fixed rows or past the last row
            ' leaves both the grid and the history untouched.
            If nRow >= .Rows.Fixed And nRow < .Rows.Count Then

                '他の物件の基準コードのチェック
                UpdateGridPriceCheckOtherObject(nIndex)

                ' EDIT is read only after the cross-object check, because that check may OR 2 into
                ' EDIT and rewrite this row's PRICE, STAND or UNIT; reading it afterwards lets
                ' those changes trigger a new code below. Any nonzero EDIT counts as edited.
                If ThatsNullInt(.Item(nRow, "EDIT"), 0) Then
                    nEdit = ThatsNullInt(.Item(nRow, "EDIT"), 0)
                    ' Bit 2 of EDIT, which the cross-object check sets after applying a formula,
                    ' makes the row take a code from GetNewCriCode in place of its current one,
                    ' and that code is written back to the CODE cell.
                    If (nEdit And 2) Then
                        sCode = GetNewCriCode(ThatsNull(.Item(nRow, "CODE")))
                        .Item(nRow, "CODE") = sCode
                    Else
                        sCode = ThatsNull(.Item(nRow, "CODE"))
                    End If
                    sName = ThatsNull(.Item(nRow, "NAME"))
                    sStand = ThatsNull(.Item(nRow, "STAND"))
                    sUnit = ThatsNull(.Item(nRow, "UNIT"))
                    sPrice = ThatsNullNum(.Item(nRow, "PRICE"), 0)

                    ' Only edited rows are registered with AddUsedCri; unedited rows just have
                    ' their values read so they can go into the history.
                    AddUsedCri(sCode, sName, sStand, sUnit, sPrice)

                Else
                    sCode = ThatsNull(.Item(nRow, "CODE"))
                    sName = ThatsNull(.Item(nRow, "NAME"))
                    sStand = ThatsNull(.Item(nRow, "STAND"))
                    sUnit = ThatsNull(.Item(nRow, "UNIT"))
                    sPrice = ThatsNullNum(.Item(nRow, "PRICE"), 0)
                End If

                '変更内容を特殊履歴に記録
                msHistoryVal = msHistoryVal _
                    & FormatPaddingZero(nIndex, "000") _
                    & FormatPaddingZero(ThatsNullInt(menumObjectKind.ePropCriCode, 0), "000") _
                    & "100000" _
                    & sCode _
                    & CC_Ctrl_A

                ' Each history record is the object index as three digits, the property kind as
                ' three digits, the fixed text 100000, the value, then CC_Ctrl_A as the separator.
                ' Five records are appended per call, one each for code, name, standard, unit and
                ' price, even when the row was not edited.
                msHistoryVal = msHistoryVal _
                    & FormatPaddingZero(nIndex, "000") _
                    & FormatPaddingZero(ThatsNullInt(menumObjectKind.ePropCriName, 0), "000") _
                    & "100000" _
                    & sName _
                    & CC_Ctrl_A

                msHistoryVal = msHistoryVal _
                    & FormatPaddingZero(nIndex, "000") _
                    & FormatPaddingZero(ThatsNullInt(menumObjectKind.ePropCriStand, 0), "000") _
                    & "100000" _
                    & sStand _
                    & CC_Ctrl_A

                msHistoryVal = msHistoryVal _
                    & FormatPaddingZero(nIndex, "000") _
                    & FormatPaddingZero(ThatsNullInt(menumObjectKind.ePropCriUnit, 0), "000") _
                    & "100000" _
                    & sUnit _
                    & CC_Ctrl_A

                msHistoryVal = msHistoryVal _
                    & FormatPaddingZero(nIndex, "000") _
                    & FormatPaddingZero(ThatsNullInt(menumObjectKind.ePropCriPrice, 0), "000") _
                    & "100000" _
                    & sPrice _
                    & CC_Ctrl_A

            End If
        End With

        If Err.Number Then Err.Clear()

    End Sub

    ''' <summary>物件の単価再計算時に他物件の基準コードが"0"の時は
    '''          他物件の金額計算式を設定します</summary>
    'Objects
    '   cGrid   該当物件のGrid Object
    'Variables
    '   sTaegetFormula  対象の計算式
    Private Sub UpdateGridPriceCheckOtherObject(nIndex As Integer)

        On Error Resume Next

        Dim sTaegetFormula As String
        Dim cGrid As C1FlexGrid = CType(mudObjects(nIndex).objSelf, C1FlexGrid)
        Dim nRow As Integer

        ' The target standard code comes from the object itself; when that is empty it comes from
        ' the TARGETCODE cell of the current row. With neither, no other object is touched.
        sTaegetFormula = mudObjects(nIndex).sTargetStandardCode
        nRow = cGrid.Row

        'グリッド上のコード値を検索
        If sTaegetFormula.Length = 0 Then
            sTaegetFormula = ThatsNull(cGrid.Item(nRow, "TARGETCODE"))
        End If

        If sTaegetFormula.Length = 0 Then Exit Sub

        For nCnt As Integer = 0 To mnObjectCount - 1
            If nCnt <> nIndex Then
                ' Both sides are wrapped in commas, so the target must equal a whole item of the
                ' other object's comma-separated list. For example, target 12 matches 10,12,
                ' because ,10,12, contains ,12,, but it does not match 123.
                If ("," & mudObjects(nCnt).sTargetStandardCode & ",").IndexOf("," & sTaegetFormula & ",") > -1 Then
                    Select Case mudObjects(nCnt).eKind
                        Case menumObjectKind.eInputBox
                            Dim sNewVal As String
                            ' CalcFormula gets the row price, the text box value as a number, the
                            ' row standard and the object's unit text. Its result becomes the row
                            ' price through ThatsNullNum with a zero default.
                            sNewVal = mudObjects(nCnt).sTargetPriceFormula
                            If sNewVal.Length > 0 Then
                                '単価計算式があれば計算
                                Dim cTarget As TextBox
                                cTarget = CType(mudObjects(nCnt).objSelf, TextBox)
                                sNewVal = CalcFormula(sNewVal _
                                                          , ThatsNull(ThatsNullNum(cGrid.Item(nRow, "PRICE"), Decimal.Zero)) _
                                                          , ThatsNull(ThatsNullNum(cTarget.Text, Decimal.Zero)) _
                                                          , ThatsNull(cGrid.Item(nRow, "STAND")) _
                                                          , mudObjects(nCnt).sUnitText _
                                                          )

                                cGrid.Item(nRow, "PRICE") = ThatsNullNum(sNewVal, Decimal.Zero)
                                cGrid.Item(nRow, "EDIT") = ThatsNullInt(cGrid.Item(nRow, "EDIT"), 0) Or 2
                                ' Clearing the formula means this object's price formula is
                                ' applied only once; later recalculations skip it.
                                mudObjects(nCnt).sTargetPriceFormula = ""
                                'フェーズ2では履歴は残さない
                            End If

                            ' The standard and unit formulas run after the price formula, so they
                            ' see the price just written. Unlike the price, an empty result leaves
                            ' both the cell and the formula unchanged, so that formula is tried
                            ' again on the next call.
                            sNewVal = mudObjects(nCnt).sTargetStandFormula
                            If sNewVal.Length > 0 Then
                                '規格計算式があれば計算
                                Dim cTarget As TextBox
                                cTarget = CType(mudObjects(nCnt).objSelf, TextBox)
                                sNewVal = CalcFormula(sNewVal _
                                                          , ThatsNull(ThatsNullNum(cGrid.Item(nRow, "PRICE"), Decimal.Zero)) _
                                                          , ThatsNull(ThatsNullNum(cTarget.Text, Decimal.Zero)) _
                                                          , ThatsNull(cGrid.Item(nRow, "STAND")) _
                                                          , mudObjects(nCnt).sUnitText _
                                                          )
                                If sNewVal.Length > 0 Then

                                    cGrid.Item(nRow, "STAND") = sNewVal
                                    cGrid.Item(nRow, "EDIT") = ThatsNullInt(cGrid.Item(nRow, "EDIT"), 0) Or 2
                                    mudObjects(nCnt).sTargetStandFormula = ""
                                    'フェーズ2では履歴は残さない
                                End If
                            End If

                            sNewVal = mudObjects(nCnt).sTargetUnitFormula
                            If sNewVal.Length > 0 Then
                                '単位計算式があれば計算
                                Dim cTarget As TextBox
                                cTarget = CType(mudObjects(nCnt).objSelf, TextBox)
                                sNewVal = CalcFormula(sNewVal _
                                                          , ThatsNull(ThatsNullNum(cGrid.Item(nRow, "PRICE"), Decimal.Zero)) _
                                                          , ThatsNull(ThatsNullNum(cTarget.Text, Decimal.Zero)) _
                                                          , ThatsNull(cGrid.Item(nRow, "STAND")) _
                                                          , mudObjects(nCnt).sUnitText _
                                                          )
                                If sNewVal.Length > 0 Then

                                    cGrid.Item(nRow, "UNIT") = sNewVal
                                    cGrid.Item(nRow, "EDIT") = ThatsNullInt(cGrid.Item(nRow, "EDIT"), 0) Or 2
                                    mudObjects(nCnt).sTargetUnitFormula = ""
                                    'フェーズ2では履歴は残さない
                                End If
                            End If
                        ' For a label, the matched target code feeds GetNewStandardCode. When
                        ' mnSpecialCodeHosei is positive, the code is first shifted by that amount
                        ' and the shifted code is kept only if Cri_PackageStand holds it. For
                        ' example, target 100 with an offset of 5 becomes 105 only when a 105 row
                        ' exists; otherwise 100 is kept.
                        Case menumObjectKind.eLabel
                            '基準コード新規部分
                            If mudObjects(nCnt).sTargetStandardPriceFormula.Length > 0 Then
                                '次基準コードが新規時は金額計算後作成されているので実行しない
                                Dim sTmpCode As String = sTaegetFormula
                                '特殊コード補正
                                If mnSpecialCodeHosei > 0 Then
                                    Dim sTemp As String = ""
                                    sTemp = (ThatsNullInt(sTmpCode, 0) + mnSpecialCodeHosei).ToString

                                    sTemp = gclsDbCri.ExecuteScalarString( _
                                                "SELECT PStandCode " &
                                                "FROM Cri_PackageStand " &
                                                "WHERE PStandCode='" &
                                                sTemp &
                                                "'")

                                    ' An empty lookup result means the shifted code has no row, so
                                    ' the unshifted target code is used.
                                    If ThatsNull(sTemp).Length > 0 Then
                                        sTmpCode = sTemp
                                    End If
                                End If
                                ' GetNewStandardCode also advances msNewStandardCode and appends
                                ' history records, so each matching label consumes one number from
                                ' that shared counter.
                                mudObjects(nCnt).sTargetNewStandardCode = GetNewStandardCode(sTmpCode, nCnt)

                            End If

                            ' The outline formula is evaluated with the label's raw text rather
                            ' than a number, and the result overwrites the formula field itself.
                            If mudObjects(nCnt).sTargetOutlineFormula.Length > 0 Then
                                Dim cTarget As Label
                                cTarget = CType(mudObjects(nCnt).objSelf, Label)
                                mudObjects(nCnt).sTargetOutlineFormula = CalcFormula(mudObjects(nCnt).sTargetOutlineFormula _
                                                          , ThatsNull(ThatsNullNum(cGrid.Item(nRow, "PRICE"), Decimal.Zero)) _
                                                          , ThatsNull(cTarget.Text) _
                                                          , ThatsNull(cGrid.Item(nRow, "STAND")) _
                                                          , mudObjects(nCnt).sUnitText _
                                                          )
                            End If

                    End Select
                End If
            End If
        Next

        If Err.Number Then Err.Clear()

    End Sub

    '新コード生成
    Private Function GetNewCriCode(ByVal sOldCode As String) As String

        On Error Resume Next

        Dim sSearchCode As String

        gsProcName = "formPackageSpe.GetNewCriCode"

        sSearchCode = sOldCode
        ' A 14-character code is cut to its first 10 characters to form the search prefix; a code
        ' of any other length is used whole as the prefix.
        If Len(sSearchCode) = 14 Then
            sSearchCode = Strings.Left(sSearchCode, 10)
        End If
        Dim sNewCode As String = sSearchCode

        ' The used-criteria table is scanned for codes that start with the prefix, keeping the
        ' greatest one in string order; the search starts from the prefix itself.
        For iCnt As Integer = 0 To gdtUsedCri.Rows.Count - 1
            If Strings.Left(ThatsNull(gdtUsedCri.Rows(iCnt).Item("Code")), Len(sSearchCode)) = sSearchCode Then
                If sNewCode < ThatsNull(gdtUsedCri.Rows(iCnt).Item("Code")) Then
                    sNewCode = ThatsNull(gdtUsedCri.Rows(iCnt).Item("Code"))
                End If
            End If
        Next

        ' The highest code is padded to 13 characters and its last three digits are incremented.
        ' For example, old code 12345678900012 with 1234567890005 in use gives prefix 1234567890,
        ' then 1234567890005, then 1234567890006. With no match, the prefix pads to 1234567890000
        ' and becomes 1234567890001.
        If sSearchCode <> sNewCode Then
            sSearchCode = sNewCode
        End If

        '次のコードを生成
        '末尾0000補完
        sSearchCode = Strings.Left(sSearchCode & "0000", 13)

        '末尾+1
        sSearchCode = Strings.Left(sSearchCode, 10) _
            & FormatPaddingZero(ThatsNullInt(Strings.Right(sSearchCode, 3), 0) + 1, "000")

        If Err.Number Then Err.Clear()

        GetNewCriCode = sSearchCode

    End Function

    ''' <summary>
    ''' Issues the next package standard code when the object at nIndex has a total price formula,
    ''' evaluating that formula against the stored price of sOldStandardCode and logging the result
    ''' in the history. Without a formula, it returns msNewStandardCode unchanged.
    ''' </summary>
    Private Function GetNewStandardCode(ByVal sOldStandardCode As String _
                                      , ByVal nIndex As Integer _
                                       ) As String

        '使用する既存基準コードからTotalPriceを求め新規基準設備を作成する
        On Error Resume Next

        Dim sTotalPriceFormula As String
        Dim sStandardName As String = ""
        Dim dLop As Decimal = 0.0

        '変更された基準コードが単価計算
        sTotalPriceFormula = mudObjects(nIndex).sTargetStandardPriceFormula

        '"TotalPrice"関数がセットされていれば
        If sTotalPriceFormula.Length > 0 Then
            '次基準コードを発行時点の設備名を取得
            '<<次基準コードが発行されていれば発行時の物件を取得
            Select Case mudObjects(nIndex).eKind
                ' Only a label supplies a standard name; for other kinds it stays empty, and the
                ' numeric conversion below then yields zero.
                Case menumObjectKind.eLabel
                    Dim clsLabel As Label = CType(mudObjects(nIndex).objSelf, Label)
                    sStandardName = clsLabel.Text
            End Select

            'totalPriceを求める
            '旧基準コードのtotalPriceを求める
            dLop = gclsDbCri.ExecuteScalarDecimal( _
                "SELECT Price " &
                "FROM Cri_PackageStand " &
                "WHERE PStandCode='" &
                Replace(sOldStandardCode, "'", "''") &
                "'")

            ' dLop is the Price of the old code in Cri_PackageStand, with single quotes in the
            ' code doubled inside the SQL literal. CalcFormula receives that price, the label text
            ' as a number, the object's unit text and an empty string, in that order.
            sTotalPriceFormula = CalcFormula(sTotalPriceFormula _
                                                , ThatsNull(ThatsNullNum(dLop, Decimal.Zero)) _
                                                , ThatsNull(ThatsNullNum(sStandardName, Decimal.Zero)) _
                                                , mudObjects(nIndex).sUnitText _
                                                , "")

            '金額の単価ごとに新規作成
            msNewStandardCode = FormatPaddingZero(ThatsNullNum(msNewStandardCode, Decimal.Zero) + 1D, "000000")

            '変更内容を特殊履歴に記録
            msHistoryVal = msHistoryVal _
            & FormatPaddingZero(nIndex, "000") _
            & FormatPaddingZero(ThatsNullInt(menumObjectKind.ePropCriCode, 0), "000") _
            & "100000" _
            & msNewStandardCode _
            & CC_Ctrl_A

            ' The counter is advanced first as a six-digit number, so 000041 becomes 000042 and an
            ' empty value becomes 000001. The five records then use the layout from
            ' UpdateGridPrice: the new code, the fixed name Package, the fixed standard
            ' NewStandardCode, the old code in the unit slot and the computed total price in the
            ' price slot.
            msHistoryVal = msHistoryVal _
            & FormatPaddingZero(nIndex, "000") _
            & FormatPaddingZero(ThatsNullInt(menumObjectKind.ePropCriName, 0), "000") _
            & "100000" _
            & "Package" _
            & CC_Ctrl_A

            msHistoryVal = msHistoryVal _
            & FormatPaddingZero(nIndex, "000") _
            & FormatPaddingZero(ThatsNullInt(menumObjectKind.ePropCriStand, 0), "000") _
            & "100000" _
            & "NewStandardCode" _
            & CC_Ctrl_A

            msHistoryVal = msHistoryVal _
            & FormatPaddingZero(nIndex, "000") _
            & FormatPaddingZero(ThatsNullInt(menumObjectKind.ePropCriUnit, 0), "000") _
            & "100000" _
            & sOldStandardCode _
            & CC_Ctrl_A

            msHistoryVal = msHistoryVal _
            & FormatPaddingZero(nIndex, "000") _
            & FormatPaddingZero(ThatsNullInt(menumObjectKind.ePropCriPrice, 0), "000") _
            & "100000" _
            & sTotalPriceFormula _
            & CC_Ctrl_A

        End If

        If Err.Number Then Err.Clear()

        ' The shared counter is returned, so callers get the value produced by this call's
        ' increment.
        Return msNewStandardCode

    End Function

    ''' <summary>コントロールがTextBoxのEnter 内積により全選択</summary>
    Private Sub txt_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs)

        On Error Resume Next

        ' A selection made on entry alone would be lost when focus came from a mouse click,
        ' because the click places the caret; the flag lets txt_MouseClick select everything once
        ' more.
        Dim clsTextBox As TextBox = CType(sender, TextBox)
        clsTextBox.SelectAll()

        'コントロールに入った時点でSelect All
        '強制でAllSelectが動くようにスイッチをON
        mbTextBoxEnter = True

        If Err.Number Then Err.Clear()

    End Sub

    ''' <summary>ＴｅｘｔＢｏｘにてキーが押された時
    ''' テンキーのみ設定の枠では数字以外のキーを無効にする</summary>
    'Local Variables
    '   nIndex      該当する金額計算独立説明枠
    Private Sub txt_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)

        On Error Resume Next

        Dim nIndex As Integer
        Dim nTmp As Integer

        ' The key is turned into its character code so that TenKeyOnly can filter it by numeric
        ' range.
        nTmp = Asc(e.KeyChar)

        Dim clsTextBox As TextBox = CType(sender, TextBox)
        nIndex = GetIndexFromObject(clsTextBox)

        'テンキーのみ設定の時
        If mudObjects(nIndex).bInputNumOnly Then
            '数字・バックスペース・エンターのみ処理
            nTmp = TenKeyOnly(nTmp)
        End If

        ' TenKeyOnly returns 0 for a rejected key; the character becomes Chr(0) and Handled stops
        ' the text box from inserting it. Boxes not limited to numbers pass every key unchanged.
        e.KeyChar = Chr(nTmp)

        If nTmp = 0 Then
            e.Handled = True
        End If

        If Err.Number Then Err.Clear()

    End Sub

    '   mbTextBoxEnter  数値(用強制Select All)Flag
    Private Sub txt_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)

        On Error Resume Next

        Dim clsTextBox As TextBox = CType(sender, TextBox)

        ' Only the first click after entering the box selects all; clearing the flag lets later
        ' clicks place the caret normally.
        If mbTextBoxEnter Then
            clsTextBox.SelectAll()
            'スイッチOFF
            mbTextBoxEnter = False
        End If

        If Err.Number Then Err.Clear()

    End Sub

    ''' <summary>計算開始時のDiscriptionのTextBox内の値をチェック
    '''          必要があれば小数点以下を切り捨て</summary>
    'Local Variables:
    '   nIndex      対象計算開始枠(mudObject)
    '   sUpdateVal  修正データ
    '   nCnt        ループ
    '       小数点以下の丸め
    '           nRound  0以上で小数点以下丸め桁
    '                   0以下で処理なし(整数)
    '           %10で小数点以下桁数
    Private Sub txt_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

        On Error Resume Next

        Dim nIndex As Integer
        Dim nCnt As Integer
        Dim sUpdateVal As String
        Dim nRound As Integer
        Dim nPos As Integer
        Dim nDecPos As Integer
        Dim bAllSelect As Boolean

        Dim clsTextBox As TextBox = CType(sender, TextBox)
        nIndex = GetIndexFromObject(clsTextBox)

        'eventPassed:Picture boxのCell移動時のCall時はEventを実行しない
        gsProcName = "formPackageSpe.txt_Change"

        ' When mbEventPass is set, the text is being rewritten by code, here or elsewhere, so
        ' those changes are not checked again.
        If Not mbEventPass Then
            sUpdateVal = clsTextBox.Text
            '入力前のCursorの位置を記録
            nPos = clsTextBox.SelectionStart

            'テンキーのみ設定の時
            If mudObjects(nIndex).bInputNumOnly Then
                ' A lone period or numeric text is kept as it is. Otherwise trailing characters
                ' are dropped one at a time until a numeric prefix remains, so 12a becomes 12. If
                ' no prefix is numeric, as with abc, the loop ends with nCnt at 0, the value is
                ' empty and the whole text is selected afterwards.
                If sUpdateVal = "." Or IsNumeric(sUpdateVal) Then
                Else
                    'Not Number
                    For nCnt = Len(sUpdateVal) To 1 Step -1
                        sUpdateVal = Strings.Left(sUpdateVal, nCnt - 1)
                        If IsNumeric(sUpdateVal) Then
                            Exit For
                        End If
                    Next
                    If nCnt <= 0 Then
                        bAllSelect = True
                    End If
                End If

                ' A positive nInputNumRound keeps at most nRound Mod 10 decimal digits by
                ' truncation, not rounding. With 2, the text 3.14159 has 5 digits after the point
                ' and is cut to its first 4 characters, 3.14. A value of zero or below converts
                ' the text to an integer.
                nRound = mudObjects(nIndex).nInputNumRound
                If nRound > 0 Then
                    '小数点以下の桁数を切り詰める
                    nDecPos = InStr(sUpdateVal, ".")
                    If nDecPos > 0 Then
                        ' nDecPos becomes the count of digits after the point; without a point it
                        ' stays 0, so nothing is cut.
                        nDecPos = Len(sUpdateVal) - nDecPos
                    End If
                    If nDecPos > nRound Mod 10 Then
                        sUpdateVal = Strings.Left(sUpdateVal, Len(sUpdateVal) - nDecPos + nRound Mod 10)
                    End If
                    '空白の時は数字変換を行う
                    If Len(sUpdateVal) = 0 Then
                        ' An emptied value becomes 0; when nRound is below 10 it also gets a point
                        ' and nRound zeros, so 2 gives 0.00. From 10 upward it stays just 0.
                        sUpdateVal = "0"
                        If nRound < 10 Then
                            sUpdateVal = sUpdateVal & "." & New String("0", nRound)
                        End If
                    End If
                Else
                    sUpdateVal = ThatsNullInt(sUpdateVal, 0)
                End If

                ' The previous flag is saved and restored rather than cleared, so assigning Text
                ' below does not run this handler again.
                Dim bPassed As Boolean = mbEventPass
                'UPDATE中でイベントは処理しないように
                mbEventPass = True
                clsTextBox.Text = sUpdateVal
                ' After invalid input has been stripped, the whole value is selected; otherwise
                ' the caret goes back to where it was before the rewrite.
                If bAllSelect Then
                    clsTextBox.SelectionStart = 0
                    clsTextBox.SelectionLength = Len(sUpdateVal)
                Else
                    clsTextBox.SelectionStart = nPos
                End If
                mbEventPass = bPassed

                sUpdateVal = ThatsNullCur(sUpdateVal, Decimal.Zero)
            End If
        End If

        If Err.Number Then Err.Clear()

    End Sub

    '---------------------------------------------------------------------------------------
    'テンキーのみ設定の時
    '---------------------------------------------------------------------------------------
    'Input
    '   KeyAscii:   Key
    'Output
    '   Return:     Resulut Key or 0
    Private Function TenKeyOnly(ByRef KeyAscii As Integer) As Integer

        On Error Resume Next

        Dim bResult As Boolean = False

        ' Accepted codes are returned as given, including the period (46). The minus sign and
        ' every other code leave the function's default return value of 0, which txt_KeyPress
        ' treats as a rejected key. KeyAscii is read but never changed, even though it is passed
        ' ByRef.
        Select Case KeyAscii
            ' Codes 0 to 31 include backspace (8) and Enter (13).
            Case 0 To 31
                '制御コードは有効
                bResult = True
            Case 48 To 57
                '数字
                bResult = True
            Case 45
                'Do not Acept minas
                bResult = False
            Case 46
                bResult = True
            Case Else
                bResult = False
        End Select

        If bResult Then
            TenKeyOnly = KeyAscii
        End If

        If Err.Number Then Err.Clear()

    End Function


End Class
'Partial Class End
