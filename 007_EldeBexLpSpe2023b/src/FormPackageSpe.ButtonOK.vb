' Validates the OK click of a package specification dialog, turns the on-screen selections into
' product stand text, and saves a new value record with its child rows and input history. The
' method works through mudObjects, the first mnObjectCount entries of the form's control
' descriptors, in several passes. It first range-checks the input boxes. It then applies
' correction grids to their target grids and collects answers, building the stand strings and
' msHistoryVal. Next it picks the first dtSpe row whose J columns agree with every non-empty
' answer. Finally, in one gclsDbVal transaction, it writes the master row, the per-ratio child
' rows and a SpeHistory row, then sets DialogResult and msResultCode.
Imports C1.Win.C1FlexGrid
Imports EldeBex.LpSpe2023b.ModuleSpeProc

Partial Public Class FormPackageSpe
    Inherits System.Windows.Forms.Form

    '----------------------------------------------------------------
    ' OKボタンクリック
    '----------------------------------------------------------------
    Private Sub ButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        ' Until the save starts, a statement that raises an error is skipped and the next one runs.
        On Error Resume Next

        Dim sKmeiHosei As String
        ' The master table name is "Val" plus the first three characters of msValCode, for example
        ' "ABC001" gives "ValABC". The child table used later is the same name with "s" appended.
        Dim sValTable As String = "Val" & msValCode.Substring(0, 3)
        Dim i As Integer
        Dim j As Integer
        ' n is reused as the grid column counter in the history loop and as the candidate index
        ' when resolving comma-separated target codes.
        Dim n As Integer = 0
        ' Starts True and flips to False once appending a value would bring the first stand string
        ' to 128 or more. It is never set back, so every later value goes to the second string,
        ' even a short one.
        Dim bShouhinStand1 As Boolean = True
        ' Both stand strings start with a space and every appended value starts with one too. The
        ' Trim calls after the answer loop strip these leading spaces.
        Dim sShouhinStand1 As String = " "
        Dim sShouhinStand2 As String = " "
        ' After the matching search, rec holds the chosen dtSpe row. That row is read again for
        ' the code suffix, the price, the per-column quantities and the history.
        Dim rec As Integer
        ' Set by the correction pass whenever any correction grid exists, whether or not it
        ' changed a target.
        Dim bCheck As Boolean
        Dim bCalcCheck As Boolean

        '----------------------------------------------------------------
        ' 入力下限-上限チェック
        '----------------------------------------------------------------
        For j = 0 To mnObjectCount - 1
            ' Only input boxes whose minimum is strictly below their maximum are range-checked, so
            ' a box with equal limits, such as 0 and 0, is never checked. The text is read through
            ' ThatsNullNum with 0D as the fallback argument.
            If mudObjects(j).eKind = menumObjectKind.eInputBox AndAlso mudObjects(j).nInputNumMin < mudObjects(j).nInputNumMax Then
                Dim nCheckVal As Decimal = ThatsNullNum(CType(mudObjects(j).objSelf, TextBox).Text, 0D)
                ' Example: with a minimum of 10, a maximum of 100 and text "5", the lower-bound
                ' message names the box's label and the handler returns. The dialog stays open and
                ' nothing is written.
                If mudObjects(j).nInputNumMin > nCheckVal Then
                    MsgBox("下限値（" & CStr(mudObjects(j).nInputNumMin) & "）を下回っています。" & vbCrLf & mudObjects(j).sLabelText & "に入力した数値を確認してください。", , "確認メッセージ")
                    Exit Sub
                ElseIf mudObjects(j).nInputNumMax < nCheckVal Then
                    MsgBox("上限値（" & CStr(mudObjects(j).nInputNumMax) & "）を上回っています。" & vbCrLf & mudObjects(j).sLabelText & "に入力した数値を確認してください。", , "確認メッセージ")
                    Exit Sub
                End If
            End If
        Next j

        '----------------------------------------------------------------
        ' 仕様選択の変換
        '----------------------------------------------------------------
        For j = 0 To mnObjectCount - 1
            ' This pass must run before the answers are collected, because it rewrites STAND and
            ' EDIT on the target rows that the answer pass reads.
            Select Case mudObjects(j).eKind
                Case menumObjectKind.eCriGridHosei
                    Dim nHoseiSum As Decimal = 0.0
                    Dim grd As C1FlexGrid = CType(mudObjects(j).objSelf, C1FlexGrid)

                    Dim bTarget As Boolean = False
                    ' A correction grid with a companion checkbox counts only when that box is
                    ' both enabled and checked. Without a checkbox, it always counts.
                    If mudObjects(j).bCriShowCheckAdd = True Then
                        Dim ckCri As CheckBox = mudObjects(j).objCheckCri
                        If ckCri.Enabled = True AndAlso ckCri.Checked = True Then
                            bTarget = True
                        End If
                    Else
                        bTarget = True
                    End If

                    If bTarget = True Then
                        ' Sums column 6 over every non-fixed row. Example: rows holding 100 and
                        ' -30 give a correction of 70. A sum of 0 leaves the target untouched.
                        For i = grd.Rows.Fixed To grd.Rows.Count - 1
                            nHoseiSum += ThatsNullNum(grd(i, 6), 0D)
                        Next i

                        If nHoseiSum <> 0 Then
                            ' nTargetCriJ is a 1-based position in mudObjects, so a value of 0 or
                            ' below means there is no target.
                            Dim idx As Integer = mudObjects(j).nTargetCriJ - 1

                            If idx >= 0 Then
                                Dim gridTargetCode As C1FlexGrid = CType(mudObjects(idx).objSelf, C1FlexGrid)

                                ' The target grid needs a selected data row, not a fixed header
                                ' row, to receive the correction.
                                If gridTargetCode IsNot Nothing AndAlso gridTargetCode.Row >= gridTargetCode.Rows.Fixed Then
                                    If mudObjects(j).sAddStandWord.Length > 0 Then
                                        ' sAddStandWord is split as prefix|suffix. The appended
                                        ' "|" makes sure ary(1) exists. For example, "(|)" wraps
                                        ' the stand in parentheses, while a word without "|"
                                        ' becomes a prefix with an empty suffix.
                                        Dim ary = (mudObjects(j).sAddStandWord & "|").Split("|"c)

                                        gridTargetCode(gridTargetCode.Row, "STAND") = ary(0) & ThatsNull(gridTargetCode(gridTargetCode.Row, "STAND")) & ary(1)
                                    End If
                                    ' Adds the correction sum to the selected row's PRICE,
                                    ' treating an empty price as 0.
                                    gridTargetCode(gridTargetCode.Row, "PRICE") = ThatsNullNum(gridTargetCode(gridTargetCode.Row, "PRICE"), 0D) + nHoseiSum
                                    ' ORs in bits 1 and 2. Because EDIT is then at least 2, the
                                    ' answer pass later ignores this row's ANSWERSTAND and uses
                                    ' the adjusted STAND.
                                    gridTargetCode(gridTargetCode.Row, "EDIT") = ThatsNullInt(gridTargetCode(gridTargetCode.Row, "EDIT"), 0) Or 2 Or 1
                                End If
                            End If
                        End If
                    End If

                    bCheck = True
            End Select
        Next j

        If bCheck = True Then
            ' Called once after the pass, and only if at least one correction grid was present.
            SaveCriFavoriteSpecial()
        End If

        '----------------------------------------------------------------
        ' 仕様選択の変換
        '----------------------------------------------------------------
        For j = 0 To mnObjectCount - 1
            ' Reset for each object. Only the kinds that fill it feed the stand strings below.
            Dim sAnswerText As String = ""
            Select Case mudObjects(j).eKind
                Case menumObjectKind.eComboBox
                    '----------------------------------------------------------------
                    ' コンボボックス
                    '----------------------------------------------------------------
                    Dim combo As ComboBox = CType(mudObjects(j).objSelf, ComboBox)

                    ' The combo's text becomes both its answer and the value compared with dtSpe's
                    ' J column for this object.
                    sAnswerText = combo.Text
                    mudObjects(j).sAnswerText = sAnswerText
                    ' Each history entry is the 3-digit object index, the 3-digit kind number and
                    ' a 6-character item code ("100000" for answer text, "100001" for the index),
                    ' then the value and gsSep. For example, object 4 of a kind numbered 2 starts
                    ' "004002100000".
                    msHistoryVal &= FormatPaddingZero(j, "000") & FormatPaddingZero(ThatsNullInt(mudObjects(j).eKind, 0), "000") & ("100000" & sAnswerText & gsSep)
                    msHistoryVal &= FormatPaddingZero(j, "000") & FormatPaddingZero(ThatsNullInt(mudObjects(j).eKind, 0), "000") & ("100001" & combo.SelectedIndex.ToString & gsSep)
                Case menumObjectKind.eOptionButton
                    '----------------------------------------------------------------
                    ' オプションボタン
                    '----------------------------------------------------------------
                    Dim opt As userOptionBox = CType(mudObjects(j).objSelf, userOptionBox)

                    ' The option box answers with the item text at its current ListIndex, and that
                    ' index is stored under "100001".
                    sAnswerText = opt.ItemText(opt.ListIndex)
                    mudObjects(j).sAnswerText = sAnswerText
                    msHistoryVal &= FormatPaddingZero(j, "000") & FormatPaddingZero(ThatsNullInt(mudObjects(j).eKind, 0), "000") & ("100000" & sAnswerText & gsSep)
                    msHistoryVal &= FormatPaddingZero(j, "000") & FormatPaddingZero(ThatsNullInt(mudObjects(j).eKind, 0), "000") & ("100001" & opt.ListIndex.ToString & gsSep)
                Case menumObjectKind.eInputBox
                    '----------------------------------------------------------------
                    ' テキストボックス
                    '----------------------------------------------------------------
                    Dim txt As TextBox = CType(mudObjects(j).objSelf, TextBox)

                    ' When the Tag is "-", the answer stays empty, so the box adds nothing to the
                    ' stand strings. Its three history entries are still written.
                    If ThatsNull(txt.Tag) <> "-" Then
                        ' Text and unit are joined, for example "50" and "mm" give "50mm". This is
                        ' then wrapped by the prefix and suffix from sAddStandWord.
                        sAnswerText = txt.Text & mudObjects(j).sUnitText

                        If mudObjects(j).sAddStandWord.Length > 0 Then
                            Dim ary = (mudObjects(j).sAddStandWord & "|").Split("|"c)

                            sAnswerText = ary(0) & sAnswerText & ary(1)
                        End If
                    End If

                    ' Input boxes are always excluded from the row matching, because an empty
                    ' sAnswerText acts as a wildcard there.
                    mudObjects(j).sAnswerText = ""

                    '----------------------------------------------------------------
                    ' 新たに履歴に文字列連結機能を追加
                    '----------------------------------------------------------------
                    msHistoryVal &= FormatPaddingZero(j, "000") & FormatPaddingZero(ThatsNullInt(mudObjects(j).eKind, 0), "000") & ("100000" & sAnswerText & gsSep)
                    ' Besides the composed answer, the history keeps the raw text under "100001"
                    ' and the Tag under "100002", so the box's state can be rebuilt later.
                    msHistoryVal &= FormatPaddingZero(j, "000") & FormatPaddingZero(ThatsNullInt(mudObjects(j).eKind, 0), "000") & ("100001" & ThatsNull(txt.Text) & gsSep)
                    msHistoryVal &= FormatPaddingZero(j, "000") & FormatPaddingZero(ThatsNullInt(mudObjects(j).eKind, 0), "000") & ("100002" & ThatsNull(txt.Tag) & gsSep)
                Case menumObjectKind.eCriGrid, menumObjectKind.eCriGrid2
                    '----------------------------------------------------------------
                    ' 規格表
                    '----------------------------------------------------------------
                    Dim grd As C1.Win.C1FlexGrid.C1FlexGrid = CType(mudObjects(j).objSelf, C1.Win.C1FlexGrid.C1FlexGrid)


                    ' A grid contributes stand text only when bCriListNotAddStand is False and a
                    ' data row is selected.
                    If mudObjects(j).bCriListNotAddStand = False AndAlso grd.Row >= grd.Rows.Fixed Then
                        sAnswerText = ThatsNull(grd(grd.Row, "STAND"))
                        ' ANSWERSTAND replaces STAND only when an answer-stand column is
                        ' configured, the row was not adjusted by a correction grid (EDIT below
                        ' 2), and the cell is non-empty.
                        If mudObjects(j).nCriListAnswerStandCol > -1 AndAlso ThatsNullInt(grd(grd.Row, "EDIT"), 0) < 2 Then
                            If ThatsNull(grd(grd.Row, "ANSWERSTAND")).Length > 0 Then
                                sAnswerText = ThatsNull(grd(grd.Row, "ANSWERSTAND"))
                            End If
                        End If
                        If mudObjects(j).bCriShowCheckAdd = True Then
                            Dim ckCri As CheckBox = mudObjects(j).objCheckCri
                            ' An unchecked companion box replaces the answer with the label, minus
                            ' "規格" and trimmed, followed by "不要". For example, "X規格" becomes
                            ' "X不要".
                            If ckCri.CheckState = CheckState.Unchecked Then
                                sAnswerText = mudObjects(j).sLabelText.Replace("規格", "").Trim & "不要"
                            End If
                        Else
                            ' A disabled grid without a companion checkbox contributes no stand
                            ' text.
                            If grd.Enabled = False Then
                                sAnswerText = ""
                            End If
                        End If
                    End If
                    ' With no answer-text column, the grid is a wildcard in the matching.
                    ' Otherwise, the selected row's ANSWERTEXT is compared, and a disabled grid
                    ' leaves sAnswerText as it was.
                    If mudObjects(j).nCriListAnswerTextCol = -1 Then
                        mudObjects(j).sAnswerText = ""
                    Else
                        If grd.Enabled Then
                            mudObjects(j).sAnswerText = ThatsNull(grd(grd.Row, "ANSWERTEXT"))
                        End If
                    End If

                    '----------------------------------------------------------------
                    ' 新たに履歴に文字列連結機能を追加
                    '----------------------------------------------------------------
                    msHistoryVal &= FormatPaddingZero(j, "000") & FormatPaddingZero(ThatsNullInt(mudObjects(j).eKind, 0), "000") & ("100000" & sAnswerText & gsSep)
                    ' Every column of the current row is stored as "1" plus its 1-based number in
                    ' five digits, then the cell value. Column 0 is stored under "100001", column
                    ' 1 under "100002", and so on.
                    If grd.Row >= 0 Then
                        For n = 0 To grd.Cols.Count - 1
                            msHistoryVal &= FormatPaddingZero(j, "000") & FormatPaddingZero(ThatsNullInt(mudObjects(j).eKind, 0), "000") & ("1" & FormatPaddingZero(n + 1, "00000") & ThatsNull(grd(grd.Row, n)) & gsSep)
                        Next n
                    End If
                ' Correction grids have already acted on their targets, so they add no answer and
                ' take no part in the matching.
                Case menumObjectKind.eCriGridHosei
                    mudObjects(j).sAnswerText = ""
                    sAnswerText = ""
                Case Else
                    '----------------------------------------------------------------
                    ' その他の部品
                    '----------------------------------------------------------------
                    mudObjects(j).sAnswerText = ""
            End Select
            ' Normalizes each non-empty answer into a value with a leading space, converted to
            ' narrow characters, and appends it to a stand string at PROC_OK.
            If sAnswerText <> "" Then
                Dim sValue As String = sAnswerText.Trim
                Select Case sValue
                    ' The ASCII hyphen, the full-width minus, the hyphen variant and a blank
                    ' answer all count as nothing to add.
                    Case "-", "", "－", "‐"
                        sValue = ""
                        GoTo PROC_OK
                    ' Example: a grid labeled "A規格" answering "無し" gives " A無し", because the last
                    ' two characters of the label are dropped. Other objects drop "の有無" from the
                    ' label instead.
                    Case "無し"
                        If mudObjects(j).eKind = menumObjectKind.eCriGrid OrElse mudObjects(j).eKind = menumObjectKind.eCriGrid2 Then
                            If mudObjects(j).sLabelText.EndsWith("規格") Then
                                sValue = " " & StrConv(Trim(mudObjects(j).sLabelText.Substring(0, mudObjects(j).sLabelText.Length - 2) & sValue), VbStrConv.Narrow)
                                GoTo PROC_OK
                            End If
                        End If
                        sValue = " " & StrConv(Trim(Replace(mudObjects(j).sLabelText, "の有無", "") & sValue), VbStrConv.Narrow)
                        GoTo PROC_OK
                    ' These values are prefixed with the label, with "の有無" removed, so a bare yes
                    ' or no still reads as the item it answers.
                    Case "有り", "要"
                        sValue = " " & StrConv(Trim(Replace(mudObjects(j).sLabelText, "の有無", "") & sValue), VbStrConv.Narrow)
                        GoTo PROC_OK
                    ' The value is appended to the whole label. Grid labels ending in "規格" lose
                    ' those two characters first.
                    Case "可", "不可", "必要", "不要"
                        Dim sWork As String = mudObjects(j).sLabelText
                        If mudObjects(j).eKind = menumObjectKind.eCriGrid OrElse mudObjects(j).eKind = menumObjectKind.eCriGrid2 Then
                            If sWork.EndsWith("規格") Then
                                sValue = " " & StrConv(Trim(sWork.Substring(0, sWork.Length - 2) & sValue), VbStrConv.Narrow)
                                GoTo PROC_OK
                            End If
                        End If
                        sValue = " " & StrConv(Trim(sWork & sValue), VbStrConv.Narrow)
                        GoTo PROC_OK
                    Case Else
                        ' Values starting with "有り(" or "無し(" take the label prefix like their
                        ' bare forms. Any other value is used alone.
                        If Microsoft.VisualBasic.Left(sValue, 3) = "有り(" Then
                            sValue = " " & StrConv(Trim(Replace(mudObjects(j).sLabelText, "の有無", "") & sValue), VbStrConv.Narrow)
                        ElseIf Microsoft.VisualBasic.Left(sValue, 3) = "無し(" Then
                            sValue = " " & StrConv(Trim(Replace(mudObjects(j).sLabelText, "の有無", "") & sValue), VbStrConv.Narrow)
                        Else
                            sValue = " " & StrConv(Trim(sValue), VbStrConv.Narrow)
                        End If
