Option Explicit On

Imports System.Data.OleDb
Imports LpSpeInfo2023.MojiLib

Partial Friend Class FormSpe
    Inherits System.Windows.Forms.Form

#Region "フィールド変数"
#End Region

    '*********************************************************************************
    '　処理概要：工事費明細書を出力
    '　　　引数：なし
    '　戻り値　：なし
    '*********************************************************************************
    Public Sub G_ValOutput()
        ' Because of Resume Next, a failing step is skipped and the run continues; the transaction
        ' begun below is still committed at the end, and the error is cleared before returning.
        On Error Resume Next

        Dim i As Integer
        Dim z As Integer
        Dim z1 As Integer = 0
        Dim z2 As Integer = 0
        Dim n As Integer
        Dim h1 As String = ""
        Dim s() As String
        Dim sHead() As String
        Dim dtQuan2 As DataTable

        gsProcName = "formSpe.G_ValOut"
        gClsSpe.RaiseEventProgress(gsSpeCode, "代価表を作成中...")

        ' Every delete and insert for both the header record and the detail rows runs inside this
        ' one transaction, which is committed only after the loop ends.
        gclsDbVal.BeginTrans()

        ' Each control definition from 0 to mnAlready is checked. A definition whose column 1 is
        ' "12" writes the header record, and one whose column 1 is "13" writes the detail rows.
        ' The detail branch uses the table suffix h1 set by the header branch, so a type-12
        ' definition has to come before the type-13 one.
        For n = 0 To mnAlready
            If mcCtr(n, 1)(0) = CStr(12) Then

                gClsSpe.RaiseEventProgress(gsSpeCode, "代価表の詳細上段を作成中...")

                '代価表ファイルのVal？構造と一致させる
                sHead = Split(mcCtr(n, 42)(0), gsSep)

                '中間処理用変数で分析コードなどは適当に採用（エラーが起きない）に処理
                sHead(0) = CStr(ProcCalc(sHead(0)))
                ' The first three characters of the evaluated item 1 pick the table pair. For
                ' example, "101A" gives h1 = "101", so the tables are Val101 and Val101s.
                sHead(1) = CStr(ProcCalc(sHead(1)))
                h1 = Strings.Left(sHead(1), 3)

                ' Single quotes in the code are doubled so that it stays inside the SQL string
                ' literal. Field z of the existing record fills header item z, so the items must
                ' follow the table's column order.
                Using tbl As DataTable = gclsDbVal.DataTable("SELECT * FROM Val" & h1 & " WHERE Code='" & Replace(gsValCode, "'", "''") & "';")
                    If Not tbl Is Nothing AndAlso tbl.Rows.Count > 0 Then
                        ' Items from index 2 on that are not empty are evaluated by ProcCalc.
                        ' Empty items, except item 7, take the old record's value in the same
                        ' column position. If no old record exists, empty items stay empty.
                        For z = 2 To UBound(sHead)
                            If Len(sHead(z)) Then
                                sHead(z) = CStr(ProcCalc(sHead(z)))
                            Else
                                If z <> 7 Then
                                    sHead(z) = ThatsNull(tbl.Rows(0)(z))
                                End If
                            End If
                        Next z
                    End If
                End Using

                ' These are the field names in column order, so item z is written to field s(z)
                ' below.
                s = gclsDbVal.GetDbFieldNames("Val" & h1)

                '代価表の作成
                gclsDbVal.Execute("DELETE * FROM Val" & h1 & " WHERE Code='" & Replace(gsNewValCode, "'", "''") & "';")
                ' The record under gsNewValCode is deleted just above before this add. Repeating
                ' the output therefore replaces the header instead of adding a second one.
                gclsDbVal.AddNew("Val" & h1)
                gclsDbVal.AddData("Code", gsNewValCode)
                gclsDbVal.AddData("MakeDay", "")
                ' Only items that are not empty are written. Items 0 and 1 are never stored; Code
                ' and MakeDay are set explicitly above.
                For z = 2 To UBound(sHead)
                    If Len(sHead(z)) Then
                        gclsDbVal.AddData(s(z), sHead(z))
                    End If
                Next z
                ' When item 8 is empty, JPer is stored explicitly as DBNull.
                If Len(sHead(8)) = 0 Then gclsDbVal.AddData("JPer", DBNull.Value)    ''2020/07/06 ADD 現場福祉事業比率0円
                If mbUsedHarborLevel Then gclsDbVal.AddData("ChangeCode", gnHarborLevel)    '単価の最高比率採用
                gclsDbVal.AddUpdate()

                ' Each header written appends one tab-led group (new code, then items 2, 3, 15, 4
                ' and 5) to gsMakeInfo, so groups build up across headers.
                gsMakeInfo = gsMakeInfo & ControlChars.Tab & gsNewValCode & ControlChars.Tab & sHead(2) & ControlChars.Tab & sHead(3) & ControlChars.Tab & sHead(15) & ControlChars.Tab & sHead(4) & ControlChars.Tab & sHead(5)

            End If

            If mcCtr(n, 1)(0) = CStr(13) Then

                gClsSpe.RaiseEventProgress(gsSpeCode, "代価表の詳細下段を作成中...")
                ' dtQuan2 is reset so that, before 2003 or when the Quantity2 field is missing, no
                ' quantities are carried over.
                dtQuan2 = Nothing

                ' The old detail rows' Quantity2 values are read in ID order before the rows are
                ' deleted, so they can be copied onto the rebuilt rows.
                If (gtOyaInfo.OyaYear >= 2003) And gclsDbVal.IsExistDbField("Val" & h1 & "s", "Quantity2") = True Then
                    dtQuan2 = gclsDbVal.DataTable("SELECT Code,Quantity2 FROM Val" & h1 & "s WHERE ValCode='" & Replace(gsNewValCode, "'", "''") & "' ORDER BY [ID];")
                End If
                gclsDbVal.Execute("DELETE * FROM Val" & h1 & "s WHERE ValCode='" & Replace(gsNewValCode, "'", "''") & "';")
                For z1 = 0 To mcCtr(n, 42).Count
                    '　２０２２４　UDチェック漏れ対応　----------- start
                    Dim iNum As Integer = Len(mcCtr(n, 42)(z1))
                    ' True converts to -1, which has every bit set, so the bitwise And equals iNum
                    ' when the condition holds and 0 otherwise. A line proceeds only when its
                    ' entry is not empty and its FancyCondition evaluates true.
                    If iNum And GetToBln(ProcCalc(mcCtr(n, 42).FancyCondition(z1))) Then
                        '　２０２２４　UDチェック漏れ対応　----------- end
                        sHead = Split(mcCtr(n, 42)(z1), gsSep)
                        ' Item layout: 1 is Zappi, 3 is the code, 4 to 6 are names, 7 is the
                        ' quantity, 8 is the saved price and 9 is the outline. Each is evaluated
                        ' through ProcCalc.
                        sHead(1) = CStr(ProcCalc(sHead(1)))
                        sHead(3) = CStr(ProcCalc(sHead(3)))   'Code
                        sHead(4) = CStr(ProcCalc(sHead(4)))   '1:摘要
                        sHead(5) = CStr(ProcCalc(sHead(5)))   '2:摘要
                        sHead(6) = CStr(ProcCalc(sHead(6)))   '3:摘要
                        sHead(7) = CStr(ProcCalc(sHead(7)))   'Qu
                        sHead(8) = CStr(ProcCalc(sHead(8)))   'Quantity2
                        sHead(9) = CStr(ProcCalc(sHead(9)))   'Outline

                        ' For code "EX", the names and price are passed to AddCriNewData and then
                        ' cleared. This keeps the used-price step below from running for that
                        ' line.
                        Select Case sHead(3)
                            Case "EX"
                                AddCriNewData(sHead(3), sHead(4), sHead(5), sHead(6), sHead(8))
                                sHead(4) = ""
                                sHead(5) = ""
                                sHead(6) = ""
                                sHead(8) = ""
                        End Select

                        If gtOyaInfo.OyaYear = 2002 Then
                            sHead(1) = GetZappi2002(sHead(1))
                        End If

                        ' From 2003 on, every line is written. Before that, the codes are compared
                        ' as strings. For example, "0000000050" is below "0000000100" and is
                        ' written, while "0000000500" falls between the bounds and is skipped.
                        If gtOyaInfo.OyaYear >= 2003 OrElse sHead(3) > "0000100000" OrElse sHead(3) < "0000000100" Then
                            ' i numbers only the written rows, starting from 1, and becomes their
                            ' Id.
                            i = i + 1

                            gclsDbVal.AddNew("Val" & h1 & "s")

                            gclsDbVal.AddData("ValCode", gsNewValCode)
                            gclsDbVal.AddData("Zappi", sHead(1))

                            gclsDbVal.AddData("Id", i)

                            If Len(sHead(3)) Then gclsDbVal.AddData("Code", sHead(3))
                            If Len(sHead(7)) Then gclsDbVal.AddData("Quantity", sHead(7))

                            If Len(sHead(9)) Then gclsDbVal.AddData("Outline", sHead(9))


                            ' Saved quantities are matched by position. Each written row uses up
                            ' the next saved row, but the value is copied only when the codes
                            ' match. A mismatched saved row is still consumed.
                            If (gtOyaInfo.OyaYear >= 2003) And (Not dtQuan2 Is Nothing) Then
                                If dtQuan2.Rows.Count > z2 Then
                                    If sHead(3) = dtQuan2.Rows(z2)("Code") Then gclsDbVal.AddData("Quantity2", dtQuan2.Rows(z2)("Quantity2"))
                                    z2 = z2 + 1
                                End If
                            End If

                            gclsDbVal.AddUpdate()

                            ' When any name or saved price is given, the code's price detail is
                            ' fetched, overlaid item by item and stored through AddUsedCri.
                            If (Len(sHead(4)) > 0) Or (Len(sHead(5)) > 0) Or (Len(sHead(6)) > 0) Or (Len(sHead(8)) > 0) Then
                                s = Split(GetCriDetail(sHead(3), False), gsSep)
                                ' GetCriDetail can return an empty or short record. ReDim without
                                ' Preserve empties the array to six slots, so only the overrides
                                ' are kept and indexes 1 to 5 stay addressable.
                                If UBound(s) < 5 Then ReDim s(5)
                                s(1) = sHead(3)
                                If Len(sHead(4)) Then s(2) = sHead(4)    '名称1
                                If Len(sHead(5)) Then s(3) = sHead(5)    '名称2
                                If Len(sHead(6)) Then s(4) = sHead(6)    '名称3
                                If Len(sHead(8)) Then s(5) = sHead(8)    '保存単価
                                Call AddUsedCri(s(1), s(2), s(3), s(4), s(5))
                            End If
                        End If

                    End If

                Next z1

                If dtQuan2 Is Nothing = False Then
                    dtQuan2.Dispose()
                    dtQuan2 = Nothing
                End If

                ' Only the first detail definition is processed; the loop stops here.
                Exit For
            End If
        Next n

        ' Because of Resume Next, this commit runs even when an earlier step failed.
        gclsDbVal.CommitTrans()

        ' An empty message clears the progress text.
        gClsSpe.RaiseEventProgress(gsSpeCode, "")

        If Err.Number Then
            Err.Clear()
        End If

    End Sub


    '*************************************************************************************************
    '　処理概要：金額入力欄のフォーカス移動時の処理
    '　　　引数：e.Cancel ＝True：編集モードキャンセル ,False:正常
    '　戻り値　：なし
    '*************************************************************************************************
    Private Sub GridCri_AfterRowColChange(ByVal eventSender As System.Object, ByVal e As C1.Win.C1FlexGrid.RangeEventArgs)
        On Error Resume Next

        Dim Grid As C1.Win.C1FlexGrid.C1FlexGrid
        Grid = eventSender

        gsProcName = "formSpe.GridCri_AfterRowColChange(" & CType(eventSender, Control).Name & ")"
        ' Fixed header rows hold no data, so landing on one changes nothing.
        If Grid.Row < Grid.Rows.Fixed Then Exit Sub

        ' When mbEventPass is True, row changes do not update the definition.
        If Not mbEventPass Then

            With Grid
                If e.NewRange.r1 <> 0 Then

                    Dim i As Integer
                    ' Tag holds this grid's row in mcCtr.
                    Dim nCtr As Integer = CInt(.Tag)
                    ' Every entry of columns 25 to 29 and 42 receives the selected row's CODE,
                    ' NAME, STAND, UNIT, PRICE and EDIT values. A null PRICE is converted by
                    ' ThatsNullNum before being stored as text.
                    For i = 0 To mcCtr(nCtr, 25).Count
                        mcCtr(nCtr, 25).RealValue(i) = .Item(.Row, "CODE")
                        mcCtr(nCtr, 26).RealValue(i) = .Item(.Row, "NAME")
                        mcCtr(nCtr, 27).RealValue(i) = .Item(.Row, "STAND")
                        mcCtr(nCtr, 28).RealValue(i) = .Item(.Row, "UNIT")
                        mcCtr(nCtr, 29).RealValue(i) = CStr(ThatsNullNum(.Item(.Row, "PRICE")))
                        mcCtr(nCtr, 42).RealValue(i) = .Item(.Row, "EDIT")
                    Next i
                    ' The refresh runs only after all six columns are set, so it sees a consistent
                    ' set.
                    Call RefreshCtr(nCtr, genmProperty.ecCode)

                    Call HandleGridIME(Grid)

                End If
            End With

        End If

        If Err.Number Then
            Err.Clear()
        End If

    End Sub

    '*************************************************************************************
    '　処理概要：編集モードへ入る時の処理
    '        :内訳単価入力欄の場合のみ編集モード可 2018/05/29
    '　　　引数：なし
    '　戻り値　：なし
    '*************************************************************************************
    Private Sub GridCri_StartEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs)
        On Error Resume Next

        Dim Grid As C1.Win.C1FlexGrid.C1FlexGrid
        Grid = sender
        Dim nCtrNo As Integer = CInt(Grid.Tag)

        ' n is a set of flags from column 24. Bit 1 or bit 2 allows PRICE, bit 2 allows the other
        ' columns, and bit 8 locks UNIT.
        Dim n As Integer = ThatsNullInt(mcCtr(nCtrNo, 24).TrueValue)

        If Grid.Row >= Grid.Rows.Fixed Then
            ' A row whose UserData is 16 uses n = 2, which allows every column. For comparison, n
            ' = 1 allows only PRICE, and n = 10 allows everything except UNIT.
            If ThatsNullInt(Grid.Rows(Grid.Row).UserData) = 16 Then
                n = 2
            End If
        End If

        Select Case Grid.Cols(e.Col).Name

            Case "PRICE"
                e.Cancel = Not ((n And 1) <> 0 OrElse (n And 2) <> 0)

            Case "UNIT"
                If (n And 8) <> 0 Then
                    e.Cancel = True
                Else
                    e.Cancel = (n And 2) = 0
                End If

            Case Else
                e.Cancel = (n And 2) = 0

        End Select

        ' The cell text before editing is stored even when the edit is cancelled.
        msBeforeText = ThatsNull(Grid.Item(Grid.Row, Grid.Col))

        If Err.Number Then
            Err.Clear()
        End If

    End Sub

    '*********************************************************************************
    '　処理概要：単価コードの入力チェック
    '　　　引数：sCode 単価コード
    '　戻り値　：エラーメッセージ（正常時は空文字）
    '*********************************************************************************
    Private Function GetCriDetailErr(ByRef sCode As String) As String
        On Error Resume Next

        Dim i As Integer
        Dim h1 As String
        Dim sCri(1) As String
        Dim n As Integer
        Dim s As String = ""

        '分析コード入力チェック
        If Len(sCode) = 0 Then
            s = "単価コードが空文字です。"
        End If

        '分析コード関連のチェック
        If Len(s) = 0 Then

            ' A numeric code passes. Otherwise, digits are collected into two parts that are split
            ' at non-digit characters. For example, "1234-5678" passes, while "12-34" fails the
            ' range check because a part is shorter than four digits.
            If Not IsNumeric(sCode) Then

                For i = 1 To Len(sCode)
                    h1 = Mid(sCode, i, 1)
                    If (h1 >= "0" And h1 <= "9") Then
                        sCri(n) = sCri(n) & h1
                    Else
                        n = n + 1
                        ' Leaving at the second separator keeps the loop from indexing sCri(2),
                        ' which does not exist. The range test runs afterwards and can replace the
                        ' separator message.
                        If n > 1 Then Exit For
                    End If
                Next i
                If n > 1 Then s = "単価コードの区切り文字が複数あります。"
                If Len(sCri(0)) < 4 Or Len(sCri(1)) < 4 Then s = "単価コードの範囲が不正な値です。"
            End If
        End If

        GetCriDetailErr = s

        If Err.Number Then
            Err.Clear()
        End If
    End Function


    '*********************************************************************************
    '　処理概要：単価データの取得
    '　　　引数：詳細をすべて表示する場合、単価コード（Cri)を配列1へ
    '　戻り値　：なし
    '*********************************************************************************
    Private Function GetCriDetail(ByVal sCode As String, ByRef bAutoKen As Boolean) As String

        Dim i As Integer
        Dim h1 As String = ""
        Dim h2 As String
        Dim sCri() As String
        Dim s As String = ""
        Dim tbl As DataTable
        Dim nKenId As Integer
        Dim r As DataRow
        Dim strCode As String = ""

        GetCriDetail = ""
        ' An empty code returns an empty string.
        If Len(sCode) = 0 Then Exit Function

        ' The prefix test ignores case. Missing parts are padded to empty strings. For example,
        ' "NEWCODE;N1;S1;U1;X" returns the fields "9999", "NEWCODE;X", "N1", "S1", "U1" and "0",
        ' joined by gsSep.
        If sCode.ToUpper.StartsWith("NEWCODE;") Then
            Dim sCuts() As String = sCode.Split(";")
            ReDim Preserve sCuts(5)
            GetCriDetail = "9999" & gsSep & "NEWCODE;" & sCuts(4) & gsSep & sCuts(1) & gsSep & sCuts(2) & gsSep & sCuts(3) & gsSep & "0"
            Exit Function
        End If

        '追加ロジック　単価コードエラーのチェック　2019/09/02　Start --------------------------------------------------
        Dim sErr As String = GetCriDetailErr(sCode)
        ' An invalid code shows its message and returns an empty string.
        If Len(sErr) Then
            MsgBox(sErr, vbCritical, "エラーメッセージ")
            Exit Function
        End If
        '追加ロジック　単価コードエラーのチェック　2019/09/02　End ----------------------------------------------------


        '2016/10/12 Change Start -----------------------------------------------------------------------------------------------------------
        gsProcName = "formSpe.GetCriDetail(" & sCode & "," & bAutoKen & ")_0"
        nKenId = GetKenId()

        Dim bEnc As Boolean
        Dim j As Integer
        ' The first non-digit character of the trimmed code becomes the range separator. For
        ' example, "1234-5678" gives the lower bound "1234" and the upper bound "5678".
        For i = 1 To Len(Trim(sCode))
            h2 = Mid(Trim(sCode), i, 1)
            If (h2 >= "0" And h2 <= "9") Then
            Else
                bEnc = True
                Exit For
            End If
        Next i
        If bEnc Then
            sCri = Split(sCode, h2)
            ReDim Preserve sCri(1)
            sCri(0) = Trim(sCri(0))
            sCri(1) = Trim(sCri(1))
        Else
            ReDim sCri(2)
            sCri(0) = Trim(sCode)
            If bAutoKen Then
                ' With bAutoKen, a pure digit code also gets 14-character bounds. For example,
                ' "1234567890" gives "12345678900000" to "12345678909999".
                sCri(1) = Strings.Left(sCri(0) & "0000", 14)
                sCri(2) = Strings.Left(sCri(0) & "9999", 14)
            End If
        End If


        '2016/10/12 Change End ------------------------------------------------------------------------------------------------------------
        s = GetSqlFindPrice(1)
        Dim sFind2 As String = GetSqlFindPrice(2)

        '2016/10/12 Mod Start --------------------------------------------------------------------------------------------------------------

        gsProcName = "formSpe.GetCriDetail(" & sCode & "," & bAutoKen & ")_1"
        ' Range queries include the lower bound and exclude the upper bound.
        h1 = "SELECT COUNT(Code) FROM Cri_Same "
        If bEnc Then
            h1 = h1 & "WHERE Code >= '" & sCri(0) & "' AND Code < '" & sCri(1) & "'"
        Else
            h1 = h1 & "WHERE Code = '" & sCri(0) & "'"
        End If

        Dim bSameExists As Boolean = False
        If gclsDbCri.ExecuteScalarInteger(h1) > 0 Then bSameExists = True

        '①大分類による置換コードがある場合
        If bSameExists Then
            '①大分類コード
            h1 = "SELECT Cri.[Index], Cri_Same.SameCode AS Code, Cri.cName, Cri.cStand, Cri.cUnit,0 AS Used," & s & ",0 AS 種別ID, Cri_Same.Code AS MotoCode FROM "
            ' tbl holds the Cri rows under each SameCode, with the code that was asked for kept as
            ' MotoCode.
            h1 = h1 & "Cri INNER Join Cri_Same On Cri.Code = Cri_Same.SameCode "
            If bEnc Then
                h1 = h1 & "WHERE Cri_Same.Code >= '" & sCri(0) & "' AND Cri_Same.Code < '" & sCri(1) & "'"
            Else
                h1 = h1 & "WHERE Cri_Same.Code = '" & sCri(0) & "'"
            End If
        Else
            '②中分類・下分類のみ
            h1 = "SELECT [Index], Code, cName, cStand, cUnit,0 AS Used," & s & ", 0 AS 種別ID, '' AS MotoCode FROM Cri "
            ' WHERE FALSE gives an empty table with the same columns, so tbl.Select below still
            ' works.
            h1 = h1 & "WHERE FALSE;"
        End If

        tbl = gclsDbCri.DataTable(h1)

        ' _CriBaseInd is passed to GerCriDetail2 for each row it formats.
        Using dtBaseInd As DataTable = gclsDbWork.DataTable("SELECT * FROM _CriBaseInd;")

            '②小分類
            h1 = ""

            ' A range only takes codes shorter than 14 characters and at least "0003" whose
            ' ChangeCode is empty or equal to the harbor level. It also drops 11-character codes
            ' whose cStand contains "⇒". An exact code only needs to be shorter than 14
            ' characters.
            h1 = h1 & "SELECT [Index],[Code],[cName],[cStand],[cUnit],0 AS Used,"
            h1 = h1 & s & ", 0 AS 種別ID "
            h1 = h1 & "FROM   Cri "

            If bEnc Then
                h1 = h1 & "WHERE (Cri.Code >= '" & sCri(0) & "' AND Cri.Code < '" & sCri(1) & "') AND "
                h1 = h1 & "      (LEN(Cri.Code)<14) AND (Cri.Code>='0003') AND "
                h1 = h1 & "      (Cri.ChangeCode IS NULL OR LEN(Cri.ChangeCode)=0 OR Cri.ChangeCode='" & GetHarborLevel() & "') AND "
                h1 = h1 & "      (ISNULL(Cri.cStand) OR NOT(LEN(Cri.Code)=11 AND INSTR(Cri.cStand,'⇒')>0)) " ' 2021/05/19 Add
            Else
                h1 = h1 & "WHERE [Code]='" & sCri(0) & "' AND LEN(Cri.Code)<14 "
            End If


            '①＋②(県データ）
            If (nKenId > -1) Then
                ' 14-character codes for the prefecture are joined on Cri_Base.県ID, and UNION
                ' drops duplicate rows.
                h1 = h1 & "UNION "
                h1 = h1 & "SELECT Cri.Index, Cri.Code, Cri.cName, Cri.cStand, Cri.cUnit,"
                h1 = h1 & "       0 AS Used, " & sFind2 & ", 種別ID "
                h1 = h1 & "FROM  (Cri INNER JOIN Cri_Base ON Cri.Code = Cri_Base.Code) "
                h1 = h1 & "WHERE "
                If bEnc Then
                    h1 = h1 & "(Cri.Code >= '" & sCri(0) & "' AND Cri.Code < '" & sCri(1) & "') AND "
                ElseIf bAutoKen Then
                    h1 = h1 & "((Cri.Code='" & sCri(0) & "') OR (Cri.Code >= '" & sCri(1) & "' AND Cri.Code <= '" & sCri(2) & "')) AND "
                Else
                    h1 = h1 & "(Cri.Code='" & sCri(0) & "') AND "
                End If
                h1 = h1 & "(LEN(Cri.Code) >= 14) AND (Cri.Code>='0003') AND "
                h1 = h1 & "(Cri_Base.県ID = " & nKenId & ") AND "
                h1 = h1 & "(Cri.ChangeCode IS NULL OR LEN(Cri.ChangeCode)=0 OR Cri.ChangeCode='" & GetHarborLevel() & "') "
            End If

            i = 0
            Using dtKenBase As DataTable = gclsDbCri.DataTable(h1)
                If Not dtKenBase Is Nothing AndAlso dtKenBase.Rows.Count > 0 Then
                    For j = 0 To dtKenBase.Rows.Count - 1
                        r = dtKenBase.Rows(j)
                        ' Each formatted row is followed by the tbl rows whose MotoCode equals its
                        ' code. Every record is added with a leading gsSep.
                        strCode = GerCriDetail2(r, dtBaseInd, nKenId)
                        If strCode.Length > 0 Then GetCriDetail = GetCriDetail & gsSep & strCode

                        Dim moto As DataRow() = tbl.Select("MotoCode='" & dtKenBase.Rows(j)("Code") & "'")
                        Dim m As Integer
                        For m = 0 To moto.Length - 1
                            r = moto(m)
                            strCode = GerCriDetail2(r, dtBaseInd, nKenId)
                            If strCode.Length > 0 Then GetCriDetail = GetCriDetail & gsSep & strCode
                        Next

                        i = i + 1
                        ' The loop stops after 3000 rows of dtKenBase, not counting the MotoCode
                        ' rows added after them.
                        If i >= 3000 Then Exit For    '2017/01/25
                    Next j
                End If
            End Using

        End Using

        tbl.Dispose()
        ' The first character of the joined text is dropped, which is where the first gsSep
        ' begins.
        If Len(GetCriDetail) Then GetCriDetail = Mid(GetCriDetail, 2)

        ' When nothing matched, the lookup falls back to gdtUsedCri. It returns one record: "0",
        ' the code, name, standard, unit, and UsedPrice1 converted by ThatsNullNum.
        If Len(GetCriDetail) = 0 Then
            Dim r2() As DataRow = gdtUsedCri.Select("[Code]='" & sCri(0) & "'")
            If Not r2 Is Nothing AndAlso r2.Length > 0 Then
                If Not IsDBNull(r2(0)("Code")) Then
                    With r2(0)
                        GetCriDetail = "0" & gsSep & .Item("Code") & gsSep & ThatsNull(.Item("cName")) & gsSep & ThatsNull(.Item("cStand")) & gsSep & ThatsNull(.Item("cUnit")) & gsSep & CStr(ThatsNullNum(.Item("UsedPrice1")))
                    End With
                End If
            End If
        End If

    End Function


End Class
