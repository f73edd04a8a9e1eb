' Post-processes the header rows held in the shared DataTable gdtHead for specific reports before
' PDF output: it moves text between the Level0–Level3 and hName columns, flags rows through Musi,
' copies or multiplies Quantity1, and marks page breaks through BodyDelimiter. Each routine
' selects rows with gdtHead.Select by ReportId, usually sorted by ReportNo,LineNo, and edits the
' returned DataRow objects in place, so the changes land in gdtHead itself. Every routine runs
' under On Error Resume Next, so a failing statement is skipped rather than stopping the pass, and
' the pending error is cleared at the end. FindStrRev is the string helper behind
' SetMdbStreamHeadSpecialOkayamasiName.
Imports EldeBex.LpPdf
Imports System.Data.SqlClient
Imports C1.Win.C1FlexGrid

Partial Friend Class ClassPdfDef

#Region "一般帳票用 Stream 部品表 を DBに設定 ---------------------------------"

    '-------------------------------------------------------------------------------
    '　機能：一般帳票用 Stream 部品の特定の部分を処理
    '　引数：
    '　戻値：
    '   備考：栃木式参照
    '-------------------------------------------------------------------------------
    Private Sub SetMdbStreamHeadSpecialSageken3(ByVal eTargetReport As EnumReport)
        '       单位 捨てる
        On Error Resume Next

        Dim nRet As Integer
        Dim vntTemp As Object
        Dim astrTemp() As String
        Dim sHani As String, nHani As Integer
        Dim bCalculated As Boolean
        Dim nNum As Decimal

        '工事区分５捨てる
        Dim drsHead() As DataRow
        ' Only detail rows with ReportNo and LineNo above zero are processed, in print order,
        ' because the quantity multiplier below carries from one row to the following rows.
        drsHead = gdtHead.Select("ReportId=" & eTargetReport & " AND ReportNo > 0 AND LineNo > 0", "ReportNo,LineNo")
        If Not drsHead Is Nothing AndAlso drsHead.Length > 0 Then
            Dim nNo As Integer
            For nNo = 0 To drsHead.Length - 1
                ' The first character of Outline1 picks the target slot: -1 skips the row, 0 flags
                ' it with Musi, 1–4 mean Level0–Level3, and 5 means hName. A W row whose
                ' UserCodeType is 5 goes to hName instead of Level1.
                Select Case Left(ThatsNull((drsHead(nNo).Item("Outline1"))), 1)
                    Case "H", "Q", "P"
                        nRet = -1 '捨てる
                    Case "K"
                        nRet = 0
                    Case "V"
                        nRet = 1
                    Case "W"
                        nRet = IIf(ThatsNullNum((drsHead(nNo).Item("UserCodeType"))) = 5, 5, 2)
                    Case "X"
                        nRet = 3
                    Case "M"
                        nRet = 4
                    Case Else
                        nRet = 5
                End Select

                If nRet >= 0 Then
                    sHani = ThatsNull(drsHead(nNo).Item("hName"))
                    ' The row's display text is the first non-empty value among Level0..Level3,
                    ' falling back to hName. For example, with Level0 empty and Level1 = "A",
                    ' sHani becomes "A".
                    For nHani = 0 To 3
                        If Len(ThatsNull((drsHead(nNo).Item("Level" & nHani)))) > 0 Then
                            sHani = ThatsNull((drsHead(nNo).Item("Level" & nHani)))
                            Exit For
                        End If
                    Next
                    ' The chosen text is written into the single column picked by nRet and every
                    ' other name column is cleared, so the row ends up with exactly one populated
                    ' level.
                    If nRet > 0 Then
                        drsHead(nNo).Item("Level0") = IIf(nRet = 1, sHani, "")
                        drsHead(nNo).Item("Level1") = IIf(nRet = 2, sHani, "")
                        drsHead(nNo).Item("Level2") = IIf(nRet = 3, sHani, "")
                        drsHead(nNo).Item("Level3") = IIf(nRet = 4, sHani, "")
                        drsHead(nNo).Item("hName") = IIf(nRet = 5, sHani, "")
                    Else
                        drsHead(nNo).Item("Musi") = 1
                    End If
                    '工事区分４Ｍの場合数量に工事区分数量を掛ける
                    Select Case nRet
                        Case 0, 1, 2, 3
                            bCalculated = False
                        ' An M row with a quantity other than 0 or 1 becomes the multiplier for
                        ' the slot-5 rows that follow it. A later slot 0–3 row, or an M row with 0
                        ' or 1, switches the multiplier off. H, Q and P rows leave it unchanged.
                        Case 4
                            Select Case ThatsNullNum((drsHead(nNo).Item("Quantity1")))
                                Case CSng("0"), CSng("1")
                                    bCalculated = False
                                Case Else
                                    bCalculated = True
                                    nNum = ThatsNullNum((drsHead(nNo).Item("Quantity1")))
                            End Select
                        Case 5
                            ' Example: an M row with Quantity1 = 3 followed by an hName row with
                            ' Quantity1 = 2 makes the second row's quantity 6.
                            If bCalculated Then drsHead(nNo).Item("Quantity1") = nNum * drsHead(nNo).Item("Quantity1")
                    End Select
                End If
            Next
        End If

        If Err.Number Then Err.Clear()

    End Sub


    '-------------------------------------------------------------------------------
    '　機能：一般帳票用 ヘッダー Stream 部品に値をセットする
    '　引数：
    '　戻値：
    '　備考：秋田県にてユーザーコード１０なし１５ありの場合、１５に座標を統一させる場合
    '-------------------------------------------------------------------------------
    Private Sub SetMdbStreamHeadSpecialAkitaken()
        On Error Resume Next

        Dim bSearched As Boolean
        Dim bExistFlag As Boolean
        Dim nNo As Integer
        Dim nNomber As Integer
        Dim drsHead10() As DataRow
        Dim drsHead15() As DataRow
        Dim drHead10 As DataRow

        'ユーザーコードを取り込み
        drsHead10 = gdtHead.Select("ReportId=" & CType(EnumReport.Report_Youshiki4b, Integer) & " AND UserCode>0 AND UserCodeType=" & CType(EnumUserCodeType.EUTUserCode6, Integer), "UserCode,PageNo")

        drsHead15 = gdtHead.Select("ReportId=" & CType(EnumReport.Report_Youshiki6, Integer) & " AND LineNo=0", "UserCode,PageNo")

        ' Nothing happens unless both sets have rows.
        If Not drsHead10 Is Nothing AndAlso drsHead10.Length > 0 AndAlso
            Not drsHead15 Is Nothing AndAlso drsHead15.Length > 0 Then

            'ユーザーコードも登録している１０号リストを検索
            For nNomber = 0 To drsHead10.Length() - 1

                ' The flag starts True for each 4b row and is cleared only when a Youshiki6 row
                ' with the same UserCode is found.
                bExistFlag = True
                '設計書明細から、それに対応する１０号のレコードがあれば、SKIP
                If bSearched = False Then

                    ' The Exit For leaves nNo on the first matching Youshiki6 row, and the copy
                    ' step below relies on that index.
                    For nNo = 0 To drsHead15.Length() - 1
                        If drsHead15(nNo).Item("UserCode") = ThatsNullNum(drsHead10(nNomber).Item("UserCode")) Then
                            bExistFlag = False
                            Exit For
                        End If
                    Next
                    bSearched = True

                Else

                    For nNo = 0 To drsHead15.Length() - 1
                        If drsHead15(nNo).Item("UserCode") = ThatsNullNum(drsHead10(nNomber).Item("UserCode")) Then
                            bExistFlag = False
                            Exit For
                        End If
                    Next

                End If

                If bExistFlag Then

                    ' A 4b user code with no Youshiki6 counterpart is reported through ShowError,
                    ' and the loop continues with the next row.
                    ShowError()

                Else

                    drHead10 = drsHead10(nNomber)
                    ' Only a positive quantity is copied onto the matching Youshiki6 row, so zero
                    ' or empty quantities leave it untouched.
                    If ThatsNullNum(drHead10.Item("Quantity1")) > 0 Then
                        drsHead15(nNo).Item("Quantity1") = drsHead10(nNomber).Item("Quantity1")
                    End If

                End If

            Next
        End If

        ' A pending error from any skipped statement is shown once here, then cleared.
        If Err.Number Then ShowError()

        If Err.Number Then Err.Clear()

    End Sub


    '-------------------------------------------------------------------------------
    '　機能：一般帳票用 Stream 部品の特定の部分を処理
    '　引数：
    '　戻値：
    '   備考：京都市参照
    '-------------------------------------------------------------------------------
    Private Sub SetMdbStreamHeadSpecialKyotosi(ByVal eTargetReport As EnumReport)
        On Error Resume Next

        Dim drsHead() As DataRow
        Dim nRes As Integer
        Dim nTemp2 As Integer
        Dim nTemp3 As Integer

        drsHead = gdtHead.Select("ReportId=" & eTargetReport, "ReportNo,LineNo")
        If Not drsHead Is Nothing AndAlso drsHead.Length > 0 Then
            Dim nNo As Integer = 0
            Dim nSystemNo As Integer
            For nNo = 0 To drsHead.Length - 1
                ' Rows with ReportNo 0 and rows with an empty Level1 are left as they are,
                ' including their Temp columns.
                If drsHead(nNo).Item("ReportNo") > 0 Then
                    If Len(ThatsNull((drsHead(nNo).Item("Level1")))) > 0 Then
                        ' Temp2 and Temp3 are turned into hierarchy depths. The Double result is
                        ' rounded to Integer with round-half-to-even: 0 gives 1, 2 gives 2, 3
                        ' gives 2.5, which rounds to 2, and 5 gives 3.5, which rounds to 4.
                        nTemp2 = ThatsNullNum((drsHead(nNo).Item("Temp2"))) / 2 + 1
                        nTemp3 = ThatsNullNum((drsHead(nNo).Item("Temp3"))) / 2 + 1
                        '階層数が多い方
                        If nTemp2 > nTemp3 Then
                            nRes = nTemp2
                        Else
                            nRes = nTemp3
                        End If
                        ' Only the name column for the deeper of the two depths is kept: depth 1
                        ' keeps Level1, 2 keeps Level2, 3 keeps Level3, and 4 or more keeps hName.
                        Select Case nRes
                            Case 1
                                drsHead(nNo).Item("Level2") = ""
                                drsHead(nNo).Item("Level3") = ""
                                drsHead(nNo).Item("hName") = ""
                            Case 2
                                drsHead(nNo).Item("Level1") = ""
                                drsHead(nNo).Item("Level3") = ""
                                drsHead(nNo).Item("hName") = ""
                            Case 3
                                drsHead(nNo).Item("Level1") = ""
                                drsHead(nNo).Item("Level2") = ""
                                drsHead(nNo).Item("hName") = ""
                            Case Is >= 4
                                drsHead(nNo).Item("Level1") = ""
                                drsHead(nNo).Item("Level2") = ""
                                drsHead(nNo).Item("Level3") = ""
                                ' At depth 4 or more, Temp1 is put in front of hStand, separated
                                ' by a space, or becomes hStand when hStand is empty.
                                If Len(ThatsNull((drsHead(nNo).Item("Temp1")))) > 0 Then
                                    If Len(ThatsNull(drsHead(nNo).Item("hStand"))) > 0 Then
                                        drsHead(nNo).Item("hStand") = drsHead(nNo).Item("Temp1") & " " & drsHead(nNo).Item("hStand")
                                    Else
                                        drsHead(nNo).Item("hStand") = drsHead(nNo).Item("Temp1")
                                    End If
                                End If
                        End Select

                        ' The Temp columns are cleared after use so later passes do not see these
                        ' working values.
                        drsHead(nNo).Item("Temp1") = ""
                        drsHead(nNo).Item("Temp2") = ""
                        drsHead(nNo).Item("Temp3") = ""
                    End If
                End If
            Next

        End If

        If Err.Number Then Err.Clear()

    End Sub

    '-------------------------------------------------------------------------------
    '　機能：一般帳票用 Stream 部品の特定の部分を処理
    '　引数：
    '　戻値：
    '   備考：経費
    '-------------------------------------------------------------------------------
    Private Sub SetMdbStreamHeadSpecialNousuiKeihi()
        On Error Resume Next

        Dim sItem As String
        Dim nLower As Integer
        Dim nPage As Integer
        Dim nPageOld As Integer

        Dim drsHead() As DataRow
        ' Youshiki4b detail rows are walked in print order. nLower counts down after a heading
        ' that starts with 直接 and contains 費, and rows are flagged with Musi while it is zero or
        ' below.
        drsHead = gdtHead.Select("ReportId=" & EnumReport.Report_Youshiki4b & " AND LineNo > 0", "ReportNo,LineNo")
        If Not drsHead Is Nothing AndAlso drsHead.Length > 0 Then
            Dim nNo As Integer

            nPageOld = -1
            For nNo = 0 To drsHead.Length - 1
                nPage = ThatsNullNum(drsHead(nNo).Item("PageNo"))
                ' A jump of more than one page resets the counter high, so flagging stops across
                ' the gap. The first row starts from nPageOld = -1, so only a first PageNo of 1 or
                ' more triggers the reset. With a first PageNo of 0, nLower keeps its initial 0
                ' and the leading rows are flagged.
                If nPage - nPageOld > 1 Then nLower = 999999

                sItem = ThatsNull(drsHead(nNo).Item("Level0"))
                If Len(sItem) > 0 Then
                    ' A Level0 starting with 直接経費 sets 0, which flags this row and later rows.
                    ' Another 直接…費 heading sets 1, which leaves it unflagged, and the next row
                    ' with a non-empty Level0 brings the count to 0. Rows with an empty Level0
                    ' keep the current count.
                    If Left(sItem, 4) = "直接経費" Then
                        nLower = 0
                    ElseIf sItem Like "直接*費*" Then
                        nLower = 1
                    Else
                        nLower = nLower - 1
                    End If
                End If
                If nLower <= 0 Then
                    drsHead(nNo).Item("Musi") = 1
                End If

                nPageOld = nPage
            Next
        End If

        If Err.Number Then ShowError()

        If Err.Number Then Err.Clear()

    End Sub


    '-------------------------------------------------------------------------------
    '　機能：一般帳票用 Stream 部品の特定の部分を処理
    '　引数：
    '　戻値：
    '   備考：経費
    '-------------------------------------------------------------------------------
    Private Sub SetMdbStreamHeadSpecialNousuiDivideHead()
        On Error Resume Next

        Dim n As Integer
        Dim nPageOld As Integer
        Dim drsHead() As DataRow
        drsHead = gdtHead.Select("ReportId=" & EnumReport.Report_Youshiki4b & " ", "ReportNo,LineNo")
        ' At least two rows are needed, because each row is compared with the one before it.
        If Not drsHead Is Nothing AndAlso drsHead.Length >= 2 Then

            nPageOld = drsHead(0).Item("PageNo")
            For n = 1 To drsHead.Length - 1
                ' A row is marked as a body delimiter when its page is more than one past the
                ' previous row's page. For example, pages 3 then 5 mark the second row; pages 3
                ' then 4, or a repeat of 3, do not.
                If drsHead(n).Item("PageNo") - nPageOld > 1 Then
                    drsHead(n).Item("BodyDelimiter") = 1
                End If
                nPageOld = drsHead(n).Item("PageNo")
            Next

        End If

        If Err.Number Then ShowError()

        If Err.Number Then Err.Clear()

    End Sub

    '-------------------------------------------------------------------------------
    '　機能：一般帳票用 Stream 工ヘッダー
    '　引数：
    '　戻値：
    '-------------------------------------------------------------------------------
    Private Sub SetMdbStreamHeadSpecialNousuiCheckLevelName()
        On Error Resume Next

        Dim n As Integer
        Dim drsHead() As DataRow

        drsHead = gdtHead.Select("ReportId=" & EnumReport.Report_Youshiki4b & " ", "ReportNo,LineNo")
        ' Rows whose Level0 through Level3 are all empty are skipped.
        For n = 0 To drsHead.Length - 1
            If ThatsNull(drsHead(n).Item("Level0")) = "" Then
                If ThatsNull(drsHead(n).Item("Level1")) = "" Then
                    If ThatsNull(drsHead(n).Item("Level2")) = "" Then
                        If ThatsNull(drsHead(n).Item("Level3")) = "" Then
                            Continue For
                        End If
                    End If
                End If
            End If

            ' A row with no positive UserCode, whose Outline1 does not contain 単Ａ, jumps to
            ' NoUserCode and only has its hName cleared.
            If ThatsNullInt(drsHead(n).Item("UserCode"), 0) <= 0 Then
                If ThatsNull(drsHead(n).Item("Outline1")).IndexOf("単Ａ") <= -1 Then
                    GoTo NoUserCode
                End If
            End If

            '単価は移さない
            If ThatsNull(drsHead(n).Item("Level3")) <> "" Then
                drsHead(n).Item("hName") = ThatsNull(drsHead(n).Item("Level3"))
                drsHead(n).Item("Level0") = ""
                drsHead(n).Item("Level1") = ""
                drsHead(n).Item("Level2") = ""
                drsHead(n).Item("Level3") = ""
            Else

                If ThatsNull(drsHead(n).Item("hName")) <> "" Then
                    drsHead(n).Item("Level0") = ""
                    drsHead(n).Item("Level1") = ""
                    drsHead(n).Item("Level2") = ""
                    drsHead(n).Item("Level3") = ""
                End If
            End If
            Continue For


