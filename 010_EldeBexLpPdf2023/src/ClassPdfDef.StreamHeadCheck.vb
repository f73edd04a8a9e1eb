' Reworks the shared heading table gdtHead after it has been filled, where each row is placed by
' ReportId, ReportNo, LineNo and PageNo, and a row with LineNo 0 heads the rows that follow it in
' the same ReportNo. The routines copy names onto heading rows, merge headings that repeat on the
' next page into one ReportNo, delete ranges picked in FormCheckMultipleBook, delete rows by their
' BodyDelimiter and Musi flags, drop repeated heading groups and fill blank units. They pass no
' data to each other; each one selects afresh from gdtHead, and rows deleted earlier no longer
' match later selects, so the order in which the caller runs them shapes the result. Every routine
' runs under On Error Resume Next, so a failing step is skipped and the loop goes on.
Option Strict Off
Option Explicit On


Imports Microsoft.VisualBasic
Imports C1.Win.C1FlexGrid
Imports System.Windows.Forms
Imports System.Data.OleDb
Imports System.Drawing.Printing

Partial Friend Class ClassPdfDef

    '***********************************************
    '* システム      : ランドくん
    '* 処理模様      : 草むしり
    '* 返り値        : 
    '* 機能        　: 相対ＸＹから絶対ＸＹへ
    '* 備考        　:
    '* 機能説明      : 
    '* 特殊なロジック:
    '************************************************
    Private Function GetSoutaiXYToZettaiXY(ByRef sSoutaiXY As String, ByRef cBaseX As Decimal, ByRef cBaseY As Decimal, ByRef cTableY As Decimal) As String
        ' Takes a string of four comma-separated numbers (x1,y1,x2,y2), adds cBaseX to both X
        ' values and cBaseY plus cTableY to both Y values, and joins the result again; for example
        ' "10,20,30,40" with base 5, 100 and table offset 3 gives "15,123,35,143". Items after the
        ' fourth are passed through unchanged. If there are fewer than four items, the failing
        ' index is skipped and the items done so far are still returned, then ShowError is called.
        On Error Resume Next

        Dim ary() As String

        ary = Split(sSoutaiXY, ",")

        ary(0) = CDec(ary(0)) + cBaseX
        ary(1) = CDec(ary(1)) + cBaseY + cTableY
        ary(2) = CDec(ary(2)) + cBaseX
        ary(3) = CDec(ary(3)) + cBaseY + cTableY

        GetSoutaiXYToZettaiXY = Join(ary, ",")

        If Err.Number <> 0 Then Call ShowError()
    End Function

    '***********************************************
    '* システム      : ランドくん
    '* 処理模様      : 草むしり
    '* 返り値        : 
    '* 機能        　: 
    '* 備考        　:
    '* 機能説明      : 
    '* 特殊なロジック:
    '************************************************
    Private Sub SetMdbStreamHeadUpperStand()
        '***定義文開始***
        '***定義文終了***

        On Error Resume Next

        Dim eReportId As EnumReport
        Dim eRepId As EnumReport

        ' For each report from erepInfo to erepOn5, CalcStack is run for the upper-stand column.
        ' Only a result of Nothing matters here, and it skips the report.
        For eReportId = EnumReport.erepInfo To EnumReport.erepOn5

            ' These are declared inside the loop with initial values, so each report passes fresh
            ' ByRef variables to CalcStack.
            Dim stStack As Object
            Dim stSubcode As String = ""
            Dim stTitle As Object = Nothing
            Dim dStand As Decimal = 0, dUnit As Decimal = 0, dIrisu As Decimal = 0, dTanka As Decimal = 0
            Dim stRatePrc As String = ""
            Dim dPrcDoko As Decimal = 0, dPrcGaku As Decimal = 0, dPrcHin As Decimal = 0
            Dim stCompName As String = ""
            Dim dEstNo As Decimal = 0, dEstDt As Decimal = 0
            Dim stSyugyo As String = ""
            Dim dSuryo1 As Decimal = 0
            Dim lDaikakbn As Integer = 0
            Dim clsAls As ClassAnalyzeAsGrid = Nothing
            Dim stHeiki As String = ""
            '***定義文終了***
            stStack = CalcStack(mtJokenValue, eReportId, EnumSection.esecReport, EnumCol.ecolUpperStand _
                        , stSubcode, stTitle, dStand, dUnit, dIrisu, dTanka _
                        , stRatePrc, dPrcDoko, dPrcGaku, dPrcHin _
                        , stCompName, dEstNo, dEstDt, stSyugyo _
                        , dSuryo1, lDaikakbn, clsAls, stHeiki)

            If IsNothing(stStack) Then GoTo NextReport

            '見出しレコードには上書き黙認のため元に戻す
            For eRepId = EnumReport.erepOther To EnumReport.erepInfo Step -1
                Dim drFindHead() As DataRow
                Dim drFindHead2() As DataRow
                Dim lCnt As Integer
                Dim lCnt2 As Integer
                Dim stWork As String
                Dim dWork As Decimal
                ' drFindHead holds the detail rows (LineNo not 0) of the report being scanned.
                ' drFindHead2 holds the heading rows (LineNo 0) of the report chosen by the outer
                ' loop.
                drFindHead = gdtHead.Select("LineNo<>0" _
                            & " AND ReportId=" & eRepId)
                drFindHead2 = gdtHead.Select("LineNo=0" _
                            & " AND ReportId=" & eReportId)
                If Not IsNothing(drFindHead) AndAlso drFindHead.Length > 0 AndAlso Not IsNothing(drFindHead2) AndAlso drFindHead2.Length > 0 Then
                    For lCnt = 0 To drFindHead.Length - 1
                        stWork = ThatsNull(drFindHead(lCnt).Item("hName"))

                        If stWork.Length > 0 Then
                            For lCnt2 = 0 To drFindHead2.Length - 1
                                dWork = ThatsNullNum(drFindHead2(lCnt2).Item("UserCode"))
                                If dWork > 0 Then
                                    dWork = ThatsNullNum(drFindHead2(lCnt2).Item("UserCodeType"))
                                    If dWork > 0 Then
                                        ' Matches only when UserCode and UserCodeType are both
                                        ' positive on the heading and equal on both rows. It also
                                        ' needs a non-empty hName on the detail row, so a blank
                                        ' name never wipes out a heading.
                                        If drFindHead2(lCnt2).Item("UserCode") = drFindHead(lCnt).Item("UserCode") AndAlso _
                                                drFindHead2(lCnt2).Item("UserCodeType") = drFindHead(lCnt).Item("UserCodeType") Then

                                            drFindHead2(lCnt2).Item("hName") = drFindHead(lCnt).Item("hName")
                                            drFindHead2(lCnt2).Item("hStand") = drFindHead(lCnt).Item("hStand")
                                            drFindHead2(lCnt2).Item("hUnit") = drFindHead(lCnt).Item("hUnit")
                                        End If
                                    End If
                                End If
                            Next lCnt2
                        End If
                    Next lCnt
                End If
            Next eRepId