' Every case above jumps here. Example: if stand 1 measures 120 by GetLenB and the value measures
' 10, the total of 130 is at or above 128, so this value and all later ones go to stand 2.
PROC_OK:
                        If GetLenB(sShouhinStand1 & sValue) >= 128 Then
                            bShouhinStand1 = False
                        End If
                        If bShouhinStand1 Then
                            sShouhinStand1 &= sValue
                        Else
                            sShouhinStand2 &= sValue
                        End If
                End Select
            End If
        Next j
        '----------------------------------------------------------------
        ' 空白を削除
        '----------------------------------------------------------------
        sShouhinStand1 = sShouhinStand1.Trim
        ' Trimming removes the seed space and the leading space of the first value in each string.
        sShouhinStand2 = sShouhinStand2.Trim

        '----------------------------------------------------------------
        ' 一致するコードを取得する
        '----------------------------------------------------------------
        Dim rCount As Integer = dtSpe.Rows.Count - 1
        ' Only rows whose DataOrder is above 100 are candidates, and they are checked in table
        ' order, so the first full match wins.
        For rec = 0 To rCount
            If ThatsNullNum(dtSpe.Rows(rec)("DataOrder"), 0D) > 100 Then
                For i = 0 To mnObjectCount - 1
                    ' An empty answer matches anything. A non-empty one must equal column "J" plus
                    ' the 1-based object number. For example, object 0 is compared with J1.
                    If mudObjects(i).sAnswerText.Length > 0 Then
                        If ThatsNull(dtSpe.Rows(rec)("J" & CStr(i + 1))) <> mudObjects(i).sAnswerText Then
                            Exit For
                        End If
                    End If
                Next i
                ' When no object mismatches, the For loop ends with i equal to mnObjectCount. An
                ' Exit For on a mismatch leaves i smaller, so this test means the whole row
                ' matched.
                If i > mnObjectCount - 1 Then
                    Exit For
                End If
            End If
        Next rec
        If rec > rCount Then
            ' The adjustments and history above are already applied, so the dialog ends as on
            ' Cancel rather than letting OK run them again.
            MsgBox("選択した仕様に一致するデータがありません。", , "確認メッセージ")
            Call ButtonCancel_Click(ButtonCancel, Nothing)
            Exit Sub
        End If

        '----------------------------------------------------------------
        ' コードの取得
        '----------------------------------------------------------------
        ' From here on a failure stops the save: SAVE_ERR rolls it back and ends the dialog as on
        ' Cancel, so no half-written item and no code of one reaches the caller.
        On Error GoTo SAVE_ERR
        Dim sValCode As String
        Dim sCode As String
        ' The code base is msValCode plus the matched DataOrder in five digits. For example,
        ' DataOrder 123 gives msValCode followed by "00123". GetNewValCode then derives the saved
        ' code from it.
        sValCode = msValCode & FormatPaddingZero(dtSpe.Rows(rec)("DataOrder"), "00000")
        sCode = GetNewValCode(sValCode, True)

        ' １レコード構造体(値)
        Dim recValStruct As Object()

        ' The existing record under msValCode is the template. Its first row's values are copied
        ' into the new record.
        Using rsDb As DataTable = gclsDbVal.DataTable("SELECT * FROM " & sValTable & " WHERE Code='" & msValCode & "'")
            ' With a positive correction, the name, stand, stand 2 and unit can be replaced by
            ' old-name data embedded in Search3.
            If mnSpecialCodeHosei > 0 Then
                ' 旧名称
                Dim searchKmei(0) As String

                ' The start marker ends with the integer part of mnSpecialCodeHosei divided by one
                ' million, then a colon. For example, 3000000 gives "旧名称3:".
                Dim sHoseiSearch3 As String = "|<" & vbTab & "旧名称" & Int(mnSpecialCodeHosei / 1000000).ToString & ":"
                Dim sHoseiSearch3End As String = vbTab & ">|"

                Dim sSearch3 As String = ThatsNull(rsDb.Rows(0)("Search3"))

                Dim sPosStart As Integer
                Dim sPosEnd As Integer
                sKmeiHosei = ""
                sPosStart = sSearch3.IndexOf(sHoseiSearch3)
                ' A marker found at any index, including 0, is taken.
                If sPosStart >= 0 Then
                    ' The end marker is searched from the start marker onward. The text between
                    ' the two markers is tab-separated in the order name, stand, stand 2, unit.
                    sPosEnd = sSearch3.IndexOf(sHoseiSearch3End, sPosStart)
                    If sPosEnd > 0 Then
                        sKmeiHosei = sSearch3.Substring(sPosStart + sHoseiSearch3.Length, sPosEnd - sPosStart - sHoseiSearch3.Length)
                    End If
                End If

                If ThatsNull(sKmeiHosei).Length > 0 Then
                    searchKmei = ThatsNull(sKmeiHosei).Split(CChar(vbTab))
                End If
                ' Enlarging the array to four slots keeps indices 1 to 3 valid when fewer fields
                ' were found. The missing slots are Nothing.
                ReDim Preserve searchKmei(3)

                ' The override happens only when a name was found. It edits the in-memory row
                ' before that row is snapshotted.
                If ThatsNull(searchKmei(0)).Length > 0 Then
                    rsDb.Rows(0)("vName") = ThatsNull(searchKmei(0))
                    rsDb.Rows(0)("vStand") = ThatsNull(searchKmei(1))
                    rsDb.Rows(0)("vUnit") = ThatsNull(searchKmei(3))
                    rsDb.Rows(0)("vStand2") = ThatsNull(searchKmei(2))
                End If
            End If

            ' The snapshot is in column ordinal order, which the AddData(i, …) copy below relies
            ' on.
            recValStruct = rsDb.Rows(0).ItemArray
        End Using

        ' Clearing before the transaction means the GetLastErrNumber check before commit sees only
        ' errors from this save.
        gclsDbVal.ClearErr()
        gclsDbVal.BeginTrans()

        '----------------------------------------------------------------
        ' 既に同一のコードがある場合、
        ' 関連する全てのレコードを削除する
        '----------------------------------------------------------------
        gclsDbVal.Execute("DELETE * FROM " & sValTable & " WHERE Code='" & sCode & "';")
        ' Removing any master and child rows already under sCode makes a repeated save replace the
        ' earlier one rather than duplicate it.
        gclsDbVal.Execute("DELETE * FROM " & sValTable & "s WHERE ValCode='" & sCode & "';")

        '----------------------------------------------------------------
        ' 新規レコード追加(Valマスタ)
        '----------------------------------------------------------------
        gclsDbVal.AddNew(sValTable)

        ' All template fields are copied by ordinal first. The named AddData calls that follow
        ' overwrite individual fields, so they must come after this loop.
        For i = 0 To recValStruct.Length - 1
            gclsDbVal.AddData(i, recValStruct(i))
        Next i

        gclsDbVal.AddData("Special", "")

        ' コード
        gclsDbVal.AddData("Code", sCode)

        ' The stand text built from the answers replaces the template's stand fields.
        gclsDbVal.AddData("vStand", sShouhinStand1)
        gclsDbVal.AddData("vStand2", sShouhinStand2)
        gclsDbVal.AddData("Outline", "")
        gclsDbVal.AddData("MakeDay", "")
        ' The package standard price comes from the matched dtSpe row, with an empty value treated
        ' as 0.
        gclsDbVal.AddData("PackageStandardPrice", ThatsNullNum(dtSpe.Rows(rec)("StandardPrice"), 0D))

        If mnSpecialCodeHosei > 0 Then
            ' 補正後の旧名称コード
            Dim sKHosei As String = GetHoseiReference(ThatsNull(gclsDbVal.GetAddData("Reference")))

            ' GetHoseiReference receives the Reference value currently staged from the template.
            ' Only a non-empty result replaces it.
            If sKHosei.Length > 0 Then
                gclsDbVal.AddData("Reference", sKHosei)
            End If
        End If

        ' Writes the master row before any child rows that refer to sCode.
        gclsDbVal.AddUpdate()

        '----------------------------------------------------------------
        ' その他の部品
        '----------------------------------------------------------------
        For j = 0 To mnObjectCount - 1
            ' Narrows each comma-separated target code to a single code before the child rows
            ' compare against it.
            Select Case mudObjects(j).eKind
                Case menumObjectKind.eLabel, menumObjectKind.eInputBox, menumObjectKind.eCriGrid

                    If mudObjects(j).sTargetStandardCode.IndexOf(",") > -1 Then
                        Dim aryCode() As String = mudObjects(j).sTargetStandardCode.Split(","c)
                        Dim sCondData As String = ""

                        ' Candidates are tried in order against the matched row's listed code
                        ' columns, and the first candidate found in any of them wins. Example:
                        ' with "A,B" and R1CODE equal to "B", the target becomes "B". With no hit,
                        ' it becomes "A".
                        For n = 0 To aryCode.GetUpperBound(0)
                            For c As Integer = 0 To dtSpe.Columns.Count - 1
                                Select Case dtSpe.Columns(c).ColumnName.ToUpper
                                    Case "K1CODE", "K2CODE", "K3CODE", "R1CODE", "R2CODE", "R3CODE", "R4CODE", "Z1CODE", "Z2CODE", "Z3CODE", "Z4CODE", "SCODE"
                                        If aryCode(n) = ThatsNull(dtSpe.Rows(rec)(c)) Then
                                            sCondData = ThatsNull(dtSpe.Rows(rec)(c))
                                            Exit For
                                        End If
                                End Select
                            Next c
                            If sCondData.Length > 0 Then
                                Exit For
                            End If
                        Next n
                        If sCondData.Length = 0 Then
                            mudObjects(j).sTargetStandardCode = aryCode(0)
                        Else
                            mudObjects(j).sTargetStandardCode = sCondData
                        End If
                    End If
            End Select
        Next j

        '----------------------------------------------------------------
        ' 新規レコード追加(ValSマスタ)
        '----------------------------------------------------------------
        Using rsCriPakage As DataTable = gclsDbCri.DataTable("SELECT * FROM Cri_PackageStand")
            ' Child IDs start at 1 and increase with each child row written, across all ratio
            ' columns.
            Dim nIDCount As Integer = 1
            Dim ri As Integer
            ' Walks dtSpe's columns by position from KPer to SPer inclusive, so it depends on the
            ' column order of that table.
            For ri = dtSpe.Columns("KPer").Ordinal To dtSpe.Columns("SPer").Ordinal
                Dim sColName As String = dtSpe.Columns(ri).ColumnName.ToUpper

                Select Case sColName
                    ' KPER, RPER, ZPER and SPER each write one child row with a fixed code and the
                    ' column's quantity. These rows are written even when the quantity is 0.
                    Case "KPER"
                        gclsDbVal.AddNew(sValTable & "s")
                        gclsDbVal.AddData("ValCode", sCode)
                        gclsDbVal.AddData("ID", nIDCount)
                        gclsDbVal.AddData("Code", "0000000101")

                        gclsDbVal.AddData("Quantity", ThatsNullNum(dtSpe.Rows(rec)(ri), 0D))
                        gclsDbVal.AddUpdate()

                        nIDCount += 1
                        Continue For
                    Case "RPER"
                        gclsDbVal.AddNew(sValTable & "s")
                        gclsDbVal.AddData("ValCode", sCode)
                        gclsDbVal.AddData("ID", nIDCount)
                        gclsDbVal.AddData("Code", "0000000102")
                        gclsDbVal.AddData("Quantity", ThatsNullNum(dtSpe.Rows(rec)(ri), 0D))
                        gclsDbVal.AddUpdate()

                        nIDCount += 1
                        Continue For
                    Case "ZPER"
                        gclsDbVal.AddNew(sValTable & "s")
                        gclsDbVal.AddData("ValCode", sCode)
                        gclsDbVal.AddData("ID", nIDCount)
                        gclsDbVal.AddData("Code", "0000000103")
                        gclsDbVal.AddData("Quantity", ThatsNullNum(dtSpe.Rows(rec)(ri), 0D))
                        gclsDbVal.AddUpdate()

                        nIDCount += 1
                        Continue For
                    ' SPER writes its fixed row and then also goes through the per-code handling
                    ' below. Every other ratio column goes through only the per-code handling.
                    Case Else
                        If dtSpe.Columns(ri).ColumnName.ToUpper = "SPER" Then
                            gclsDbVal.AddNew(sValTable & "s")
                            gclsDbVal.AddData("ValCode", sCode)
                            gclsDbVal.AddData("ID", nIDCount)
                            gclsDbVal.AddData("Code", "0000000104")
                            gclsDbVal.AddData("Quantity", ThatsNullNum(dtSpe.Rows(rec)(ri), 0D))
                            gclsDbVal.AddUpdate()

                            nIDCount += 1
                        End If

                        Dim nPerValue As Decimal

                        nPerValue = ThatsNullNum(dtSpe.Rows(rec)(ri), 0D)

                        ' A zero or empty ratio writes no child row for that column.
                        If nPerValue = 0 Then
                            Continue For
                        End If
                        '------------------------------------------
                        '
                        ' 規格コード・新標準コードを求める
                        '
                        '------------------------------------------

                        Dim nPerPos As String = dtSpe.Columns(ri).ColumnName.ToUpper
                        Dim sCodeCode As String

                        ' The ratio column name is mapped to its code column, for example "K1PER"
                        ' to "K1CODE" and "SPER" to "SCODE".
                        nPerPos = Replace(nPerPos, "PER", "CODE")

                        sCodeCode = ThatsNull(dtSpe.Rows(rec)(nPerPos))

                        ' The uncorrected code is kept because the objects' target codes are
                        ' compared with it, not with the corrected one.
                        Dim sCodeCodeBefore As String = sCodeCode

                        '----------------------------------------------------------------
                        ' 旧名称が提供データの規格コードと違う場合、修正する
                        '----------------------------------------------------------------
                        If mnSpecialCodeHosei > 0 Then
                            ' The correction is added numerically. For example, code 1000123 plus
                            ' 3000000 gives 4000123.
                            sCodeCode = ThatsNull(ThatsNullNum(sCodeCode, 0D) + mnSpecialCodeHosei)
                        End If

                        ' The new standard code starts out as the corrected code. It may be
                        ' replaced by a grid's NEWSTANDARDCODE or a label's cached code.
                        Dim sCodeNewStandard As String = sCodeCode ' 新標準コード

                        Dim i2 As Integer
                        Dim sExtValue As String = ""
                        Dim sOutLineSp As String = ""

                        '----------------------------------------------------------------
                        ' スペック作成画面から、該当するコードを検索する
                        '----------------------------------------------------------------
                        For i2 = 0 To mnObjectCount - 1
                            Select Case mudObjects(i2).eKind
                                Case menumObjectKind.eCriGrid, menumObjectKind.eCriGrid2
                                    '----------------------------------------------------------------
                                    ' 規格表
                                    '----------------------------------------------------------------
                                    ' 未選択なら対象外
                                    '----------------------------------------------------------------
                                    Dim grdCri As C1FlexGrid = CType(mudObjects(i2).objSelf, C1FlexGrid)

                                    If grdCri.Row < grdCri.Rows.Fixed Then
                                        Continue For
                                    End If

                                    ' A grid aimed directly at this code supplies its selected
                                    ' row's CODE. An unchecked companion box instead forces a
                                    ' fixed code and an outline of the label with "規格" removed,
                                    ' followed by "不要".
                                    If mudObjects(i2).sTargetStandardCode = sCodeCodeBefore Then
                                        sExtValue = ThatsNull(grdCri(grdCri.Row, "CODE"))
                                        If mudObjects(i2).bCriShowCheckAdd = True Then
                                            Dim ckCri As CheckBox = mudObjects(i2).objCheckCri
                                            If ckCri.CheckState = CheckState.Unchecked Then
                                                sExtValue = "0000000105"
                                                sOutLineSp = mudObjects(i2).sLabelText.Replace("規格", "").Trim & "不要"
                                            End If
                                        End If
                                    Else
                                        ' A grid aimed elsewhere can still supply its CODE when
                                        ' its selected row's TARGETCODE names this code.
                                        If mudObjects(i2).nCriListTargetCodeCol > -1 AndAlso
                                        ThatsNull(grdCri(grdCri.Row, "TARGETCODE")) = sCodeCodeBefore Then
                                            sExtValue = ThatsNull(grdCri(grdCri.Row, "CODE"))
                                        End If
                                    End If
                                    ' The new standard code is taken from the grid only when the
                                    ' row's TARGETCODE matches this code and NEWSTANDARDCODE is
                                    ' non-empty.
                                    If ThatsNull(grdCri(grdCri.Row, "TARGETCODE")) <> sCodeCodeBefore OrElse
                                       ThatsNull(grdCri(grdCri.Row, "NEWSTANDARDCODE")).Length <= 0 Then
                                        Continue For
                                    End If
                                    sCodeNewStandard = ThatsNull(grdCri(grdCri.Row, "NEWSTANDARDCODE"))
                                Case menumObjectKind.eInputBox
                                    '----------------------------------------------------------------
                                    ' 用途寸法等の直接入力→規格コード出力の場合、
                                    ' いったん直接入力→規格コードマスターからコードを生成する
                                    '----------------------------------------------------------------
                                    If mudObjects(i2).sTargetStandardCode <> sCodeCodeBefore Then
                                        Continue For
                                    End If
                                    Dim bFind As Boolean = False
                                    Dim ii As Integer
                                    ' If any eCriGrid object targets the same code, even one with
                                    ' no row selected, the input box yields to it and produces
                                    ' nothing.
                                    For ii = 0 To mnObjectCount - 1
                                        If mudObjects(ii).sTargetStandardCode = sCodeCodeBefore Then
                                            If mudObjects(ii).eKind = menumObjectKind.eCriGrid Then
                                                bFind = True
                                            End If
                                        End If
                                    Next ii
                                    If bFind = True Then
                                        ' 規格表が優先
                                        Continue For
                                    End If

                                    Dim sLandCode As String = ""
                                    Dim sKName As String = ""
                                    Dim sKStand As String = ""
                                    Dim sKUnit As String = ""
                                    Dim sKPrice As String = ""

                                    ' The LandCode is looked up using the corrected code, not the
                                    ' original one.
                                    sLandCode = gclsDbCri.ExecuteScalarString("SELECT LandCode FROM Cri_PackageStand WHERE PStandCode='" & sCodeCode & "'")

                                    ' Fields 2 to 5 of the detail are the name, stand, unit and
                                    ' price. With fewer than six fields, all four stay empty.
                                    Dim sDetailVals() As String = Split(GetCriDetail(sLandCode, True), gsSep)

                                    If UBound(sDetailVals) >= 5 Then
                                        sKName = sDetailVals(2)
                                        sKStand = sDetailVals(3)
                                        sKUnit = sDetailVals(4)
                                        sKPrice = sDetailVals(5)
                                    End If

                                    '----------------------------------------------------------------
                                    ' 1 計算式があり次第、計算する
                                    ' 2 計算終了後、数式の計算結果により、他の値を計算する
                                    '----------------------------------------------------------------
                                    '
                                    ' 係数掛け算→規格掛け算の順
                                    '
                                    '----------------------------------------------------------------
                                    Dim sFormula As String = ""
                                    bCalcCheck = False

                                    '----------------------------------------------------------------
                                    ' 単価の計算
                                    '----------------------------------------------------------------
                                    sFormula = mudObjects(i2).sTargetPriceFormula

                                    ' The formulas run in the order price, stand, unit, so the
                                    ' stand formula sees the new price and the unit formula sees
                                    ' the new stand. Each receives the box's text as a number.
                                    If sFormula.Length > 0 Then
                                        Dim txt As TextBox = DirectCast(mudObjects(i2).objSelf, TextBox)

                                        sFormula = CalcFormula(sFormula, sKPrice, ThatsNull(ThatsNullNum(txt.Text, 0D)), sKStand, sKUnit)

                                        ' The price result is forced to a number through
                                        ' ThatsNullNum with 0D as the fallback.
                                        sKPrice = ThatsNull(ThatsNullNum(sFormula, 0D))
                                        bCalcCheck = True
                                    End If

                                    '----------------------------------------------------------------
                                    ' 規格の計算
                                    '----------------------------------------------------------------
                                    sFormula = mudObjects(i2).sTargetStandFormula

                                    If sFormula.Length > 0 Then
                                        Dim txt As TextBox = DirectCast(mudObjects(i2).objSelf, TextBox)

                                        sFormula = CalcFormula(sFormula, sKPrice, ThatsNull(ThatsNullNum(txt.Text, 0D)), sKStand, sKUnit)

                                        ' An empty formula result keeps the previous stand. The
                                        ' same applies to the unit below.
                                        If sFormula.Length > 0 Then
                                            sKStand = sFormula
                                            bCalcCheck = True
                                        End If
                                    End If

                                    '----------------------------------------------------------------
                                    ' 単位の計算
                                    '----------------------------------------------------------------
                                    sFormula = mudObjects(i2).sTargetUnitFormula

                                    If sFormula.Length > 0 Then
                                        Dim txt As TextBox = DirectCast(mudObjects(i2).objSelf, TextBox)

                                        sFormula = CalcFormula(sFormula, sKPrice, ThatsNull(ThatsNullNum(txt.Text, 0D)), sKStand, sKUnit)

                                        If sFormula.Length > 0 Then
                                            sKUnit = sFormula
                                            bCalcCheck = True
                                        End If
                                    End If

                                    ' bCalcCheck is reset for each input box, so this check
                                    ' passes only when one of this box's own formulas has run.
                                    If bCalcCheck = False Then
                                        Continue For
                                    End If

                                    ' A new code is issued from the LandCode and registered with
                                    ' AddUsedCri. Its five properties are recorded in the history
                                    ' under the ePropCri kinds, with Chr(1) as the separator.
                                    sExtValue = GetNewCriCode(sLandCode)
                                    AddUsedCri(sExtValue, sKName, sKStand, sKUnit, sKPrice)

                                    msHistoryVal &= FormatPaddingZero(i2, "000") & FormatPaddingZero(ThatsNullInt(menumObjectKind.ePropCriCode, 0), "000") & ("100000" & sExtValue & Chr(1))
                                    msHistoryVal &= FormatPaddingZero(i2, "000") & FormatPaddingZero(ThatsNullInt(menumObjectKind.ePropCriName, 0), "000") & ("100000" & sKName & Chr(1))
                                    msHistoryVal &= FormatPaddingZero(i2, "000") & FormatPaddingZero(ThatsNullInt(menumObjectKind.ePropCriStand, 0), "000") & ("100000" & sKStand & Chr(1))
                                    msHistoryVal &= FormatPaddingZero(i2, "000") & FormatPaddingZero(ThatsNullInt(menumObjectKind.ePropCriUnit, 0), "000") & ("100000" & sKUnit & Chr(1))
                                    msHistoryVal &= FormatPaddingZero(i2, "000") & FormatPaddingZero(ThatsNullInt(menumObjectKind.ePropCriPrice, 0), "000") & ("100000" & sKPrice & Chr(1))
                                Case menumObjectKind.eLabel
                                    If mudObjects(i2).sTargetStandardCode = sCodeCodeBefore Then
                                        If mudObjects(i2).sTargetStandardPriceFormula.Length > 0 Then
                                            ' GetNewStandardCode runs at most once per label. The
                                            ' result is cached in sTargetNewStandardCode and
                                            ' reused by later ratio columns that target the same
                                            ' code.
                                            If mudObjects(i2).sTargetNewStandardCode.Length = 0 Then
                                                mudObjects(i2).sTargetNewStandardCode = GetNewStandardCode(mudObjects(i2).sTargetStandardCode, i2)
                                            End If
                                            sCodeNewStandard = mudObjects(i2).sTargetNewStandardCode
                                        End If
                                        If mudObjects(i2).sTargetOutlineFormula.Length > 0 Then
                                            Dim lbl As Label = DirectCast(mudObjects(i2).objSelf, Label)

                                            ' The outline formula receives the label's text as a
                                            ' number, plus its label text and unit text.
                                            sOutLineSp = CalcFormula(mudObjects(i2).sTargetOutlineFormula, "", ThatsNull(ThatsNullNum(lbl.Text, 0D)), mudObjects(i2).sLabelText, mudObjects(i2).sUnitText)
                                        End If
                                    End If
                            End Select
                        Next i2
                        ' When no object supplied a code, it is looked up from the corrected code
                        ' in the Cri_PackageStand table loaded above.
                        If sExtValue = "" Then
                            sExtValue = GetLandCodeFromStandardCode(sCodeCode, rsCriPakage)
                        End If
                        If mnSpecialCodeHosei > 0 Then
                            '----------------------------------------------------------------
                            ' 補正する
                            '----------------------------------------------------------------
                            Dim nCodeHoseiCode As Integer = ThatsNullInt(sCodeNewStandard, 0) + mnSpecialCodeHosei
                            Dim sHoseiCode As String = nCodeHoseiCode.ToString

                            sHoseiCode = gclsDbCri.ExecuteScalarString("SELECT PStandCode FROM Cri_PackageStand WHERE PStandCode='" & sHoseiCode & "'")
                            If ThatsNull(sHoseiCode).Length > 0 Then
                                sCodeNewStandard = sHoseiCode
                            End If
                        End If

                        ' Each non-zero ratio column writes one child row with the resolved code,
                        ' the quantity, the outline and the new standard code.
                        gclsDbVal.AddNew(sValTable & "s")
                        gclsDbVal.AddData("ValCode", sCode)
                        gclsDbVal.AddData("ID", nIDCount)
                        gclsDbVal.AddData("Code", sExtValue)

                        gclsDbVal.AddData("Quantity", ThatsNullNum(dtSpe.Rows(rec)(ri), 0D))
                        gclsDbVal.AddData("Outline", sOutLineSp)
                        gclsDbVal.AddData("PackageStandardCode", sCodeNewStandard)
                        gclsDbVal.AddUpdate()

                        nIDCount += 1
                End Select
            Next ri
        End Using

        ' Any earlier history for sCode is replaced. The stored value is msHistoryVal followed by
        ' the DataOrder and SourceDate entries, each ended by Chr(1).
        If msHistoryVal.Length > 0 Then
            gclsDbVal.Execute("DELETE * FROM SpeHistory WHERE Code='" & sCode & "';")

            gclsDbVal.AddNew("SpeHistory")
            gclsDbVal.AddData("Special", msSpeCode)
            gclsDbVal.AddData("Code", sCode)
            gclsDbVal.AddData("History", "PACKAGE")
            gclsDbVal.AddData("Vals", msHistoryVal & "DataOrder=" & ThatsNull(dtSpe.Rows(rec)("DataOrder")) & Chr(1) & "SourceDate=" & GetSourceDate() & Chr(1))
            gclsDbVal.AddUpdate()
        End If

        ' A failed insert is kept for GetLastErrNumber instead of raised, so it is raised here.
        If gclsDbVal.GetLastErrNumber <> 0 Then Err.Raise(gclsDbVal.GetLastErrNumber, , gclsDbVal.GetLastErrDescription)
        ' Committing here makes the master, child and history rows visible together.
        gclsDbVal.CommitTrans()

        '----------------------------------------------------------------
        ' 終了
        '----------------------------------------------------------------
        DialogResult = Windows.Forms.DialogResult.OK
        ' msResultCode is set only on this successful path. The error and no-match paths leave it
        ' untouched.
        msResultCode = sCode

        ' Clears any error number still held, so the handler does not pass one out of the
        ' successful path.
        If Err.Number <> 0 Then
            Err.Clear()
        End If
        Exit Sub
SAVE_ERR:
        ' Undoes the deletions and inserts made since BeginTrans.
        gclsDbVal.Rollback()
        MsgBox("保存できませんでした。" & vbCrLf & Err.Description, , "確認メッセージ")
        Call ButtonCancel_Click(ButtonCancel, Nothing)
    End Sub
End Class