' Reached only through the GoTo above. Every other row leaves through the Continue For just before
' this label.
NoUserCode:

            drsHead(n).Item("hName") = ""

        Next

        If Err.Number Then Err.Clear()

    End Sub

    '-------------------------------------------------------------------------------
    '　機能：一般帳票用 Stream 部品の特定の部分を処理
    '　引数：
    '　戻値：
    '   備考：栃木式参照
    '-------------------------------------------------------------------------------
    Private Sub SetMdbStreamHeadSpecialOkayamasiStand()
        '岡山市数量を１行目に移す
        On Error Resume Next

        Dim nPageOld As Integer
        Dim nPage As Integer
        Dim sTemp As String
        Dim nIdx As Integer
        Dim drsHead() As DataRow
        ' Youshiki4b detail rows in print order. Only the first row of each page is examined.
        drsHead = gdtHead.Select("ReportId=" & EnumReport.Report_Youshiki4b & " AND LineNo > 0", "ReportNo,LineNo")
        If Not drsHead Is Nothing AndAlso drsHead.Length > 0 Then
            nPageOld = -1
            Do While nIdx <= drsHead.Length - 1
                nPage = ThatsNullNum(drsHead(nIdx).Item("PageNo"))
                If nPage <> nPageOld Then
                    If ThatsNull((drsHead(nIdx).Item("hUnit"))).Length = 0 Then
                        ' When a page's first row has no unit but has Temp2, and a previous row
                        ' exists, that row is deleted and its Temp2 text becomes the previous
                        ' row's hStand and Temp1. hStand is cut with CarefulLeftB to 255.
                        If ThatsNull((drsHead(nIdx).Item("Temp2"))).Length > 0 AndAlso nIdx > 0 Then
                            '数量を削除
                            Call ThatsNull((drsHead(nIdx).Item("Temp1")))
                            sTemp = ThatsNull((drsHead(nIdx).Item("Temp2")))
                            drsHead(nIdx).Delete()
                            '規格を置く
                            drsHead(nIdx - 1).Item("hStand") = ModulePdfProc.CarefulLeftB(sTemp, 255)
                            '数量を戻す
                            drsHead(nIdx - 1).Item("Temp1") = sTemp
                        End If
                    End If
                    ' nPageOld is updated whenever the page changes, whether or not a row was
                    ' moved, so each page is examined only once.
                    nPageOld = nPage
                End If
                nIdx = nIdx + 1

            Loop
        End If

        ' Temp2 is cleared on every row of the whole table, not only on the rows selected above.
        For nIdx = 0 To ModuleDataBase.gdtHead.Rows.Count - 1
            ModuleDataBase.gdtHead.Rows(nIdx).Item("Temp2") = ""
        Next

        If Err.Number Then ShowError()

        If Err.Number Then Err.Clear()

    End Sub
    '-------------------------------------------------------------------------------
    '　機能：一般帳票用 Stream 部品の特定の部分を処理
    '　引数：
    '　戻値：
    '   備考：栃木式参照
    '-------------------------------------------------------------------------------
    Private Sub FindStrRev(ByRef s1 As String, ByRef s2 As String, ByRef lHit1 As Integer, ByRef lHit2 As Integer)
        On Error Resume Next

        Dim nLen As Integer
        Dim sTemp1 As String
        Dim sTemp2 As String
        Dim lchk As Integer

        ' Both hit positions start at 0, which is what the caller sees when s2 does not occur in
        ' s1.
        lHit1 = 0
        lHit2 = 0
        ' Both strings are converted to half-width before comparing, so full-width and half-width
        ' forms of the same characters match.
        sTemp1 = StrConv(s1, VbStrConv.Narrow) '半角
        sTemp2 = StrConv(s2, VbStrConv.Narrow) '半角
        lchk = InStrRev(sTemp1, sTemp2)
        If lchk > 0 Then
            For lHit1 = 1 To Len(s1)
                ' The smallest prefix of s1 whose half-width form equals the converted text before
                ' the match sets lHit1 to the number of original characters before the match. When
                ' the match is at position 1, no prefix matches and lHit1 ends at Len(s1) + 1.
                If StrConv(Left(s1, lHit1), VbStrConv.Narrow) = Left(sTemp1, lchk - 1) Then Exit For
            Next
            nLen = 1
            ' The match is grown one character at a time from lHit1 + 1. On a hit, lHit2 is set
            ' one past the end of the match. Example: s1 = "ABC m" and s2 = " m" give lHit1 = 3
            ' and lHit2 = 6.
            For lHit2 = lHit1 + 1 To Len(s1)
                If StrConv(Mid(s1, lHit1 + 1, nLen), VbStrConv.Narrow) = sTemp2 Then lHit2 = lHit2 + 1 : Exit For
                nLen = nLen + 1
            Next
        End If

        If Err.Number Then Err.Clear()

    End Sub


    '-------------------------------------------------------------------------------
    '　機能：一般帳票用 Stream 部品の特定の部分を処理
    '　引数：
    '　戻値：
    '   備考：栃木式参照
    '-------------------------------------------------------------------------------
    Private Sub SetMdbStreamHeadSpecialOkayamasiName()
        On Error Resume Next

        Dim sList As String
        Dim sList2 As String
        Dim sTemp As String
        Dim lHit1 As Integer
        Dim lHit2 As Integer
        Dim drsHead() As DataRow
        ' Youshiki4b rows that have a name. Rows with a Level3 value are left as they are.
        drsHead = gdtHead.Select("ReportId=" & EnumReport.Report_Youshiki4b & " AND LEN(hName)>0")
        If Not drsHead Is Nothing AndAlso drsHead.Length > 0 Then
            Dim nNo As Integer
            Dim nSystemNo As Integer
            For nNo = 0 To drsHead.Length - 1
                '名称
                If ThatsNull(drsHead(nNo).Item("Level3")).Length = 0 Then
                    '名称を移す
                    sTemp = ThatsNull(drsHead(nNo).Item("hName"))
                    sList = Trim(ThatsNull(sTemp))
                    sList2 = Trim(ThatsNull(drsHead(nNo).Item("hUnit")))
                    ' Looks for the trimmed unit at the end of the trimmed name, first after a
                    ' space and then after a line break when the first search does not reach the
                    ' end.
                    Call FindStrRev(sList, " " & sList2, lHit1, lHit2)
                    If lHit2 <> Len(sList) + 1 Then
                        Call FindStrRev(sList, vbCrLf & sList2, lHit1, lHit2)
                    End If
                    ' The unit is stripped only when it ends the name. Example: name "管 m" with
                    ' unit "m" gives lHit1 = 1 and lHit2 = 4 = Len + 1, so the result is "管 " +
                    ' "", which trims to "管".
                    If lHit1 > 0 And lHit2 = Len(sList) + 1 Then
                        sList = Left(sList, lHit1) & " " & Right(sList, Len(sList) - lHit2 + 1)
                        sList = DeleteCrLf(sList)
                        sList = Trim(sList)
                    End If
                    ' A name that would become empty is reported through ShowError, but the empty
                    ' text is still written back on the next line.
                    If Len(sList) = 0 Then ShowError()
                    ' hName is written back only when the text has changed.
                    If sTemp <> sList Then drsHead(nNo).Item("hName") = sList
                End If
            Next
        End If
        If Err.Number Then ShowError()
        If Err.Number Then Err.Clear()

    End Sub

#End Region

End Class
