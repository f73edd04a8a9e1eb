' Post-processes one report's rows in gdtHead. Each Sub selects that report's rows ordered by
' ReportNo and LineNo and treats a LineNo 0 row as the cover of its group. It then folds text from
' the detail rows after the cover into the cover's Temp2 (or hStand), and deletes the folded rows
' and total rows. Rows with ReportNo 0 or less are passed over, and detail rows only write into
' the latest cover seen. Each Sub runs under On Error Resume Next and clears Err on exit.
' GetTextConLineYList supplies the Y lists that the Saitama routine matches lines by. The enums
' number report kinds, column kinds, sections and stack types.
Option Strict Off
Option Explicit On

Imports System.Data.OleDb
Imports VB = Microsoft.VisualBasic

Partial Friend Class ClassPdfDef

#Region "拡張機能"
#Region "MDB 拡張機能"
    ''' <summary>
    ''' MDB拡張 D_数量リスト 特殊条件 "数量リストタイトルを数量計算書/鑑へコピー" 処理
    ''' </summary>
    ''' <param name="eTargetReport"></param>
    ''' <remarks></remarks>
    Private Sub SetMdbStreamHeadSpecialConditionSaitama2022(ByVal eTargetReport As EnumReport)
        ' Any failing statement is skipped and the loop carries on with the next one; Err is
        ' cleared at the end so no error leaves this Sub.
        On Error Resume Next

        Dim nIndexCoverTemp4 As Integer
        Dim bIsCoverTemp4 As Boolean

        ' The enum is concatenated as its number (erepUtiwake gives "ReportId=4"). Sorting by
        ' ReportNo then LineNo puts each cover row (LineNo 0) ahead of its own detail rows.
        Dim drTarget() As DataRow = gdtHead.Select("ReportId=" & eTargetReport, "ReportNo,LineNo")
        Dim i As Integer
        If drTarget Is Nothing = False AndAlso drTarget.Length > 0 Then '条件あり
            ' Stays -1 until a cover row is met; every later write to the cover goes through this
            ' index.
            nIndexCoverTemp4 = -1 '数量リストカバーの場所

            For i = 0 To drTarget.Length - 1
                If drTarget(i)("ReportNo") > 0 Then
                    If drTarget(i)("LineNo") = 0 Then 'カバー
                        nIndexCoverTemp4 = i
                        bIsCoverTemp4 = True
                    Else
                        With drTarget(i)
                            ' The total row is removed and switches the rest of the group from
                            ' blanking to folding.
                            If ThatsNull(.Item("hName")) = "合　計" Then
                                '暫定
                                drTarget(i).Delete()
                                bIsCoverTemp4 = False
                                Continue For
                            End If
                        End With
                        If bIsCoverTemp4 Then
                            '削除
                            drTarget(i)("Level0") = ""
                            drTarget(i)("Level1") = ""
                            drTarget(i)("Level2") = ""
                            drTarget(i)("Level3") = ""
                            drTarget(i)("Temp1") = ""
                            drTarget(i)("Temp2") = ""
                            drTarget(i)("Temp3") = ""
                        Else
                            '数量リストタイトルをコピー
                            Dim s1 As String = vbCrLf & ThatsNull(drTarget(i).Item("Temp1"))
                            Dim a1() As String = s1.Replace(vbCrLf, vbLf).Split(vbLf)
                            Dim a2() As String = ThatsNull(drTarget(i).Item("Temp2")).Replace(vbCrLf, vbLf).Split(vbLf)
                            Dim a3() As String = ThatsNull(drTarget(i).Item("Temp3")).Replace(vbCrLf, vbLf).Split(vbLf)

                            Dim s4 As String = ""
                            If a1.Length > 1 Then
                                Dim l1 As List(Of Integer) = GetTextConLineYList("0,0" & vbCrLf & ThatsNull(drTarget(i).Item("Temp4")))
                                Dim l2 As List(Of Integer) = GetTextConLineYList(ThatsNull(drTarget(i).Item("Temp5")))
                                Dim l3 As List(Of Integer) = GetTextConLineYList(ThatsNull(drTarget(i).Item("Temp6")))

                                ' n2 and n3 are not reset per title line. Each title only takes
                                ' Temp2/Temp3 lines that no later title has taken, and index 0 of
                                ' those lists is never read.
                                Dim n2 As Integer = l2.Count - 1
                                Dim n3 As Integer = l3.Count - 1
                                For n0 As Integer = l1.Count - 1 To 1 Step -1
                                    Dim s1_ As String = a1(n0)
                                    Dim s2_ As String = ""
                                    Dim s3_ As String = ""
                                    'Step 1 s2_
                                    For n2 = n2 To 1 Step -1
                                        If l1(n0) <= l2(n2) Then
                                            s2_ = a2(n2) & s2_
                                        Else
                                            Exit For
                                        End If
                                    Next
                                    'Step 2
                                    For n3 = n3 To 1 Step -1
                                        If l1(n0) <= l3(n3) Then
                                            s3_ = a3(n3) & s3_
                                        Else
                                            Exit For
                                        End If
                                    Next
                                    'Step 3
                                    s4 = s1_ & ":" & s2_ & " = " & s3_ & vbCrLf & s4
                                Next
                                If s4.Length > 0 Then
                                    ' Drops the trailing vbCrLf left by the last prepend.
                                    s4 = s4.Substring(0, s4.Length - 2)
                                End If
                            End If
                            ' Each folded row overwrites the cover's Temp2, so the last such row
                            ' in the group decides its value.
                            drTarget(nIndexCoverTemp4)("Temp2") = s4

                            '行削除
                            drTarget(i).Delete()
                        End If
                    End If
                End If
            Next i
        End If

        If Err.Number Then Err.Clear()
    End Sub

    ''' <summary>
    ''' Mdb拡張 D_数量リスト 特殊条件 "数量計算書上段を条件名称上下へ結合"処理
    ''' </summary>
    ''' <param name="eTargetReport"></param>
    ''' <remarks></remarks>
    Private Sub SetMdbStreamHeadSpecialConditionTakayamasi2024(ByVal eTargetReport As EnumReport)
        ' Errors are skipped statement by statement and cleared at the end, as in the other
        ' routines.
        On Error Resume Next
        Dim nIndexCover As Integer
        Dim bDeleteRowStart As Boolean
        Dim drTarget() As DataRow = gdtHead.Select("ReportId=" & eTargetReport, "ReportNo,LineNo")
        Dim i As Integer
        If drTarget Is Nothing = False AndAlso drTarget.Length > 0 Then '条件あり
            ' Stays -1 until a cover row is met; the condition lines are appended to that cover.
            nIndexCover = -1 '数量計算書上段の場所
            For i = 0 To drTarget.Length - 1
                If drTarget(i)("ReportNo") > 0 Then
                    If drTarget(i)("LineNo") = 0 Then 'カバー
                        nIndexCover = i
                        bDeleteRowStart = False
                        ' Moves the cover's Temp2 onto hStand, separated by a space, and empties
                        ' Temp2 so it can collect condition lines.
                        If ThatsNull(drTarget(i)("Temp2")) <> "" Then
                            drTarget(i)("hStand") = (ThatsNull(drTarget(i)("hStand")) & " " & ThatsNull(drTarget(i)("Temp2"))).Trim
                            drTarget(i)("Temp2") = ""
                        End If
                    Else
                        ' Until a row whose hName starts with "条件名称" appears in this group, rows
                        ' take the _SELECT_ branch and are kept or dropped there.
                        If bDeleteRowStart = False AndAlso Not ATrim(ThatsNull(drTarget(i)("hName"))).StartsWith("条件名称") Then GoTo _SELECT_
                        ' From here on, every detail row up to the next cover is folded into the
                        ' cover and deleted.
                        bDeleteRowStart = True
                        Dim s1() As String = ThatsNull(drTarget(i)("Temp1")).Replace(vbCrLf, vbLf).Split(vbLf)
                        Dim s2() As String = ThatsNull(drTarget(i)("Temp3")).Replace(vbCrLf, vbLf).Split(vbLf)

                        Dim s3 As String = ""
                        ' Lines are paired only when Temp1 and Temp3 have the same line count;
                        ' otherwise the row is still deleted and contributes nothing.
                        If s1.Length > 0 AndAlso s1.Length = s2.Length Then
                            Dim n1 As Integer = 0
                            ' A first line starting with "条件名称" is a heading and is not paired.
                            If ATrim(s1(0)).StartsWith("条件名称") Then n1 = 1
                            For n As Integer = n1 To s1.Length - 1
                                s3 &= vbCrLf & ThatsNull(s1(n)) & "=" & ThatsNull(s2(n))
                            Next n


                            Dim s4 As String = ThatsNull(drTarget(nIndexCover)("Temp2")) & s3
                            ' Example: Temp1 "条件名称/A/B" with Temp3 "x/1/2" gives s3 = CRLF "A=1"
                            ' CRLF "B=2"; with an empty cover Temp2 the leading CRLF is cut,
                            ' leaving "A=1" CRLF "B=2".
                            If s4.StartsWith(vbCrLf) Then s4 = s4.Substring(2)
                            drTarget(nIndexCover)("Temp2") = s4
                        End If

                        drTarget(i).Delete()
                        Continue For
