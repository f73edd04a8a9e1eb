' Helper routines for a data carry-over tool. They copy table contents between two .mdb databases
' through a temporary linked table named LinkHikitugi, and they also handle paths, files, XML
' settings, null-tolerant conversion and display formatting. ExecuteSQL and CopyTable share one
' sequence: MakeLinkTable creates the link in the target, the work runs inside a target
' transaction and is committed, and then the link is dropped. Any error rolls the transaction back
' and is cleared, so callers get no exception. Most other routines use On Error Resume Next and
' return an empty or default value instead of raising.
Imports System.IO

Module mdlProc
  ''' <summary>
  ''' Runs caller-supplied SQL on the target while the source table is visible there as
  ''' LinkHikitugi. sTable is either "Name", meaning the same table name on both sides, or
  ''' "SourceName,TargetName". If either table is missing the routine returns without doing
  ''' anything. Empty entries in sSql are skipped, and all statements share one transaction.
  ''' </summary>
  Friend Sub ExecuteSQL(ByRef clsDbSource As ClassHandleDatabase,
                        ByRef clsDbTarget As ClassHandleDatabase,
                        ByRef sTable As String,
                        ParamArray sSql() As String)
    On Error GoTo PROC_ERR

    Dim sOneSql As String
    Dim sTables() As String
    Dim iTargetCount As Integer
    ' "Orders" gives {"Orders","Orders"} and "OrdersOld,Orders" gives {"OrdersOld","Orders"}. Any
    ' names after a second comma are ignored.
    If InStr(sTable, ",") > 0 Then
      sTables = Split(sTable, ",")
    Else
      ReDim sTables(1)
      sTables(0) = sTable
      sTables(1) = sTable
    End If

    If clsDbSource.IsExistTable(sTables(0)) = False Then
      Exit Sub
    End If
    If clsDbTarget.IsExistTable(sTables(1)) = False Then
      Exit Sub
    End If

    ' The link is made before BeginTrans because MakeLinkTable closes and reopens the target
    ' connection.
    MakeLinkTable(clsDbSource, clsDbTarget, sTables(0), "LinkHikitugi")


    ' Clearing first means the error check after the loop reflects only these statements.
    clsDbTarget.ClearErr()
    clsDbTarget.BeginTrans()

    For Each sOneSql In sSql
      If Len(sOneSql) > 0 Then
        clsDbTarget.Execute(sOneSql)
      End If
    Next sOneSql

    ' clsDbTarget records a failed statement instead of raising it; it stays recorded for the caller.
    If clsDbTarget.GetLastErrNumber <> 0 Then Err.Raise(clsDbTarget.GetLastErrNumber, , clsDbTarget.GetLastErrDescription)
    clsDbTarget.CommitTrans()
    ' The drop happens only after a commit. After a failure the link table stays in the target,
    ' and the next MakeLinkTable call drops it before relinking.
    If clsDbTarget.IsExistTable("LinkHikitugi") Then
      clsDbTarget.Execute("DROP Table LinkHikitugi;")
    End If

    Exit Sub
