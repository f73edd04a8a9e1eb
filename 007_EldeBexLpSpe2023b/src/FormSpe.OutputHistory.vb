' Part of the special-price form that confirms input, handles closing, and records history.
' ButtonOK_Click validates the controls, runs the enabled command buttons, then stores gsHistory
' and gsNewValCode. OutputHistoryVal and OutputHistoryWork read those two globals later, so they
' write nothing until a confirmation has set both; either way they raise a progress message and
' then clear it. Both build their Vals column from GetCriTemp, which serializes material rows from
' the form's control table mcCtr. GetAutoCalcCondition cuts sections out of the global
' gsAutoCalcCondition string, and AddCriNewData finds or creates a row in the Cri table.
Option Explicit On

Imports LpSpeInfo2023

Partial Friend Class FormSpe
    Inherits System.Windows.Forms.Form

    Private Function GetAutoCalcCondition(ByVal sKeyword As String) As String
        '自動計算条件
        Dim sRtn As String = ""

        ' Maps each request keyword to a section tag in gsAutoCalcCondition; GETPALL returns the
        ' whole string and any unknown keyword returns an empty string.
        Select Case sKeyword
            Case "GETPALL"
                sRtn = gsAutoCalcCondition
            Case "GETPOUTLINE"
                sRtn = GetAutoCalcCondition2("OUTLINE")
            Case "GETPGCOVER"
                sRtn = GetAutoCalcCondition2("GC1")
            Case "GETPSMALL1"
                sRtn = GetAutoCalcCondition2("SM1")
            Case "GETPSMALL2"
                sRtn = GetAutoCalcCondition2("SM2")
            Case "GETPMEDIUM"
                sRtn = GetAutoCalcCondition2("ME1")
            Case "GETPLARGE"
                sRtn = GetAutoCalcCondition2("LA1")
            Case "GETPPOLE1"
                sRtn = GetAutoCalcCondition2("PO1")
            Case "GETPPOLE2"
                sRtn = GetAutoCalcCondition2("PO2")
            Case "GETPDIST"
                sRtn = GetAutoCalcCondition2("DISTANCE")
            Case Else
                sRtn = ""
        End Select

        GetAutoCalcCondition = sRtn
    End Function

    Private Function GetAutoCalcCondition2(ByVal sKeyword As String) As String
        Dim sRtn As String = ""
        Dim nFromPos As Integer = 0
        Dim nToPos As Integer = 0

        Select Case sKeyword
            Case "OUTLINE"
                ' The outline is everything before the first semicolon; a missing semicolon (-1)
                ' or one at position 0 leaves the result empty.
                nToPos = gsAutoCalcCondition.IndexOf(";")
                If nToPos > 0 Then sRtn = gsAutoCalcCondition.Substring(0, nToPos)
            Case "DISTANCE"
                ' The distance sits between the four-character marker and the next "km" after it.
                ' For example, with the marker at 10 and "km" at 18, the start becomes 14 and the
                ' length 18 - 14 = 4, so "12.5" is taken from "...運搬距離12.5km".
                nFromPos = gsAutoCalcCondition.IndexOf("運搬距離")
                If nFromPos > -1 Then nToPos = gsAutoCalcCondition.IndexOf("km", nFromPos)
                If nFromPos > -1 AndAlso nToPos > nFromPos Then
                    nFromPos += 4
                    ' nToPos changes here from an end position to a length, because Substring
                    ' takes a start and a count.
                    nToPos -= nFromPos
                    sRtn = ThatsNull(ThatsNullCur(gsAutoCalcCondition.Substring(nFromPos, nToPos), 0))
                End If
            Case Else
                If sKeyword.Length > 0 Then
                    ' Finds ";" plus the tag; a match at index 0 is ignored because the search
                    ' includes the leading semicolon.
                    nFromPos = gsAutoCalcCondition.IndexOf(";" & sKeyword)
                    If nFromPos > 0 Then
                        nFromPos += (";" & sKeyword).Length
                        ' Reads exactly six characters after the tag and scales them by 0.01, so
                        ' ";SM1012345" gives 12345 * 0.01 = 123.45. Substring raises an exception
                        ' if fewer than six characters follow the tag.
                        sRtn = ThatsNull(ThatsNullCur(gsAutoCalcCondition.Substring(nFromPos, 6), 0) * 0.01)
                    End If
                End If
        End Select

        GetAutoCalcCondition2 = sRtn
    End Function

    '確定処理
    Public Sub ButtonOK_Click(ByVal eventSender As Object, ByVal e As EventArgs) Handles ButtonOK.Click
        Dim i As Integer
        Dim nIdx As Integer

        gsProcName = "formSpe.ButtonOK_Click"

        '入力チェック
        Dim nIssue As Integer = CheckInputErr()
        ' CheckInputErr returns the index of the first failing control, or 0 when all input
        ' passes.
        If nIssue <> 0 Then
            '入力エラーコントロールにフォーカスする
            Dim oObj As Object
            oObj = GetCtrNo2Object(nIssue)
            If oObj.Container IsNot Nothing Then
                '枠内にある場合
                Dim nTop As Integer = picScrollData.Top + oObj.Container.Top + oObj.Top
            Else
                Dim nTop As Integer = picScrollData.Top + oObj.Top
            End If
            If gbStaffMode Then
                ' In staff mode the message is prefixed with the special-price code, so it is
                ' clear which item failed.
                MsgBox(gsSpeCode & vbCrLf & vbCrLf & mcCtr(nIssue, genmProperty.eTitle).TrueValue & "が未確定か入力値に誤りがあります。", MsgBoxStyle.Critical, "特殊代価")
            Else
                MsgBox(mcCtr(nIssue, genmProperty.eTitle).TrueValue & "が未確定か入力値に誤りがあります。", MsgBoxStyle.Critical, "特殊代価")
            End If
            ' Focusing can fail for some controls, so errors are suppressed and cleared, and the
            ' form stays open either way.
            On Error Resume Next
            oObj.Focus()
            If Err.Number Then
                Err.Clear()
            End If
        Else
            '共通則の内部データを取っておく(コントロールは使わない)
            For i = 0 To mnAlready
                ' Replays every command-button control whose enabled flag (property 43) is true,
                ' in control order, so the internal values are refreshed without using the
                ' on-screen controls.
                If mcCtr(i, 1)(0) = CStr(genmControl.eCommandButton) Then
                    '有効
                    If GetBool(mcCtr(i, 43).TrueValue) = True Then
                        '通常動作
                        ExecuteButton(i, False)
                    End If
                End If
            Next

            '種別などが共通則ではなく入力されるため
            mbUsedHarborLevel = IsUsedRank()


            ' The history must be built before the value code, because GetNewValCode derives the
            ' code from it.
            gsHistory = GetHistory()
            gsNewValCode = GetNewValCode(gsHistory)

            ' The loop runs to Count inclusive, so every RealValue slot of control 0, property 32,
            ' receives the new code.
            For nIdx = 0 To mcCtr(0, 32).Count
                mcCtr(0, 32).RealValue(nIdx) = gsNewValCode
            Next

            ' gnResult = 0 marks the dialog as confirmed for the caller.
            Visible = False
            gnResult = 0
            ' Mono re-enables the forms its ShowDialog disabled only when DialogResult is set.
            DialogResult = DialogResult.OK
        End If

    End Sub

    Private Sub FormSpe_FormClosing(ByVal eventSender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        On Error Resume Next
        ' Only a user-initiated close of a visible form is intercepted. Other close reasons, and
        ' closes after the form has hidden itself, go ahead unchanged.
        If e.CloseReason = System.Windows.Forms.CloseReason.UserClosing AndAlso Visible Then
            e.Cancel = True
            ' The close is routed through the Cancel button's handler. When Cancel is disabled and
            ' staff mode is off, the close is refused with a beep.
            If ButtonCancel.Enabled Or gbStaffMode Then
                ButtonCancel_Click(ButtonCancel, New System.EventArgs())
            Else
                Beep()
            End If
        End If
        If Err.Number Then Err.Clear()
    End Sub

    '履歴記録
    Public Sub OutputHistoryVal()
        Dim sSQL As String = ""
        Dim sVals As String = ""
        Dim nIdx As Integer = 0
        Dim nLen As Integer = 0

        gsProcName = "formSpe.OutputHistoryVal"

        gClsSpe.RaiseEventProgress(gsSpeCode, "履歴を作成中...")

        If Len(gsHistory) > 0 And Len(gsNewValCode) > 0 Then

            ' Deletes any earlier row for the same code first, so the insert below leaves exactly
            ' one row per code.
            gclsDbVal.Execute("DELETE * FROM SpeHistory WHERE Code='" & gsNewValCode.Replace("'", "''") & "';")

            sVals = GetCriTemp()
            ' Chr(1) separates the material data from the SourceDate entry; it is omitted when
            ' GetCriTemp returns nothing.
            If sVals.Length > 0 Then sVals &= Chr(1)
            sVals &= "SourceDate=" & GetSourceDate()

            nIdx = 0
            ' The history is stored in chunks of at most 2000 characters. The first chunk goes in
            ' with the new row, and the loop below appends the rest.
            nLen = 2000
            If gsHistory.Length < nLen Then nLen = gsHistory.Length
            gclsDbVal.AddNew("SpeHistory")
            gclsDbVal.AddData("Special", gsSpeCode)
            gclsDbVal.AddData("Code", gsNewValCode)
            gclsDbVal.AddData("History", gsHistory.Substring(nIdx, nLen))
            gclsDbVal.AddData("Vals", sVals)
            gclsDbVal.AddUpdate()

            ' Example: a 4500-character history inserts characters 0-1999, then appends 2000-3999,
            ' then appends the final 500 (4000-4499).
            While gsHistory.Length > nIdx + nLen
                nIdx += nLen
                nLen = 2000
                If gsHistory.Length < nIdx + nLen Then nLen = gsHistory.Length - nIdx
                ' In appended chunks, apostrophes are replaced with the full-width mark, while
                ' apostrophes in the code are doubled; the first chunk, passed through AddData, is
                ' stored unchanged.
                gclsDbVal.Execute("UPDATE SpeHistory SET History=History & '" & gsHistory.Substring(nIdx, nLen).Replace("'", "’") & "' WHERE Code='" & gsNewValCode.Replace("'", "''") & "';")
            End While

        End If
        gClsSpe.RaiseEventProgress(gsSpeCode, "")
    End Sub

    '履歴記録
    Public Sub OutputHistoryWork()
        Dim sSQL As String = ""
        Dim sVals As String = ""

        gsProcName = "formSpe.OutputHistoryWork"

        gClsSpe.RaiseEventProgress(gsSpeCode, "履歴を作成中...")

        If Len(gsHistory) > 0 And Len(gsNewValCode) > 0 Then

            ' Same record as OutputHistoryVal, but written to the work database's _SpeHistory
            ' table, with the whole history in a single field.
            gclsDbWork.Execute("DELETE * FROM _SpeHistory WHERE Code='" & gsNewValCode.Replace("'", "''") & "';")

            gclsDbWork.AddNew("_SpeHistory")
            gclsDbWork.AddData("Special", gsSpeCode)
            gclsDbWork.AddData("Code", gsNewValCode)
            gclsDbWork.AddData("History", gsHistory)

            sVals = GetCriTemp()
            If sVals.Length > 0 Then sVals &= Chr(1)
            sVals &= "SourceDate=" & GetSourceDate()

            ' Vals always ends with the SourceDate entry, so it is written whenever this block
            ' runs.
            If Len(sVals) Then
                gclsDbWork.AddData("Vals", sVals)
            End If
            gclsDbWork.AddUpdate()

        End If
        gClsSpe.RaiseEventProgress(gsSpeCode, "")
    End Sub

    Private Function GetCriTemp() As String
        Dim nCtrlSpe As Integer
        Dim stmp() As String
        Dim stmp2() As String
        Dim sRtn As String = ""
        Dim vcal As Object
        Dim nItemNo As Integer
        Dim nIdxItem As Integer
        Dim nPtr As Integer
        Dim nCtrlItem As Integer
        Dim npCode As genmProperty

        On Error GoTo ERR_PROC

        ' Uses the first control whose type code is "13". If none matches, the loop leaves
        ' nCtrlSpe at mnAlready + 1.
        For nCtrlSpe = 0 To mnAlready
            If mcCtr(nCtrlSpe, 1)(0) = CStr(13) Then
                Exit For
            End If
        Next

        ' Walks property 42's items up to Count inclusive. An item is used only when it is
        ' non-empty and its condition evaluates to true.
        For nIdxItem = 0 To mcCtr(nCtrlSpe, 42).Count
            nPtr = Len(mcCtr(nCtrlSpe, 42)(nIdxItem))
            vcal = ProcCalc(mcCtr(nCtrlSpe, 42).FancyCondition(nIdxItem))
            If nPtr And GetToBln(vcal) Then
                stmp = Split(mcCtr(nCtrlSpe, 42)(nIdxItem), gsSep)
                ReDim stmp2(UBound(stmp))
                ' Field 3 is evaluated as an expression, and the row is kept only when the result
                ' is exactly 13 characters long.
                stmp2(3) = CStr(ProcCalc(stmp(3)))
                If Len(stmp2(3)) = 13 Then
                    nCtrlItem = GetCtrNo(stmp(3))
                    npCode = GetName2PropID(stmp(3))
                    ' When field 3 names a control's code property, that control supplies the
                    ' default name, standard, unit and price. Any non-empty literal in fields 4,
                    ' 5, 6 or 8 overrides these defaults.
                    If nCtrlItem >= 0 And npCode = genmProperty.ecCode Then
                        stmp2(4) = CStr(mcCtr(nCtrlItem, genmProperty.eCName).TrueValue)
                        stmp2(5) = CStr(mcCtr(nCtrlItem, genmProperty.ecStand).TrueValue)
                        stmp2(6) = CStr(mcCtr(nCtrlItem, genmProperty.eCUnit).TrueValue)
                        stmp2(8) = CStr(mcCtr(nCtrlItem, genmProperty.eCPrice).TrueValue)
                    End If
                    If Len(stmp(4)) Then stmp2(4) = CStr(ProcCalc(stmp(4)))
                    If Len(stmp(5)) Then stmp2(5) = CStr(ProcCalc(stmp(5)))
                    If Len(stmp(6)) Then stmp2(6) = CStr(ProcCalc(stmp(6)))
                    If Len(stmp(8)) Then stmp2(8) = CStr(ProcCalc(stmp(8)))

                    ' Each entry key is the 3-digit control index, the 3-digit property id, "1",
                    ' the 5-digit item number, then the value; for example, control 7 and item 2
                    ' give "007", the id, "1", "00002". Entries are joined with gsSep, and the
                    ' first has no leading separator.
                    If nItemNo = 0 Then
                        sRtn = FormatPaddingZero(nCtrlSpe, "000") &
                               FormatPaddingZero(genmProperty.ecCode, "000") & "1" & FormatPaddingZero(nItemNo, "00000") & stmp2(3)
                    Else
                        sRtn &= gsSep & FormatPaddingZero(nCtrlSpe, "000") &
                               FormatPaddingZero(genmProperty.ecCode, "000") & "1" & FormatPaddingZero(nItemNo, "00000") & stmp2(3)
                    End If
                    sRtn &= gsSep & FormatPaddingZero(nCtrlSpe, "000") &
                           FormatPaddingZero(genmProperty.eCName, "000") & "1" & FormatPaddingZero(nItemNo, "00000") & stmp2(4)
                    sRtn &= gsSep & FormatPaddingZero(nCtrlSpe, "000") &
                           FormatPaddingZero(genmProperty.ecStand, "000") & "1" & FormatPaddingZero(nItemNo, "00000") & stmp2(5)
                    sRtn &= gsSep & FormatPaddingZero(nCtrlSpe, "000") &
                           FormatPaddingZero(genmProperty.eCUnit, "000") & "1" & FormatPaddingZero(nItemNo, "00000") & stmp2(6)
                    sRtn &= gsSep & FormatPaddingZero(nCtrlSpe, "000") &
                           FormatPaddingZero(genmProperty.eCPrice, "000") & "1" & FormatPaddingZero(nItemNo, "00000") & stmp2(8)

                    ' nItemNo counts only kept rows, so item numbers stay consecutive even when
                    ' items are skipped.
                    nItemNo += 1
                End If
            End If
        Next

        GetCriTemp = sRtn
        Exit Function

' On any error, whatever entries were built so far are returned and the error is cleared.
ERR_PROC:
        Err.Clear()
        GetCriTemp = sRtn
        Exit Function
    End Function

    Private Function GetZappi2002(sValue As String) As String
        Dim sRtn As String = ""
        Dim i As Integer
        Dim sMoji As String
        ' Removes every comma character, so "1,234,567" becomes "1234567".
        For i = 1 To sValue.Length
            sMoji = Mid(sValue, i, 1)
            If sMoji <> "," Then
                sRtn &= sMoji
            End If
        Next
        GetZappi2002 = sRtn
    End Function


    Private Sub AddCriNewData(ByRef sCode As String, ByRef sName As String,
                              ByRef sStand As String, ByRef sUnit As String, ByRef sPrice As String)
        Dim bExist As Boolean
        Dim sSQL As String = ""

        sSQL = ""
        sSQL = sSQL & "SELECT "
        sSQL = sSQL & "Code "
        sSQL = sSQL & "FROM "
        sSQL = sSQL & "Cri "
        sSQL = sSQL & "WHERE "
        ' Only 11-character codes within this fixed range are searched, and a new code is
        ' allocated from the same range.
        sSQL = sSQL & "[Code]>='00000017000' AND [Code]<='00000018999' "
        sSQL = sSQL & " AND LEN([Code])=11"

        ' An empty argument matches a column that is either an empty string or null. Otherwise the
        ' value matches exactly, with its quotes doubled.
        If Len(sName) Then
            sSQL = sSQL & " AND [cName]='" & sName.Replace("'", "''") & "'"
        Else
            sSQL = sSQL & " AND ([cName]='' OR ISNULL([cName]))"
        End If
        If Len(sStand) Then
            sSQL = sSQL & " AND [cStand]='" & sStand.Replace("'", "''") & "'"
        Else
            sSQL = sSQL & " AND ([cStand]='' OR ISNULL([cStand]))"
        End If
        If Len(sUnit) Then
            sSQL = sSQL & " AND [cUnit]='" & sUnit.Replace("'", "''") & "'"
        Else
            sSQL = sSQL & " AND ([cUnit]='' OR ISNULL([cUnit]))"
        End If


        Using clsld = gclsDbCri.DataTable(sSQL)
            If clsld IsNot Nothing Then
                If clsld.Rows.Count > 0 Then
                    bExist = True
                    ' On a match, the first matching row's code is returned through the ByRef
                    ' sCode and nothing is inserted.
                    sCode = CStr(clsld.Rows(0).Item("Code"))

                End If
            End If
        End Using
        If Not bExist Then
            sSQL = ""
            sSQL = sSQL & "SELECT "
            sSQL = sSQL & "MAX(Code) AS MAXCODE "
            sSQL = sSQL & "FROM "
            sSQL = sSQL & "Cri "
            sSQL = sSQL & "WHERE "
            sSQL = sSQL & "[Code]>='00000017000' AND [Code]<='00000018999' "
            sSQL = sSQL & " AND LEN([Code])=11;"
            Using clsld = gclsDbCri.DataTable(sSQL)
                If clsld IsNot Nothing AndAlso clsld.Rows.Count > 0 Then
                    If IsDBNull(clsld.Rows(0).Item("MAXCODE")) Then
                        sCode = "00000017001"
                    Else
                        ' The next code is the last five digits of the current maximum plus one,
                        ' so "00000017042" gives "00000017043". When the range is empty, the code
                        ' "00000017001" is used.
                        sCode = "000000" & FormatPaddingZero(CInt(Strings.Right(CStr(clsld.Rows(0).Item("MAXCODE")), 5)) + 1, "00000")
                    End If
                Else
                    sCode = "00000017001"
                End If
            End Using

            sSQL = ""
            sSQL = sSQL & "INSERT INTO "
            sSQL = sSQL & "Cri "
            sSQL = sSQL & "(Code,cName,cStand,cUnit,Price1,Price2,Price3,Price4,"
            sSQL = sSQL & " Price5,Price6,Price7,Price8,Price9,Price10) "
            sSQL = sSQL & "VALUES "
            sSQL = sSQL & "('" & sCode & "','" & sName.Replace("'", "''") & "','" & sStand.Replace("'", "''") & "','" & sUnit.Replace("'", "''") & "',"
            ' Price1 is the numeric value of sPrice, and Price2 is 80% of it with the fraction
            ' dropped: "1000" gives 1000 and 800. Price3 to Price10 are set to 0.
            sSQL = sSQL & Val(sPrice) & "," & Int(Val(sPrice) * 0.8) & ",0,0,0,0,0,0,0,0);"
            gclsDbCri.Execute(sSQL)
        End If
    End Sub

End Class