_SELECT_:
                        ' Before the condition block, total and per-unit rows are deleted, and
                        ' other rows keep their data with Temp1 to Temp3 cleared.
                        Select Case ThatsNull(drTarget(i)("hStand"))
                            Case "合　計", "単位当り", "合計"
                                drTarget(i).Delete()
                                Continue For
                            Case Else
                                drTarget(i)("Temp1") = ""
                                drTarget(i)("Temp2") = ""
                                drTarget(i)("Temp3") = ""
                        End Select
                    End If
                End If
            Next i
        End If

        If Err.Number Then Err.Clear()
    End Sub

    ''' <summary>
    '''　文字データのA列に終点のXが格納された文字列の位置情報をList(Of Integer)に格納して返す
    ''' </summary>
    ''' <param name="s">文字列</param>
    ''' <returns>終点のXの位置情報を格納したList(Of Integer)を返す</returns>
    ''' <remarks></remarks>
    Private Function GetTextConLineYList(ByVal s As String) As List(Of Integer)
        Dim sTemp As String
        ' Example: "3,10/5,10/2,20/4,10" yields 10,20,10. Blank lines are skipped, and only a
        ' value equal to the one just added is dropped.
        Dim a() As String = s.Replace(vbCrLf, vbLf).Split(vbLf)
        ' Starting at -1 means a first value of -1 is never added.
        Dim n As Integer = -1
        GetTextConLineYList = New List(Of Integer)
        For i As Integer = 0 To a.Length - 1
            sTemp = ThatsNull(a(i))
            If sTemp <> "" Then
                ' Takes the second comma-separated field of the line, converted by ThatsNullInt
                ' with 0 as its second argument.
                Dim nTemp1 As Integer = ThatsNullInt(a(i).Split(",")(1), 0)
                If n <> nTemp1 Then
                    GetTextConLineYList.Add(nTemp1)
                    n = nTemp1
                End If
            End If
        Next
    End Function

    ''' <summary>
    ''' MDB拡張 D_数量リスト 特殊条件 "数量内訳書上段の条件名称、規格、単位、数量１を条件へ表示 / 細目数量計算書上段の条件名称、規格、単位、数量１を条件へ表示" 処理
    ''' </summary>
    ''' <param name="eTargetReport"></param>
    ''' <remarks></remarks>
    Private Sub SetMdbStreamHeadSpecialPackageYamanashi2022(ByVal eTargetReport As EnumReport)
        ' Errors are skipped statement by statement and cleared at the end.
        On Error Resume Next

        ' True after a "積算単価" or "小計" row, while the following rows are being gathered into the
        ' cover.
        Dim bIsDeleteRow As Boolean
        Dim drTarget() As DataRow = gdtHead.Select("ReportId=" & eTargetReport, "ReportNo,LineNo")
        If drTarget Is Nothing = False AndAlso drTarget.Length > 0 Then '条件あり
            Dim nIndexCover As Integer = -1 '数量内訳書上段の場所
            ' Not cleared at a new cover; gathering only starts after a marker row, and every
            ' marker row clears it first.
            Dim sTEMP2 As String = ""
            For i As Integer = 0 To drTarget.Length - 1
                If drTarget(i)("ReportNo") > 0 Then
                    If drTarget(i)("LineNo") = 0 Then 'カバー
                        ' Before moving to the next cover, the previous one is given "条件なし" if
                        ' nothing was gathered into it.
                        If nIndexCover > -1 Then
                            If ThatsNull(drTarget(nIndexCover)("TEMP2")) = "" Then drTarget(nIndexCover)("TEMP2") = "条件なし"
                        End If
                        nIndexCover = i
                        bIsDeleteRow = False
                    Else
                        ' Detail rows before the first cover are left untouched.
                        If nIndexCover < 0 Then Continue For
                        Dim sTemp As String = ThatsNull(drTarget(i)("TEMP2")).Trim
                        Select Case sTemp
                            Case "積算単価"
                                ' A marker row is deleted and starts a fresh gather. A second
                                ' marker in the same group replaces the text gathered before it.
                                drTarget(i).Delete() : sTEMP2 = "" : bIsDeleteRow = True : Continue For
                            Case "小計"
                                drTarget(i).Delete() : bIsDeleteRow = True : sTEMP2 = "" : Continue For
                            Case Else
                                If bIsDeleteRow Then
                                    ' A row starting with "＊＊＊＊＊" ends the gather and is deleted;
                                    ' the rows after it are kept with TEMP2 cleared.
                                    If sTemp.StartsWith("＊＊＊＊＊") Then drTarget(i).Delete() : bIsDeleteRow = False : Continue For
                                    '複数行連結
                                    If sTEMP2 <> "" Then sTEMP2 &= vbCrLf
                                    sTEMP2 &= DeleteDoubleSpace(sTemp)
                                    ' The whole buffer is written back on each row, so the cover
                                    ' always holds every line gathered so far.
                                    drTarget(nIndexCover)("TEMP2") = sTEMP2
                                    drTarget(i).Delete()
                                Else
                                    ' Rows outside a gather keep their data but lose TEMP2.
                                    drTarget(i)("TEMP2") = ""
                                End If
                        End Select
                    End If
                End If
            Next i
            ' The last cover seen is handled here, since no later cover triggers the check above.
            If nIndexCover > -1 Then
                If ThatsNull(drTarget(nIndexCover)("TEMP2")) = "" Then drTarget(nIndexCover)("TEMP2") = "条件なし"
            End If
        End If
        If Err.Number Then Err.Clear()
    End Sub

    ''' <summary>
    ''' MDB拡張 D_数量リスト 特殊条件 "数量内訳書上段の条件名称、規格、単位、数量１を条件へ表示"
    ''' </summary>
    ''' <param name="eTargetReport"></param>
    ''' <remarks></remarks>
    Private Sub SetMdbStreamHeadSpecialConditionYamanashi2022(ByVal eTargetReport As EnumReport)
        ' Errors are skipped statement by statement and cleared at the end.
        On Error Resume Next

        Dim bIsDeleteRow As Boolean
        Dim drTarget() As DataRow = gdtHead.Select("ReportId=" & eTargetReport, "ReportNo,LineNo")
        If drTarget Is Nothing = False AndAlso drTarget.Length > 0 Then '条件あり
            Dim nIndexCover As Integer = -1 '数量内訳書上段の場所
            Dim sTEMP2 As String = ""
            For i As Integer = 0 To drTarget.Length - 1
                If drTarget(i)("ReportNo") > 0 Then
                    If drTarget(i)("LineNo") = 0 Then 'カバー
                        nIndexCover = i
                        bIsDeleteRow = False
                    Else
                        If nIndexCover < 0 Then Continue For
                        Dim s As String = ThatsNull(drTarget(i)("TEMP2")).Trim
                        Select Case s
                            ' Same gathering as the package variant, but triggered by "小計" or "計".
                            ' Here a cover with nothing gathered keeps its TEMP2 unchanged.
                            Case "小計", "計"
                                drTarget(i).Delete() : bIsDeleteRow = True : sTEMP2 = "" : Continue For
                            Case Else
                                If bIsDeleteRow Then
                                    ' The "＊＊＊＊＊" row ends the gather; later rows in the group are
                                    ' kept with TEMP2 cleared.
                                    If s.StartsWith("＊＊＊＊＊") Then drTarget(i).Delete() : bIsDeleteRow = False : Continue For
                                    '複数行連結
                                    If sTEMP2 <> "" Then sTEMP2 &= vbCrLf
                                    sTEMP2 &= DeleteDoubleSpace(s)
                                    drTarget(nIndexCover)("TEMP2") = sTEMP2
                                    drTarget(i).Delete()
                                Else
                                    drTarget(i)("TEMP2") = ""
                                End If
                        End Select
                    End If
                End If
            Next i
        End If
        If Err.Number Then Err.Clear()
    End Sub
