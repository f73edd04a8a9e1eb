' Assigns a report type to each page of the parsed design document and writes it into the shared
' text-operator table gdtTj. SetMdbPdfStreamTjToReportId walks the pages in order. For each page
' it calls SetMdbPdfStreamTjToReportIdSub, which passes that page's text rows to CalcStack once
' per candidate type and returns up to two matched types. The type found on one page is kept in
' mePreviousReportId, so a following page with no heading of its own can be matched as a
' continuation. Progress is reported through gclsPdf while the pages are scanned.
Partial Friend Class ClassPdfDef

    Private Const mlLEVELNONE As Integer = -1
    Private Const mlLEVELREPORT As Integer = 0
    Private Const mlLEVELSECTION As Integer = 1
    Private Const mlLEVELCOL As Integer = 2
    Private Const mlLEVELSTACKTYPE As Integer = 3
    Private Const mlLEVELSTACKVALUE As Integer = 4
    Private Const mlLEVELEND As Integer = 5
    ''' <summary>
    ''' Report type carried over from the previous page, read when a page without its own heading is
    ''' checked as a continuation.
    ''' </summary>
    Private mePreviousReportId As ClassPdfDef.EnumReport
    ''' <summary>
    ''' These flag values are powers of two, so they can be combined with Or and tested with And.
    ''' </summary>
    Private Const mlMUSI_NONE As Integer = 0
    Private Const mlMUSI_ON_THIS As Integer = 1
    Private Const mlMUSI_ON_UNDER As Integer = 2
    Private Const mlMUSI_OFF_THIS As Integer = 4
    Private Const mlMUSI_OFF_UNDER As Integer = 8
    Private Const mlMUSI_ON_THIS_FIRST As Integer = 16
    Private Const mlMUSI_ON_THIS_JYOKEN As Integer = 32
    Private Const mlMUSI_OFF_UNDER_NEXTPAGE As Integer = 64
    Private Const mlBASEKINDNONE As Integer = -1
    Private Const mlBASEKINDHEADSTART As Integer = 0
    Private Const mlBASEKINDHEADEND As Integer = 1
    Private Const mlBASEKINDBODYSTART As Integer = 2
    Private Const mlBASEKINDBODYEND As Integer = 3
    Private Const mlBASEKINDEND As Integer = 4
    Private mcRowFromHorizontalLineX As Decimal
    Private mcRowFromHorizontalLineY() As Decimal
    Private mcRowAnalyzeHLineHoseiY As Decimal

    '２００３年度設計書用
    '---------------------------------------------------------------------------------------
    '　関数名    ：
    '　機能      ：見出し情報のIDカラムからタイプを返す
    '　返り値    ：
    '　機能説明  ：
    '　備考      ：
    '---------------------------------------------------------------------------------------
    Private Function GetTypeOfCol(ByRef eCol As ClassPdfDef.EnumCol) As Integer
        ' Any runtime error is suppressed and then cleared at the end, so nothing is raised to the
        ' caller.
        On Error Resume Next
        Dim lReturn As Integer

        ' Columns in the first list return 1 and columns in the second list return 2. A column in
        ' neither list leaves lReturn at its Integer default, so the result is 0.
        Select Case eCol
            Case EnumCol.ecolMusi, EnumCol.ecolBodyDelimiter, _
                    EnumCol.ecolQuant1, EnumCol.ecolQuant2, EnumCol.ecolPrice1, EnumCol.ecolPrice2, _
                    EnumCol.ecolTotal1, EnumCol.ecolTotal2 _
                    , EnumCol.ecolUserCode, EnumCol.ecolUserCodeType, EnumCol.ecolIsPackage
                lReturn = 1
            Case EnumCol.ecolLevel0, _
                    EnumCol.ecolLevel1, EnumCol.ecolLevel2, EnumCol.ecolLevel3, _
                    EnumCol.ecolName, EnumCol.ecolStand, EnumCol.ecolUnit, EnumCol.ecolOutline1 _
                    , EnumCol.ecolKanriCode _
                    , EnumCol.ecolTemp1, EnumCol.ecolTemp2, EnumCol.ecolTemp3, EnumCol.ecolTemp4, _
                        EnumCol.ecolTemp5, EnumCol.ecolTemp6, EnumCol.ecolTemp7, EnumCol.ecolTemp8, _
                        EnumCol.ecolTemp9, EnumCol.ecolTemp10, EnumCol.ecolTemp11, EnumCol.ecolTemp12, _
                        EnumCol.ecolTemp13, EnumCol.ecolTemp14, EnumCol.ecolTemp15, EnumCol.ecolTemp16
                lReturn = 2
        End Select

        GetTypeOfCol = lReturn

        If Err.Number Then Err.Clear()
    End Function

    '帳票種類テーブルtjテーブルに帳票種類のIDをセットする
    '
    Friend Function SetMdbPdfStreamTjToReportId() As Boolean
        On Error Resume Next

        Dim lPageNo As Integer
        Dim lPageNoMin As Integer
        Dim lPageNoMax As Integer

        Dim strTjFind As String 'tj抽出条件
        Dim drTj() As System.Data.DataRow
        Dim drTjOne() As System.Data.DataRow

        Dim lIndex As Integer
        Dim eReportTemp As EnumReport
        Dim eReportTempTarget As EnumReport
        Dim eReportTempTargetOne As EnumReport
        Dim eReportID(1) As EnumReport
        Dim eReportStartTarget As EnumReport

        Call gclsPdf.RaiseEventProgress("設計書ファイルを解析中...", "3/4", 0)

        lPageNoMin = 1
        '''1/26 solve circular increse problem
        Call GetMdbPdfStreamTjToPageNoMax(lPageNoMin, lPageNoMax)
        Call areaTexts.Clear()
        strTjFind = "Operator='Tj' OR Operator='TJ'"
        ' Only text-show operators are used, sorted by page and then Y, X and object order. Each
        ' page's rows are therefore contiguous, which lets the sub routine stop at the first row
        ' of a later page.
        drTj = gdtTj.Select(strTjFind, "PageNo,Y1,X1,ObjOrder")

        If Not (drTj Is Nothing) Then
            If drTj.Length > 0 Then
                ' Reset so that the first page can never be treated as a continuation.
                Me.mePreviousReportId = EnumReport.erepNone

                For lPageNo = lPageNoMin To lPageNoMax

                    eReportStartTarget = EnumReport.erepInfo
                    ' First attempt: search every report type from erepInfo upward for a heading
                    ' on this page.
                    Call SetMdbPdfStreamTjToReportIdSub(lPageNo, EnumCol.ecolIsReport, eReportStartTarget _
                            , eReportID(0), eReportID(1), drTj)

                    ' When the previous page had a type but this page shows no heading, retry with
                    ' the continuation column, starting from the previous type. A match to any
                    ' other type is thrown away, so a headerless page only inherits the type of
                    ' the page just before it.
                    If (Me.mePreviousReportId <> EnumReport.erepNone And _
                            eReportID(0) = EnumReport.erepNone) Then
                        Call SetMdbPdfStreamTjToReportIdSub(lPageNo, EnumCol.ecolIsReportNext, _
                                Me.mePreviousReportId, eReportID(0), eReportID(1), drTj)
                        If (Me.mePreviousReportId <> eReportID(0)) Then
                            eReportID(0) = EnumReport.erepNone
                            eReportID(1) = EnumReport.erepNone
                        End If
                    End If

                    If eReportID(0) <> EnumReport.erepNone Then
                        '---見出しが対象
                        For temp1 As Integer = 0 To gdtTj.Rows.Count - 1
                            If gdtTj.Rows(temp1).Item("PageNo") = lPageNo Then '一致した時の処理
                                gdtTj.Rows(temp1).Item("ReportId") = eReportID(0)
                            End If
                        Next
                        SetMdbPdfStreamTjToReportId = True
                    End If

                    '---2009 change topentry---
                    If eReportID(1) <> EnumReport.erepNone Then
                        '---見出しが対象
                        For temp1 As Integer = 0 To gdtTj.Rows.Count - 1
                            If gdtTj.Rows(temp1).Item("PageNo") = lPageNo Then '一致した時の処理
                                Dim dr As System.Data.DataRow
                                dr = gdtTj.NewRow
                                dr("PageNo") = gdtTj.Rows(temp1).Item("PageNo")
                                dr("ReportId") = eReportID(1)
                                dr("ObjOrder") = gdtTj.Rows(temp1).Item("ObjOrder")
                                dr("Operator") = gdtTj.Rows(temp1).Item("Operator")
                                dr("Text") = gdtTj.Rows(temp1).Item("Text")
                                dr("X1") = gdtTj.Rows(temp1).Item("X1")
                                dr("Y1") = gdtTj.Rows(temp1).Item("Y1")
                                dr("X2") = gdtTj.Rows(temp1).Item("X2")
                                dr("Y2") = gdtTj.Rows(temp1).Item("Y2")
                                dr("Tfs") = gdtTj.Rows(temp1).Item("Tfs")
                                gdtTj.Rows.Add(dr)
                            End If
                        Next
                    End If

                    ' Chooses which type a following headerless page may continue: the primary
                    ' type in single-document mode, otherwise the second type when one was found.
                    If gbInitValueCheckMultiDoc = False Then
                        Me.mePreviousReportId = eReportID(0)

                    Else
                        If eReportID(1) = EnumReport.erepNone Then
                            Me.mePreviousReportId = eReportID(0)
                        Else
                            Me.mePreviousReportId = eReportID(1)
                        End If

                    End If

                    ' Percent done for the progress event; for example, page 3 of 12 gives
                    ' CInt(25) = 25. The check avoids dividing by a zero maximum.
                    If lPageNoMax <> 0 Then
                        Call gclsPdf.RaiseEventProgress("設計書ファイルを解析中...", "3/4" _
                                , CInt(lPageNo / lPageNoMax * 100))
                    End If
                Next
            End If
        End If
        Call gclsPdf.RaiseEventProgress("設計書ファイルを解析中...", "3/4", 100)

        If Err.Number Then Err.Clear()
    End Function

    'p1,lPageNo
    'p2,drTj
    'e1,eReportID(1)
    Private Function SetMdbPdfStreamTjToReportIdSub(ByRef lPageNo As Integer, _
            ByRef ecolReport As EnumCol, ByRef eReportFindStart As EnumReport _
            , ByRef eGetReportID1 As EnumReport, ByRef eGetReportID2 As EnumReport _
            , ByRef targetRow() As System.Data.DataRow) As Boolean
        On Error Resume Next
        Dim bReturn As Boolean

        Dim eReportTemp As EnumReport
        Dim vReturn As Object
        Dim strText As String
        Dim cX1 As Decimal
        Dim cY1 As Decimal
        Dim cTzms As Decimal
        Const lLIMIT = 16
        Dim astrReportName(lLIMIT) As String
        Dim astrTextAll(lLIMIT) As String
        Dim astrStackAllJtoken(lLIMIT) As String
        Dim aY(lLIMIT) As Decimal
        Dim avReturn(lLIMIT) As Object
        Dim acX1(lLIMIT) As Decimal
        Dim acY1(lLIMIT) As Decimal

        ' Both outputs start as none, so a page with no completed match returns erepNone in each.
        eGetReportID1 = EnumReport.erepNone
        eGetReportID2 = EnumReport.erepNone

        If Not (targetRow Is Nothing) Then
            If targetRow.Length > 0 Then

                ' Per-type position state starts at -999 for each type from erepInfo to 15. The
                ' value marks that no text has yet been accepted for that type.
                eReportTemp = EnumReport.erepInfo
                Do
                    acX1(eReportTemp) = -999
                    acY1(eReportTemp) = -999
                    aY(eReportTemp) = -999
                    eReportTemp += 1
                Loop Until eReportTemp > 15

                For lIndex As Integer = 0 To targetRow.Length - 1

                    ' Rows are sorted by page, so the scan ends at the first row belonging to a
                    ' later page.
                    If targetRow(lIndex).Item("PageNo") > lPageNo Then
                        Exit For
                    End If

                    If targetRow(lIndex).Item("PageNo") = lPageNo Then
                        strText = targetRow(lIndex).Item("Text")
                        cX1 = CDec(targetRow(lIndex).Item("X1"))
                        cY1 = CDec(targetRow(lIndex).Item("Y1"))
                        cTzms = targetRow(lIndex).Item("Tfs")
                        vReturn = Nothing

                        ' Each candidate type from eReportFindStart up to 15 keeps its own
                        ' accumulated name, text, coordinates and last result across the page's
                        ' rows, and these are passed to CalcStack. The type already placed in
                        ' eGetReportID1 is skipped, so the same type is never returned twice.
                        For eReportTemp = eReportFindStart To 15 '--------------------可変
                            If eReportTemp <> eGetReportID1 Then

                                vReturn = Me.CalcStack(Me.mtJokenValue, eReportTemp, _
                                                EnumSection.esecReport, ecolReport, _
                                                astrReportName(eReportTemp), avReturn(eReportTemp), _
                                                acX1(eReportTemp), acY1(eReportTemp) _
                                                , 0, 0 _
                                                , strText _
                                                , cX1, cY1, cTzms _
                                                , "", 0, 0 _
                                                , astrTextAll(eReportTemp), aY(eReportTemp), lPageNo, Nothing _
                                                , astrStackAllJtoken(eReportTemp))
                                ' A non-Nothing result means this row was accepted for this type,
                                ' so its text is appended to that type's accumulated strings.
                                If Not IsNothing(vReturn) Then
                                    astrReportName(eReportTemp) = astrReportName(eReportTemp) & strText
                                    avReturn(eReportTemp) = vReturn

                                    '2009
                                    If cY1 = aY(eReportTemp) Or aY(eReportTemp) = -999 Then
                                        astrTextAll(eReportTemp) = astrTextAll(eReportTemp) & strText
                                    Else

                                        astrTextAll(eReportTemp) = astrTextAll(eReportTemp) & vbCrLf & strText
                                    End If

                                    aY(eReportTemp) = cY1

                                    ' A True result completes a match. Leaving the loop here keeps
                                    ' eReportTemp at the matched type.
                                    If vReturn = True Then
                                        Exit For
                                    End If
                                End If
                            End If
                        Next
                        ' In single-document mode the first completed match ends the page scan. In
                        ' multi-document mode the first match goes to eGetReportID1 and the second
                        ' to eGetReportID2, which then ends the scan.
                        If vReturn = True Then
                            If gbInitValueCheckMultiDoc = False Then
                                eGetReportID1 = eReportTemp
                                Exit For
                            Else
                                If eGetReportID1 = EnumReport.erepNone Then
                                    eGetReportID1 = eReportTemp
                                Else
                                    eGetReportID2 = eReportTemp
                                    Exit For
                                End If
                            End If
                        End If
                    End If
                Next lIndex
            End If
        End If

        ' Clears any error suppressed above so that it does not carry over to the caller.
        If Err.Number Then Err.Clear()
    End Function
End Class
