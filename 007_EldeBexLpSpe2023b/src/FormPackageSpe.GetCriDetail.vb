' Looks up unit-price codes entered by the user and returns the matches as one flat string of
' six-field records (Index, Code, cName, cStand, cUnit, price), with fields and records both
' joined by gsSep. GetCriDetail builds SQL against the Cri tables, while GetCriDetail2 filters a
' DataTable the caller has already loaded. Both first pass the input to GetCriDetailErr and stop
' with a message box if it returns text. When the main source yields nothing, each falls back
' first to an exact match in the Woody table and then to the shared gdtUsedCri table. The price of
' each record comes from gdtUsedCri if the code is there. Otherwise it is read from the Cri_Base
' price column that _CriBaseInd selects, or from GetCriPrice.
Partial Public Class FormPackageSpe
    Inherits Form

#Region "================================= 単価コード検索ボタン（GetCriDetail）    2015/03/10"
    ''' <summary>
    ''' The input is either one code or a range written as "low&lt;separator&gt;high"; with bAutoKen
    ''' a plain code also matches the 14-character codes that extend it. Under On Error Resume Next
    ''' a failing statement is skipped rather than thrown. A failed query therefore just leaves its
    ''' table Nothing and leads on to the fallbacks, and the caller gets whatever text was built,
    ''' possibly an empty string.
    ''' </summary>
    Private Function GetCriDetail(ByVal sCode As String, ByRef bAutoKen As Boolean) As String
        On Error Resume Next
        GetCriDetail = ""
        Dim sVal As String
        sVal = ""
        Dim sRet As String = ""

        Dim sWildPhase() As String
        Dim sWTmp As String = ""
        Dim bWild As Boolean

        ' Empty input returns an empty string without a message, before validation runs.
        If Len(sCode) = 0 Then Return ""

        Dim sErr As String = GetCriDetailErr(sCode)
        If Len(sErr) > 0 Then
            MsgBox(sErr, MsgBoxStyle.Critical, "エラーメッセージ")
            Return ""
        End If

        ' Records this call and its arguments in the shared gsProcName.
        gsProcName = "formPackageSpe.GetCriDetail(" + sCode + "," & bAutoKen & ")_0"
        Dim ken As Integer
        ' A value of -1 or less leaves out the whole Cri_Base part of the query below.
        ken = GetKenId()

        Dim nLoop As Integer
        ' The first non-digit character of the trimmed code becomes the range separator and
        ' switches to a range search, e.g. "0101-0105" splits on "-".
        For nLoop = 1 To Len(Trim(sCode))
            sWTmp = Mid(Trim(sCode), nLoop, 1)
            If (sWTmp >= "0" And sWTmp <= "9") Then
            Else
                bWild = True
                Exit For
            End If
        Next

        If bWild Then
            ' Split uses the untrimmed code and the separator character found above; ReDim
            ' Preserve guarantees exactly two bounds, dropping any extra parts and supplying an
            ' upper bound if Split returned only one.
            sWildPhase = Split(sCode, sWTmp)
            ReDim Preserve sWildPhase(1)
            sWildPhase(0) = Trim(sWildPhase(0))
            sWildPhase(1) = Trim(sWildPhase(1))
        Else
            ' Example with bAutoKen: "0102030405" gives bounds "01020304050000" and
            ' "01020304059999". A longer code is cut to 14 characters, so "01020304051" gives
            ' "01020304051000". A code shorter than 10 digits gives bounds shorter than 14.
            ReDim sWildPhase(2)
            sWildPhase(0) = Trim(sCode)
            If bAutoKen Then
                sWildPhase(1) = Microsoft.VisualBasic.Left(sWildPhase(0) + "0000", 14)	'10->14	2010/12/14
                sWildPhase(2) = Microsoft.VisualBasic.Left(sWildPhase(0) + "9999", 14)	'10->14	2010/12/14
            End If
        End If
        Dim nCheck As Integer
        Dim sFP As String
        nCheck = 1
        ' Both fragments are spliced into the select lists as the price columns: sFP for the
        ' Cri-only query and sFPInd for the part joined with Cri_Base.
        sFP = GetSqlFindPrice(nCheck)

        Dim sFPInd As String
        nCheck = 2
        sFPInd = GetSqlFindPrice(nCheck)

        Dim nCount As Integer
        Dim nloop1, nloop2 As Integer
        Dim sUsedPrice1 As String
        Dim drPreK() As DataRow
        ' Loaded once and searched per row to map a PrefId and Kind pair to the number of the
        ' Cri_Base price column to use.
        Using dtPrefKind As DataTable = gclsDbWork.DataTable("SELECT * FROM _CriBaseInd;")

            sVal = ""
            '【検索】Index付き
            sVal += "SELECT [Index],[Code],[cName],[cStand],[cUnit],0 AS Used,"
            sVal += sFP
            sVal += ", 0 AS 種別ID "
            sVal += "FROM   Cri "
            If bWild Then
                ' Codes are compared as strings, and the upper bound is exclusive. So "0101-0105"
                ' matches every code from "0101" up to but not including "0105", whatever its
                ' length, e.g. "01049999" but not "0105".
                sVal += "WHERE (Cri.Code >= '" + sWildPhase(0) + "' AND Cri.Code < '" + sWildPhase(1) + "') AND "
                sVal += "      (LEN(Cri.Code)<14) AND (Cri.Code>='0003') AND "
                ' Keeps only rows with no ChangeCode or with the one that matches
                ' GetHarborLevel().
                sVal += "      (Cri.ChangeCode IS NULL OR LEN(Cri.ChangeCode)=0 OR Cri.ChangeCode='" & GetHarborLevel() & "') AND "
                '2010/08/30-0.00トラブル
                sVal += "      (ISNULL(Cri.cStand) OR NOT(LEN(Cri.Code)=11 AND INSTR(Cri.cStand,'⇒')>0)) "
            Else
                ' An exact search adds only the length limit: no ChangeCode, '0003' or cStand
                ' conditions apply here.
                sVal += "WHERE [Code]='" + sWildPhase(0) + "' AND LEN(Cri.Code)<14 "
            End If
            ' This second half returns the codes of 14 or more characters that have a Cri_Base row
            ' for prefecture ken. UNION also drops rows that are identical across both halves.
            If ken > -1 Then
                sVal += "UNION "
                sVal += "SELECT Cri.Index, Cri.Code, Cri.cName, Cri.cStand, Cri.cUnit,"
                sVal += "       0 AS Used, "
                sVal += sFPInd + ", 種別ID "
                sVal += "FROM  (Cri INNER JOIN Cri_Base ON Cri.Code = Cri_Base.Code) "
                sVal += "WHERE "
                If bWild Then
                    sVal += "(Cri.Code >= '" + sWildPhase(0) + "' AND Cri.Code < '" + sWildPhase(1) + "') AND "
                ElseIf bAutoKen Then
                    ' Unlike the half-open range above, both auto bounds are inclusive, so "…9999"
                    ' itself is matched.
                    sVal += "((Cri.Code='" & sWildPhase(0) & "') OR (Cri.Code >= '" & sWildPhase(1) & "' AND Cri.Code <= '" & sWildPhase(2) & "')) AND "
                Else
                    sVal += "(Cri.Code='" + sWildPhase(0) + "') AND "
                End If
                sVal += "(LEN(Cri.Code) >= 14) AND (Cri.Code>='0003') AND "
                sVal += "(Cri_Base.県ID = " + CStr(ken) + ") AND "
                sVal += "(Cri.ChangeCode IS NULL OR LEN(Cri.ChangeCode)=0) "
            End If

            nCount = 0
            Using dtCriDetail As DataTable = gclsDbCri.DataTable(sVal)
                If Not (dtCriDetail Is Nothing) AndAlso dtCriDetail.Rows.Count > 0 Then
                    For nloop1 = 0 To dtCriDetail.Rows.Count - 1
                        sUsedPrice1 = ""
                        If Len(sRet) > 0 Then sRet += gsSep
                        ' The loop does not stop at the first match, so the last gdtUsedCri row
                        ' with this code sets the price. A price found here takes precedence over
                        ' both lookups below.
                        For nloop2 = 0 To gdtUsedCri.Rows.Count - 1
                            If ThatsNull(gdtUsedCri.Rows(nloop2)("Code")) = ThatsNull(dtCriDetail.Rows(nloop1)("Code")) Then
                                sUsedPrice1 = ThatsNull(ThatsNullNum(gdtUsedCri.Rows(nloop2)("UsedPrice1"), 0))
                            End If
                        Next
                        If Len(sUsedPrice1) = 0 Then
                            ' Example: if the _CriBaseInd row for this prefecture and the row's
                            ' 種別ID has Used = 2, the price is read from column Price2 of Cri_Base.
                            ' If Used is 0 or no row matches, the price stays empty and becomes
                            ' "0" below.
                            If Len(dtCriDetail.Rows(nloop1)("Code")) = 14 Then
                                drPreK = dtPrefKind.Select("PrefId=" + CStr(ken) + " AND Kind=" + ThatsNull(dtCriDetail.Rows(nloop1)("種別ID")))
                                If Not (drPreK Is Nothing) AndAlso drPreK.Length > 0 AndAlso ThatsNullInt(drPreK(0)("Used"), 0) > 0 Then
                                    If ThatsNullNum(drPreK(0)("Used"), 0) > 0 Then
                                        sUsedPrice1 = ThatsNull(gclsDbCri.ExecuteScalarDecimal("SELECT Price" & ThatsNull(drPreK(0)("Used")) & " FROM Cri_Base WHERE Code = '" & ThatsNull(dtCriDetail.Rows(nloop1)("Code")) & "'"))
                                    End If
                                End If
                                drPreK = Nothing
                            Else
                                ' Codes of any other length are priced by GetCriPrice; only its
                                ' first decimal output is used.
                                Dim P2 As String = ""
                                Dim dd1 As Decimal
                                Dim dd2 As Decimal
                                Dim dd3 As Decimal
                                Dim dd4 As Decimal
                                GetCriPrice(dtCriDetail.Rows(nloop1), dd1, dd2, True, P2, dd3, dd4)
                                sUsedPrice1 = ThatsNull(dd1)
                            End If
                        End If
                        ' Defaulting to "0" keeps every record at exactly six fields, so callers
                        ' can split the result at fixed positions.
                        If Len(sUsedPrice1) = 0 Then
                            sUsedPrice1 = "0"
                        End If

                        sRet += ThatsNull(dtCriDetail.Rows(nloop1)("Index")) + gsSep + _
                          ThatsNull(dtCriDetail.Rows(nloop1)("Code")) + gsSep + _
                          ThatsNull(dtCriDetail.Rows(nloop1)("cName")) + gsSep + _
                          ThatsNull(dtCriDetail.Rows(nloop1)("cStand")) + gsSep + _
                          ThatsNull(dtCriDetail.Rows(nloop1)("cUnit")) + gsSep + _
                          sUsedPrice1 '単価1

                        nCount += 1
                        ' Stops after 3000 records; the rows left over are silently dropped.
                        If nCount >= 3000 Then Exit For               'End:2011/05/23
                    Next
                End If
            End Using
        End Using
        ' This Woody fallback runs only when the Cri search produced nothing. For a range input it
        ' searches for the lower bound as an exact code.
        If Len(sRet) = 0 Then
            sVal = ""
            '【検索】Index付き
            sVal += "SELECT 0 AS [INDEX],[Code],[cName],[cStand],[cUnit],0 AS Used,"
            ' Removes the Cri table prefix from the price fragment, because this query reads Woody
            ' alone.
            sVal += sFP.Replace("Cri.", "")
            sVal += ", 0 AS 種別ID "
            sVal += "FROM Woody "
            sVal += "WHERE [Code]='" + sWildPhase(0) + "' AND LEN(Code)<14 "

            nCount = 0
            Using dtWoodyDetail As DataTable = gclsDbCri.DataTable(sVal)
                If Not (dtWoodyDetail Is Nothing) AndAlso dtWoodyDetail.Rows.Count > 0 Then
                    For nloop1 = 0 To dtWoodyDetail.Rows.Count - 1
                        sUsedPrice1 = ""
                        If Len(sRet) > 0 Then sRet += gsSep
                        For nloop2 = 0 To gdtUsedCri.Rows.Count - 1
                            If ThatsNull(gdtUsedCri.Rows(nloop2)("Code")) = ThatsNull(dtWoodyDetail.Rows(nloop1)("Code")) Then
                                sUsedPrice1 = ThatsNull(ThatsNullNum(gdtUsedCri.Rows(nloop2)("UsedPrice1"), 0))
                            End If
                        Next
                        ' Woody rows are always priced by GetCriPrice, because the query keeps
                        ' only codes shorter than 14 characters.
                        If Len(sUsedPrice1) = 0 Then
                            Dim P2 As String = ""
                            Dim dd1 As Decimal
                            Dim dd2 As Decimal
                            Dim dd3 As Decimal
                            Dim dd4 As Decimal
                            GetCriPrice(dtWoodyDetail.Rows(nloop1), dd1, dd2, True, P2, dd3, dd4)
                            sUsedPrice1 = ThatsNull(dd1)
                        End If
                        If Len(sUsedPrice1) = 0 Then
                            sUsedPrice1 = "0"
                        End If


                        ' The query names the column INDEX; DataTable column lookup ignores case,
                        ' so "Index" still finds it, and every Woody record gets Index 0.
                        sRet += ThatsNull(dtWoodyDetail.Rows(nloop1)("Index")) + gsSep + _
                          ThatsNull(dtWoodyDetail.Rows(nloop1)("Code")) + gsSep + _
                          ThatsNull(dtWoodyDetail.Rows(nloop1)("cName")) + gsSep + _
                          ThatsNull(dtWoodyDetail.Rows(nloop1)("cStand")) + gsSep + _
                          ThatsNull(dtWoodyDetail.Rows(nloop1)("cUnit")) + gsSep + _
                          sUsedPrice1 '単価1
                        nCount += 1
                        If nCount >= 3000 Then Exit For           'End:2011/05/23
                    Next
                End If
            End Using
        End If

        ' As a last resort only the first gdtUsedCri row with the exact code is returned, with
        ' Index "0" and its stored UsedPrice1.
        If Len(sRet) = 0 Then
            Dim dr() As DataRow
            dr = gdtUsedCri.Select("[Code]='" + sWildPhase(0) + "'")
            If Not (dr Is Nothing) AndAlso dr.Length > 0 Then
                If Not IsDBNull(dr(0)("Code")) Then
                    sRet += _
                    "0" + gsSep + _
                    ThatsNull(dr(0)("Code")) + gsSep + _
                    ThatsNull(dr(0)("cName")) + gsSep + _
                    ThatsNull(dr(0)("cStand")) + gsSep + _
                    ThatsNull(dr(0)("cUnit")) + gsSep + _
                    CStr(ThatsNullNum(dr(0)("UsedPrice1"), 0))
                End If
            End If
        End If

        GetCriDetail = sRet
        ' Clears any error that was skipped, so the caller does not see a leftover Err value.
        If Err.Number <> 0 Then Err.Clear()
    End Function
#End Region

    ''' <summary>
    ''' Same validation, range parsing, pricing, 3000-record cap and fallbacks as GetCriDetail, but
    ''' it filters the rows in dtCriCache instead of querying Cri. The filter tests only the code,
    ''' so length, ChangeCode, '0003' and prefecture conditions apply only if the cache was already
    ''' limited by them.
    ''' </summary>
    Private Function GetCriDetail2(ByVal dtCriCache As DataTable, ByVal sCode As String, ByRef bAutoKen As Boolean) As String
        On Error Resume Next
        GetCriDetail2 = ""
        Dim sRet As String = ""

        Dim sWildPhase() As String
        Dim sWTmp As String = ""
        Dim bWild As Boolean

        If Len(sCode) = 0 Then Return ""

        Dim sErr As String = GetCriDetailErr(sCode)
        If Len(sErr) > 0 Then
            MsgBox(sErr, MsgBoxStyle.Critical, "エラーメッセージ")
            Return ""
        End If

        gsProcName = "formPackageSpe.GetCriDetail(" + sCode + "," & bAutoKen & ")_0"
        Dim ken As Integer
        ken = GetKenId()

        Dim sFP As String
        Dim sFPInd As String
        Dim nLoop As Integer
        For nLoop = 1 To Len(Trim(sCode))
            sWTmp = Mid(Trim(sCode), nLoop, 1)
            If (sWTmp >= "0" And sWTmp <= "9") Then
            Else
                bWild = True
                Exit For
            End If
        Next

        If bWild Then
            sWildPhase = Split(sCode, sWTmp)
            ReDim Preserve sWildPhase(1)
            sWildPhase(0) = Trim(sWildPhase(0))
            sWildPhase(1) = Trim(sWildPhase(1))
        Else
            ReDim sWildPhase(2)
            sWildPhase(0) = Trim(sCode)
            If bAutoKen Then
                sWildPhase(1) = Microsoft.VisualBasic.Left(sWildPhase(0) + "0000", 14)	'10->14	2010/12/14
                sWildPhase(2) = Microsoft.VisualBasic.Left(sWildPhase(0) + "9999", 14)	'10->14	2010/12/14
            End If
        End If
        Dim nCheck As Integer
        nCheck = 1
        sFP = GetSqlFindPrice(nCheck)
        nCheck = 2
        sFPInd = GetSqlFindPrice(nCheck)

        Dim sFilter As String

        Dim nCount As Integer
        Dim nLoop1, nLoop2 As Integer
        Dim sUsedPrice1 As String
        Dim drPreK() As DataRow

        Using dtPrefKind As DataTable = gclsDbWork.DataTable("SELECT * FROM _CriBaseInd;")

            If bWild Then
                sFilter = "(Code >= '" + sWildPhase(0) + "' AND Code < '" + sWildPhase(1) + "')  "
            ElseIf bAutoKen Then
                ' Inside the auto range only codes of exactly 14 characters match; the SQL version
                ' accepts 14 or more.
                sFilter = "((Code='" & sWildPhase(0) & "') OR (Code >= '" & sWildPhase(1) & "' AND Code <= '" & sWildPhase(2) & "' AND LEN(Code)=14))  "
            Else
                sFilter = "(Code='" + sWildPhase(0) + "')  "
            End If

            Dim drArr As DataRow()

            nCount = 0
            ' DataTable.Select uses the same string comparison as the SQL, and the rows come back
            ' sorted by Index.
            drArr = dtCriCache.Select(sFilter, "Index")
            If Not (drArr Is Nothing) AndAlso drArr.Length > 0 Then
                For nLoop1 = 0 To drArr.Length - 1
                    sUsedPrice1 = ""
                    If Len(sRet) > 0 Then sRet += gsSep
                    For nLoop2 = 0 To gdtUsedCri.Rows.Count - 1
                        If ThatsNull(gdtUsedCri.Rows(nLoop2)("Code")) = ThatsNull(drArr(nLoop1)("Code")) Then
                            sUsedPrice1 = ThatsNull(ThatsNullNum(gdtUsedCri.Rows(nLoop2)("UsedPrice1"), 0))
                        End If
                    Next
                    If Len(sUsedPrice1) = 0 Then
                        ' The 14-character branch reads 種別ID from the cached row, so the cache
                        ' needs that column for the per-prefecture price lookup.
                        If Len(drArr(nLoop1)("Code")) = 14 Then
                            drPreK = dtPrefKind.Select("PrefId=" + CStr(ken) + " AND Kind=" + ThatsNull(drArr(nLoop1)("種別ID")))
                            If Not (drPreK Is Nothing) AndAlso drPreK.Length > 0 AndAlso ThatsNullInt(drPreK(0)("Used"), 0) > 0 Then
                                If ThatsNullNum(drPreK(0)("Used"), 0) > 0 Then
                                    sUsedPrice1 = ThatsNull(gclsDbCri.ExecuteScalarDecimal("SELECT Price" & ThatsNull(drPreK(0)("Used")) & " FROM Cri_Base WHERE Code = '" & ThatsNull(drArr(nLoop1)("Code")) & "'"))
                                End If
                            End If
                            drPreK = Nothing
                        Else
                            Dim P2 As String = ""
                            Dim dd1 As Decimal
                            Dim dd2 As Decimal
                            Dim dd3 As Decimal
                            Dim dd4 As Decimal
                            GetCriPrice(drArr(nLoop1), dd1, dd2, True, P2, dd3, dd4)
                            sUsedPrice1 = ThatsNull(dd1)
                        End If
                    End If
                    If Len(sUsedPrice1) = 0 Then
                        sUsedPrice1 = "0"
                    End If


                    sRet += ThatsNull(drArr(nLoop1)("Index")) + gsSep + _
                      ThatsNull(drArr(nLoop1)("Code")) + gsSep + _
                      ThatsNull(drArr(nLoop1)("cName")) + gsSep + _
                      ThatsNull(drArr(nLoop1)("cStand")) + gsSep + _
                      ThatsNull(drArr(nLoop1)("cUnit")) + gsSep + _
                      sUsedPrice1 '単価1

                    nCount += 1
                    If nCount >= 3000 Then Exit For
                Next
            End If
        End Using
        If Len(sRet) = 0 Then
            ' sFilter is reused here as the text of a full SQL query against Woody, the same
            ' fallback as in GetCriDetail.
            sFilter = ""
            '【検索】Index付き
            sFilter += "SELECT 0 AS [INDEX],[Code],[cName],[cStand],[cUnit],0 AS Used,"
            sFilter += sFP.Replace("Cri.", "")
            sFilter += ", 0 AS 種別ID "
            sFilter += "FROM Woody "
            sFilter += "WHERE [Code]='" + sWildPhase(0) + "' AND LEN(Code)<14 "

            nCount = 0
            Using dtWoodyDetail As DataTable = gclsDbCri.DataTable(sFilter)
                If Not (dtWoodyDetail Is Nothing) AndAlso dtWoodyDetail.Rows.Count > 0 Then
                    For nLoop1 = 0 To dtWoodyDetail.Rows.Count - 1
                        sUsedPrice1 = ""
                        If Len(sRet) > 0 Then sRet += gsSep
                        For nLoop2 = 0 To gdtUsedCri.Rows.Count - 1
                            If ThatsNull(gdtUsedCri.Rows(nLoop2)("Code")) = ThatsNull(dtWoodyDetail.Rows(nLoop1)("Code")) Then
                                sUsedPrice1 = ThatsNull(ThatsNullNum(gdtUsedCri.Rows(nLoop2)("UsedPrice1"), 0))
                            End If
                        Next
                        If Len(sUsedPrice1) = 0 Then
                            Dim P2 As String = ""
                            Dim dd1 As Decimal
                            Dim dd2 As Decimal
                            Dim dd3 As Decimal
                            Dim dd4 As Decimal
                            GetCriPrice(dtWoodyDetail.Rows(nLoop1), dd1, dd2, True, P2, dd3, dd4)
                            sUsedPrice1 = ThatsNull(dd1)
                        End If
                        If Len(sUsedPrice1) = 0 Then
                            sUsedPrice1 = "0"
                        End If


                        sRet += ThatsNull(dtWoodyDetail.Rows(nLoop1)("Index")) + gsSep + _
                          ThatsNull(dtWoodyDetail.Rows(nLoop1)("Code")) + gsSep + _
                          ThatsNull(dtWoodyDetail.Rows(nLoop1)("cName")) + gsSep + _
                          ThatsNull(dtWoodyDetail.Rows(nLoop1)("cStand")) + gsSep + _
                          ThatsNull(dtWoodyDetail.Rows(nLoop1)("cUnit")) + gsSep + _
                          sUsedPrice1 '単価1
                        nCount += 1
                        If nCount >= 3000 Then Exit For               'End:2011/05/24
                    Next
                End If
            End Using
        End If

        ' Final fallback to the first exact match in gdtUsedCri, as in GetCriDetail.
        If Len(sRet) = 0 Then
            Dim dr() As DataRow
            dr = gdtUsedCri.Select("[Code]='" + sWildPhase(0) + "'")
            If Not (dr Is Nothing) AndAlso dr.Length > 0 Then
                If Not IsDBNull(dr(0)("Code")) Then
                    sRet += _
                    "0" + gsSep + _
                    ThatsNull(dr(0)("Code")) + gsSep + _
                    ThatsNull(dr(0)("cName")) + gsSep + _
                    ThatsNull(dr(0)("cStand")) + gsSep + _
                    ThatsNull(dr(0)("cUnit")) + gsSep + _
                    CStr(ThatsNullNum(dr(0)("UsedPrice1"), 0))
                End If
            End If
        End If

        GetCriDetail2 = sRet
        If Err.Number <> 0 Then Err.Clear()
    End Function


    ''' <summary>
    ''' Returns an empty string when the code is acceptable and otherwise a message for the user.
    ''' Text that IsNumeric accepts needs nothing more. Anything else must be digits with one
    ''' non-digit separator between two parts of at least four digits each.
    ''' </summary>
    Private Function GetCriDetailErr(ByRef sCode As String) As String
        On Error Resume Next

        Dim rtn As String
        Dim i As Integer
        Dim sTmp As String
        Dim nType As Integer
        Dim sWildPhase(1) As String
        rtn = ""
        If Len(sCode) = 0 Then
            rtn = "単価コードが空文字です。"
        End If
        If Len(rtn) = 0 Then
            ' Any text IsNumeric accepts passes without the range checks, so a plain code like
            ' "0101" is always valid here.
            If Not IsNumeric(sCode) Then
                For i = 1 To Len(sCode)
                    sTmp = Mid(sCode, i, 1)
                    If (sTmp >= "0" And sTmp <= "9") Then
                        ' Digits before the first separator collect into part 0 and digits after
                        ' it into part 1. Example: "0101-0105" gives "0101" and "0105".
                        sWildPhase(nType) = sWildPhase(nType) + sTmp
                    Else
                        nType += 1
                        ' Leaving at the second separator keeps nType from indexing past the
                        ' two-element array. Every non-digit counts, so "0101 - 0105" with spaces
                        ' stops here.
                        If nType > 1 Then Exit For
                    End If
                Next
                If nType > 1 Then
                    rtn = "単価コードの区切り文字が複数あります。"
                End If
                ' This check runs after the separator check and overwrites its message. For
                ' "0101--0105", part 1 is still empty when the loop stops, so the range message is
                ' returned. Example of a short part: "01-0105" fails because "01" has fewer than
                ' four digits.
                If Len(sWildPhase(0)) < 4 Or Len(sWildPhase(1)) < 4 Then
                    rtn = "単価コードの範囲が不正な値です。"
                End If
            End If
        End If
        GetCriDetailErr = rtn
        ' Clears any skipped error before returning, so the caller sees only the message text.
        If Err.Number <> 0 Then Err.Clear()
    End Function

End Class