#End Region
#End Region

#Region "列挙型 関連"

    ''' <summary>
    ''' Values run from 0 to 16 (erepOther is 15). The members after erepEnd are aliases sharing
    ''' earlier values, so Select Case on them matches the aliased kind.
    ''' </summary>
    Private Enum EnumReport
        erepNone = 0
        erepInfo
        erepCover '表紙
        erepKutiwake '口明
        erepUtiwake '内訳書
        erepMeisai '明細書
        erepDaika1 '代価表１
        erepDaika2
        erepDaika3
        erepDaika4
        erepDaika5
        erepDaika6
        erepDaika7
        erepDaika8
        erepDaika9
        erepOther '枚数計算、工事数量総括表、内訳書、物件リスト
        erepEnd
        ''' <summary>
        ''' erepDaicho and erepIsReportIndexMax both equal erepOther (15); erepOn5 and erepSyouhizei
        ''' equal erepMeisai (5).
        ''' </summary>
        erepDaicho = erepOther
        erepIsReportIndexMax = erepOther
        erepOn5 = erepMeisai
        erepHeadDef = erepUtiwake
        erepSyouhizei = erepMeisai
        ''' <summary>
        ''' Report_Youshiki4b is erepDaika1 (6) and Report_Youshiki6 is erepDaika2 (7).
        ''' </summary>
        Report_Youshiki4b = erepDaika1
        Report_Youshiki6 = erepDaika2
    End Enum

    ''' <summary>
    ''' Values after ecolReportColEnd (16) name table columns, and those before it name report
    ''' settings. Inserting a member shifts every value after it.
    ''' </summary>
    Private Enum EnumCol
        ecolNone
        ecolReportColNone
        ecolDocumentName                 'pdf書類名								sDocumentName
        ecolIsReport                     '帳票							bIsReport
        ecolIsReportNext                 '次ページに帳票フラグ			bIsReportNext
        ecolAreaS                        '連番となる数字のある列			sAreaS
        ecolBasePointCntMax              '基点登録件数					nBasePointCntMax
        ecolBasePointStart               '基点開始列						nBasePointStart
        ecolBasePointEnd                 '基点終了列						nBasePointEnd
        ecolBasePageCon                  '基点簡易連続						nBasePageCon
        ecolRowHeight                    '行高さ						nRowHeight + "mm"
        ecolRowAnalyzeHLineX             '水平線分析開始位置			nRowAnalyzeHLineX
        ecolRowAnalyzeHLineHoseiY        '水平線分析時の水平位置補正	nRowAnalyzeHLineHoseiY
        ecolUserCodeFormat               'ユーザーコードフォーマット	sUserCodeFormat
        ecolUpperStand                   '上段規格略語					bUpperStand ' keyUpperStand
        ecolSpecial                      '特殊処理項目					sSpecial
        ecolReportColEnd                 '帳票列列数
        ecolTableColNone                 'テーブル列
        ecolMusi                         '無視
        ecolBodyDelimiter                '明細区切							klsBodyDelimiter
        ecolLevel0                       'レベル００						klsLevel(0)
        ecolLevel1                       'レベル１
        ecolLevel2                       'レベル２
        ecolLevel3                       'レベル３
        ecolName                         '名称
        ecolStand                        '規格
        ecolUnit                         '単位
        ecolQuant1                       '数量（左）						nQuant(0)
        ecolQuant2                       '数量（右）						nQuant(1)
        ecolPrice1                       '単価（左）
        ecolPrice2                       '単価（右）
        ecolTotal1                       '金額（左）
        ecolTotal2                       '金額（右）
        ecolUserCode                     'ユーザーコード
        ecolUserCodeType                 'ユーザーコード類型
        ecolOutline1                     '摘要（左）
        ecolKanriCode                    '管理コード						sKanriCode
        ecolTemp1                        'テンプ１
        ecolTemp2                        'テンプ２
        ecolTemp3                        'テンプ３
        ''' <summary>
        ''' ecolIsPackage sits between ecolTemp3 (39) and ecolTemp4 (41), so the Temp members are
        ''' not numbered in one run.
        ''' </summary>
        ecolIsPackage                    'パッケージごと開始行
        ecolTemp4                        'テンプ４
        ecolTemp5                        'テンプ５
        ecolTemp6                        'テンプ６
        ecolTemp7                        'テンプ７
        ecolTemp8                        'テンプ８
        ecolTemp9                        'テンプ９
        ecolTemp10                       'テンプ10
        ecolTemp11                       'テンプ11
        ecolTemp12                       'テンプ12
        ecolTemp13                       'テンプ13
        ecolTemp14                       'テンプ14
        ecolTemp15                       'テンプ15
        ecolTemp16                       'テンプ16
        ecolTableColEnd                  'テーブル列列数
        eColEnd                          '最終列
        ''' <summary>
        ''' Both aliases equal ecolTableColEnd (54), one past the last table column ecolTemp16.
        ''' </summary>
        ecolUserCodePrice = ecolTableColEnd
        ecolReportColIsPackage = ecolTableColEnd

    End Enum

    ''' <summary>
    ''' Numbered 0 to 6, with esecEnd closing the range.
    ''' </summary>
    Private Enum EnumSection
        esecNone
        esecReport
        esecHeadInfo '見出し情報
        esecHeadCol '見出し列定義
        esecBodyInfo '書類情報
        esecBodyCol '書類列定義
        esecEnd
    End Enum

    Private Enum EnumStackType
        esttNone      '無効
        esttJoken     '条件タイプ
        esttValue     '条件値タイプ
        esttJoken2    '条件タイプ2
        esttValue2    '条件値タイプ2
        esttJoken3    '条件タイプ3
        esttValue3    '条件値タイプ3
        esttEnd
        ''' <summary>
        ''' esttEraseStack shares the value of esttValue3 (6), one below esttEnd.
        ''' </summary>
        esttEraseStack = esttValue3
    End Enum
#End Region

End Class
