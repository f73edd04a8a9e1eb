' Reshapes the gdtHead rows of one report: headings that start with ・ become Level0–Level3
' columns, and each quantity block, together with the rows nested under it, is copied into new
' gdtHead rows as its own sub-report under EnumReport.erepDaika1, or under erepDaika2 for rows
' whose names start with "SP". The entry method first finds the deepest ・ level and the highest
' PageNo. It then walks the rows and hands each row whose Outline1 starts with "算出数量" to the
' recursive builder, which consumes the rows that follow by advancing a shared ByRef index. The
' Musi column flags rows that are already consumed or cannot be placed, and UserCode with
' UserCodeType ties a detail row to the sub-report it opens. After building, erepDaika2
' sub-reports with identical headers and detail cells are merged, and the remaining codes are
' renumbered without gaps.
Partial Friend Class ClassPdfDef

    '*******************************************************************************
    '機能　：ﾍｯﾀﾞ情報作成 (「べた打ち」の特殊処理)
    '引数　：[I]eTargetReport=作成する帳票ID
    '戻り値：無し
    '備考　：
    '*******************************************************************************
    Private Sub SetMdbStreamHeadSpecialYamanasiNoumu(ByVal eTargetReport As EnumReport)

        ' Any failing statement is skipped and the next one runs. This also covers errors raised
        ' inside SetMdbStreamHeadSpecialYamanasiNoumuCheckSameVal, which has no handler of its
        ' own.
        On Error Resume Next

        Dim lHeadLevel As Integer
        Dim lLevelDef As Integer
        Dim lLevelVal As Integer
        Dim lRow As Integer
        Dim lPageNo As Integer
        Dim targetRow() As DataRow
        Dim maxRow As Integer
        Dim lPackageNo As Integer
        '帳票番号なし(見出し行)
        targetRow = gdtHead.Select("ReportId=" & CInt(eTargetReport) & " AND ReportNo>-1", "ReportNo,LineNo")
        ' Sorting by ReportNo, then LineNo, keeps each source block in reading order. The builder
        ' relies on this because it decides nesting by looking at the rows that follow.
        If targetRow IsNot Nothing AndAlso targetRow.Length > 0 Then
            '見出しレベル出力
            lLevelDef = 0
            ' In this first pass, lLevelDef becomes the deepest ・ run among non-quantity rows and
            ' maxRow the highest PageNo. Both values are needed before any row is rewritten.
            For lRow = 0 To targetRow.Length - 1
                '詳細
                If Left(ThatsNull(targetRow(lRow).Item("Outline1")), 4) <> "算出数量" Then
                    '見出しレベル取得
                    lHeadLevel = SetMdbStreamHeadSpecialYamanasiNoumuCheckHeadLevel(ThatsNull(targetRow(lRow).Item("hName")))
                    If lLevelDef < lHeadLevel Then lLevelDef = lHeadLevel
                End If
                'ﾍｯﾀﾞ最大行
                If maxRow < ThatsNullNum(targetRow(lRow).Item("PageNo")) Then
                    maxRow = ThatsNullNum(targetRow(lRow).Item("PageNo"))
                End If
            Next
            '単価数量なし値出力
            lPageNo = 0
            ' Sub-report numbers for erepDaika1 start one past the highest PageNo seen; for
            ' example, a highest PageNo of 4 gives a first number of 5.
            maxRow = maxRow + 1
            '帳票データ作成
            lRow = 0
            ' lRow is advanced either here or by the builder through ByRef, so this loop never
            ' revisits rows that a block has consumed.
            Do While lRow <= targetRow.Length - 1
                '詳細
                If Left(ThatsNull(targetRow(lRow).Item("Outline1")), 4) <> "算出数量" Then

                    '見出しレベル取得
                    lHeadLevel = SetMdbStreamHeadSpecialYamanasiNoumuCheckHeadLevel(ThatsNull(targetRow(lRow).Item("hName")))
                    If lHeadLevel > 0 Then
                        ' Maps the deepest heading to Level3 and shallower ones downward: with
                        ' lLevelDef 5, a ・・・・・ row goes to Level3, a ・・ row to Level0, and a
                        ' single ・ gives -1.
                        lLevelVal = 3 - (lLevelDef - lHeadLevel)
                        ' A placed heading moves its text, with the mark removed and hStand
                        ' appended, into its Level column, and hName is emptied. Headings more
                        ' than three levels above the deepest cannot be placed and are flagged in
                        ' Musi instead, and the builder stops at them.
                        If lLevelVal >= 0 And lLevelVal <= 3 Then
                            targetRow(lRow).Item("Level" & lLevelVal) = Trim(SetMdbStreamHeadSpecialYamanasiNoumuDeleteLevelWord(ThatsNull(targetRow(lRow).Item("hName"))) & " " & ThatsNull(targetRow(lRow).Item("hStand")))
                            targetRow(lRow).Item("hName") = ""
                        Else
                            targetRow(lRow).Item("Musi") = 1
                        End If
                    End If
                    lRow = lRow + 1
                Else
                    ' Each top-level quantity block gets the next page number counted from 1, and
                    ' the nested sub-reports it creates reuse that same page.
                    lPageNo = lPageNo + 1
                    ' maxRow is passed as the builder's ByRef report counter, so it comes back
                    ' raised by the number of nested erepDaika1 sub-reports created. lRow comes
                    ' back pointing at the first row the block did not consume.
                    SetMdbStreamHeadSpecialYamanasiNoumuMakeVal(targetRow, lRow, maxRow, lPageNo, lPackageNo, EnumReport.erepDaika1)
                    ' Reserves a fresh number for the next top-level block. For example, a block
                    ' numbered 5 with two nested reports (6 and 7) leaves maxRow at 7, so the next
                    ' block gets 8.
                    maxRow = maxRow + 1
                End If
            Loop
        End If
        '同じ内容の帳票を「まとめる」(べた打ち専用)
        SetMdbStreamHeadSpecialYamanasiNoumuCheckSameVal(EnumReport.erepDaika2)

        ' The duplicate merge above always targets erepDaika2, whatever report was passed in. Any
        ' error left by it or by earlier steps is cleared here so Err does not reach the caller.
        If Err.Number <> 0 Then Err.Clear()

    End Sub

    '*******************************************************************************
    '機能　：ﾍｯﾀﾞ情報作成 (「べた打ち」の特殊処理)
    '引数　：[I/O]targetRow()=単価数量なし行
    '　　　：[I/O]lDbRow=単価数量なし行インデックス
    '　　　：[I/O]lReportNo=帳票№(代価)
    '　　　：[I]lPageNo=頁№(代価)
    '　　　：[I/O]lPackageNo=パッケージ№
    '　　　：[I]eReport=登録帳票ID
    '戻り値：無し
    '備考　：
    '*******************************************************************************
    Private Sub SetMdbStreamHeadSpecialYamanasiNoumuMakeVal(ByRef targetRow() As DataRow, ByRef lDbRow As Integer, ByRef lReportNo As Integer, ByRef lPageNo As Integer, ByRef lPackageNo As Integer, ByVal eReport As EnumReport)

        ' Builds one sub-report from targetRow(lDbRow): a header row (LineNo 0), plus one detail
        ' row for each following source row whose level is strictly deeper than the start row's.
        ' It recurses when a detail row itself opens a sub-report. lDbRow is left at the first row
        ' not consumed, and lReportNo and lPackageNo hold the last numbers handed out, so callers
        ' continue numbering from them.
        On Error Resume Next

        Dim lLevelVal As Integer
        Dim lLineNo As Integer
        Dim lExcelFileNo As Integer
        Dim newRow As DataRow

        '見出しレベル取得
        lLevelVal = SetMdbStreamHeadSpecialYamanasiNoumuCheckValLevel(ThatsNull(targetRow(lDbRow).Item("hName")), ThatsNull(targetRow(lDbRow).Item("hUnit")))
        '帳票№番号決定
        If eReport = EnumReport.erepDaika1 Then
            ' erepDaika1 sub-reports are numbered by the report counter and erepDaika2 ones by the
            ' package counter, so the two number series are independent.
            lExcelFileNo = lReportNo
        Else
            lExcelFileNo = lPackageNo
        End If

        'ヘッダー情報作成
        newRow = gdtHead.NewRow '新しい行を取得する
        newRow.Item("ReportId") = eReport
        newRow.Item("ReportNo") = lExcelFileNo
        newRow.Item("LineNo") = 0
        newRow.Item("PageNo") = lPageNo
        newRow.Item("Musi") = 0

        newRow.Item("hName") = SetMdbStreamHeadSpecialYamanasiNoumuDeleteLevelWord(ThatsNull(targetRow(lDbRow).Item("hName")))
        newRow.Item("hStand") = ThatsNull(targetRow(lDbRow).Item("hStand"))
        newRow.Item("hUnit") = ThatsNull(targetRow(lDbRow).Item("hUnit"))
        If eReport = EnumReport.erepDaika1 Then
            If ThatsNull(targetRow(lDbRow).Item("Outline1")) <> "" Then
                ' The quantity is the number found in the Outline1 text of the quantity row; an
                ' empty Outline1 counts as a quantity of 1.
                newRow.Item("Quantity1") = ModulePdfProc.GetNumInText(ThatsNull(targetRow(lDbRow).Item("Outline1")))
            Else
                newRow.Item("Quantity1") = 1
            End If
        Else
            newRow.Item("Quantity1") = 1
            'パッケージ
            newRow.Item("IsPackage") = 1
            ' Turns the package specification into lines: line breaks are removed, ",0" collapses
            ' to "0", and the remaining commas become line breaks. For example, "10,000,5" becomes
            ' "10000" and "5" on two lines.
            newRow.Item("Temp2") = ThatsNull(targetRow(lDbRow).Item("hStand")).Replace(vbNewLine, "").Replace(",0", "0").Replace(",", vbNewLine)
        End If
        newRow.Item("Quantity2") = 0
        newRow.Item("Price1") = 0
        newRow.Item("Price2") = 0
        newRow.Item("Total1") = 0
        newRow.Item("Total2") = 0
        ' The header's UserCode equals its own ReportNo, and this is the value the duplicate merge
        ' later renumbers.
        newRow.Item("UserCode") = lExcelFileNo
        newRow.Item("UserCodeType") = eReport
        gdtHead.Rows.Add(newRow)
        '処理ﾚﾍﾞﾙアップ
        targetRow(lDbRow).Item("hName") = SetMdbStreamHeadSpecialYamanasiNoumuDeleteLevelWord(ThatsNull(targetRow(lDbRow).Item("hName")))
        ' The source row keeps the sub-report's code so it points at the report built from it.
        ' Clearing Outline1 next stops the row from being treated as an unhandled quantity row.
        targetRow(lDbRow).Item("UserCode") = lExcelFileNo
        targetRow(lDbRow).Item("UserCodeType") = eReport
        '数量出力行未処理のフラグを解除
        targetRow(lDbRow).Item("Outline1") = ""
        'データ行処理
        lDbRow = lDbRow + 1
        ' Detail rows are numbered from 1 because LineNo 0 is the header.
        lLineNo = 1

        '数量計算があればその行までだしだす
        Do While lDbRow <= targetRow.Length - 1
            ' The block ends at a row already consumed or flagged as unplaceable, at a placed
            ' heading, or at a row whose level is not above lLevelVal. Because an empty hUnit is
            ' first replaced with "？", an unmarked row rates 10 rather than -1. Starting from a
            ' unit row (10), ＊ rows (21) are kept and the next unit row ends the block.
            If targetRow(lDbRow).Item("Musi") > 0 Then Exit Do
            '見出し？
            If ThatsNull(targetRow(lDbRow).Item("Level0")) = "" AndAlso ThatsNull(targetRow(lDbRow).Item("Level1")) = "" AndAlso ThatsNull(targetRow(lDbRow).Item("Level2")) = "" AndAlso ThatsNull(targetRow(lDbRow).Item("Level3")) = "" Then
            Else
                ' Rows carrying any Level0–Level3 value are headings placed by the entry method,
                ' and they end the block.
                Exit Do
            End If
            'データ有効行？
            If ThatsNull(targetRow(lDbRow).Item("hUnit")) = "" Then targetRow(lDbRow).Item("hUnit") = "？"

            'データレベル取得
            If lLevelVal >= SetMdbStreamHeadSpecialYamanasiNoumuCheckValLevel(ThatsNull(targetRow(lDbRow).Item("hName")), ThatsNull(targetRow(lDbRow).Item("hUnit"))) Then Exit Do
            ' reportType stays erepEnd for a plain detail row; any other value means this row
            ' opens a nested sub-report of that type.
            Dim reportType As EnumReport = EnumReport.erepEnd
            '詳細行作成
            newRow = gdtHead.NewRow    '新しい行を取得する
            newRow.Item("ReportId") = eReport
            newRow.Item("ReportNo") = lExcelFileNo
            newRow.Item("LineNo") = lLineNo
            newRow.Item("PageNo") = lPageNo
            newRow.Item("Musi") = 0

            newRow.Item("hName") = SetMdbStreamHeadSpecialYamanasiNoumuDeleteLevelWord(ThatsNull(targetRow(lDbRow).Item("hName")))
            newRow.Item("hStand") = ThatsNull(targetRow(lDbRow).Item("hStand"))
            newRow.Item("hUnit") = ThatsNull(targetRow(lDbRow).Item("hUnit"))
            newRow.Item("Quantity1") = ThatsNullNum(targetRow(lDbRow).Item("Quantity1"))
            newRow.Item("Quantity2") = 0
            newRow.Item("Price1") = 0
            newRow.Item("Price2") = 0
            newRow.Item("Total1") = 0
            newRow.Item("Total2") = 0
            newRow.Item("UserCode") = 0
            newRow.Item("UserCodeType") = 0
            '帳票タイプの設定
            If ThatsNull(targetRow(lDbRow).Item("Outline1")).StartsWith("算出数量") Then
                'それぞれの処理終了
                lReportNo = lReportNo + 1
                ' A quantity row opens a new erepDaika1 sub-report. The counter is raised first so
                ' that the detail row and the recursive header share the new number.
                newRow.Item("UserCode") = lReportNo
                newRow.Item("UserCodeType") = EnumReport.erepDaika1
                reportType = EnumReport.erepDaika1
            ElseIf ThatsNull(targetRow(lDbRow).Item("hName")).StartsWith("SP") Then
                'それぞれの処理終了
                lPackageNo = lPackageNo + 1
                ' An "SP" row opens a package sub-report under erepDaika2, numbered by lPackageNo;
                ' the quantity test above takes priority over this one.
                newRow.Item("UserCode") = lPackageNo
                newRow.Item("UserCodeType") = EnumReport.erepDaika2
                reportType = EnumReport.erepDaika2
            Else
                ' A row without ＊ that is directly followed by a ＊ row also opens an erepDaika1
                ' sub-report, so the ＊ rows become its contents. The bound check avoids reading
                ' past the last row.
                If lDbRow + 1 <= targetRow.Length - 1 AndAlso Not ThatsNull(targetRow(lDbRow).Item("hName")).StartsWith("＊") AndAlso
                    ThatsNull(targetRow(lDbRow + 1).Item("hName")).StartsWith("＊") Then
                    'それぞれの処理終了
                    lReportNo = lReportNo + 1
                    newRow.Item("UserCode") = lReportNo
                    newRow.Item("UserCodeType") = EnumReport.erepDaika1
                    reportType = EnumReport.erepDaika1
                End If
            End If
            gdtHead.Rows.Add(newRow)
            ' Marks the source row as consumed, including when it starts a nested report, so no
            ' later block repeats it.
            targetRow(lDbRow).Item("Musi") = 1
            If reportType = EnumReport.erepEnd Then
                lDbRow = lDbRow + 1
            Else
                ' The nested call starts on this same row and uses it for its header. It returns
                ' lDbRow at the first row it did not take, which this loop then tests against its
                ' own level.
                Call SetMdbStreamHeadSpecialYamanasiNoumuMakeVal(targetRow, lDbRow, lReportNo, lPageNo, lPackageNo, reportType)
            End If
            lLineNo = lLineNo + 1
        Loop

        If Err.Number <> 0 Then Err.Clear()

    End Sub

    '*******************************************************************************
    '機能　：ﾍｯﾀﾞ情報作成 (「べた打ち」の特殊処理)
    '引数　：[I]sName=費目名
    '戻り値：見出しレベル文字を除いた費目名
    '備考　：「べた打ち」の見出しを整理するための文字読み込み処理
    '*******************************************************************************
    Private Function SetMdbStreamHeadSpecialYamanasiNoumuDeleteLevelWord(ByVal sName As String) As String

        ' Strips the leading level marks: the longest run of up to nine ・ or ＊, or the "SP "
        ' prefix. For example, "＊＊材料" gives "材料", and a run of ten ・ leaves one behind; other
        ' names come back unchanged.
        On Error Resume Next

        Dim lLen As Integer

        '見出しレベル文字取得
        If sName.StartsWith("・") Then
            For lLen = 9 To 1 Step -1
                If Left(sName, lLen) = New String("・"c, lLen) Then
                    sName = Mid(sName, lLen + 1)
                    Exit For
                End If
            Next
        ElseIf sName.StartsWith("＊") Then
            For lLen = 9 To 1 Step -1
                If Left(sName, lLen) = New String("＊"c, lLen) Then
                    sName = Mid(sName, lLen + 1)
                    Exit For
                End If
            Next
        ElseIf sName.StartsWith("SP ") Then
            sName = sName.Substring(3)
        End If
        '戻り値編集
        SetMdbStreamHeadSpecialYamanasiNoumuDeleteLevelWord = sName

        If Err.Number <> 0 Then Err.Clear()

    End Function

    '*******************************************************************************
    '機能　：ﾍｯﾀﾞ情報作成 (「べた打ち」の特殊処理)
    '引数　：[I]sName=費目名
    '戻り値：見出しレベル(1～9)／見出し以外は0
    '備考　：「べた打ち」の見出し毎の中見出ししか見ない
    '*******************************************************************************
    Private Function SetMdbStreamHeadSpecialYamanasiNoumuCheckHeadLevel(ByVal sName As String) As Integer

        On Error Resume Next

        Dim lLevelVal As Integer
        Dim lLen As Integer

        '見出しレベル取得
        If Left(sName, 1) = "・" Then
            ' Counts the leading ・, capped at nine. Names that do not start with ・ give 0, so ＊
            ' rows never count as headings here.
            For lLen = 9 To 1 Step -1
                If Left(sName, lLen) = New String("・"c, lLen) Then
                    lLevelVal = lLen
                    Exit For
                End If
            Next
        End If
        '戻り値編集
        SetMdbStreamHeadSpecialYamanasiNoumuCheckHeadLevel = lLevelVal

        If Err.Number <> 0 Then Err.Clear()

    End Function

    '*******************************************************************************
    '機能　：ﾍｯﾀﾞ情報作成 (「べた打ち」の特殊処理)
    '引数　：[I]sName=費目名
    '　　　：[I]sUnit=単位
    '戻り値：見出しレベル(・は1～9、＊は21～29、単位ありは10、それ以外は-1)
    '備考　：
    '*******************************************************************************
    Private Function SetMdbStreamHeadSpecialYamanasiNoumuCheckValLevel(ByVal sName As String, ByVal sUnit As String) As Integer

        On Error Resume Next

        Dim lLevelVal As Integer
        Dim lLen As Integer

        '見出しレベル取得
        If Left(sName, 1) = "・" Then
            For lLen = 9 To 1 Step -1
                If Left(sName, lLen) = New String("・"c, lLen) Then
                    lLevelVal = lLen
                    Exit For
                End If
            Next
        ElseIf Left(sName, 1) = "＊" Then
            For lLen = 9 To 1 Step -1
                If Left(sName, lLen) = New String("＊"c, lLen) Then
                    ' ＊ levels are offset by 20 so that any ＊ row ranks deeper than ・ headings
                    ' (1–9) and unit rows (10); for example, "＊＊" gives 22.
                    lLevelVal = lLen + 20
                    Exit For
                End If
            Next
        ElseIf Len(sUnit) > 0 Then
            '単位がある場合
            lLevelVal = 10
        Else
            ' Only a name with no mark and no unit gets -1, which is lower than every other level.
            lLevelVal = -1
        End If
        '戻り値編集
        SetMdbStreamHeadSpecialYamanasiNoumuCheckValLevel = lLevelVal

        If Err.Number <> 0 Then Err.Clear()

    End Function

    '*******************************************************************************
    '機能　：ﾍｯﾀﾞ情報作成 (「べた打ち」の特殊処理)
    '引数　：[I]eTargetReport=設定帳票ID
    '戻り値：無し
    '備考　：同じ内容の帳票があれば一つにまとめる
    '*******************************************************************************
    Private Sub SetMdbStreamHeadSpecialYamanasiNoumuCheckSameVal(ByVal eTargetReport As EnumReport)

        ' Merges later sub-reports that repeat an earlier one. A repeat has the same hName, hStand
        ' and hUnit on its header, the same number of detail rows, and equal text in every column
        ' after the first two of each detail row.
        Dim targetRow() As DataRow
        Dim compareRow() As DataRow
        Dim compareName As String, comparestandard As String, compareUnit As String
        Dim targetCode As Integer, targetCodeType As Integer
        Dim sameFlag As Boolean

        '帳票大見出し
        targetRow = gdtHead.Select("ReportId=" & CInt(eTargetReport) & " AND LineNo=0", "ReportNo")
        ' Headers are visited in ReportNo order, so each duplicate is folded into the earliest
        ' matching report.
        For i As Integer = 0 To targetRow.Length - 1
            ' Headers already merged into an earlier one are skipped.
            If targetRow(i).Item("Musi") <> 1 Then
                '視察行の項目を決める
                compareName = ThatsNull(targetRow(i).Item("hName"))
                comparestandard = ThatsNull(targetRow(i).Item("hStand"))
                compareUnit = ThatsNull(targetRow(i).Item("hUnit"))
                'コード
                targetCode = ThatsNullInt(targetRow(i).Item("UserCode"), 0)
                targetCodeType = ThatsNullInt(targetRow(i).Item("UserCodeType"), 0)
                '帳票行の頭取得
                compareRow = gdtHead.Select("ReportId=" & CInt(eTargetReport) & " AND ReportNo=" & ThatsNull(targetRow(i).Item("ReportNo")) & " AND LineNo>0", "LineNo")
                '--------------------------------------------------------------------------
                '同じ内容の帳票が後にあればまとめる
                '--------------------------------------------------------------------------
                For ii As Integer = i + 1 To targetRow.Length - 1
                    If compareName = ThatsNull(targetRow(ii).Item("hName")) Then
                        If comparestandard = ThatsNull(targetRow(ii).Item("hStand")) Then
                            If compareUnit = ThatsNull(targetRow(ii).Item("hUnit")) Then
                                '参照帳票の行数をまず比較
                                Dim endRow() As DataRow
                                sameFlag = True
                                Dim text1 As String
                                endRow = gdtHead.Select("ReportId=" & CInt(eTargetReport) & " AND ReportNo=" & ThatsNull(targetRow(ii).Item("ReportNo")) & " AND LineNo>0", "LineNo")
                                ' Equal counts are required first. When both sides have zero
                                ' detail rows, the cell comparison is skipped and they count as
                                ' equal.
                                If compareRow.Length - 1 = endRow.Length - 1 Then
                                    '各セル内容を比較し、同じかどうか見る
                                    For iii As Integer = 0 To compareRow.Length - 1
                                        ' Cells are compared as text after null conversion,
                                        ' starting from index 2.
                                        For iv As Integer = 2 To compareRow(0).ItemArray.Length - 1
                                            'しよう列追加に伴い文字コンバート
                                            text1 = ThatsNull(compareRow(iii).Item(iv))
                                            Dim text2 As String = ThatsNull(endRow(iii).Item(iv))
                                            If text1 <> text2 Then
                                                '同じでない
                                                sameFlag = False
                                                Exit For
                                            End If
                                        Next
                                        If Not sameFlag Then Exit For
                                    Next
                                Else
                                    '参照帳票と内容が同じでない
                                    sameFlag = False
                                End If
                                'まとまるなら全てまとめる
                                If sameFlag Then
                                    'ｺｰﾄﾞ、ｺｰﾄﾞ区分取得
                                    Dim endCode As Integer = ThatsNullInt(targetRow(ii).Item("UserCode"), 0)
                                    'ヘッダー上もまとめられるので
                                    For iv As Integer = 0 To gdtHead.Rows.Count - 1
                                        ' Every gdtHead row with the same code type is renumbered,
                                        ' both headers and the detail rows pointing at
                                        ' sub-reports: the duplicate's code becomes the kept code,
                                        ' and higher codes drop by one. For example, with codes 1,
                                        ' 2 and 3 where 2 copies 1, rows coded 2 become 1 and rows
                                        ' coded 3 become 2. ReportNo is left as it is.
                                        If ThatsNullInt(gdtHead.Rows(iv).Item("UserCodeType"), 0) = targetCodeType Then
                                            If ThatsNullInt(gdtHead.Rows(iv).Item("UserCode"), 0) = endCode Then
                                                gdtHead.Rows(iv).Item("UserCode") = targetCode
                                                '値は下に詰めるので
                                            ElseIf ThatsNullInt(gdtHead.Rows(iv).Item("UserCode"), 0) > endCode Then
                                                gdtHead.Rows(iv).Item("UserCode") = ThatsNullInt(gdtHead.Rows(iv).Item("UserCode"), 0) - 1
                                            End If
                                        End If
                                    Next
                                    ' The duplicate header is flagged so the outer loop skips it,
                                    ' and its detail rows are flagged as well.
                                    targetRow(ii).Item("Musi") = 1
                                    For iv As Integer = 0 To endRow.Length - 1
                                        endRow(iv).Item("Musi") = 1

                                    Next
                                End If
                            End If
                        End If
                    End If
                Next
            End If
        Next

    End Sub


End Class