' Errors from any step land here, including the raised recorded statement error. Rollback undoes
' the statements, and Err.Clear means nothing propagates to the caller.
PROC_ERR:
    clsDbTarget.Rollback()
    If Err.Number<>0 Then Err.Clear()
    Exit Sub
  End Sub

  ''' <summary>
  ''' Returns the common application data folder plus "LandPlan\" with a trailing separator,
  ''' creating each missing folder along the way. Creation failures are swallowed, so the path is
  ''' returned whether or not it exists.
  ''' </summary>
  Friend Function GetPathCommonApplicationData() as String
    On Error Resume Next

    Dim sPath As String
    sPath = AddYenMark(System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)) & "LandPlan\"
    If sPath.Length > 0 Then
      If Directory.Exists(sPath) = False Then
        ' Walks every backslash position and creates each prefix in turn. For
        ' "C:\ProgramData\LandPlan\" it checks "C:", then "C:\ProgramData", then
        ' "C:\ProgramData\LandPlan".
        Dim n As Integer = sPath.IndexOf("\"c)
        Do Until n = -1
          Dim s As String = sPath.Substring(0, n)
          If Directory.Exists(s) = False Then
            Directory.CreateDirectory(s)
          End If
          n = sPath.IndexOf("\"c, n + 1)
        Loop
      End If
    End If

    If Err.Number<>0 Then Err.Clear()
    Return sPath
  End Function

  ''' <summary>
  ''' Because OriginalStr is ByRef, the caller's variable is cut at the first NUL as well. The
  ''' returned copy also has CRLF pairs removed and is trimmed. For "ab \r\n" &amp; NUL &amp;
  ''' "junk", the caller keeps "ab \r\n" and the function returns "ab".
  ''' </summary>
  Friend Function StripNulls(ByRef OriginalStr As String) as String
    On Error Resume Next
    Dim sReturn As String
    If InStr(OriginalStr, vbNullChar) > 0 Then
      OriginalStr = Left(OriginalStr, InStr(OriginalStr, vbNullChar) - 1)
    End If

    sReturn = Trim(Replace(OriginalStr, vbCrLf, ""))
    If Err.Number<>0 Then Err.Clear()
    Return sReturn
  End Function

  '西暦を和暦に変換
  Friend Function SeirekiToWareki(ByRef nSeireki As Integer) as String
    Dim cultureJP As Globalization.CultureInfo = New Globalization.CultureInfo("ja-JP", False)
    cultureJP.DateTimeFormat.Calendar = New Globalization.JapaneseCalendar()
    Dim date1 As New DateTime(nSeireki, 1, 1, 0, 0, 0, 0)
    Return date1.ToString("gy", cultureJP)
  End Function

  '旧Versionの年度
  Friend Function GetYearOld(ByRef sAppDirOld As String) As Integer
    On Error GoTo PROC_ERR

    Dim nReturn As Integer
    Dim clsDb As ClassHandleDatabase = Nothing
    If System.IO.File.Exists(sAppDirOld & "File\LpSet.mdb") Then
      clsDb = New ClassHandleDatabase
      clsDb.ConnectionPath = sAppDirOld & "File\LpSet.mdb"
      clsDb.ConnectionOpen()
      If clsDb.IsExistTable("Version") Then
        Dim sVersion As String = clsDb.ExecuteScalarString("SELECT Ver FROM Version;")
        If sVersion.Length > 0 Then
          ' For a version such as "2015xx", Left and CShort give 2015. Non-numeric leading
          ' characters raise and jump to PROC_ERR, which returns 0 without trying the folder
          ' fallback.
          nReturn = CShort(Left(sVersion, 4))
        End If
      End If
      clsDb.ConnectionClose()
      clsDb.ConnectionDispose()
      clsDb = Nothing
    End If

    ' The fallback starts at 2000. A "2023年度" folder sets 2023, and then Japanese-era folders for
    ' 2002 to 2018 are checked in ascending order, each match overwriting the last. With 平成20年度
    ' and 平成25年度 both present the result is 2013, even if a 2023 folder exists.
    If nReturn = 0 Then
      nReturn = 2000
      Dim n As Integer
      For n = 2023 To 2023
        If System.IO.Directory.Exists(sAppDirOld & "File\" & n.ToString() & "年度") Then
          nReturn = n
        End If
      Next n
      For n = 2002 To 2018
        If System.IO.Directory.Exists(sAppDirOld & "File\" & SeirekiToWareki(n) & "年度") Then
          nReturn = n
        End If
      Next n
    End If
    Return nReturn

PROC_ERR:
    ' Releases the database if the failure happened while it was open. The function then returns
    ' whatever nReturn held at that moment.
    If clsDb IsNot Nothing Then
      clsDb.ConnectionClose()
      clsDb.ConnectionDispose()
    End If
    GetYearOld = nReturn
    Err.Clear()
  End Function

  ''' <summary>
  ''' The result is assembled by concatenation. The starting literal never reaches the result
  ''' because GetPNumString ignores its argument.
  ''' </summary>
  Friend Function GetLongP() as String
    On Error Resume Next
    Dim sReturn As String = "abcdefgh"
    sReturn = GetPNumString(sReturn)
    Dim sp1 As String = "B" : Dim sp2 As String = "o" : sp2 += "n"
    sReturn = "L" & sReturn & sp1 & sp2 & sp1 & sp2
    If Err.Number<>0 Then Err.Clear()
    Return sReturn
  End Function

  ''' <summary>
  ''' Same assembly as GetLongP, but with the suffix pair appended only once.
  ''' </summary>
  Friend Function GetShortP() as String
    On Error Resume Next
    Dim sReturn As String = "abcde"
    sReturn = GetPNumString(sReturn)
    Dim sp1 As String = "B" : Dim sp2 As String = "o" : sp2 += "n"
    sReturn = "L" & sReturn & sp1 & sp2
    If Err.Number<>0 Then Err.Clear()
    Return sReturn
  End Function

  Friend Function ThatsNull(ByVal vValue As Object) As String 'NULL判定
    Try
      If vValue Is Nothing OrElse IsDBNull(vValue) Then
        Return ""
      Else
        Return vValue.ToString()
      End If
    Catch
      ThatsNull = ""
      Err.Clear()
    End Try
  End Function
  ''' <summary>
  ''' Anything IsNumeric rejects gives 0, including Nothing, DBNull and "". A numeric value outside
  ''' Decimal range, such as the Double 1E+30, makes CDec throw, and the Catch also gives 0.
  ''' </summary>
  Friend Function ThatsNullNum(ByVal vValue As Object) As Decimal
    ThatsNullNum = 0
    Try
      If IsNumeric(vValue) = False Then
        Return 0
      Else
        Return CDec(vValue)
      End If
    Catch
      ThatsNullNum = 0
      Err.Clear()
    End Try
  End Function
  ''' <summary>
  ''' Int rounds toward negative infinity before CInt, so 2.7 gives 2 and -2.7 gives -3, with no
  ''' banker's rounding. Values beyond the Integer range are caught and give 0.
  ''' </summary>
  Friend Function ThatsNullInt(ByVal vValue As Object) As Integer  'Null 整数判定
    Dim nReturn As Integer = 0
    Try
      If IsNumeric(vValue) = False Then
        nReturn = 0
      Else
        nReturn = CInt(Int(vValue))
      End If
    Catch
      nReturn = 0
      Err.Clear()
    End Try
    Return nReturn
  End Function
  ''' <summary>
  ''' Nothing and DBNull return bInitValue, and real Booleans pass through. The strings "true" and
  ''' "false" match regardless of case. Anything else goes through CBool, so numeric 0 gives False
  ''' and other numbers give True. Text CBool cannot convert, such as "abc", falls to the Catch and
  ''' returns bInitValue.
  ''' </summary>
  Friend Function ThatsNullBln(ByVal vValue As Object, Optional ByVal bInitValue As Boolean = False) As Boolean
    Try
      If vValue Is Nothing Then
        Return bInitValue
      ElseIf IsDBNull(vValue) Then
        Return bInitValue
      ElseIf vValue.GetType() Is System.Type.GetType("System.Boolean") Then
        Return CBool(vValue)
      ElseIf ThatsNull(vValue).ToUpper(System.Globalization.CultureInfo.CurrentCulture) = "TRUE" Then
        Return True
      ElseIf ThatsNull(vValue).ToUpper(System.Globalization.CultureInfo.CurrentCulture) = "FALSE" Then
        Return False
      Else
        Return CBool(vValue)
      End If
    Catch
      ThatsNullBln = bInitValue
      Err.Clear()
    End Try
  End Function

  ''' <summary>
  ''' sName is a wildcard pattern matched only in sDir itself, not in subfolders. Under Resume Next,
  ''' a file that cannot be deleted does not stop the loop from reaching the remaining files.
  ''' </summary>
  Friend Sub DeleteFile(ByVal sDir As String, ByVal sName As String)
    On Error Resume Next
    Dim sFiles() As String = Directory.GetFiles(sDir, sName)
    Dim nFile As Integer
    For nFile = 0 To sFiles.GetUpperBound(0)
      If System.IO.File.Exists(sFiles(nFile)) Then
        System.IO.File.Delete(sFiles(nFile))
      End If
    Next nFile
    sFiles = Nothing
    If Err.Number<>0 Then Err.Clear()
  End Sub

  ''' <summary>
  ''' Scans backwards for the last "\" or "/" and returns everything up to and including it, so
  ''' "C:\a\b.txt" gives "C:\a\". If there is no separator the loop ends with i = 0 and the whole
  ''' input is returned.
  ''' </summary>
  Friend Function GetFilePath(ByVal sFileFullName As String) as String
    On Error GoTo PROC_ERR

    Dim sReturn As String
    Dim nFileFullNameLen As Integer

    Dim i As Integer
    nFileFullNameLen = Len(sFileFullName)
    For i = nFileFullNameLen To 1 Step -1
      Select Case Mid(sFileFullName, i, 1)
        Case "\", "/"
          Exit For
      End Select
    Next i
    If i > 0 Then
      sReturn = Left(sFileFullName, i)
    Else
      sReturn = sFileFullName
    End If

    Return sReturn

PROC_ERR:
    If Err.Number<>0 Then Err.Clear()
  End Function

  ''' <summary>
  ''' Replaces rows of the target table with rows from the source table, which is read through
  ''' LinkHikitugi. sWhere is an optional filter, and sKey is an optional comma-separated list of
  ''' key columns. With keys, only target rows that join to a selected link row on every key are
  ''' deleted; without keys, target rows matching sWhere are deleted, which is every row if sWhere
  ''' is empty. The selected link rows are then inserted, all in one transaction.
  ''' </summary>
  Friend Sub CopyTable(ByRef clsDbSource As ClassHandleDatabase, ByRef clsDbTarget As ClassHandleDatabase, ByRef sTable As String, ByRef sWhere As String, ByRef sKey As String)
    Dim nTab1 As Integer
    Dim sWhereKey As String = ""
    Dim nWorkCount As Integer
    Dim sTables() As String
    Dim spKeys() As String
    Dim spFieldList(1) As String

    On Error GoTo PROC_ERR

    If InStr(sTable, ",") > 0 Then
      sTables = Split(sTable, ",")
    Else
      ReDim sTables(1)
      sTables(0) = sTable
      sTables(1) = sTable
    End If

    If clsDbSource.IsExistTable(sTables(0)) = False Then
      Exit Sub
    End If
    If clsDbTarget.IsExistTable(sTables(1)) = False Then
      Exit Sub
    End If

    MakeLinkTable(clsDbSource, clsDbTarget, sTables(0), "LinkHikitugi")


    clsDbTarget.ClearErr()
    clsDbTarget.BeginTrans()

    ' "Code=1" becomes "WHERE Code=1", while "where Code=1" is kept as it is because the
    ' comparison is upper-cased. sWhere is ByRef, so the caller sees the added prefix.
    If Len(Trim(sWhere)) > 0 And UCase(Left(sWhere, 6)) <> "WHERE " Then
      sWhere = "WHERE " & sWhere
    End If
    ' Both tables are read here only for their column metadata and the link's matching row count.
    Using dtTarget As DataTable = clsDbTarget.DataTable("SELECT * FROM [" & sTables(1) & "]")
      Using dtLink As DataTable = clsDbTarget.DataTable("SELECT * FROM LinkHikitugi " & sWhere & ";")
        Call GetFieldList("", "LinkHikitugi", dtTarget, dtLink, spFieldList(0), spFieldList(1))
        nWorkCount = dtLink.Rows.Count
        dtLink.Dispose()
      End Using
      dtTarget.Dispose()
    End Using

    ' When no link rows match the filter, nothing is deleted or inserted, but the empty
    ' transaction is still committed.
    If nWorkCount > 0 Then
      Dim sInsertSql As String

      ' With target T and sKey "A,B" this builds "([T].[A]=[LinkHikitugi].[A]) AND
      ' ([T].[B]=[LinkHikitugi].[B])".
      If sKey.Length > 0 Then
        spKeys = Split(sKey, ",")
        For nTab1 = 0 To UBound(spKeys)
          If Len(sWhereKey) = 0 Then
            sWhereKey = "([" & sTables(1) & "].[" & spKeys(nTab1) & "]=[LinkHikitugi].[" & spKeys(nTab1) & "])"
          Else
            sWhereKey = sWhereKey & " AND ([" & sTables(1) & "].[" & spKeys(nTab1) & "]=[LinkHikitugi].[" & spKeys(nTab1) & "])"
          End If
        Next nTab1
      End If
      If Len(sWhereKey) = 0 Then
        clsDbTarget.Execute("DELETE * FROM [" & sTables(1) & "] " & sWhere & ";")
      Else
        ' GetWhereNormalize prefixes bare key names in sWhere with LinkHikitugi, so they resolve
        ' to the link side of the join.
        clsDbTarget.Execute("DELETE [" & sTables(1) & "].* FROM [" & sTables(1) & "] INNER JOIN [LinkHikitugi] ON " & sWhereKey & " " & GetWhereNormalize(sWhere, "LinkHikitugi", sKey) & ";")
      End If

      ' The column list is dropped only when GetFieldList found the target's columns in the same
      ' positions as the link's. Otherwise the target columns are listed explicitly and paired by
      ' position with the link expressions.
      If spFieldList(0) = "*" Then
        sInsertSql = "INSERT INTO [" & sTables(1) & "] SELECT " & spFieldList(1) & " FROM [LinkHikitugi] " & sWhere & ";"
      Else
        sInsertSql = "INSERT INTO [" & sTables(1) & "] (" & spFieldList(0) & ") SELECT " & spFieldList(1) & " FROM [LinkHikitugi] " & sWhere & ";"
      End If

      clsDbTarget.Execute(sInsertSql)
    End If
    ' clsDbTarget records a failed statement instead of raising it; it stays recorded for the caller.
    If clsDbTarget.GetLastErrNumber <> 0 Then Err.Raise(clsDbTarget.GetLastErrNumber, , clsDbTarget.GetLastErrDescription)
    clsDbTarget.CommitTrans()

    If clsDbTarget.IsExistTable("LinkHikitugi") Then
      clsDbTarget.Execute("DROP Table LinkHikitugi;")
    End If
    Exit Sub

PROC_ERR:
    clsDbTarget.Rollback()
    If Err.Number<>0 Then Err.Clear()
    Exit Sub

  End Sub
  ''' <summary>
  ''' Builds two comma lists with aligned positions. The first lists dt1 (target) columns; the
  ''' second lists the matching dt2 (link) columns, prefixed with sTable2 and a dot. A dt1 column is
  ''' matched to the first dt2 column whose caption is equal ignoring case. Unmatched dt1 columns
  ''' are left out.
  ''' </summary>
  Private Sub GetFieldList(ByVal sTable1 As String, ByVal sTable2 As String, ByRef dt1 As DataTable, ByRef dt2 As DataTable, ByRef spFieldList1 As String, ByRef spFieldList2 As String)

    Dim i As Integer, n As Integer

    Dim nSameFieldCount As Integer

    On Error GoTo PROC_ERR

    spFieldList1 = ""
    spFieldList2 = ""

    Dim bSingleToDouble As Boolean = False

    If Len(sTable1) > 0 Then
      sTable1 = sTable1 & "."
    End If

    If Len(sTable2) > 0 Then
      sTable2 = sTable2 & "."
    End If

    For n = 0 To dt1.Columns.Count - 1
      For i = 0 To dt2.Columns.Count - 1
        If UCase(dt1.Columns(n).Caption) = UCase(dt2.Columns(i).Caption) Then
          Exit For
        ElseIf UCase(dt1.Columns(n).Caption) = UCase(dt2.Columns(i).Caption) & "1" And Right(dt1.Columns(n).Caption, 1) <> "1" Then
          Exit For
        ElseIf UCase(dt1.Columns(n).Caption) & "1" = UCase(dt2.Columns(i).Caption) And Right(dt2.Columns(i).Caption, 1) <> "1" Then
          Exit For
        End If
      Next i

      ' Exit For leaves i on the matched column. If nothing matched, the loop ends with i equal to
      ' the column count, which fails this test.
      If i <= dt2.Columns.Count - 1 Then
        ' Counts matches found at the same index, which the collapse to "*" below relies on.
        If n = i Then
          nSameFieldCount = nSameFieldCount + 1
        End If

        Dim bCcur As Boolean
        bCcur = False
        ' When a Double target column is fed from a Single source, the source is wrapped in CCur.
        ' This rounds it to four decimal places, so a Single 0.1 does not arrive as
        ' 0.100000001490116. The flag also blocks the "*" shortcut.
        If dt1.Columns(n).DataType.ToString() = System.Type.GetType("System.Double").ToString() And dt2.Columns(i).DataType.ToString() = System.Type.GetType("System.Single").ToString() Then
          bSingleToDouble = True
          bCcur = True
        End If
        If Len(spFieldList1) = 0 Then
          spFieldList1 = sTable1 & "[" & dt1.Columns(n).Caption & "]"
        Else
          spFieldList1 = spFieldList1 & "," & sTable1 & "[" & dt1.Columns(n).Caption & "]"
        End If

        If bCcur=False Then
          If Len(spFieldList2) = 0 Then
            spFieldList2 = sTable2 & "[" & dt2.Columns(i).Caption & "]"
          Else
            spFieldList2 = spFieldList2 & "," & sTable2 & "[" & dt2.Columns(i).Caption & "]"
          End If
        Else
          If Len(spFieldList2) = 0 Then
            spFieldList2 = "CCur(" & sTable2 & "[" & dt2.Columns(i).Caption & "])"
          Else
            spFieldList2 = spFieldList2 & ",CCur(" & sTable2 & "[" & dt2.Columns(i).Caption & "])"
          End If
        End If
      End If

    Next n

    ' Take target A,B,C and link A,B,C,D: every target column matches at its own index, so the
    ' first list becomes "*". The second list stays explicit because the column counts differ.
    ' CopyTable then issues INSERT INTO target SELECT with that explicit list.
    If bSingleToDouble = False Then
      If nSameFieldCount = dt1.Columns.Count Then
        spFieldList1 = "*"
        If dt1.Columns.Count = dt2.Columns.Count Then
          spFieldList2 = "*"
        End If
      End If
    End If

    Exit Sub

' On any error both lists become "*", and CopyTable falls back to a plain positional INSERT ...
' SELECT.
PROC_ERR:
    spFieldList1 = "*"
    spFieldList2 = "*"
    Err.Clear()
    Exit Sub

  End Sub

  ''' <summary>
  ''' Prefixes each occurrence of each key name in sWhere with sTable and a dot, unless the
  ''' occurrence is already preceded by "." or "!". "WHERE Code=5" with key "Code" and table
  ''' LinkHikitugi gives "WHERE LinkHikitugi.Code=5". An empty sWhere comes back empty.
  ''' </summary>
  Friend Function GetWhereNormalize(ByVal sWhere As String, ByVal sTable As String, ByVal sKey As String) as String
    On Error GoTo PROC_ERR
    Dim nKeyCount As Integer
    Dim nKeyPos As Integer
    Dim sAns As String = sWhere
    Dim sSplits As String() = Split(sKey, ",")
    For nKeyCount = 0 To UBound(sSplits)
      nKeyPos = InStr(sAns, sSplits(nKeyCount))
      Do While nKeyPos > 0
        Select Case Mid(sAns, nKeyPos - 1, 1)
          Case ".", "!"
            nKeyPos = nKeyPos + 1
          Case Else
            ' In the example, Code is found at position 7, the text before it is "WHERE ", and the
            ' prefix is inserted there. The next search starts at 7 + 13 + 1 = 21, which is past
            ' the start of the moved key, so the same occurrence is not qualified twice.
            sAns = Left(sAns, nKeyPos - 1) & sTable & "." & Right(sAns, Len(sAns) - nKeyPos + 1)
            nKeyPos = nKeyPos + Len(sTable & ".") + 1
        End Select
        nKeyPos = InStr(nKeyPos, sAns, sSplits(nKeyCount))
      Loop
    Next nKeyCount
    Return sAns
PROC_ERR:
    GetWhereNormalize = sWhere
    Err.Clear()
    Exit Function
  End Function

  ''' <summary>
  ''' Returns the root of the first CD-ROM drive, such as "D:\". If there is none, it returns the
  ''' first removable drive, and otherwise "". Order follows DriveInfo.GetDrives.
  ''' </summary>
  Friend Function GetCdDir() As String
    On Error Resume Next
    Dim sResult As String = ""
    Dim dis() As DriveInfo = DriveInfo.GetDrives()
    For Each di As DriveInfo In dis
      If di.DriveType = IO.DriveType.CDRom Then
        sResult = di.Name
        Exit For
      End If
    Next
    If sResult.Length = 0 Then
      For Each di As DriveInfo In dis
        If di.DriveType = IO.DriveType.Removable Then
          sResult = di.Name
          Exit For
        End If
      Next
    End If
    Return sResult
    If Err.Number<>0 Then Err.Clear()
  End Function

  ''' <summary>
  ''' Splits the process command line into aResult. Without quotes it splits on single spaces, so
  ''' repeated spaces produce empty entries. With quotes, each opening quote starts a new element
  ''' and spaces are kept only inside quotes, so "a b" "c" gives {"a b","c"}.
  ''' </summary>
  Friend Sub GetCommandToArray(ByRef aResult As String())
    On Error GoTo PROC_ERR

    ReDim aResult(0)
    Dim i As Integer
    Dim strCommand As String
    Dim count As Integer
    Dim DQcount As Integer
    Dim sCommand As String = Command()

    If InStr(sCommand, """") = 0 Then
      aResult = Split(sCommand, " ")
    Else

      count = -1
      For i = 1 To Len(sCommand)
        strCommand = Mid(sCommand, i, 1)
        Select Case strCommand
          Case """"
            DQcount = DQcount + 1
            If DQcount Mod 2 = 1 Then
              count = count + 1
              ReDim Preserve aResult(count)
            End If
          Case " "
            If DQcount Mod 2 = 1 Then
              aResult(count) = aResult(count) & strCommand
            End If
          Case Else
            ' Unquoted text before the first quote goes into element 0, which the initial ReDim
            ' guarantees. So x "a b" gives {"x","a b"}. Later unquoted text is appended to the
            ' most recent element.
            If count < 0 Then count = 0
            aResult(count) = aResult(count) & strCommand
        End Select
      Next i
    End If

    If UBound(aResult) < 0 Then
      ReDim Preserve aResult(0)
    End If

    Exit Sub

PROC_ERR:
    Err.Clear()
    Exit Sub

  End Sub

  ''' <summary>
  ''' Recursively copies everything under sDir1 into sDir2, and both folders must already exist.
  ''' Same-named files in sDir2 are deleted first, because File.Copy without overwrite fails on an
  ''' existing file. Errors are swallowed, so one failed file does not stop the rest.
  ''' </summary>
  Friend Sub CopyFolder(ByVal sDir1 As String, ByVal sDir2 As String)

    Dim sDir As String
    Dim sFiles() As String
    Dim sFolders() As String
    Dim nFileCount As Integer
    Dim nDirCount As Integer

    On Error Resume Next

    If IO.Directory.Exists(sDir1) = False Then
      Exit Sub
    End If
    If IO.Directory.Exists(sDir2) = False Then
      Exit Sub
    End If

    sDir1 = AddYenMark(sDir1)
    sDir2 = AddYenMark(sDir2)

    '1.ファイルのコピー
    sFiles = IO.Directory.GetFiles(sDir1)
    For nFileCount = 0 To sFiles.Length - 1
      sDir = System.IO.Path.GetFileName(sFiles(nFileCount))
      If System.IO.File.Exists(sDir2 & sDir) Then
        System.IO.File.Delete(sDir2 & sDir)
      End If
      System.IO.File.Copy(sDir1 & sDir, sDir2 & sDir)
    Next nFileCount

    sFolders = IO.Directory.GetDirectories(sDir1)
    For nDirCount = 0 To sFolders.Length - 1
      sDir = System.IO.Path.GetFileName(sFolders(nDirCount))
      If IO.Directory.Exists(sDir2 & sDir) = False Then
        ' Subfolders are created before recursing because the recursive call returns immediately
        ' when its destination is missing.
        IO.Directory.CreateDirectory(sDir2 & sDir)
      End If
      Call CopyFolder(sDir1 & sDir, sDir2 & sDir)
    Next


    If Err.Number<>0 Then Err.Clear()
  End Sub


  ''' <summary>
  ''' Returns 0 when the file is absent or can be opened for writing with a read lock. Otherwise it
  ''' returns the VB error number from FileOpen, for example when another process holds the file or
  ''' it is read-only. Binary mode does not truncate, so the probe leaves the contents intact.
  ''' </summary>
  Friend Function CheckFileLockTest(ByVal sPath As String) as Integer
    On Error Resume Next

    Dim nReturn As Integer

    If System.IO.File.Exists(sPath) Then
      Dim fl As Integer = FreeFile()
      FileOpen(fl, sPath, OpenMode.Binary,
                  OpenAccess.Write, OpenShare.LockRead)

      FileClose(fl)
    End If

    nReturn = Err.Number

    If Err.Number<>0 Then Err.Clear()

    Return nReturn
  End Function

  Friend Function GetPathWindows() as String
    On Error Resume Next
    Dim sPath As String
    sPath = System.Environment.ExpandEnvironmentVariables("%SystemRoot%")
    ' ExpandEnvironmentVariables returns the token unchanged when the variable is undefined, hence
    ' the comparison with the literal text.
    If sPath.Length = 0 OrElse sPath = "%SystemRoot%" Then
      sPath = System.Environment.ExpandEnvironmentVariables("%windir%")
      If sPath.Length = 0 OrElse sPath = "%windir%" Then
        sPath = System.Environment.GetFolderPath(
                           Environment.SpecialFolder.System)
        ' Parent of the system folder. If the system folder is empty, LastIndexOf gives -1,
        ' Substring raises, sPath stays empty, and Resume Next continues to the empty check.
        sPath = sPath.Substring(0, sPath.LastIndexOf("\"))
        ' Linux/Mono has no system folder; system-wide settings files live in /etc there.
        If sPath.Length = 0 Then sPath = "/etc"
      End If
    End If

    If Err.Number<>0 Then Err.Clear()
    Return AddYenMark(sPath)
  End Function

  ''' <summary>
  ''' Returns the system folder with a trailing separator, or "" when it is empty, because
  ''' AddYenMark leaves empty input alone.
  ''' </summary>
  Friend Function GetPathWindowsSys() As String
    On Error Resume Next
    Dim sPath As String
    sPath = System.Environment.GetFolderPath(
                           Environment.SpecialFolder.System)
    If Err.Number<>0 Then Err.Clear()
    Return AddYenMark(sPath)
  End Function


  ''' <summary>
  ''' Nothing becomes "", and trailing spaces are trimmed. A "\" is appended unless the path already
  ''' ends in "\" or "/", so "C:\Temp " gives "C:\Temp\".
  ''' </summary>
  Friend Function AddYenMark(ByVal sPath As String) As String
    On Error Resume Next

    sPath = RTrim(ThatsNull(sPath))
    AddYenMark = sPath
    If sPath.Length > 0 Then
      If Right(sPath, 1) = "\" Or Right(sPath, 1) = "/" Then
        AddYenMark = sPath
      Else
        AddYenMark = sPath & "\"
      End If
    End If

    If Err.Number<>0 Then Err.Clear()
  End Function

  ''' <summary>
  ''' Removes exactly one trailing separator after trimming: "C:\Temp\\" gives "C:\Temp\" and "C:\"
  ''' gives "C:".
  ''' </summary>
  Friend Function DeleteYenMark(ByVal sPath As String) As String
    On Error Resume Next

    sPath = RTrim(ThatsNull(sPath))
    DeleteYenMark = sPath
    If sPath.Length > 0 Then
      If Right(sPath, 1) = "\" Or Right(sPath, 1) = "/" Then
        DeleteYenMark = Left(sPath, Len(sPath) - 1)
      Else
        DeleteYenMark = sPath
      End If
    End If

    If Err.Number<>0 Then Err.Clear()
  End Function

  ''' <summary>
  ''' Works only on an existing file whose root element is Root; a missing file or empty key returns
  ''' without change. The first Root/sSection/sKey node gets sValue. Otherwise the section is
  ''' created if needed and a new key element is appended. sSection and sKey go unescaped into XPath
  ''' and CreateElement, so they must be valid XML names.
  ''' </summary>
  Friend Sub PutXmlSetting(ByVal sFileFullName As String, ByVal sSection As String, ByVal sKey As String, ByVal sValue As String)
    On Error Resume Next

    If System.IO.File.Exists(sFileFullName) = False Then
      Exit Sub
    End If
    If ThatsNull(sKey).Length = 0 Then
      Exit Sub
    End If

    Dim xmlSet As System.Xml.XmlDocument
    xmlSet = New System.Xml.XmlDocument

    xmlSet.Load(sFileFullName)
    Dim xml As System.Xml.XmlNode
    Dim xmlElem As System.Xml.XmlElement

    Dim xmlNodeList As System.Xml.XmlNodeList

    xmlNodeList = xmlSet.SelectNodes("Root/" & sSection & "/" & sKey)
    If Not (xmlNodeList Is Nothing) AndAlso xmlNodeList.Count > 0 Then
      Dim xmlNode As System.Xml.XmlNode
      For Each xmlNode In xmlNodeList
        xmlNode.InnerText = sValue
        Exit For
      Next
    Else

      xml = xmlSet.SelectSingleNode("Root/" & sSection)
      If xml Is Nothing Then
        Dim xmltemp As System.Xml.XmlNode
        Dim xmlElemtemp As System.Xml.XmlElement
        xmltemp = xmlSet.SelectSingleNode("Root")
        xmlElemtemp = xmlSet.CreateElement(sSection)
        xmltemp.AppendChild(xmlElemtemp)
        xml = xmlSet.SelectSingleNode("Root/" & sSection)
        xmlElemtemp = Nothing
        xmltemp = Nothing
      End If

      xmlElem = xmlSet.CreateElement(sKey)
      xmlElem.InnerText = sValue
      xml.AppendChild(xmlElem)

      xmlElem = Nothing
      xml = Nothing
    End If

    xmlNodeList = Nothing

    Call xmlSet.Save(sFileFullName)

    xmlSet = Nothing

    If Err.Number<>0 Then Err.Clear()
  End Sub

  ''' <summary>
  ''' Returns the text of the first Root/sSection/sKey node. It returns "" for a missing file, an
  ''' empty key, no matching node or a load error.
  ''' </summary>
  Friend Function GetXmlSettingStr(ByVal sFileFullName As String, ByVal sSection As String, ByVal sKey As String) As String
    On Error Resume Next

    If System.IO.File.Exists(sFileFullName) = False Then
      Return ""
    End If
    If ThatsNull(sKey).Length = 0 Then
      Return ""
    End If

    Dim xmlSet As System.Xml.XmlDocument
    xmlSet = New System.Xml.XmlDocument
    Dim sReturn As String = ""

    xmlSet.Load(sFileFullName)

    Dim xmlNodeList As System.Xml.XmlNodeList


    xmlNodeList = xmlSet.SelectNodes("Root/" & sSection & "/" & sKey)
    If xmlNodeList IsNot Nothing Then
      Dim xmlNode As System.Xml.XmlNode
      For Each xmlNode In xmlNodeList
        sReturn = xmlNode.InnerText
        Exit For
      Next
      xmlNodeList = Nothing
    End If

    xmlSet = Nothing

    If Err.Number<>0 Then Err.Clear()
    Return sReturn
  End Function

  ''' <summary>
  ''' Passes the numeric value through ThatsNullInt, which floors it: "3.9" gives 3, and a missing
  ''' key gives 0.
  ''' </summary>
  Friend Function GetXmlSettingInteger(ByVal sFileFullName As String, ByVal sSection As String, ByVal sKey As String) As Integer
    Return ThatsNullInt(GetXmlSettingNum(sFileFullName, sSection, sKey))
  End Function

  ''' <summary>
  ''' Reads the same node as GetXmlSettingStr but converts it with ThatsNullNum, so non-numeric text
  ''' gives 0.
  ''' </summary>
  Friend Function GetXmlSettingNum(ByVal sFileFullName As String, ByVal sSection As String, ByVal sKey As String) as Decimal
    On Error Resume Next

    If System.IO.File.Exists(sFileFullName) = False Then
      Return 0
    End If
    If ThatsNull(sKey).Length = 0 Then
      Return 0
    End If

    Dim xmlSet As System.Xml.XmlDocument
    xmlSet = New System.Xml.XmlDocument
    Dim dReturn As Decimal = 0

    xmlSet.Load(sFileFullName)

    Dim xmlNodeList As System.Xml.XmlNodeList

    xmlNodeList = xmlSet.SelectNodes("Root/" & sSection & "/" & sKey)
    If xmlNodeList IsNot Nothing Then
      Dim xmlNode As System.Xml.XmlNode
      For Each xmlNode In xmlNodeList
        dReturn = ThatsNullNum(xmlNode.InnerText)
        Exit For
      Next
      xmlNodeList = Nothing
    End If

    xmlSet = Nothing

    If Err.Number<>0 Then Err.Clear()
    Return dReturn
  End Function

  ''' <summary>
  ''' Returns the names of Root's child nodes in document order. The array always has at least one
  ''' element, holding "" when there are none. Comment nodes also appear, under the name "#comment".
  ''' </summary>
  Friend Function GetXmlSettingSections(ByVal sFileFullName As String) As String()
    On Error Resume Next
    Dim sReturns(0) As String

    sReturns(0) = ""
    If System.IO.File.Exists(sFileFullName) = False Then
      Return sReturns
    End If

    Dim xmlSet As System.Xml.XmlDocument
    xmlSet = New System.Xml.XmlDocument
    Dim nCount As Integer

    xmlSet.Load(sFileFullName)

    Dim xmlNodeList As System.Xml.XmlNodeList

    xmlNodeList = xmlSet.SelectNodes("Root")
    If xmlNodeList IsNot Nothing Then
      Dim xmlNode As System.Xml.XmlNode
      For Each xmlNode In xmlNodeList
        For Each xmlNode2 As System.Xml.XmlNode In xmlNode.ChildNodes
          nCount = nCount + 1
          ReDim Preserve sReturns(nCount - 1)
          sReturns(nCount - 1) = xmlNode2.Name
        Next
        Exit For
      Next
      xmlNodeList = Nothing
    End If

    xmlSet = Nothing

    If Err.Number<>0 Then Err.Clear()
    Return sReturns
  End Function

  ''' <summary>
  ''' Returns the child node names of the first matching Root/sSection, with the same single-""
  ''' default as GetXmlSettingSections.
  ''' </summary>
  Friend Function GetXmlSettingKeys(ByVal sFileFullName As String, ByVal sSection As String) As String()
    On Error Resume Next
    Dim sReturns(0) As String

    sReturns(0) = ""
    If System.IO.File.Exists(sFileFullName) = False Then
      Return sReturns
    End If
    If ThatsNull(sSection).Length = 0 Then
      Return sReturns
    End If

    Dim xmlSet As System.Xml.XmlDocument
    xmlSet = New System.Xml.XmlDocument
    Dim nCount As Integer

    xmlSet.Load(sFileFullName)

    Dim xmlNodeList As System.Xml.XmlNodeList

    xmlNodeList = xmlSet.SelectNodes("Root/" & sSection)
    If xmlNodeList IsNot Nothing Then
      Dim xmlNode As System.Xml.XmlNode
      For Each xmlNode In xmlNodeList
        For Each xmlNode2 As System.Xml.XmlNode In xmlNode.ChildNodes
          nCount = nCount + 1
          ReDim Preserve sReturns(nCount - 1)
          sReturns(nCount - 1) = xmlNode2.Name
        Next
        Exit For
      Next
      xmlNodeList = Nothing
    End If

    xmlSet = Nothing

    If Err.Number<>0 Then Err.Clear()
    Return sReturns
  End Function

  Friend Function MakeLinkTable(clsDbSource As ClassHandleDatabase, clsDbTarget As ClassHandleDatabase,
                                sSourceTable As String, sTargetTable As String) as Integer
    ' Delegates to the path overload, using the source connection's database file.
    MakeLinkTable(clsDbSource.ConnectionPath, clsDbTarget, sSourceTable, sTargetTable)
  End Function
  ''' <summary>
  ''' Any existing table named sTargetTable is dropped first. That happens even when a missing
  ''' database file then causes an early return without relinking.
  ''' </summary>
  Friend Function MakeLinkTable(sDbSourcePath As String, clsDbTarget As ClassHandleDatabase,
                                sSourceTable As String, sTargetTable As String) as Integer
    If clsDbTarget.IsExistTable(sTargetTable) Then
      clsDbTarget.Execute("DROP Table " & sTargetTable & ";")
    End If
    If System.IO.File.Exists(sDbSourcePath) = False Then
      Return False
    End If
    If System.IO.File.Exists(clsDbTarget.ConnectionPath) = False Then
      Return False
    End If

    gclsHandleDao.MakeLinkTable(sDbSourcePath, clsDbTarget.ConnectionPath, sSourceTable, sTargetTable)
    ' The target connection is cycled before each existence check, so every poll runs on a freshly
    ' opened connection.
    clsDbTarget.ConnectionClose
    clsDbTarget.ConnectionOpen
    Dim nWait As Integer
    ' Polls every 100 ms until the link appears. After six failed polls, about 600 ms, the link
    ' request is issued again and the counter restarts. It keeps retrying until the table is
    ' visible, and then waits a further 400 ms.
    Do Until clsDbTarget.IsExistTable(sTargetTable) = True
      If clsDbTarget.IsExistTable(sTargetTable) = False Then
        System.Threading.Thread.Sleep(100)
        nWait = nWait + 1
        If nWait > 5 Then
          gclsHandleDao.MakeLinkTable(sDbSourcePath, clsDbTarget.ConnectionPath, sSourceTable, sTargetTable)
          nWait = 0
        End If
      End If
      clsDbTarget.ConnectionClose
      clsDbTarget.ConnectionOpen
    Loop
    System.Threading.Thread.Sleep(400)
  End Function

  ''' <summary>
  ''' Ignores s and returns a single fixed character.
  ''' </summary>
  Private Function GetPNumString(ByVal s as string) as String
    Return ThatsNull("p"c)
  End Function

  ''' <summary>
  ''' Outputs default to OLE date 0 and size -1. They are filled, and True returned, only for files
  ''' with neither the System nor the Hidden attribute. For a nonexistent path FileInfo reports
  ''' attributes of -1, which include both flags, so the function returns False.
  ''' </summary>
  Friend Function GetFileDateSize(ByVal sFindPathName As String, ByRef dtCreationTime As Date, ByRef dtLastAccessTime As Date, ByRef dtLastWriteTime As Date, ByRef lFileSize As Long) as Boolean
    On Error Resume Next
    Dim bReturn As Boolean = False

    dtCreationTime = Date.FromOADate(0)
    dtLastAccessTime = Date.FromOADate(0)
    dtLastWriteTime = Date.FromOADate(0)
    lFileSize = -1

    Dim fi As IO.FileInfo = New IO.FileInfo(sFindPathName)

    If (fi.Attributes And IO.FileAttributes.System) = 0 And
          (fi.Attributes And IO.FileAttributes.Hidden) = 0 Then
      dtCreationTime = fi.CreationTime
      dtLastAccessTime = fi.LastAccessTime
      dtLastWriteTime = fi.LastWriteTime
      lFileSize = fi.Length
      bReturn = True
    End If
    GetFileDateSize = bReturn

    If Err.Number<>0 Then Err.Clear()
  End Function

  ''' <summary>
  ''' Non-numeric input becomes 0 through ThatsNullNum, and an empty format becomes "0". The value
  ''' is formatted with a .NET format string, so 7 with "000" gives "007". Nothing gives "".
  ''' </summary>
  Friend Function FormatPaddingZero(ByVal o As Object, ByVal ZeroFormat As String) as String
    On Error Resume Next
    If o Is Nothing Then Return ""

    Dim workDate As Decimal = ThatsNullNum(o)

    If ThatsNull(ZeroFormat).Length=0 Then ZeroFormat = "0"


    Dim sValue As String = workDate.ToString(ZeroFormat)
    Call CompareFormat("FormatPaddingZero", sValue, o, ZeroFormat)
    If Err.Number<>0 Then Err.Clear()
    Return sValue
  End Function

  Friend Function FormatToString(ByVal o As Object) as String
    On Error Resume Next
    If o Is Nothing Then Return ""
    Dim sWork As String = ""

    ' Numeric input is converted to Decimal, which keeps the scale of numeric text, and trailing
    ' fractional zeros are then stripped. "12.500" gives "12.5" and "3.00" gives "3". Non-numeric
    ' input is returned as its text.
    If IsNumeric(o) Then
      sWork = ThatsNull(ThatsNullNum(o))
      If sWork.IndexOf(".") > -1 Then
        While sWork.EndsWith("0")
          sWork = sWork.Substring(0, sWork.Length - 1)
        End While
        If sWork.EndsWith(".") Then
          sWork = sWork.Substring(0, sWork.Length - 1)
        End If
      End If
    Else
      sWork = ThatsNull(o)
    End If
    Call CompareFormat("FormatToString", sWork, o, "")
    If Err.Number<>0 Then Err.Clear()
    Return sWork
  End Function

  ''' <summary>
  ''' "#,0" groups thousands and rounds to a whole number, so 1234567.4 gives "1,234,567".
  ''' Non-numeric input is returned as its text.
  ''' </summary>
  Friend Function FormatNumericComma(ByVal o As Object) as String
    On Error Resume Next
    If o Is Nothing Then Return ""
    Dim s As String = ""

    If IsNumeric(o) Then
      s = ThatsNullNum(o).ToString("#,0")
    Else
      s = ThatsNull(o)
    End If
    Call CompareFormat("FormatNumericComma", s, o, "#,##0")
    If Err.Number<>0 Then Err.Clear()
    Return s
  End Function

  ''' <summary>
  ''' Same as FormatNumericComma but with the caller's format, so 3.14159 with "0.00" gives "3.14".
  ''' </summary>
  Friend Function FormatNumericDecimal(ByVal o As Object, ByVal DecimalFormat As String) as String
    On Error Resume Next
    If o Is Nothing Then Return ""
    Dim s As String = ""

    If IsNumeric(o) Then
      s = ThatsNullNum(o).ToString(DecimalFormat)
    Else
      s = ThatsNull(o)
    End If
    Call CompareFormat("FormatNumericDecimal", s, o, DecimalFormat)
    If Err.Number<>0 Then Err.Clear()
    Return s
  End Function

  Friend Function FormatDate(ByVal o As Object, ByVal DateFormat As String) as String
    On Error Resume Next
    If o Is Nothing Then Return ""

    Dim sWork As String = ""
    Dim bMonou As Boolean

    ' In .NET a one-character format is read as a standard format, so "d" would mean the culture's
    ' short date. Prefixing a character forces it to be a custom format, where "d" means the day
    ' of the month, so day 5 formats as "5". The prefix is stripped again below.
    If DateFormat.Length = 1 Then
      DateFormat = "仮" & DateFormat
      bMonou = True
    End If

    If IsDate(o) Then
      Dim dWork As DateTime
      dWork = CDate(o)
      sWork = dWork.ToString(DateFormat)
    Else
      sWork = ThatsNull(o)
    End If
    Call CompareFormat("FormatDate", sWork, o, DateFormat)
    ' The prefix is stripped only when the input was a date. Non-date input was never formatted,
    ' so it carries no prefix.
    If bMonou = True AndAlso DateFormat.StartsWith("仮") AndAlso IsDate(o) Then
      sWork = sWork.Substring(1)
    End If
    If Err.Number<>0 Then Err.Clear()
    Return sWork
  End Function

  ''' <summary>
  ''' Same as FormatDate but with the Japanese calendar, so "y" is the year within the era and "g"
  ''' the era name. A date in the second year of an era with format "y" gives "2".
  ''' </summary>
  Friend Function FormatDateWareki(ByVal o As Object, ByVal DateFormat As String) as String
    On Error Resume Next
    If o Is Nothing Then Return ""

    Dim sWork As String = ""
    Dim bMonou As Boolean

    If DateFormat.Length = 1 Then
      DateFormat = "仮" & DateFormat
      bMonou = True
    End If

    If IsDate(o) Then
      Dim dWork As DateTime
      dWork = CDate(o)

      Dim cultureJP As Globalization.CultureInfo = New Globalization.CultureInfo("ja-JP", False)
      cultureJP.DateTimeFormat.Calendar = New Globalization.JapaneseCalendar()
      sWork = dWork.ToString(DateFormat, cultureJP)
    Else
      sWork = ThatsNull(o)
    End If
    ' Only the format argument is rewritten here; sWork has already been produced.
    DateFormat = DateFormat.Replace("y", "e")
    Call CompareFormat("FormatDateWareki", sWork, o, DateFormat)
    If bMonou = True AndAlso DateFormat.StartsWith("仮") AndAlso IsDate(o) Then
      sWork = sWork.Substring(1)
    End If
    If Err.Number<>0 Then Err.Clear()
    Return sWork
  End Function

  Private Sub CompareFormat(ByVal MethodName As String, ByVal result As String, ByVal o As Object, ByVal ZeroFormat As String)
  End Sub

  ''' <summary>
  ''' Returns the longest prefix whose Shift_JIS byte count fits in lByte, without splitting a
  ''' two-byte character. "aあb" with lByte 2 gives "a", because "a" uses 1 byte and adding "あ" would
  ''' make 3. If everything fits, the loop ends at Len + 1 and the whole text is returned.
  ''' </summary>
  Friend Function CarefulLeftB(ByVal sText As String, ByVal lByte As Integer) as String
    On Error Resume Next
    Dim lenByte As Integer = 0
    Dim i As Integer

    '文字数分ループ処理
    For i = 1 To Len(sText)
      Dim lenThisByte As Integer = GetLenB(Mid(sText, i, 1))
      If lenByte + lenThisByte <= lByte Then
        lenByte = lenByte + lenThisByte
      Else
        Exit For
      End If
    Next
    CarefulLeftB = Left(sText, i - 1)
    If Err.Number<>0 Then Err.Clear()
  End Function

  ''' <summary>
  ''' ASCII and half-width katakana count as 1 byte and full-width characters as 2, so "aあ" gives 3.
  ''' </summary>
  Friend Function GetLenB(ByVal sValue As String) as Integer
    On Error Resume Next
    Dim nSize As Integer = 0
    'Shift_JISで解釈するインスタンスの作成
    nSize = System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(sValue)
    Return nSize
    If Err.Number<>0 Then Err.Clear()
  End Function

  ''' <summary>
  ''' Nothing becomes "". If n is at least the length the whole string is returned. A negative n
  ''' makes Substring raise, leaving "".
  ''' </summary>
  Friend Function GetRightText(ByVal s As String, ByVal n As Integer) as string
    On Error Resume Next
    Dim sResult As String = ""
    s = ThatsNull(s)
    If s.Length <= n Then
      sResult = s
    Else
      sResult = s.Substring(s.Length - n, n)
    End If
    If Err.Number<>0 Then Err.Clear()
    Return sResult
  End Function

  ''' <summary>
  ''' Same rules as GetRightText, taken from the left.
  ''' </summary>
  Friend Function GetLeftText(ByVal s As String, ByVal n As Integer) as String
    On Error Resume Next
    Dim sResult As String = ""
    s = ThatsNull(s)
    If s.Length <= n Then
      sResult = s
    Else
      sResult = s.Substring(0, n)
    End If
    If Err.Number<>0 Then Err.Clear()
    Return sResult
  End Function

  ''' <summary>
  ''' Adds thousands separators to the integer part and keeps every significant fractional digit, so
  ''' "1234.5600" gives "1,234.56" and ".5" gives "0.5". Nothing gives "", and non-numeric text is
  ''' returned unchanged.
  ''' </summary>
  Friend Function TenChaun(ByVal vValue As Object) as string
    Dim pos As Integer, col As Integer
    Dim sValue As String
    Dim sTemp As String, sTemp2 As String
    Dim sResult As String = ""
    Dim nMpn As Integer
    Try
      If vValue Is Nothing Then
        sValue = ""
      ElseIf TypeOf vValue Is Decimal Then
        sValue = CStr(ThatsNullNum(vValue))
      ElseIf TypeOf vValue Is String Then
        sValue = TryCast(vValue, String)
      Else
        sValue = ThatsNull(vValue)
      End If
    Catch
      sValue = ""
      Err.Clear()
    End Try
    Try
      nMpn = 0
      If sValue.Length > 0 Then
        If IsNumeric(sValue) Then
          If sValue.Substring(0, 1) = "-" Then
            nMpn = 1
          End If
          pos = sValue.IndexOf(".")
          If pos >= 0 Then
            If pos = 0 Then
              sValue = "0" & sValue
              pos = sValue.IndexOf(".")
            End If
            ' For "-0.25" the integer part "-0" formats as "0", which loses the sign. nMpn
            ' restores it below, giving "-0.25".
            sTemp = FormatNumericComma(ThatsNullNum(sValue.Substring(0, pos)))
            sTemp2 = sValue.Substring(pos + 1, sValue.Length - (pos + 1))
            For col = sTemp2.Length - 1 To 0 Step -1
              If sTemp2.Substring(col, 1) = "0" Then
                sTemp2 = sTemp2.Substring(0, col)
              Else
                Exit For
              End If
            Next col
            If sTemp2.Length > 0 Then
              sResult = sTemp & "." & sTemp2
            Else
              sResult = sTemp
            End If
          Else
            ' With no decimal point the value is whole, so the integer rounding in
            ' FormatNumericComma changes nothing.
            sResult = FormatNumericComma(CDec(sValue))
          End If
          If sResult.Length > 0 AndAlso sResult.Substring(0, 1) = "," Then
            sResult = sResult.Substring(1, sResult.Length - 1)
          End If
          If nMpn = 1 Then
            If sResult.Substring(0, 1) <> "-" Then
              sResult = "-" & sResult
            End If
          End If
        Else
          sResult = sValue
        End If
      Else
        sResult = ""
      End If
    Catch
      If Err.Number<>0 Then Err.Clear()
    End Try
    Return sResult
  End Function

  ''' <summary>
  ''' Checks run in order, and the first failure sets sError and returns False. First, path-syntax
  ''' exceptions from GetFullPath are each mapped to a message. Then come the Shift_JIS round trip,
  ''' a single quote and a semicolon. sError is left untouched on success.
  ''' </summary>
  Friend Function IsValidFilePath2(ByVal sFilePath As String, ByRef sError As String) As Boolean
    Dim sErrorWord As String
    Try
      Call IO.Path.GetFullPath(sFilePath)
    Catch ex As ArgumentException
      sError = "ファイル名に不正な文字が含まれています。"
      Return False
    Catch ex2 As System.Security.SecurityException
      sError = "ファイル名にアクセスできません。"
      Return False
    Catch ex3 As NotSupportedException
      sError = "ボリューム識別子以外に「:」があります。"
      Return False
    Catch ex4 As IO.PathTooLongException
      sError = "パス名が長すぎます。"
      Return False
    End Try
    sErrorWord = ""
    If IsValidPathShiftJis(sFilePath, sErrorWord) = False Then
      sError = "ファイル名やファイルパスに扱えない文字が使用されています。" & vbCrLf & _
                         " ? で表示されている文字を変更してください。" & vbCrLf & vbCrLf & _
                         " " & sErrorWord
      Return False
    End If
    If ThatsNull(sFilePath).IndexOf("'") > -1 Then
      sError = "ファイル名やファイルパスにシングルコーテーションが使用されています。"
      Return False
    End If
    If ThatsNull(sFilePath).IndexOf(";") > -1 Then
      sError = "ファイル名やファイルパスにセミコロンが使用されています。"
      Return False
    End If
    Return True

  End Function

  ''' <summary>
  ''' Encodes the path with code page 932 and decodes it again. Characters code page 932 cannot
  ''' represent come back as "?", so any "?" means failure. sErrorWord then receives the
  ''' round-tripped path, showing where the "?" marks fall. A literal "?" in the path also fails.
  ''' </summary>
  Private Function IsValidPathShiftJis(ByVal sPath As String, ByRef sErrorWord As String) as boolean
    On Error Resume Next

    Dim wk As String = System.Text.Encoding.GetEncoding(932).GetString(System.Text.Encoding.GetEncoding(932).GetBytes(ThatsNull(sPath)))
    If Err.Number<>0 Then Err.Clear()
    If ThatsNull(wk).IndexOf("?") = -1 Then
      sErrorWord = ""
      Return True
    Else
      sErrorWord = wk
      Return False
    End If
  End Function


End Module
