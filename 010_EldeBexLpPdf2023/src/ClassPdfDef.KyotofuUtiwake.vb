' Prepares the header table gdtHead before a report is written. Each method works on the rows
' whose ReportId matches the requested report and whose ReportNo is above -1, taken in ReportNo
' then LineNo order. One method shows a form to gather header information and then blanks the
' Temp1 column. Two methods delete header rows that have no text and no Musi or BodyDelimiter
' flag, and differ only in whether whitespace counts as text. Two methods rewrite label columns:
' one carries a label down to later rows, the other folds the trailing label columns into the
' first filled one. All edits go straight into the shared gdtHead rows, so later steps see the
' changed values.
Option Explicit On

Imports System.Math
Imports EldeBex.LpPdfComon2023
Imports <xmlns:ns="urn:schemas-microsoft-com:office:spreadsheet">

Partial Friend Class ClassPdfDef

    ''' <summary>
    ''' gdtHeadの取得
    ''' </summary>
    ''' <param name="eTargetReport">出力レポート</param>
    ''' <remarks>報告書のヘッダー情報を編集する</remarks>
    Private Sub SetMdbStreamHeadSpecialKokudokoutuusyouT(ByVal eTargetReport As EnumReport)
        'エラートラップ設定
        On Error Resume Next

        'フォーム表示
        Using frmSpecial As New FormSpecial

            'ヘッダー情報取得
            frmSpecial.ShowMethod0(eTargetReport)
        End Using

        'ヘッダー列を初期化
        For introw As Integer = 0 To gdtHead.Rows.Count - 1
            ' Runs over every row of gdtHead, not only the rows of eTargetReport, and runs after
            ' the form has been closed and disposed, so Temp1 is empty on every row whatever the
            ' form did.
            gdtHead.Rows(introw).Item("Temp1") = ""
        Next

        ' Under Resume Next, a failure in the form or in the loop skips only the failing
        ' statement, and clearing Err here keeps that failure from reaching the caller.
        If Err.Number <> 0 Then Err.Clear()
    End Sub
    ''' <summary>
    ''' gdtHeadのレベルNULL行を削除
    ''' </summary>
    ''' <param name="eTargetReport">出力レポート</param>
    ''' <remarks>報告書のヘッダー情報を編集する</remarks>
    Private Sub SetMdbStreamHeadSpecialDeleteNullLine(ByVal eTargetReport As EnumReport)
        Dim adrHead() As DataRow
        Dim strHStand As String
        Dim strTmp As String
        Dim intWidth As Integer

        'エラートラップ設定
        On Error GoTo 0

        'ヘッダー情報取得
        adrHead = gdtHead.Select("ReportId=" & eTargetReport & " AND ReportNo>-1", "ReportNo,LineNo")
        ' Rows with ReportNo 0 are returned by the Select but skipped by the ReportNo > 0 test
        ' below, so only numbered header lines can be deleted.
        If Not adrHead Is Nothing AndAlso adrHead.Length > 0 Then
            ' Select returns an array, so deleting a row inside the loop does not shift the
            ' indexes of the rows still to be visited.
            For introw = 0 To adrHead.Length - 1
                If adrHead(introw).Item("ReportNo") > 0 Then
                    'ヘッダー項目
                    strTmp = ThatsNull(adrHead(introw).Item("Level0"))
                    ' intWidth totals the text lengths of Level0 to Level3, hName and hStand. This
                    ' first assignment resets it on each row, so nothing carries over from the
                    ' previous row.
                    intWidth = strTmp.Length
                    strTmp = ThatsNull(adrHead(introw).Item("Level1"))
                    intWidth = intWidth + strTmp.Length
                    strTmp = ThatsNull(adrHead(introw).Item("Level2"))
                    intWidth = intWidth + strTmp.Length
                    strTmp = ThatsNull(adrHead(introw).Item("Level3"))
                    intWidth = intWidth + strTmp.Length
                    strTmp = ThatsNull(adrHead(introw).Item("hName"))
                    intWidth = intWidth + strTmp.Length
                    strHStand = ThatsNull(adrHead(introw).Item("hStand"))
                    intWidth = intWidth + strHStand.Length
                    ' A row is deleted only when all six columns are empty and both Musi and
                    ' BodyDelimiter read as 0. For example, a row with every label empty but Musi
                    ' 1 is kept, and a row whose hName is a single space gives a width of 1 and is
                    ' also kept.
                    If intWidth = 0 AndAlso (ThatsNullNum(adrHead(introw).Item("Musi")) = 0 AndAlso ThatsNullNum(adrHead(introw).Item("BodyDelimiter")) = 0) Then
                        '行削除
                        adrHead(introw).Delete()
                    End If
                End If
            Next
        End If

        ' A failure on any row stops the pass and is passed on to the caller.
        If Err.Number <> 0 Then Err.Clear()
    End Sub
    ''' <summary>
    ''' gdtHeadのレベルNULL行を削除
    ''' </summary>
    ''' <param name="eTargetReport">出力レポート</param>
    ''' <remarks>報告書のヘッダー情報を編集する</remarks>
    Private Sub SetMdbStreamHeadSpecialDeleteNullLineTrim(ByVal eTargetReport As EnumReport)
        Dim adrHead() As DataRow
        Dim strHStand As String
        Dim strTmp As String
        Dim intWidth As Integer

        'エラートラップ設定
        On Error Resume Next

        'ヘッダー情報取得
        adrHead = gdtHead.Select("ReportId=" & eTargetReport & " AND ReportNo>-1", "ReportNo,LineNo")
        If Not adrHead Is Nothing AndAlso adrHead.Length > 0 Then
            For introw = 0 To adrHead.Length - 1
                If adrHead(introw).Item("ReportNo") > 0 Then
                    'ヘッダー項目
                    strTmp = ThatsNull(adrHead(introw).Item("Level0"))
                    ' Unlike the method above, each length is taken after Trim, so a value made
                    ' only of spaces adds 0. A row whose hName is a single space and whose other
                    ' columns are empty totals 0 here and can be deleted.
                    intWidth = strTmp.Trim.Length
                    strTmp = ThatsNull(adrHead(introw).Item("Level1"))
                    intWidth = intWidth + strTmp.Trim.Length
                    strTmp = ThatsNull(adrHead(introw).Item("Level2"))
                    intWidth = intWidth + strTmp.Trim.Length
                    strTmp = ThatsNull(adrHead(introw).Item("Level3"))
                    intWidth = intWidth + strTmp.Trim.Length
                    strTmp = ThatsNull(adrHead(introw).Item("hName"))
                    intWidth = intWidth + strTmp.Trim.Length
                    strHStand = ThatsNull(adrHead(introw).Item("hStand"))
                    intWidth = intWidth + strHStand.Trim.Length
                    If intWidth = 0 AndAlso (adrHead(introw).Item("Musi") = 0 AndAlso adrHead(introw).Item("BodyDelimiter") = 0) Then
                        '行削除
                        adrHead(introw).Delete()
                    End If
                End If
            Next
        End If

        If Err.Number <> 0 Then Err.Clear()
    End Sub
    ''' <summary>
    ''' 京都府分離元差引簿：gdtHeadの編集
    ''' </summary>
    ''' <param name="eTargetReport">出力レポート</param>
    ''' <remarks>報告書のヘッダー情報を編集する</remarks>
    Private Sub SetMdbStreamHeadSpecialKyotofuUtiwake(ByVal eTargetReport As EnumReport)
        Dim adrHead() As DataRow
        Dim strLevel As String
        Dim strHName As String
        ' strCell holds the last label seen. It lives across the whole loop, starts empty, and
        ' carries from one row to later rows and from one ReportNo to the next.
        Dim strCell As String = ""

        'エラートラップ設定
        On Error Resume Next

        'ヘッダー情報取得
        adrHead = gdtHead.Select("ReportId=" & eTargetReport & " AND ReportNo>-1", "ReportNo,LineNo")
        If Not adrHead Is Nothing AndAlso adrHead.Length > 0 Then
            For introw = 0 To adrHead.Length - 1
                If adrHead(introw).Item("ReportNo") > 0 Then
                    strLevel = ThatsNull(adrHead(introw).Item("hUnit"))
                    ' A row with a non-blank hUnit either supplies a new label from hName or, if
                    ' hName is blank, receives the remembered label. A row without hUnit can only
                    ' supply a label, taken from Level3.
                    If strLevel.Trim.Length > 0 Then
                        strHName = ThatsNull(adrHead(introw).Item("hName"))
                        If strHName.Trim.Length > 0 Then
                            strHName = ThatsNull(adrHead(introw).Item("hName"))

                            strCell = strHName
                        Else
                            ' Example in ReportNo, LineNo order: a row with no hUnit and Level3
                            ' "X" sets strCell to "X", then a following row with a hUnit and a
                            ' blank hName gets hName "X". A blank hName met before any label has
                            ' been remembered is set to the empty string.
                            adrHead(introw).Item("hName") = strCell
                        End If
                    Else
                        ' A blank Level3 here leaves strCell unchanged, so the earlier label keeps
                        ' carrying forward.
                        strLevel = ThatsNull(adrHead(introw).Item("Level3"))
                        If strLevel.Trim.Length > 0 Then
                            strLevel = ThatsNull(adrHead(introw).Item("Level3"))

                            strCell = strLevel
                        End If
                    End If

                End If
            Next
        End If

        If Err.Number <> 0 Then Err.Clear()
    End Sub
    ''' <summary>
    ''' 京都府分離元差引簿：gdtHeadの編集
    ''' </summary>
    ''' <param name="eTargetReport">出力レポート</param>
    ''' <remarks>報告書のヘッダー情報を編集する</remarks>
    Private Sub SetMdbStreamHeadSpecialKyotofuUtiwake2(ByVal eTargetReport As EnumReport)
        Dim adrHead() As DataRow
        Dim strLevel As String
        ' strCell is rebuilt from scratch on each row that has a filled level, so unlike the
        ' method above nothing carries between rows.
        Dim strCell As String = ""

        'エラートラップ設定
        On Error Resume Next

        'ヘッダー情報取得
        adrHead = gdtHead.Select("ReportId=" & eTargetReport & " AND ReportNo>-1", "ReportNo,LineNo")
        If Not adrHead Is Nothing AndAlso adrHead.Length > 0 Then
            For introw = 0 To adrHead.Length - 1
                If adrHead(introw).Item("ReportNo") > 0 Then
                    strLevel = ThatsNull(adrHead(introw).Item("Level0"))
                    ' The first non-empty column among Level0 to Level3 receives the joined text
                    ' of itself and every later column up to hName, and those later columns are
                    ' cleared. The tests use <> "" without Trim, so a column of spaces counts as
                    ' filled.
                    If strLevel <> "" Then
                        strCell = adrHead(introw).Item("Level0")

                        'ヘッダー項目
                        strLevel = ThatsNull(adrHead(introw).Item("Level1"))
                        strCell = strCell & strLevel
                        strLevel = ThatsNull(adrHead(introw).Item("Level2"))
                        strCell = strCell & strLevel
                        strLevel = ThatsNull(adrHead(introw).Item("Level3"))
                        strCell = strCell & strLevel
                        strLevel = ThatsNull(adrHead(introw).Item("hName"))
                        strCell = strCell & strLevel

                        ' Example: Level0 "A", Level1 "", Level2 "B", Level3 "" and hName "C" give
                        ' Level0 "ABC" with the other four columns empty.
                        adrHead(introw).Item("Level0") = strCell
                        adrHead(introw).Item("Level1") = ""
                        adrHead(introw).Item("Level2") = ""
                        adrHead(introw).Item("Level3") = ""
                        adrHead(introw).Item("hName") = ""
                    Else
                        strLevel = ThatsNull(adrHead(introw).Item("Level1"))
                        If strLevel <> "" Then
                            strCell = adrHead(introw).Item("Level1")

                            'ヘッダー項目
                            strLevel = ThatsNull(adrHead(introw).Item("Level2"))
                            strCell = strCell & strLevel
                            strLevel = ThatsNull(adrHead(introw).Item("Level3"))
                            strCell = strCell & strLevel
                            strLevel = ThatsNull(adrHead(introw).Item("hName"))
                            strCell = strCell & strLevel

                            adrHead(introw).Item("Level1") = strCell
                            adrHead(introw).Item("Level2") = ""
                            adrHead(introw).Item("Level3") = ""
                            adrHead(introw).Item("hName") = ""
                        Else
                            strLevel = ThatsNull(adrHead(introw).Item("Level2"))
                            If strLevel <> "" Then
                                strCell = adrHead(introw).Item("Level2")

                                'ヘッダー項目
                                strLevel = ThatsNull(adrHead(introw).Item("Level3"))
                                strCell = strCell & strLevel
                                strLevel = ThatsNull(adrHead(introw).Item("hName"))
                                strCell = strCell & strLevel

                                adrHead(introw).Item("Level2") = strCell
                                adrHead(introw).Item("Level3") = ""
                                adrHead(introw).Item("hName") = ""
                            Else
                                ' If Level0 to Level3 are all empty, the row is not changed and
                                ' hName keeps its own value.
                                strLevel = ThatsNull(adrHead(introw).Item("Level3"))
                                If strLevel <> "" Then
                                    strCell = adrHead(introw).Item("Level3")

                                    'ヘッダー項目
                                    strLevel = ThatsNull(adrHead(introw).Item("hName"))
                                    strCell = strCell & strLevel

                                    ' Only hName comes after Level3, so this branch joins just
                                    ' those two columns.
                                    adrHead(introw).Item("Level3") = strCell
                                    adrHead(introw).Item("hName") = ""
                                End If
                            End If
                        End If
                    End If
                End If
            Next
        End If

        If Err.Number <> 0 Then Err.Clear()
    End Sub

End Class