NextReport:
        Next eReportId


        If Err.Number <> 0 Then Call ShowError()
    End Sub

    '***********************************************
    '* システム      : ランドくん
    '* 処理模様      : 草むしり
    '* 返り値        : 
    '* 機能        　: 
    '* 備考        　:
    '* 機能説明      : 
    '* 特殊なロジック:
    '************************************************
    Private Sub SetMdbStreamTjToMdbStreamHead2()
        On Error Resume Next

        Dim drFindHead() As DataRow
        Dim lCntFr As Integer
        Dim eReportIdFr As Integer
        Dim lReportNoFr As Integer
        Dim eReportIdWk As Integer = 0
        Dim lTjKeyWk As Integer
        Dim lTjKeyWkWk As Integer = -1
        Dim lId4PageNo As Integer
        Dim lId4LastPageNo As Integer
        Dim lReportNo As Integer = 0
        Dim lLineNo As Integer = 0
        Dim blDelReq As Boolean
        Dim lOyaCnt As Integer

        ' Only rows with LineNo 0 or more are taken, ordered so that each heading row comes before
        ' its detail rows. Rows with a negative LineNo keep their numbering.
        drFindHead = gdtHead.Select("LineNo>=0", "ReportId,ReportNo,LineNo")

        If Not IsNothing(drFindHead) AndAlso drFindHead.Length > 0 Then
            For lCntFr = 0 To drFindHead.Length - 1
                eReportIdFr = drFindHead(lCntFr).Item("ReportId")
                lReportNoFr = drFindHead(lCntFr).Item("ReportNo")
                ' A new ReportId restarts numbering. lLineNo starts at 1, so detail rows before
                ' the first heading number from 1 under ReportNo 1 (see the guard below).
                ' lId4LastPageNo and lId4PageNo are not reset here.
                If eReportIdWk <> eReportIdFr Then
                    lTjKeyWkWk = -1
                    lReportNo = 0
                    lLineNo = 1
                End If
                blDelReq = False
                If drFindHead(lCntFr).Item("LineNo") = 0 Then
                    ' lTjKeyWk is set only on heading rows, so lTjKeyWkWk, copied at the end of
                    ' every row, holds the key of the last heading seen in this report, or -1.
                    lTjKeyWk = CInt(ThatsNullNum(drFindHead(lCntFr).Item("UserCode")))
                    '細目中の見出しなら
                    If lTjKeyWkWk = lTjKeyWk Then
                        blDelReq = True
                    End If

                    ' A heading with the same key is merged only if it is on a page at most one
                    ' past the last page of its group. For example, a group that starts with
                    ' UserCode 7 on page 3 absorbs a UserCode 7 heading on page 4 but not one on
                    ' page 6.
                    If Not (lId4LastPageNo > 0 And _
                            drFindHead(lCntFr).Item("PageNo") - lId4LastPageNo <= 1) Then
                        blDelReq = False
                    End If
                    ' A kept heading opens a new ReportNo with LineNo 0 and records its page as
                    ' both the first and the last page of the group.
                    If Not blDelReq Then
                        lReportNo += 1
                        lLineNo = 0
                        lId4PageNo = drFindHead(lCntFr).Item("PageNo")
                        lId4LastPageNo = drFindHead(lCntFr).Item("PageNo")
                        '大科目行を記憶する
                        lOyaCnt = lCntFr
                    Else
                        '最終ページを更新する
                        lId4LastPageNo += 1

                        'Quantity1が前回0で今回が0より大きかった場合大科目のquantity1と入れ替える
                        If drFindHead(lOyaCnt).Item("Quantity1") = 0 AndAlso drFindHead(lCntFr).Item("Quantity1") > 0 Then
                            drFindHead(lOyaCnt).Item("Quantity1") = drFindHead(lCntFr).Item("Quantity1")
                        End If

                    End If
                End If

                ' A deleted heading does not end the group. The detail rows after it keep counting
                ' lLineNo under the same ReportNo, so two pages of the same key read as one
                ' numbered run.
                If blDelReq Then
                    drFindHead(lCntFr).Delete()
                Else
                    If lReportNo = 0 Then lReportNo = 1
                    drFindHead(lCntFr).Item("ReportNo") = lReportNo
                    drFindHead(lCntFr).Item("LineNo") = lLineNo
                    ' For report ids above 4, every row in a group is moved to the page of the
                    ' group's first heading.
                    If eReportIdFr > 4 Then
                        drFindHead(lCntFr).Item("PageNo") = lId4PageNo
                    End If
                    lLineNo += 1
                End If
                lTjKeyWkWk = lTjKeyWk
                eReportIdWk = eReportIdFr
            Next lCntFr
        End If

    End Sub

    '***********************************************
    '* システム      : ランドくん
    '* 処理模様      : 草むしり
    '* 返り値        : 
    '* 機能        　: 
    '* 備考        　:
    '* 機能説明      : 
    '* 特殊なロジック:
    '************************************************
    Private Sub SetMdbStreamHeadCheckMultipleBook()
        '***定義文開始***
        '***定義文終了***

        On Error Resume Next

        '複数冊のドキュメント一覧を取得する
        Dim as_Document(,) As String = Nothing
        ' as_Document is filled by GetDocumentName and shown in FormCheckMultipleBook. The form's
        ' answer is a comma-separated list of entries, each made of three parts joined by ";". An
        ' empty answer leaves gdtHead untouched.
        Call GetDocumentName(as_Document)

        Dim stRet As String = ""
        Using ofm As New FormCheckMultipleBook
            stRet = ofm.CheckMultipleBook(as_Document)
        End Using
        If stRet = "" Then Return

        Dim ary() As String
        ary = Split(stRet, ",")

        Dim lStartEnd() As String
        Dim stStart() As String
        Dim stEnd() As String
        Dim lCnt As Integer
        Dim lRepNo As Integer
        Dim lReportNo As Integer
        Dim lUserCode As Integer
        Dim lPageNo As Integer

        Dim stWhere As String
        Dim drFindHead() As DataRow

        For lCnt = 0 To UBound(ary)
            lStartEnd = Split(ary(lCnt), ";")
            ' Grows the entry to three parts, so a short entry gives empty parts instead of an
            ' index error.
            ReDim Preserve lStartEnd(2)
            Select Case ThatsNullNum(lStartEnd(0))
                Case 4
                    stStart = Split(lStartEnd(1), ".")
                    ReDim Preserve stStart(1)
                    stEnd = Split(lStartEnd(2), ".")
                    ReDim Preserve stEnd(1)

                    stWhere = "ReportId=4 AND (PageNo>" & ThatsNullNum(stStart(0)) & " OR (PageNo=" & ThatsNullNum(stStart(0)) & " AND LineNo>=" & ThatsNullNum(stStart(1)) & ")) AND (PageNo<" & ThatsNullNum(stEnd(0)) & " OR (PageNo=" & ThatsNullNum(stEnd(0)) & " AND LineNo <=" & ThatsNullNum(stEnd(1)) & "))"
                    drFindHead = gdtHead.Select(stWhere)
                    For lCnt2 As Integer = drFindHead.Length - 1 To 0 Step -1
                        drFindHead(lCnt2).Delete()

                    Next lCnt2

                ' For report ids above 4, the parts are UserCode and PageNo. The heading row found
                ' with them gives the ReportNo, and every row of that ReportNo on that page is
                ' deleted. Entries whose first part is below 4 are ignored.
                Case Is > 4
                    lRepNo = CInt(ThatsNullNum(lStartEnd(0)))
                    lUserCode = CInt(ThatsNullNum(lStartEnd(1)))
                    lPageNo = CInt(ThatsNullNum(lStartEnd(2)))

                    drFindHead = gdtHead.Select("LineNo=0" _
                            & " AND ReportId=" & lRepNo _
                            & " AND UserCode=" & lUserCode _
                            & " AND PageNo=" & lPageNo)

                    If Not IsNothing(drFindHead) AndAlso drFindHead.Length > 0 Then
                        lReportNo = drFindHead(0).Item("ReportNo")
                        drFindHead = gdtHead.Select("ReportId=" & lRepNo _
                            & " AND ReportNo=" & lReportNo _
                            & " AND PageNo=" & lPageNo)

                        For lCnt2 As Integer = drFindHead.Length - 1 To 0 Step -1
                            drFindHead(lCnt2).Delete()

                        Next lCnt2

                    End If

            End Select

        Next lCnt

    End Sub

    '***********************************************
    '* システム      : ランドくん
    '* 処理模様      : 草むしり
    '* 返り値        : 
    '* 機能        　: 
    '* 備考        　:
    '* 機能説明      : 
    '* 特殊なロジック:
    '************************************************
    Private Sub SetMdbStreamHeadMusiDel()
        '***定義文開始***
        Dim lOnCrnPage As Integer
        ' blFoundSeparat means the current row is deleted. blFoundContinue carries deletion on to
        ' the following rows. Both are cleared when the ReportId or the ReportNo changes.
        Dim blFoundContinue As Boolean
        Dim blFoundSeparat As Boolean
        Dim eReportId As EnumReport
        Dim lReportNo As Integer
        Dim lDaikakbn As Integer
        '***定義文終了***

        On Error Resume Next

        ' The rows are selected once here. Rows deleted during the loop stay in this array, but
        ' the deletion scan below skips rows that are already deleted.
        Dim drFindHead() As DataRow = gdtHead.Select("", "ReportId,ReportNo,LineNo", DataViewRowState.CurrentRows)

        If Not IsNothing(drFindHead) AndAlso drFindHead.Length > 0 Then
            For lCntFr As Integer = 0 To drFindHead.Length - 1

                'ReportIdかReportNoが変わったら変数はクリアする
                '9.10.040 引継ぎ情報はReportの最初に必ず入れるので変数をクリアしておく必要がない
                If eReportId <> drFindHead(lCntFr).Item("ReportId") Then
                    blFoundSeparat = False
                    blFoundContinue = False
                    eReportId = drFindHead(lCntFr).Item("ReportId")
                ElseIf lOnCrnPage > 0 AndAlso drFindHead(lCntFr).Item("PageNo") <> lOnCrnPage Then
                    blFoundSeparat = False
                    blFoundContinue = False
                    lOnCrnPage = 0
                    If (lDaikakbn And mlMUSI_OFF_UNDER_NEXTPAGE) > 0 Then
                        lDaikakbn -= mlMUSI_OFF_UNDER_NEXTPAGE
                    End If
                End If
                If lReportNo <> drFindHead(lCntFr).Item("ReportNo") Then
                    blFoundSeparat = False
                    blFoundContinue = False
                    lReportNo = drFindHead(lCntFr).Item("ReportNo")
                End If

                '大科目区分 0:通常, 1:上書き, 2:上書き, 4:上書き, 8:つなげる, 9:上書き
                '大科目区分は８がベースなのでNOTの一つ前は通常印刷ケースに入る
                '印刷事項区分255:通常, 16:最初のページに印刷, 64:次ページに印刷しない
                Select Case ThatsNullNum(drFindHead(lCntFr).Item("BodyDelimiter"))
                    ' Builds the flag word from BodyDelimiter and Musi: 0 uses Musi as it is, 1
                    ' adds 8, 2 gives 9 (1+8), 3 adds 4 and 8, and 4 gives 65 (64+1) and remembers
                    ' the page. Any other value keeps the flags of the previous row.
                    Case 0
                        lDaikakbn = CInt(ThatsNullNum(drFindHead(lCntFr).Item("Musi")))
                    Case 1
                        lDaikakbn = ThatsNullNum(drFindHead(lCntFr).Item("Musi")) Or 8
                    Case 2
                        lDaikakbn = 9
                    Case 4
                        lDaikakbn = 65
                        lOnCrnPage = drFindHead(lCntFr).Item("PageNo")
                    Case 3
                        lDaikakbn = ThatsNullNum(drFindHead(lCntFr).Item("Musi")) Or 4 Or 8
                End Select

                ' Bit 1 deletes this row. Bit 4 protects this row, even when a run started by bit
                ' 2 is in progress.
                If blFoundContinue Then blFoundSeparat = True

                If (lDaikakbn And 1) <> 0 Then blFoundSeparat = True
                If (lDaikakbn And 4) <> 0 Then blFoundSeparat = False

                If blFoundSeparat Then
                    '削除する印刷レコードを探し出す
                    For lCnt As Integer = gdtHead.Rows.Count - 1 To 0 Step -1
                        If gdtHead.Rows(lCnt).RowState <> DataRowState.Deleted _
                                AndAlso gdtHead.Rows(lCnt).Item("ReportId") = drFindHead(lCntFr).Item("ReportId") _
                                AndAlso gdtHead.Rows(lCnt).Item("LineNo") = drFindHead(lCntFr).Item("LineNo") _
                                AndAlso gdtHead.Rows(lCnt).Item("ReportNo") = drFindHead(lCntFr).Item("ReportNo") Then
                            gdtHead.Rows(lCnt).Delete()
                            Exit For
                        End If
                    Next lCnt
                End If

                ' Checked after the deletion: bit 1 affects only its own row, and bit 2 starts a
                ' run of deletions from the next row. Bit 8 is tested last, so 8 stops any run
                ' even when 2 is set, which makes 9 delete one row and end a run.
                If (lDaikakbn And 1) <> 0 Then blFoundSeparat = False
                If (lDaikakbn And 2) <> 0 Then
                    blFoundSeparat = True
                    blFoundContinue = True
                End If
                If (lDaikakbn And 8) <> 0 Then
                    blFoundSeparat = False
                    blFoundContinue = False
                End If
            Next lCntFr
        End If

    End Sub

    '***********************************************
    '* システム      : ランドくん
    '* 処理模様      : 草むしり
    '* 返り値        : 
    '* 機能        　: 
    '* 備考        　:
    '* 機能説明      : 
    '* 特殊なロジック:
    '************************************************
    Private Sub SetMdbStreamHeadMusiDelFirst()
        '***定義文開始***
        '***定義文終了***

        On Error Resume Next

        ' Deletes every row whose Musi equals mlMUSI_ON_THIS_FIRST, whatever its report or line.
        Dim drFindHead() As DataRow = gdtHead.Select("Musi=" & mlMUSI_ON_THIS_FIRST)

        If Not IsNothing(drFindHead) AndAlso drFindHead.Length > 0 Then
            For lCntFr As Integer = drFindHead.Length - 1 To 0 Step -1

                drFindHead(lCntFr).Delete()
            Next lCntFr
        End If

    End Sub
    '***********************************************
    '* システム      : ランドくん
    '* 処理模様      : 関数
    '* 返り値        : 
    '* 機能        　: 
    '* 備考        　:
    '* 機能説明      : 
    '* 特殊なロジック:
    '************************************************
    Private Sub SetMdbStreamHeadCheckSameDocNo()
        '***定義文開始***
        Dim blDelReq As Boolean
        '***定義文終了***
        Dim drFindHead() As DataRow
        Dim DrFindHeadDaika() As DataRow

        On Error Resume Next

        drFindHead = gdtHead.Select("", "ReportId,ReportNo,LineNo")

        If Not IsNothing(drFindHead) AndAlso drFindHead.Length > 0 Then
            blDelReq = False
            For lCntStream As Integer = 0 To drFindHead.Length - 1

                ' Any row with LineNo 0 or below ends the deletion of the previous group. The
                ' decision then carries over to all detail rows that follow, until the next such
                ' row.
                If drFindHead(lCntStream).Item("LineNo") <= 0 Then
                    blDelReq = False
                End If
                If drFindHead(lCntStream).Item("LineNo") = 0 Then

                    If ThatsNullNum(drFindHead(lCntStream).Item("UserCode")) > 0 Then
                        If ThatsNullNum(drFindHead(lCntStream).Item("UserCodeType")) > 0 Then
                            ' Finds every current heading with the same UserCode and UserCodeType
                            ' pair. The first one in ReportId, ReportNo, LineNo order is the one
                            ' kept.
                            DrFindHeadDaika = gdtHead.Select("UserCode=" & drFindHead(lCntStream).Item("UserCode") & " AND UserCodeType=" & drFindHead(lCntStream).Item("UserCodeType") & " AND LineNo=0", "ReportId,ReportNo,LineNo")
                            If Not IsNothing(DrFindHeadDaika) AndAlso DrFindHeadDaika.Length > 0 Then

                                'ReportNoが同一の見出しがあればそれを削除する->同一帳票内だけ
                                blDelReq = Not (drFindHead(lCntStream).Item("ReportId") = DrFindHeadDaika(0).Item("ReportId") _
                                        And drFindHead(lCntStream).Item("ReportNo") = DrFindHeadDaika(0).Item("ReportNo"))

                            End If
                        End If
                    End If

                End If
                If blDelReq = True Then
                    drFindHead(lCntStream).Delete()
                End If
            Next lCntStream
        End If
    End Sub
    '***********************************************
    '* システム      : ランドくん
    '* 処理模様      : 草むしり
    '* 返り値        : 
    '* 機能        　: 
    '* 備考        　:
    '* 機能説明      : 
    '* 特殊なロジック:
    '************************************************
    Private Sub SetMdbStreamHeadCheckNullUnit()
        '***定義文開始***
        '***定義文終了***

        On Error Resume Next

        ' Covers heading and detail rows that have a positive UserCode. A blank or empty hUnit is
        ' replaced by a full-width space, so later code reading hUnit gets a one-character value
        ' instead of an empty one.
        Dim drFindHead() As DataRow = gdtHead.Select("LineNo>-1 AND UserCode>0")

        If Not IsNothing(drFindHead) AndAlso drFindHead.Length > 0 Then
            For lCntFr As Integer = 0 To drFindHead.Length - 1
                If ThatsNull(drFindHead(lCntFr).Item("hUnit")) = "" Then
                    drFindHead(lCntFr).Item("hUnit") = "　"
                End If
            Next lCntFr
        End If

    End Sub

    '***********************************************
    '* システム      : ランドくん
    '* 処理模様      : 草むしり
    '* 返り値        : 
    '* 機能        　: 
    '* 備考        　:
    '* 機能説明      : 
    '* 特殊なロジック:
    '************************************************
    Private Sub SetMdbStreamHeadCheckNullDaikaNum()
        '***定義文開始***
        '***定義文終了***

        On Error Resume Next

        Dim drFindHead() As DataRow
        ' Runs only outside staff mode. It clears UserCodeType on detail rows that have a type but
        ' UserCode 0, so they no longer pass filters on UserCodeType>0.
        If gbStaffMode = False Then
            drFindHead = gdtHead.Select("LineNo>0 AND UserCode=0 AND UserCodeType>0")
            If Not IsNothing(drFindHead) AndAlso drFindHead.Length > 0 Then
                For lCntFr As Integer = 0 To drFindHead.Length - 1
                    drFindHead(lCntFr).Item("UserCodeType") = 0
                Next lCntFr
            End If
        End If

    End Sub


End Class
